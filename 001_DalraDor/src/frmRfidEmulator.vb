Public Class frmRfidEmulator

    ''' <summary>
    ''' Carries the tag ID typed in the box, or Nothing when the box is empty (the tag has gone).
    ''' </summary>
    Public Event TagUpdated(strTagID As String)

    Private Sub butSend_Click(sender As Object, e As EventArgs) Handles butSend.Click
        If txtTagID.Text.Length > 0 Then
            RaiseEvent TagUpdated(txtTagID.Text)
        Else
            RaiseEvent TagUpdated(Nothing)
        End If
    End Sub

End Class
