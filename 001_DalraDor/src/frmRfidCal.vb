''' <summary>
''' Lets the user tune the RFID reader's detection threshold with a trackbar. On load it takes the
''' reader from DeviceManager, shows the saved threshold and remembers it. Each scroll applies the
''' trackbar value to the reader at once. OK writes the value to the settings and saves them, while
''' Cancel puts the remembered threshold back on the reader. Both then call PopForm.
''' </summary>
Public Class frmRfidCal

    Private m_rrRfid As IRfidReader
    Private m_intOldThreshold As Integer

    Private Sub frmRfidCal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        m_rrRfid = DeviceManager.RfidDevice
        tbThreshold.Value = modMain.Settings.RfidThreshold
        m_intOldThreshold = modMain.Settings.RfidThreshold
        tdDisplay.RfidDriver = m_rrRfid
    End Sub

    Private Sub butOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOk.Click
        modMain.Settings.RfidThreshold = tbThreshold.Value
        modMain.Settings.SaveSettings()
        PopForm(Me)
    End Sub

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        If m_rrRfid IsNot Nothing Then m_rrRfid.Threshold = m_intOldThreshold
        PopForm(Me)
    End Sub

    Private Sub tbThreshold_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbThreshold.Scroll
        If m_rrRfid IsNot Nothing Then m_rrRfid.Threshold = tbThreshold.Value
    End Sub
End Class
