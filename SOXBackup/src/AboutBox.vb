''' <summary>
''' The About dialog, in the style of the licence dialog: the product, its version, the copyright
''' and the link to the product's latest features.
''' </summary>
Public Class AboutBox
    Inherits Form

    ''' <summary>
    ''' Kept for the link's click, which opens this address.
    ''' </summary>
    Private ReadOnly _url As String
    Friend WithEvents linkLatestFeatures As New LinkLabel
    Friend WithEvents btnOK As New Button

    Public Sub New(name As String, title As String, url As String)
        _url = url
        ' A null or empty name or title falls back to the application's title.
        Dim n As String = If(Not String.IsNullOrEmpty(name), name, My.Application.Info.Title)
        Dim t As String = If(Not String.IsNullOrEmpty(title), title, My.Application.Info.Title)
        Text = String.Format(My.Resources.TITLE_ABOUT_FORM, n)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(360, 160)
        Dim group As New GroupBox With {.Text = n, .Location = New Point(12, 12), .Size = New Size(336, 106)}
        ' Tools.BuildNumber gives the executing assembly's full version, e.g. 1.2.3.4.
        group.Controls.Add(New Label With {.Name = "lblBuildNumber", .Text = Tools.BuildNumber, .Location = New Point(12, 22), .AutoSize = True})
        group.Controls.Add(New Label With {.Name = "lblCopyright", .Text = My.Application.Info.Copyright, .Location = New Point(12, 46), .AutoSize = True})
        linkLatestFeatures.Text = String.Format("The Latest {0} Features", t)
        linkLatestFeatures.Location = New Point(12, 70)
        linkLatestFeatures.AutoSize = True
        group.Controls.Add(linkLatestFeatures)
        btnOK.Text = "OK"
        btnOK.Location = New Point(273, 126)
        ' Shown modally, the button closes the dialog with OK, and AcceptButton lets Enter do the
        ' same.
        btnOK.DialogResult = DialogResult.OK
        Controls.Add(group)
        Controls.Add(btnOK)
        AcceptButton = btnOK
    End Sub

    ''' <summary>
    ''' The address goes to Tools.OpenDocument, which uses xdg-open on Unix and the shell elsewhere.
    ''' </summary>
    Private Sub linkLatestFeatures_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles linkLatestFeatures.LinkClicked
        Tools.OpenDocument(_url)
    End Sub
End Class
