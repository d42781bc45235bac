''' <summary>
''' The folder chooser of every Browse button: it starts at the folder in text and shows label as
''' its description.
''' </summary>
Public Class BrowseDirectorysOnly

    ''' <summary>
    ''' Returns the chosen folder, or an empty string when the user cancels.
    ''' </summary>
    Public Shared Function BrowseForFolder(owner As IWin32Window, ByRef label As String, ByRef text As String) As String
        Using dialog As New FolderBrowserDialog With {.Description = label, .SelectedPath = text, .ShowNewFolderButton = True}
            If dialog.ShowDialog(owner) = DialogResult.OK Then
                Return dialog.SelectedPath
            End If
        End Using
        Return String.Empty
    End Function

End Class
