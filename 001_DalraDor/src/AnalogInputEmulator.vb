' Stands in for an analog distance sensor by showing a window that supplies voltages through its
' NewVoltage event, and turns each voltage into a distance with a two-point linear calibration.
' OpenDevice creates and shows the window, the NewVoltage handler stores the latest voltage and
' raises DistanceReceived, and CloseDevice or Dispose closes and releases the window.
' CalibrateNear and CalibrateFar pair a caller-supplied distance with the most recently received
' voltage, so a voltage should arrive first or the point is paired with 0. The calibration can
' also be saved and restored as a comma string through CalibrationData. Most reads and writes of
' the latest voltage and calibration fields take SyncLock Me.
Imports DalraDor.frmAnalogInputEmulator

Public Class AnalogInputEmulator
    Implements IAnalogInput
    Implements IDisposable

    Private m_blnDisposed As Boolean                    'True if the object has been disposed

    Private m_dblValue As Double                        'The most recent voltage value received from the emulator

    ''' <summary>
    ''' The defaults map 0 V to 0 and 10 V to 10, so distance equals voltage until real points are
    ''' set.
    ''' </summary>
    Private m_dblCalibrateNearDistance As Double = 0
    Private m_dblCalibrateNearValue As Double = 0
    Private m_blnCalibrateNearValid As Boolean = True
    Private m_dblCalibrateFarDistance As Double = 10
    Private m_dblCalibrateFarValue As Double = 10
    Private m_blnCalibrateFarValid As Boolean = True

    Public Event DeviceDisconnected As IAnalogInput.DeviceDisconnectedEventHandler Implements IAnalogInput.DeviceDisconnected
    Public Event DistanceReceived As IAnalogInput.DistanceReceivedEventHandler Implements IAnalogInput.DistanceReceived

    Private WithEvents m_objAnalogInputEmulator As frmAnalogInputEmulator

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
                Return VoltageToDistance(m_dblValue)
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' The string holds near distance, near voltage, far distance and far voltage in that order,
    ''' such as "0,0,10,10" for the defaults. An invalid pair is written as two empty elements, such
    ''' as ",,10,10".
    ''' </summary>
    Public Property CalibrationData As String Implements IAnalogInput.CalibrationData
        Get
            SyncLock Me
                Dim astrData(0 To 3) As String
                If m_blnCalibrateNearValid Then
                    astrData(0) = m_dblCalibrateNearDistance.ToString
                    astrData(1) = m_dblCalibrateNearValue.ToString
                Else
                    astrData(0) = String.Empty
                    astrData(1) = String.Empty
                End If
                If m_blnCalibrateFarValid Then
                    astrData(2) = m_dblCalibrateFarDistance.ToString
                    astrData(3) = m_dblCalibrateFarValue.ToString
                Else
                    astrData(2) = String.Empty
                    astrData(3) = String.Empty
                End If
                Return String.Join(",", astrData)
            End SyncLock
        End Get
        Set(value As String)
            SyncLock Me
                ' A non-zero length counts as True, so an empty string marks both points invalid.
                If value.Length Then
                    Dim astrData() As String = value.Split(CChar(","))
                    If astrData.Length <> 4 Then
                        Throw New FormatException("Calibration string needs four elements.")
                    End If
                    If astrData(0).Length > 0 AndAlso astrData(1).Length > 0 Then
                        ' TryParse writes into the fields even when it fails, so a bad element
                        ' leaves the near fields changed before the exception. A bad far pair also
                        ' throws after the near pair has already been applied.
                        If Not Double.TryParse(astrData(0), m_dblCalibrateNearDistance) OrElse _
                           Not Double.TryParse(astrData(1), m_dblCalibrateNearValue) Then
                            Throw New FormatException("Could not parse calibration string elements.")
                        End If
                        m_blnCalibrateNearValid = True
                    Else
                        m_blnCalibrateNearValid = False
                    End If
                    If astrData(2).Length > 0 AndAlso astrData(3).Length > 0 Then
                        If Not Double.TryParse(astrData(2), m_dblCalibrateFarDistance) OrElse _
                           Not Double.TryParse(astrData(3), m_dblCalibrateFarValue) Then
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
    ''' These read the fields without the lock and convert the stored Double to Decimal.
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
                ' Both points must be set and their voltages must differ by more than 0.1. A
                ' smaller gap would give a near-zero divisor in VoltageToDistance.
                Return m_blnCalibrateFarValid AndAlso m_blnCalibrateNearValid AndAlso Math.Abs(m_dblCalibrateFarValue - m_dblCalibrateNearValue) > 0.1
            End SyncLock
        End Get
    End Property

    Public Sub CalibrateNear(dblCurrentDistance As Double) Implements IAnalogInput.CalibrateNear
        Call Log.LogTrace("Setting low calibration point: " & dblCurrentDistance)

        SyncLock Me
            m_dblCalibrateNearDistance = dblCurrentDistance
            ' The distance passed in is paired with whichever voltage arrived last. No new reading
            ' is taken.
            m_dblCalibrateNearValue = m_dblValue
            m_blnCalibrateNearValid = True
        End SyncLock
    End Sub

    Public Sub CalibrateFar(dblCurrentDistance As Double) Implements IAnalogInput.CalibrateFar
        Call Log.LogTrace("Setting high calibration point: " & dblCurrentDistance)

        SyncLock Me
            m_dblCalibrateFarDistance = dblCurrentDistance
            m_dblCalibrateFarValue = m_dblValue
            m_blnCalibrateFarValid = True
        End SyncLock
    End Sub

    Private Sub OpenDevice() Implements IAnalogInput.OpenDevice
        ' Calling this again while the window exists does nothing. Closing clears the reference,
        ' so a later call builds a fresh window.
        If m_objAnalogInputEmulator Is Nothing Then
            Call Log.LogTrace("Creating analog input emulator window")
            m_objAnalogInputEmulator = New frmAnalogInputEmulator
            m_objAnalogInputEmulator.Show()
        End If
    End Sub

    Private Sub CloseDevice() Implements IAnalogInput.CloseDevice
        If m_objAnalogInputEmulator IsNot Nothing Then
            Call Log.LogTrace("Closing analog input emulator window")
            m_objAnalogInputEmulator.Close()
            m_objAnalogInputEmulator.Dispose()
            m_objAnalogInputEmulator = Nothing
        End If
    End Sub

    Private Sub m_objAnalogInputEmulator_NewVoltage(sender As Object, e As NewVoltageEventArgs) Handles m_objAnalogInputEmulator.NewVoltage
        Call Log.LogTrace("New analog input emulator voltage: " & e.Voltage)
        SyncLock Me
            m_dblValue = e.Voltage
        End SyncLock
        ' Handlers of DistanceReceived run while this lock is held. The calibrated flag passed to
        ' them omits the 0.1 voltage-gap test that VoltageToDistance applies.
        SyncLock Me
            RaiseEvent DistanceReceived(Me, New DistanceReceivedEventArgs(e.Voltage, m_blnCalibrateFarValid AndAlso m_blnCalibrateNearValid, VoltageToDistance(e.Voltage)))
        End SyncLock
    End Sub

    ''' <summary>
    ''' Interpolates linearly between the near and far points, and returns 0 unless the
    ''' CalibrationValid conditions hold. For example, with near at distance 2 and 1.0 V and far at
    ''' distance 12 and 3.0 V, a stored voltage of 2.0 gives a delta of (2.0-1.0)/(3.0-1.0) = 0.5
    ''' and a distance of 0.5*(12-2)+2 = 7.
    ''' </summary>
    Private Function VoltageToDistance(dblVoltage As Double) As Double
        If m_blnCalibrateFarValid AndAlso m_blnCalibrateNearValid AndAlso Math.Abs(m_dblCalibrateFarValue - m_dblCalibrateNearValue) > 0.1 Then
            Dim dblDelta As Double = (m_dblValue - m_dblCalibrateNearValue) / (m_dblCalibrateFarValue - m_dblCalibrateNearValue)
            Return dblDelta * (m_dblCalibrateFarDistance - m_dblCalibrateNearDistance) + m_dblCalibrateNearDistance
        Else
            Return 0
        End If
    End Function

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The window is closed only on the first call with disposing True. Later calls just keep
        ' the flag set.
        If Not m_blnDisposed Then
            If disposing Then
                CloseDevice()
            End If
        End If
        m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
