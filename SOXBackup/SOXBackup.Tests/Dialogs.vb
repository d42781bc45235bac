''' <summary>
''' Answers the modal dialogs a handler opens while it is in use: each message box or file dialog
''' is read (its texts kept in Messages) and accepted with its OK, Yes, Save or Open button.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Private WithEvents _timer As New Timer With {.Interval = 100}
    Private ReadOnly _main As Form
    Public ReadOnly Messages As New List(Of String)

    Public Sub New(main As Form)
        _main = main
        _timer.Start()
    End Sub

    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control)().SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Private Sub Answer(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot _main AndAlso f.Visible).ToList()
            ' Mono's message box draws its text, which it keeps in msgbox_text.
            Dim text As Reflection.FieldInfo = dialog.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Messages.Add(If(text IsNot Nothing, CStr(text.GetValue(dialog)), String.Join(" ", AllControls(dialog).Select(Function(c) c.Text))))
            Dim accept As Button = AllControls(dialog).OfType(Of Button)().FirstOrDefault(Function(b) {"OK", "Yes", "Save", "Open"}.Contains(b.Text.Replace("&", "")))
            If accept IsNot Nothing Then
                accept.PerformClick()
            Else
                dialog.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
