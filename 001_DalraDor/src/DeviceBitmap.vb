''' <summary>
''' One bit per device kind, so several kinds combine with Or into one mask.
''' </summary>
<Flags>
Public Enum DeviceBitmap
 AnalogDevice = &H1
 BarcodeDevice = &H2
 RfidDevice = &H4
End Enum
