' Turns text typed into an emulator window into reader input, so it takes the same parsing path as
' a device. Open creates and shows the window only when none exists. Close closes, disposes and
' clears it, so a later Open builds a fresh one.
Imports System.Text

Public Class BarcodeReaderEmulator
    Inherits BarcodeReader

  ''' <summary>
  ''' Reference to BarcodeReader Emulator window
  ''' </summary>
  Private WithEvents m_objEmulator As frmBarcodeReaderEmulator

  Public Overrides Sub Open()
    If m_objEmulator Is Nothing Then
      Log.LogTrace("Creating barcode reader emulator window")
      m_objEmulator = New frmBarcodeReaderEmulator()
      m_objEmulator.Show()
    End If
  End Sub

  Public Overrides Sub Close()
    If m_objEmulator Is Nothing = False Then
      Log.LogTrace("Closing barcode reader emulator window")
      m_objEmulator.Close()
      m_objEmulator.Dispose()
      m_objEmulator = Nothing
    End If
  End Sub

  Private Sub m_objEmulator_BarcodeData(ByVal sender As Object, ByVal e As frmBarcodeReaderEmulator.BarcodeDataEventArgs) Handles m_objEmulator.BarcodeData
    ' The base DataReceived dispatches only text ending in vbCr, so without it this reading would
    ' wait in the buffer.
    Dim abytData() As Byte = Encoding.ASCII.GetBytes(e.BarcodeData & vbCr)
    DataReceived(abytData, 0, abytData.Length)
  End Sub

End Class
