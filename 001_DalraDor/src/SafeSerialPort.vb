Imports System.IO
Imports System.IO.Ports

''' <summary>
''' A serial port opened at construction and read in short waits, so that a Thread.Abort from
''' BarcodeReaderSerial.Close lands between reads. A port that has gone throws from Read.
''' </summary>
Public Class SafeSerialPort
    Implements IDisposable

    Private Const BUFFER_SIZE As Integer = 1024
    Private Const READ_TIMEOUT As Integer = 100

    Private m_spPort As SerialPort
    Private m_abytBuffer(BUFFER_SIZE - 1) As Byte

    Public Sub New(strPortName As String, intBaudRate As Integer)
        m_spPort = New SerialPort(strPortName, intBaudRate)
        m_spPort.ReadTimeout = READ_TIMEOUT
        ' Throws when the port can't be opened.
        m_spPort.Open()
    End Sub

    ''' <summary>
    ''' Returns the bytes that arrived, or an empty array when none did within the wait.
    ''' </summary>
    Public Function Read() As Byte()
        Dim intCount As Integer

        Try
            intCount = m_spPort.Read(m_abytBuffer, 0, BUFFER_SIZE)
        Catch ex As TimeoutException
            Return New Byte() {}
        End Try

        ' A zero-length read means the far end has gone.
        If intCount = 0 Then Throw New IOException("Serial port " & m_spPort.PortName & " has closed.")

        Dim abytData(intCount - 1) As Byte
        Array.Copy(m_abytBuffer, abytData, intCount)
        Return abytData
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_spPort IsNot Nothing Then
            m_spPort.Close()
            m_spPort = Nothing
        End If
    End Sub
End Class
