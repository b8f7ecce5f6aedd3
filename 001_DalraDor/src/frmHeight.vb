''' <summary>
''' Collects a decimal height through an on-screen keypad. Key and delete clicks edit the text box
''' and re-parse it into the backing field, enabling OK only while the text parses. OK and Cancel
''' just set the dialog result, after which callers read Value.
''' </summary>
Public Class frmHeight
    Private m_decHeight As Decimal

    Public Property Value() As Decimal
        Get
            Return m_decHeight
        End Get
        Set(ByVal value As Decimal)
            m_decHeight = value
            txtValue.Text = value
        End Set

    End Property


    Private Sub butKey_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butKey0.Click, _
        butKey1.Click, butKey2.Click, butKey3.Click, _
        butKey4.Click, butKey5.Click, butKey6.Click, _
        butKey7.Click, butKey8.Click, butKey9.Click, butKeyDecimal.Click
        txtValue.Text &= CType(sender, Button).Text
        ' Re-parses the whole text on every key; input such as "1.2." fails, which disables OK and
        ' sets the stored height to zero.
        butOk.Enabled = Decimal.TryParse(txtValue.Text, m_decHeight)
    End Sub

    Private Sub butKeyDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butKeyDel.Click
        If txtValue.Text.Length > 0 Then
            txtValue.Text = txtValue.Text.Substring(0, txtValue.Text.Length - 1)
            ' Empty text fails to parse, so deleting every character disables OK.
            butOk.Enabled = Decimal.TryParse(txtValue.Text, m_decHeight)
        End If
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
