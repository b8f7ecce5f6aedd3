''' <summary>
''' A touch keypad dialog that builds a string by appending each key button's caption, drops the
''' last character on delete, and closes as OK or Cancel; callers preset or read the result through
''' Value.
''' </summary>
Public Class frmLocation

    Public Property Value As String
        Get
            Return txtValue.Text
        End Get
        Set(value As String)
            txtValue.Text = value
        End Set
    End Property

    Private Sub butKey_Click(sender As Object, e As EventArgs) Handles butKey0.Click, butKey1.Click, butKey2.Click, _
        butKey3.Click, butKey4.Click, butKey5.Click, butKey6.Click, butKey7.Click, butKey8.Click, butKey9.Click, butKeyB.Click, _
        butKeyC.Click, butKeyR.Click, butKeyT.Click
        ' The caption itself is the appended text, so relabelling a key changes what it types.
        txtValue.Text &= DirectCast(sender, Button).Text
    End Sub

    Private Sub butKeyDel_Click(sender As Object, e As EventArgs) Handles butKeyDel.Click
        ' Guard needed: on empty text, Substring(0, -1) would throw.
        If txtValue.Text.Length > 0 Then
            txtValue.Text = txtValue.Text.Substring(0, txtValue.Text.Length - 1)
        End If
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Setting DialogResult closes a form shown with ShowDialog.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub butOk_Click(sender As Object, e As EventArgs) Handles butOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

End Class
