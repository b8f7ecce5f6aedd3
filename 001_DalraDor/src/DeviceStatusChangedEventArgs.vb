''' <summary>
''' Raised by clsDeviceManager with True when a device opens and False when it closes or drops.
''' </summary>
Public Class DeviceStatusChangedEventArgs
    Inherits EventArgs

    Private m_blnConnected As Boolean

    Public ReadOnly Property Connected As Boolean
        Get
            Return m_blnConnected
        End Get
    End Property

    Friend Sub New(blnConnected As Boolean)
        m_blnConnected = blnConnected
    End Sub
End Class
