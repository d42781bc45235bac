Imports System.Xml.Serialization

''' <summary>
''' These tests build SOXBackupSettings and LicenseInformation in memory and need no window or
''' server.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub SettingsRoundTripThroughXmlWithPasswordsEncrypted()
        Dim settings As New SOXBackupSettings With {.JobName = "Job", .AccpacClearPassword = "AccpacPw", .FtpClearPassword = "FtpPw", .IntegrityCompany = "SAMLTD"}
        settings.FastDBLoadSettings = New List(Of Credentials) From {New Credentials With {.OrgID = "SAMLTD", .ServerName = "srv", .UserID = "sa", .ClearPassword = "DbPw", .Database = "SAMLTD"}}
        settings.MSSQLDatabaseSettings = New List(Of MSSQLDatabase) From {New MSSQLDatabase With {.Database = "Payroll", .ServerName = "srv", .FilePath = "/b/payroll.bak"}}
        ' The settings go through XmlSerializer and back, so every property checked below must
        ' survive serialization.
        Dim serializer As New XmlSerializer(GetType(SOXBackupSettings))
        Dim xml As New StringWriter
        serializer.Serialize(xml, settings)

        ' The clear password does not appear in the XML, yet the deserialized object returns it,
        ' so the password is stored encrypted and given back in clear.
        Assert.DoesNotContain("AccpacPw", xml.ToString())
        Dim back As SOXBackupSettings = CType(serializer.Deserialize(New StringReader(xml.ToString())), SOXBackupSettings)
        Assert.Equal("Job", back.JobName)
        Assert.Equal("AccpacPw", back.AccpacClearPassword)
        Assert.Equal("FtpPw", back.FtpClearPassword)
        Assert.Equal("DbPw", back.FastDBLoadSettings.Single().ClearPassword)
        Assert.Equal("/b/payroll.bak", back.MSSQLDatabaseSettings.Single().FilePath)
        ' MailSubject is never set and still round-trips with its default value.
        Assert.Equal(settings.MailSubject, back.MailSubject)
    End Sub

    <Fact>
    Public Sub ChangedStaysSetUntilCleared()
        Dim settings As New SOXBackupSettings
        ' A new object starts as Changed; ClearChanged resets the flag.
        Assert.True(settings.Changed)
        settings.ClearChanged()
        ' Assigning a property its current value does not count as a change.
        settings.JobName = settings.JobName
        settings.AccpacClearPassword = settings.AccpacClearPassword
        Assert.False(settings.Changed)
        settings.JobName = "Other"
        ' Changing a value and then changing it back leaves Changed set, because it stays set
        ' until ClearChanged.
        settings.JobName = String.Empty
        Assert.True(settings.Changed)

        settings.FastDBLoadSettings = New List(Of Credentials) From {New Credentials With {.OrgID = "SAMLTD"}}
        settings.ClearChanged()
        ' An equal new list with the same OrgID is no change, but an empty list is.
        settings.FastDBLoadSettings = New List(Of Credentials) From {New Credentials With {.OrgID = "SAMLTD"}}
        Assert.False(settings.Changed)
        settings.FastDBLoadSettings = New List(Of Credentials)
        Assert.True(settings.Changed)
    End Sub

    <Fact>
    Public Sub OrgListsAreSplitTrimmedAndBlanksDropped()
        Dim settings As New SOXBackupSettings With {.AccpacDatabases = "SAMLTD, SAMINC,,OTHER ", .IntegrityCompany = " SAMINC"}
        ' "SAMLTD, SAMINC,,OTHER " is split on commas, each piece is trimmed, and the empty piece
        ' is dropped, giving three IDs.
        Assert.Equal({"SAMLTD", "SAMINC", "OTHER"}, settings.OrgIDs)
        Assert.Equal({"SAMINC"}, settings.CheckOrgIDs)
        settings.AccpacDatabases = String.Empty
        Assert.Empty(settings.OrgIDs)
    End Sub

    <Fact>
    Public Sub ArchiveFolderIsTodaysFolderUnderTheTargetOrTheWorkingFolder()
        Dim settings As New SOXBackupSettings With {.WorkingFolder = "/work", .TargetFolder = String.Empty}
        ' With TargetFolder empty, ArchiveFolder is the working folder itself, with no date
        ' subfolder.
        Assert.Equal("/work", settings.ArchiveFolder)
        settings.TargetFolder = "/archive"
        ' With a target set, ArchiveFolder becomes target/yyyy_MM_dd, and DumpFolder is Dump
        ' inside it.
        Assert.Equal(Path.Combine("/archive", settings.TodaysDate.ToString("yyyy_MM_dd")), settings.ArchiveFolder)
        Assert.Equal(Path.Combine(settings.ArchiveFolder, "Dump"), settings.DumpFolder)
    End Sub

    <Fact>
    Public Sub TheLicenceAcceptsNoKey()
        Dim license As New LicenseInformation With {.Licensee = "Sample Client Ltd.", .LicenseKey = "ABCD-EFGH-IJKL-2030-1231-WXYZ"}
        license.AddProductCode("100009")
        ' The key is not accepted: Active() is False and ProductCode stays empty even after
        ' AddProductCode.
        Assert.False(license.Active())
        Assert.Equal(String.Empty, license.ProductCode)
        Assert.False(license.LicensedToLansaTra)
        ' The key is stored with its hyphens removed, and DateExpired is still reported although
        ' the licence is inactive.
        Assert.Equal("ABCDEFGHIJKL20301231WXYZ", license.LicenseKey)
        Assert.Equal(New Date(2030, 12, 31), license.DateExpired)
    End Sub

End Class
