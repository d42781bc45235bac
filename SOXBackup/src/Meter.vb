''' <summary>
''' Progress window for long work on the UI thread: callers set the title and message and poll
''' IsCancelled. Each call pumps pending window messages, so a Cancel click can set the flag, which
''' stays set.
''' </summary>
Public Class Meter

    Private _cancelled As Boolean = False

    Public Function IsCancelled() As Boolean
        Application.DoEvents()

        Return _cancelled
    End Function

	Public Sub SetTitle(ByVal sTitle As String)
		If (sTitle Is Nothing) Then
			Text = String.Empty
		Else
			Text = sTitle
		End If

		Application.DoEvents()
	End Sub

	Public Sub SetMessage(ByVal sMessage As String)
		If (sMessage Is Nothing) Then
			lblMessage.Text = String.Empty
		Else
			lblMessage.Text = sMessage
		End If

		Application.DoEvents()
	End Sub

	Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		btnCancel.Enabled = False
		_cancelled = True
		Me.Text = Me.Text & " - Cancelling..."
	End Sub

End Class
