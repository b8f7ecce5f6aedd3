''' <summary>
''' Contract for an analog distance input: callers open it, calibrate it at a near and a far
''' distance (the calibration is kept as a string), then read the distance or receive it through
''' DistanceReceived until the device is closed or disconnects.
''' </summary>
Public Interface IAnalogInput
 Event DeviceDisconnected(sender As Object, e As EventArgs)
 Event DistanceReceived(sender As Object, e As DistanceReceivedEventArgs)

 ReadOnly Property Value As Double
 ReadOnly Property Distance As Decimal
 Property CalibrationData As String
 ReadOnly Property CalibrationValid As Boolean
 Sub CalibrateNear(dblCurrentDistance As Double)
 Sub CalibrateFar(dblCurrentDistance As Double)
 Sub OpenDevice()
 Sub CloseDevice()

 ReadOnly Property CalibrationNearHeight As Decimal
 ReadOnly Property CalibrationFarHeight As Decimal
End Interface
