''' <summary>
''' Carries one capture to Capture handlers: every barcode decoded from a single terminated reading,
''' the one nearest the reader's center point, and that point as read at capture time. CenterBarcode
''' is Nothing when no barcode lay within distance 100 of the center. Barcodes returns the stored
''' array itself.
''' </summary>
Public Class CaptureEventArgs
  Inherits EventArgs
  Private m_abdBarcodes() As BarcodeData
  Private m_bdCenterBarcode As BarcodeData
  Private m_sngCenterX As Single
  Private m_sngCenterY As Single

  Public ReadOnly Property Count() As Integer
    Get
      Return m_abdBarcodes.Count
    End Get
  End Property

  Public ReadOnly Property Barcodes() As BarcodeData()
    Get
      Return m_abdBarcodes
    End Get
  End Property

  Public ReadOnly Property CenterBarcode() As BarcodeData
    Get
      Return m_bdCenterBarcode
    End Get
  End Property

  Public ReadOnly Property CenterX() As Single
    Get
      Return m_sngCenterX
    End Get
  End Property

  Public ReadOnly Property CenterY() As Single
    Get
      Return m_sngCenterY
    End Get
  End Property

  Friend Sub New(ByVal abdBarcodes() As BarcodeData, ByVal bdCenterBarcode As BarcodeData, ByVal sngCenterX As Single, ByVal sngCenterY As Single)
    m_abdBarcodes = abdBarcodes
    m_bdCenterBarcode = bdCenterBarcode
    m_sngCenterX = sngCenterX
    m_sngCenterY = sngCenterY
  End Sub
End Class
