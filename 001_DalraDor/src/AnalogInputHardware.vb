' Reads channel 0 of the first device found through the dataq library and turns its latest value
' into a distance with a two-point linear calibration. OpenDevice must run first: it connects,
' enables one channel, starts acquisition and starts a five-second watchdog. The NewData handler
' then stores each batch's first sample and raises DistanceReceived. A read error or a failed
' watchdog check closes the device and raises DeviceDisconnected. The object lock guards the value
' and calibration fields, which the acquisition handler, the timer thread and callers all share.
Imports dataq.simple
Imports System.Threading

Public Class AnalogInputHardware
    Implements IAnalogInput, IDisposable

    Public Event DeviceDisconnected As IAnalogInput.DeviceDisconnectedEventHandler Implements IAnalogInput.DeviceDisconnected
    Public Event DistanceReceived As IAnalogInput.DistanceReceivedEventHandler Implements IAnalogInput.DistanceReceived

    ''' <summary>
    ''' Set by Dispose, so a second Dispose call skips CloseDevice.
    ''' </summary>
    Private m_blnDisposed As Boolean
    ''' <summary>
    ''' Latest scaled reading written by the NewData handler; zero until the first batch arrives.
    ''' </summary>
    Private m_dblValue As Double
    ''' <summary>
    ''' Each calibration point pairs a distance with the raw value recorded there, and its Valid
    ''' flag tells whether the pair is set; conversion needs both points.
    ''' </summary>
    Private m_dblCalibrateNearDistance As Double
    Private m_dblCalibrateNearValue As Double
    Private m_blnCalibrateNearValid As Boolean
    Private m_dblCalibrateFarDistance As Double
    Private m_dblCalibrateFarValue As Double
    Private m_blnCalibrateFarValid As Boolean
    ''' <summary>
    ''' Declared WithEvents, so assigning a device hooks m_ddDevice_NewData and setting the field to
    ''' Nothing unhooks it.
    ''' </summary>
    Private WithEvents m_ddDevice As DataqDevice
    ''' <summary>
    ''' Created by OpenDevice and disposed by CloseDevice.
    ''' </summary>
    Private m_tWatchdog As Threading.Timer

    Public ReadOnly Property Value As Double Implements IAnalogInput.Value
        Get
            SyncLock Me
                Return m_dblValue
            End SyncLock
        End Get
    End Property

    Public ReadOnly Property Distance As Decimal Implements IAnalogInput.Distance
        Get
            SyncLock Me
                ' Returns 0 unless both calibration points are valid and their raw values differ
                ' by more than 0.1.
                Return VoltageToDistance(m_dblValue)
            End SyncLock
        End Get
    End Property

    Public Property CalibrationData As String Implements IAnalogInput.CalibrationData
        Get
            SyncLock Me
                ' Upper bound 3 gives four fields: near distance, near value, far distance, far
                ' value. An unset point gives two empty fields, e.g. only near at 10 and 1.5
                ' yields "10,1.5,,".
                Dim strData(3) As String
                If (m_blnCalibrateNearValid) Then
                    strData(0) = m_dblCalibrateNearDistance.ToString
                    strData(1) = m_dblCalibrateNearValue.ToString
                Else
                    strData(0) = String.Empty
                    strData(1) = String.Empty
                End If
                If (m_blnCalibrateFarValid) Then
                    strData(2) = m_dblCalibrateFarDistance.ToString
                    strData(3) = m_dblCalibrateFarValue.ToString
                Else
                    strData(2) = String.Empty
                    strData(3) = String.Empty
                End If
                Return String.Join(",", strData)
            End SyncLock
        End Get
        Set(value As String)
            SyncLock Me
                ' An empty string clears both points.
                If (value.Length > 0) Then
                    Dim astrData() As String = value.Split(",")
                    ' Requires exactly the four comma-separated fields that the getter writes.
                    If (astrData.Length <> 4) Then
                        Throw New FormatException("Calibration string needs four elements.")
                    End If
                    ' A point is restored only when both of its fields are non-empty; one empty
                    ' field marks it unset without an exception.
                    If (astrData(0).Length > 0 AndAlso astrData(1).Length > 0) Then
                        If (Not Double.TryParse(astrData(0), m_dblCalibrateNearDistance) OrElse Not Double.TryParse(astrData(1), m_dblCalibrateNearValue)) Then
                            Throw New FormatException("Could not parse calibration string elements.")
                        End If
                        m_blnCalibrateNearValid = True
                    Else
                        m_blnCalibrateNearValid = False
                    End If
                    If (astrData(2).Length > 0 AndAlso astrData(3).Length > 0) Then
                        If (Not Double.TryParse(astrData(2), m_dblCalibrateFarDistance) OrElse Not Double.TryParse(astrData(3), m_dblCalibrateFarValue)) Then
                            Throw New FormatException("Could not parse calibration string elements.")
                        End If
                        m_blnCalibrateFarValid = True
                    Else
                        m_blnCalibrateFarValid = False
                    End If
                Else
                    m_blnCalibrateFarValid = False
                    m_blnCalibrateNearValid = False
                End If
            End SyncLock
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored distance whether or not the point is valid.
    ''' </summary>
    Public ReadOnly Property CalibrationNearHeight As Decimal Implements IAnalogInput.CalibrationNearHeight
        Get
            Return m_dblCalibrateNearDistance
        End Get
    End Property

    Public ReadOnly Property CalibrationFarHeight As Decimal Implements IAnalogInput.CalibrationFarHeight
        Get
            Return m_dblCalibrateFarDistance
        End Get
    End Property

    Public ReadOnly Property CalibrationValid As Boolean Implements IAnalogInput.CalibrationValid
        Get
            SyncLock Me
                ' Uses the same test as VoltageToDistance, so a true result means conversion will
                ' not divide by a raw range of 0.1 or less.
                Return (m_blnCalibrateFarValid AndAlso m_blnCalibrateNearValid AndAlso Math.Abs(m_dblCalibrateFarValue - m_dblCalibrateNearValue) > 0.1)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Records the current reading as the raw value for the given distance, so readings must
    ''' already be arriving.
    ''' </summary>
    Public Sub CalibrateNear(dblCurrentDistance As Double) Implements IAnalogInput.CalibrateNear
        Log.LogTrace("Setting low calibration point: " & dblCurrentDistance)
        SyncLock Me
            m_dblCalibrateNearDistance = dblCurrentDistance
            m_dblCalibrateNearValue = m_dblValue
            m_blnCalibrateNearValid = True
        End SyncLock
    End Sub

    Public Sub CalibrateFar(dblCurrentDistance As Double) Implements IAnalogInput.CalibrateFar
        Log.LogTrace("Setting high calibration point: " & dblCurrentDistance)
        SyncLock Me
            m_dblCalibrateFarDistance = dblCurrentDistance
            m_dblCalibrateFarValue = m_dblValue
            m_blnCalibrateFarValid = True
        End SyncLock
    End Sub

    Public Sub OpenDevice() Implements IAnalogInput.OpenDevice
        Log.LogTrace("Searching for analog input devices")
        ' Only the first discovered device is used.
        Dim addDevices As DataqDevice() = Discovery.DiscoverAllDevices()
        If (Not addDevices Is Nothing AndAlso addDevices.Length > 0) Then
            Log.LogTrace("Analog input device found")
            m_ddDevice = addDevices(0)
            Log.LogTrace("Connecting to analog input device")
            Dim ccConnect As ConnectResultCode = m_ddDevice.Connect()
            ' Any non-zero result counts as failure; the field is cleared before throwing so
            ' CloseDevice will not touch an unconnected device.
            If (ccConnect <> 0) Then
                Log.LogTrace("Connection to analog input device failed: " & ccConnect.ToString)
                m_ddDevice = Nothing
                Throw New ApplicationException("Failed to connect to analog input device")
            End If
        Else
            Log.LogTrace("No analog input device found")
            Throw New ApplicationException("Analog input device not present")
        End If
        Log.LogTrace("Configuring analog input device")
        ' With only channel 0 enabled, each scan in the interleaved buffer holds one value.
        m_ddDevice.ChannelArray(0).Enabled = True
        m_ddDevice.ChannelArray(1).Enabled = False
        m_ddDevice.ChannelArray(2).Enabled = False
        m_ddDevice.ChannelArray(3).Enabled = False
        m_ddDevice.NewDataMinimum = 1
        Log.LogTrace("Beginning analog input data acquisition")
        ' Stops any acquisition already running before Start; an exception from Stop is ignored.
        Try
            m_ddDevice.Stop()
        Catch ex As Exception
        End Try
        m_ddDevice.Start()
        Log.LogTrace("Starting analog ipnut device watchdog")
        ' First check after 5 seconds, then every 5 seconds on a thread-pool thread.
        m_tWatchdog = New Threading.Timer(New TimerCallback(AddressOf CheckConnection), Nothing, TimeSpan.FromSeconds(5), TimeSpan.FromSeconds(5))
    End Sub

    Public Sub CloseDevice() Implements IAnalogInput.CloseDevice
        ' Each part is checked for Nothing, so the watchdog, the error path and Dispose can all
        ' call this.
        If (Not m_tWatchdog Is Nothing) Then
            Log.LogTrace("Stopping analog ipnut device watchdog")
            m_tWatchdog.Dispose()
            m_tWatchdog = Nothing
        End If
        If (Not m_ddDevice Is Nothing) Then
            Log.LogTrace("Releasing analog ipnut device")
            ' Exceptions from Stop and Disconnect are ignored so the field is still cleared.
            Try
                m_ddDevice.Stop()
                m_ddDevice.Disconnect()
            Catch ex As Exception
            End Try
            m_ddDevice = Nothing
        End If
    End Sub

    Private Sub m_ddDevice_NewData(sender As Object, e As EventArgs) Handles m_ddDevice.NewData
        Try
            Dim iScansAvailable As Integer = m_ddDevice.NumberOfScansAvailable
            Dim iChannelsEnabled As Integer = m_ddDevice.NumberOfChannelsEnabled
            ' Sized as scans times channels, e.g. 3 scans of 1 channel gives indices 0 to 2; with
            ' zero scans the array is empty.
            Dim adblData(iScansAvailable * iChannelsEnabled - 1) As Double
            m_ddDevice.GetInterleavedScaledData(adblData, 0, iScansAvailable)
            If (iScansAvailable > 0) Then
                ' Only element 0, the first scan's channel 0 value, is kept; the rest of the batch
                ' is dropped.
                Dim dblValue As Double = adblData(0)
                SyncLock Me
                    m_dblValue = dblValue
                End SyncLock
                SyncLock Me
                    ' Handlers run while this lock is held. Calibrated only reports that both
                    ' points are set, without the 0.1 range check.
                    RaiseEvent DistanceReceived(Me, New DistanceReceivedEventArgs(dblValue, (m_blnCalibrateFarValid AndAlso m_blnCalibrateNearValid), VoltageToDistance(dblValue)))
                End SyncLock
            End If
        Catch ex As Exception
            ' Any read failure closes the device and notifies listeners.
            Log.LogException("Error receiving analog ipnut data", ex)
            CloseDevice()
            RaiseEvent DeviceDisconnected(Me, EventArgs.Empty)
        End Try
    End Sub

    Private Sub CheckConnection()
        If (Not m_ddDevice Is Nothing) Then
            Log.LogTrace("Checking analog input device connection state")
            Dim bDisconnected As Boolean
            Try
                Log.LogTrace("Discovering all relevant analog input devices")
                ' Presence means any USB connection is found, not necessarily the opened device.
                Dim Devices As Dataq.Connections.IConnection() = Dataq.Connections.Discovery.DiscoverUsb()
                If (Not Devices Is Nothing AndAlso Devices.Length > 0) Then
                    Log.LogTrace("USB analog input device discovered, device still present")
                    bDisconnected = False
                Else
                    Log.LogTrace("Analog input device not found, device disconnected")
                    bDisconnected = True
                End If
            Catch ex As Exception
                Log.LogTraceException("Error while checking analog input device presence", ex)
                ' A discovery failure is treated the same as an absent device.
                bDisconnected = True
            End Try
            If (bDisconnected) Then
                CloseDevice()
                RaiseEvent DeviceDisconnected(Me, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Function VoltageToDistance(dblVoltage As Double) As Double
        ' Example: near 10 at 1.0 and far 50 at 3.0; input 2.0 gives 1.0 / 2.0 = 0.5, then 0.5 *
        ' 40 + 10 = 30. Inputs outside the points extrapolate along the same line.
        If (m_blnCalibrateFarValid AndAlso m_blnCalibrateNearValid AndAlso Math.Abs(m_dblCalibrateFarValue - m_dblCalibrateNearValue) > 0.1) Then
            Dim dblVoltageRange As Double = dblVoltage - m_dblCalibrateNearValue
            Dim dblCalibrateRange As Double = m_dblCalibrateFarValue - m_dblCalibrateNearValue
            Dim dblUnitRange As Double = dblVoltageRange / dblCalibrateRange
            Dim dblDistanceRange As Double = m_dblCalibrateFarDistance - m_dblCalibrateNearDistance
            Return dblUnitRange * dblDistanceRange + m_dblCalibrateNearDistance
        Else
            ' An uncalibrated result of 0 looks the same as a measured distance of 0.
            Return 0
        End If
    End Function

    Protected Overridable Sub Dispose(disposing As Boolean)
        If (Not m_blnDisposed) Then
            If (disposing) Then
                CloseDevice()
            End If
        End If
        ' The flag is set even when disposing is False, which skips CloseDevice.
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
