Imports Symbol.RFID3

''' <summary>
''' Calibration page. Each click moves the reader's centre at once, OK writes it to the settings,
''' and Cancel puts the reader back.
''' </summary>
Public Class frmBarcodeCal

    ' The barcode reader object being configured.
    Private m_brReader As BarcodeReader

    ' These field store the original barcode positioning coordinates before this form is shown,
    ' so we can restore the values if the user cancels.
    Private m_sngOldCenterX As Single
    Private m_sngOldCenterY As Single

#Region " Form Handling "

    ''' <summary>
    ''' DirectCast throws if the barcode device is not a BarcodeReader.
    ''' </summary>
    Private Sub frmBarcodeCal_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Connect to the barcode reader.
        m_brReader = DirectCast(modMain.DeviceManager.BarcodeDevice, BarcodeReader)
        bpBarcode.Reader = m_brReader

        ' Load the current barcode positioning settings.
        m_sngOldCenterX = modMain.Settings.BarcodeCenterX
        ' The old values come from the saved settings, not from the reader, so Cancel restores the
        ' last saved centre.
        m_sngOldCenterY = modMain.Settings.BarcodeCenterY

        lblCenterX.Text = modMain.Settings.BarcodeCenterX
        lblCenterY.Text = modMain.Settings.BarcodeCenterY

    End Sub

    Private Sub bpBarcode_BarcodePositioningClick(sender As Object, e As ucBarcodePositioning.BarcodePositioningClickEventArgs) Handles bpBarcode.BarcodePositioningClick
        ' Update the barcode positioning on the barcode reader and on screen.
        lblCenterX.Text = e.CenterX
        lblCenterY.Text = e.CenterY
        ' Only the reader changes here. The settings stay untouched until OK.
        If m_brReader IsNot Nothing Then
            m_brReader.CenterX = e.CenterX
            m_brReader.CenterY = e.CenterY
        End If

    End Sub

    Private Sub butOk_Click(sender As Object, e As EventArgs) Handles butOk.Click
        ' Save the new barcode positioning to the settings file.
        If m_brReader IsNot Nothing Then
            modMain.Settings.BarcodeCenterX = m_brReader.CenterX
            modMain.Settings.BarcodeCenterY = m_brReader.CenterY
            modMain.Settings.SaveSettings()
        End If

        modMain.PopForm(Me)

    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        ' Restore the old barcode positioning values.
        If m_brReader IsNot Nothing Then
            m_brReader.CenterX = m_sngOldCenterX
            m_brReader.CenterY = m_sngOldCenterY
        End If

        modMain.PopForm(Me)

    End Sub

#End Region

End Class
