Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Reads from a fixed TCP port on NetworkAddress. Read callbacks run on thread pool threads.
''' </summary>
Public Class BarcodeReaderNetwork
    Inherits BarcodeReader

  Private Const TCP_PORT As Integer = 51236

#Region "Private Constants"
  Const BUFFER_SIZE As Integer = 1024
#End Region

#Region "Public Properties"
  Property NetworkAddress As IPAddress
#End Region

  Private m_tcNetworkClient As TcpClient
  Private m_nsNetworkStream As NetworkStream
  Private m_abytData(BUFFER_SIZE - 1) As Byte

#Region "Construction & Destruction"
  Public Sub New()
    MyBase.New()
  End Sub

  Public Sub New(iaAddress As IPAddress)
    MyBase.New()
    NetworkAddress = iaAddress
  End Sub

#End Region

#Region "IBarcodeReader Implementation"

  ''' <summary>
  ''' NetworkAddress must be set first. A failed connect throws to the caller before any read
  ''' starts.
  ''' </summary>
  Public Overrides Sub Open()

    'If necessary, create a network client
    m_tcNetworkClient = New TcpClient(AddressFamily.InterNetwork)
    'Now, connect to the client host
    m_tcNetworkClient.Connect(NetworkAddress, TCP_PORT)
    'Get the network stream
    m_nsNetworkStream = m_tcNetworkClient.GetStream()
    'Begin read
    m_nsNetworkStream.BeginRead(m_abytData, 0, BUFFER_SIZE, AddressOf DataCallback, Nothing)
  End Sub

  ''' <summary>
  ''' Errors are ignored so this can run from the read callback after a failure, and more than once.
  ''' </summary>
  Public Overrides Sub Close()

    'Close and dispose of the network stream
    If (m_nsNetworkStream Is Nothing = False) Then
      Try
        m_nsNetworkStream.Close()
        m_nsNetworkStream.Dispose()
      Catch ex As Exception
        '
        'Ignore exceptions
        '
      End Try
      'Clear the Network Stream variable
      m_nsNetworkStream = Nothing
    End If

    'If necessary, close the connection to the host
    If (m_tcNetworkClient Is Nothing = False) Then
      Try
        m_tcNetworkClient.Close()
      Catch ex As Exception
        '
        'Ignore errors
        '
      End Try
      m_tcNetworkClient = Nothing
    End If
  End Sub

#End Region

#Region "Private Methods"
  Private Sub DataCallback(ar As IAsyncResult)
    Dim intNumBytes As Integer

    Try
      'Data was received
      intNumBytes = m_nsNetworkStream.EndRead(ar)
      ' Zero bytes means the host closed the connection. The reader is closed before listeners are
      ' told.
      If intNumBytes = 0 Then
        Close()
        OnDeviceDisconnected()
        Exit Sub
      End If
    Catch ex As Exception
      'Close the device
      Close()
      OnDeviceDisconnected()
      Exit Sub
    End Try

    Try
      ' Parse errors are swallowed so one bad message does not stop the read loop.
      DataReceived(m_abytData, 0, intNumBytes)
    Catch ex As Exception
      '
      'Ignore errors here. Continue processing.
      '
    End Try

    'Begin another read on the network stream
    m_nsNetworkStream.BeginRead(m_abytData, 0, BUFFER_SIZE, AddressOf DataCallback, Nothing)
  End Sub

#End Region

End Class
