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

    ' A connection from an earlier Open is released first.
    Close()
    'Create a network client
    m_tcNetworkClient = New TcpClient(AddressFamily.InterNetwork)
    'Now, connect to the client host
    m_tcNetworkClient.Connect(NetworkAddress, TCP_PORT)
    'Get the network stream
    m_nsNetworkStream = m_tcNetworkClient.GetStream()
    'Begin read; the stream rides along so the callback can tell whether it is still the open one
    m_nsNetworkStream.BeginRead(m_abytData, 0, BUFFER_SIZE, AddressOf DataCallback, m_nsNetworkStream)
  End Sub

  ''' <summary>
  ''' Errors are ignored so this can run from the read callback after a failure, and more than once.
  ''' </summary>
  Public Overrides Sub Close()

    'Close and dispose of the network stream
    Dim nsStream As NetworkStream = m_nsNetworkStream
    If (nsStream Is Nothing = False) Then
      ' Cleared before the stream closes, so the read that the close ends knows it was closed on
      ' purpose.
      m_nsNetworkStream = Nothing
      Try
        nsStream.Close()
        nsStream.Dispose()
      Catch ex As Exception
        '
        'Ignore exceptions
        '
      End Try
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
    Dim nsStream As NetworkStream = DirectCast(ar.AsyncState, NetworkStream)

    Try
      'Data was received
      intNumBytes = nsStream.EndRead(ar)
      ' Zero bytes means the host closed the connection. The reader is closed before listeners are
      ' told. A read ended by Close, whose stream is no longer the open one, is no disconnection.
      If intNumBytes = 0 Then
        If nsStream IsNot m_nsNetworkStream Then Exit Sub
        Close()
        OnDeviceDisconnected()
        Exit Sub
      End If
    Catch ex As Exception
      If nsStream IsNot m_nsNetworkStream Then Exit Sub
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

    'Begin another read on the network stream; Close may have run meanwhile on another thread
    Try
      nsStream.BeginRead(m_abytData, 0, BUFFER_SIZE, AddressOf DataCallback, nsStream)
    Catch ex As Exception
      If nsStream IsNot m_nsNetworkStream Then Exit Sub
      Close()
      OnDeviceDisconnected()
    End Try
  End Sub

#End Region

End Class
