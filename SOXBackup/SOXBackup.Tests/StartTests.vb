Imports System.Reflection
Imports System.Xml.Serialization

''' <summary>
''' The program's start: the setup window reads the last settings file and Sage 300's
''' organisations (the Sage 300 stand-in's sample site, set up by .ci/run) into its fields.
''' </summary>
Public Class StartTests

    Friend Shared Sub SaveSettings(settings As SOXBackupSettings, sFile As String)
        Using writer As New StreamWriter(sFile)
            Call New XmlSerializer(GetType(SOXBackupSettings)).Serialize(writer, settings)
        End Using
    End Sub

    Friend Shared Sub Raise(form As Form, sHandler As String)
        form.GetType().GetMethod(sHandler, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(Object), GetType(EventArgs)}, Nothing).Invoke(form, {form, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' A control of the form by its name, also one the form keeps private.
    ''' </summary>
    Friend Shared Function Find(Of T As Control)(form As Form, sName As String) As T
        Return CType(form.Controls.Find(sName, True).Single(), T)
    End Function

    ''' <summary>
    ''' Clicks the button as the user does, also while the window is not on the screen.
    ''' </summary>
    Friend Shared Sub Click(button As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub TheWindowLoadsTheLastSettingsFileAndTheOrganisations()
        Dim sFile As String = Path.Combine(Path.GetTempPath(), "StartTests.xml")
        Dim saved As New SOXBackupSettings With {.JobName = "Nightly", .AccpacDatabases = "SAMLTD,SAMINC", .AccpacClearPassword = "secret", .FtpPort = 2121}
        SaveSettings(saved, sFile)
        Global.SOXBackup.My.MySettings.Default.LAST_XML_FILE = sFile

        Using form As New frmSetup
            Raise(form, "frmSetup_Load")

            Assert.Equal(sFile, form.txtSettingsFile.Text)
            Assert.Equal("Nightly", form.txtTaskName.Text)
            Assert.Equal("secret", form.txtAccpacPass.Text)
            Assert.Equal("2121", form.txtFtpPort.Text)
            Assert.Equal({"SAMLTD", "SAMINC"}, form.LstAccpacDB.Items.Cast(Of String)())
            ' System databases are offered for fast loads but not for signing on.
            Assert.Contains("SAMSYS", form.cboAccpacDB_add.Items.Cast(Of String)())
            Assert.Equal({"SAMINC", "SAMLTD"}, form.cboAccpacLoginDB.Items.Cast(Of String)().OrderBy(Function(s) s))
        End Using
    End Sub

End Class
