Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' The port is read on a dedicated background thread. Open blocks until that thread has opened the
''' port or failed.
''' </summary>
Public Class BarcodeReaderSerial
  Inherits BarcodeReader

  Private Const BUFFER_SIZE As Integer = 1024

#Region "Private Variables"

  'Thread variables
  Private m_tReaderThread As Thread
  Private WithEvents m_spPort As System.IO.Ports.SerialPort
  Private m_areReaderOpenComplete As New AutoResetEvent(False)
  Private m_eException As Exception

#End Region

  Public Property SerialPort() As String

#Region "Construction & Destruction"
  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(strPort As String)
    MyBase.New()

    'Set properties
    SerialPort = strPort
  End Sub

#End Region

#Region "Public Methods"
  Public Overrides Sub Open()
    '
    'If the thread has not started, the device is not open
    '
    If (m_tReaderThread Is Nothing) Then
      '
      'Clear the exception variable
      '
      m_eException = Nothing
      '
      'Create and start the Reader Thread
      '
      Log.LogTrace("Creating barcode reader thread")
      m_tReaderThread = New Thread(AddressOf ReaderThread)
      m_tReaderThread.IsBackground = True
      m_tReaderThread.Name = "Serial barcode thread"
      m_tReaderThread.Start()
      '
      'Wait for the reader to open the port
      '
      Log.LogTrace("Waiting for barcode reader thread to signal open complete")
      ' The thread signals on success and on failure alike. An open failure is rethrown here on
      ' the caller's thread.
      m_areReaderOpenComplete.WaitOne()
      '
      'Check to see if an exception occurred
      '
      If (m_eException Is Nothing = False) Then
        'An exception occurred, throw it
        Dim eException As Exception = m_eException
        ' Cleared so the same exception is not thrown again, and the thread, which has ended, so
        ' that a later Open tries again.
        m_eException = Nothing
        m_tReaderThread = Nothing
        Throw eException
      End If
    End If
  End Sub

  Public Overrides Sub Close()
    '
    'If the reader thread is running we need to sop it
    '
    If (m_tReaderThread Is Nothing = False) Then
      ' Abort raises ThreadAbortException in the reader, whose Finally releases the port. Join
      ' makes Close return only after the port is released.
      Try
        'Abort the Reader Thread
        m_tReaderThread.Abort()
        'Wait for it to terminate
        m_tReaderThread.Join()
      Catch ex As Exception
        '
        'Ignore errors
        '
      End Try
      m_tReaderThread = Nothing
    End If
  End Sub
#End Region

#Region "Private Methods"
  Private Sub ReaderThread()
    Dim bDisconnected As Boolean
    Dim abytData() As Byte
    Dim spPort As SafeSerialPort = Nothing

    Try
      ' The Finally signals Open in both outcomes, so Open does not wait forever when the port
      ' fails to open.
      Try
        Log.LogTrace("Opening barcode reader serial port")
        'Open the COM port at 115200 baud
        spPort = New SafeSerialPort(SerialPort, 115200)
        Log.LogTrace("Barcode reader serial port open")
      Catch ex As Exception
        'Save the exception
        m_eException = ex
        'Dispose of the port
        If (spPort Is Nothing = False) Then
          spPort.Dispose()
          spPort = Nothing
        End If
        ' Exit Sub still runs the Finally, which signals the waiting Open.
        Exit Sub
      Finally
        'Set the event to signal that the reader is open
        m_areReaderOpenComplete.Set()
      End Try

      '
      'Now run the read data loop
      '
      Do While True
        'Read any available data
        abytData = spPort.Read()

        'If any data, process it
        If (abytData.Length > 0) Then
          Try
            DataReceived(abytData, 0, abytData.Length)
          Catch ex As ThreadAbortException
            ' Rethrown so an abort reaches the outer handler instead of being swallowed with parse
            ' errors.
            Throw
          Catch ex As Exception
            '
            'Ignore errors here. Continue processing.
            '
          End Try
        End If
      Loop
    Catch ex As ThreadAbortException
      Log.LogTrace("Barcode reader thread shuting down")
    Catch ex As Exception
      '
      'Some error occurred; likely the port was disconnected
      'Exit the loop and release the port
      '
      Log.LogTrace("Barcode reader disconnection detected")
      ' Only unexpected errors count as a disconnect. An abort from Close does not raise
      ' DeviceDisconnected.
      bDisconnected = True
    Finally
      '
      'Close the serial port
      '
      Log.LogTrace("Releasing barcode reader serial port")
      Try
        If (spPort Is Nothing = False) Then
          spPort.Dispose()
          spPort = Nothing
        End If
      Catch ex As Exception
        '
        'Ignore disposal errors
        '
      End Try
      Log.LogTrace("Barcode reader serial port released")
    End Try


    'If we exited the loop due to a disconnection, notify the base class
    If (bDisconnected = True) Then
      Try
        ' Raised after the port is released, so handlers can reopen the reader.
        OnDeviceDisconnected()
      Catch ex As Exception
        '
        'Ignore disconnection errors
        '
      End Try
    End If
  End Sub
#End Region
End Class
