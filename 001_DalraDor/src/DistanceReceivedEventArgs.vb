''' <summary>
''' Carries one reading to DistanceReceived handlers: the raw scaled value, whether both calibration
''' points were set, and the converted distance, which is 0 without valid calibration. The
''' constructor takes Decimals and stores them as Doubles.
''' </summary>
Public Class DistanceReceivedEventArgs
    Inherits EventArgs

    Private m_dblRawValue As Double
    Private m_blnCalibrated As Boolean
    Private m_dblDistance As Double

    Public ReadOnly Property RawValue As Double
        Get
            Return m_dblRawValue
        End Get
    End Property

    Public ReadOnly Property Calibrated As Boolean
        Get
            Return m_blnCalibrated
        End Get
    End Property

    Public ReadOnly Property Distance As Double
        Get
            Return m_dblDistance
        End Get
    End Property

    Friend Sub New(decRawValue As Decimal, blnCalibrated As Boolean, decDistance As Decimal)
        m_dblRawValue = decRawValue
        m_blnCalibrated = blnCalibrated
        m_dblDistance = decDistance
    End Sub
End Class
