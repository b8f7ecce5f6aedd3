''' <summary>
''' Dialog for typing a 24-character hexadecimal value with on-screen keys; the caller sets or reads
''' Value, and OK or Cancel closes the dialog by setting DialogResult.
''' </summary>
Public Class frmTag
    Public Property Value() As String
        Get
            Return txtValue.Text
        End Get
        Set(ByVal value As String)
            ' Setting the text raises TextChanged, so OK is re-evaluated even for a preset value.
            txtValue.Text = value
        End Set
    End Property

    Private Sub butKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butKey0.Click, butKey1.Click, butKey2.Click, butKey3.Click, butKey4.Click, butKey5.Click, butKey6.Click, butKey7.Click, butKey8.Click, butKey9.Click, butKeyA.Click, butKeyB.Click, butKeyC.Click, butKeyD.Click, butKeyE.Click, butKeyF.Click
        ' Nothing caps the length here, so a 25th key press disables OK until Del removes a
        ' character.
        txtValue.Text = txtValue.Text & DirectCast(sender, Button).Text
    End Sub

    Private Sub butKeyDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butKeyDel.Click
        If txtValue.Text.Length > 0 Then
            txtValue.Text = txtValue.Text.Substring(0, txtValue.Text.Length - 1)
            butOk.Enabled = txtValue.Text.Length = 24
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub txtValue_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtValue.TextChanged
        ' OK is enabled only at exactly 24 characters; 23 or 25 leave it disabled.
        butOk.Enabled = txtValue.Text.Length = 24
    End Sub
End Class
