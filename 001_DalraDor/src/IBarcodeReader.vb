''' <summary>
''' Barcode reader contract: open it, receive Capture events, close it, and set a center point.
''' </summary>
Public Interface IBarcodeReader
 Event DeviceDisconnected(sender As Object, e As EventArgs)
 Event Capture(sender As Object, e As CaptureEventArgs)

 Sub Open()
 Sub Close()

 Property CenterX As Single
 Property CenterY As Single
End Interface
