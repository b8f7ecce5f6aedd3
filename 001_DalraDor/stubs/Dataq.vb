' Stand-in for the DATAQ USB data acquisition library (Dataq.Simple, Dataq.Connections), which can't
' be had here. It holds only the members AnalogInputHardware calls. A device is present while the
' file named by the environment variable DATAQ_DEVICE_FILE exists; once started, each number
' appended to that file as a line is one scan of channel 0, in volts.
Imports System.Globalization
Imports System.IO
Imports System.Threading

Namespace Dataq.Connections

    ''' <summary>
    ''' Discovery hands these out, and the device reads only DeviceFile, the path of the file it was
    ''' found through.
    ''' </summary>
    Public Interface IConnection
        ReadOnly Property DeviceFile As String
    End Interface

    Public Class FileConnection
        Implements IConnection

        Private m_strFile As String

        Friend Sub New(strFile As String)
            m_strFile = strFile
        End Sub

        Public ReadOnly Property DeviceFile As String Implements IConnection.DeviceFile
            Get
                Return m_strFile
            End Get
        End Property
    End Class

    Public NotInheritable Class Discovery

        ''' <summary>
        ''' Nothing when DATAQ_DEVICE_FILE is unset, which DiscoverUsb treats like a missing file.
        ''' </summary>
        Friend Shared ReadOnly Property DeviceFile As String
            Get
                Return Environment.GetEnvironmentVariable("DATAQ_DEVICE_FILE")
            End Get
        End Property

        ''' <summary>One connection while the device file exists, none otherwise.</summary>
        Public Shared Function DiscoverUsb() As IConnection()
            Dim strFile As String = DeviceFile
            If String.IsNullOrEmpty(strFile) OrElse Not File.Exists(strFile) Then Return New IConnection() {}
            Return New IConnection() {New FileConnection(strFile)}
        End Function
    End Class
End Namespace

Namespace Dataq.Simple

    Public Enum ConnectResultCode
        Success = 0
        DeviceNotFound = 1
    End Enum

    Public Class Channel
        Public Property Enabled As Boolean
    End Class

    Public NotInheritable Class Discovery

        ''' <summary>
        ''' Each connection becomes a DataqDevice on the same file, so the result is either empty or
        ''' holds one device.
        ''' </summary>
        Public Shared Function DiscoverAllDevices() As DataqDevice()
            Dim lstDevices As New List(Of DataqDevice)
            For Each icConnection As Dataq.Connections.IConnection In Dataq.Connections.Discovery.DiscoverUsb()
                lstDevices.Add(New DataqDevice(icConnection.DeviceFile))
            Next
            Return lstDevices.ToArray()
        End Function
    End Class

    Public Class DataqDevice

        ''' <summary>
        ''' Four channel slots, all disabled at construction; the caller enables the ones it wants,
        ''' and NumberOfChannelsEnabled sets the stride of the interleaved data.
        ''' </summary>
        Private Const CHANNEL_COUNT As Integer = 4
        Private Const POLL_INTERVAL As Integer = 50

        ''' <summary>
        ''' Raised on the reader thread, not the caller's, after a poll that queued at least
        ''' NewDataMinimum scans.
        ''' </summary>
        Public Event NewData As EventHandler

        Private m_strFile As String
        Private m_achChannels(CHANNEL_COUNT - 1) As Channel
        ''' <summary>
        ''' Scans parsed by the reader thread and waiting for GetInterleavedScaledData; every access
        ''' locks the queue itself because the two run on different threads.
        ''' </summary>
        Private m_qScans As New Queue(Of Double)
        Private m_tReader As Thread
        ''' <summary>
        ''' Checked by the reader loop on each pass, so clearing it ends the loop within about one
        ''' poll interval.
        ''' </summary>
        Private m_blnRunning As Boolean

        ''' <summary>
        ''' Compared with the scans parsed in a single poll, not with the queue's total: with 5 and
        ''' two polls of 3 lines each, no event is raised though 6 scans wait.
        ''' </summary>
        Public Property NewDataMinimum As Integer = 1

        Friend Sub New(strFile As String)
            m_strFile = strFile
            For intChannel As Integer = 0 To CHANNEL_COUNT - 1
                m_achChannels(intChannel) = New Channel()
            Next
        End Sub

        Public ReadOnly Property ChannelArray As Channel()
            Get
                Return m_achChannels
            End Get
        End Property

        Public ReadOnly Property NumberOfChannelsEnabled As Integer
            Get
                Return m_achChannels.Count(Function(chChannel) chChannel.Enabled)
            End Get
        End Property

        Public ReadOnly Property NumberOfScansAvailable As Integer
            Get
                SyncLock m_qScans
                    Return m_qScans.Count
                End SyncLock
            End Get
        End Property

        Public Function Connect() As ConnectResultCode
            ' Only checks that the file is there; nothing is opened until Start.
            If File.Exists(m_strFile) Then Return ConnectResultCode.Success
            Return ConnectResultCode.DeviceNotFound
        End Function

        Public Sub Disconnect()
            ' Disconnect only stops the reader; scans already queued stay in the queue.
            [Stop]()
        End Sub

        ''' <summary>Reads lines appended to the device file from now on.</summary>
        Public Sub Start()
            m_blnRunning = True
            m_tReader = New Thread(AddressOf ReadFile)
            m_tReader.IsBackground = True
            m_tReader.Name = "DATAQ stand-in reader"
            ' The file's current length is the starting position, so lines written before Start
            ' are skipped; it reaches the thread as an Object through the parameterised thread
            ' start.
            m_tReader.Start(New FileInfo(m_strFile).Length)
        End Sub

        Public Sub [Stop]()
            m_blnRunning = False
            ' The join is skipped when Stop runs on the reader thread itself, as from a NewData
            ' handler, since a thread can't wait for its own end.
            If m_tReader IsNot Nothing AndAlso m_tReader IsNot Thread.CurrentThread Then m_tReader.Join()
            m_tReader = Nothing
        End Sub

        ''' <summary>
        ''' Fills the array with the given number of scans, channel values side by side. Only channel
        ''' 0 carries data; the other enabled channels read 0.
        ''' </summary>
        Public Sub GetInterleavedScaledData(adblData() As Double, intOffset As Integer, intScans As Integer)
            ' With 2 channels enabled, offset 0 and 3 scans, channel 0 values go to indices 0, 2
            ' and 4 and the slots between keep what they held; with none enabled every value lands
            ' on the offset.
            Dim intChannels As Integer = NumberOfChannelsEnabled
            SyncLock m_qScans
                For intScan As Integer = 0 To intScans - 1
                    ' Dequeue throws InvalidOperationException when fewer scans are queued than
                    ' asked for, so intScans must not exceed NumberOfScansAvailable.
                    adblData(intOffset + intScan * intChannels) = m_qScans.Dequeue()
                Next
            End SyncLock
        End Sub

        Private Sub ReadFile(objStart As Object)
            Dim lngPosition As Long = CLng(objStart)
            Dim strPending As String = String.Empty

            Do While m_blnRunning
                Try
                    ' Opened afresh on each poll, with sharing that lets the writer keep appending
                    ' and the file be deleted meanwhile.
                    Using fsFile As New FileStream(m_strFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite Or FileShare.Delete)
                        ' A file no longer than the kept position yields nothing, one truncated
                        ' below it included, until it grows past that position.
                        If fsFile.Length > lngPosition Then
                            fsFile.Seek(lngPosition, SeekOrigin.Begin)
                            Using srReader As New StreamReader(fsFile)
                                Dim strText As String = srReader.ReadToEnd()
                                ' The position jumps to the length just read, so the next poll
                                ' starts at the first unread byte.
                                lngPosition = fsFile.Length
                                strPending &= strText
                            End Using
                        End If
                    End Using
                Catch ex As IOException
                    ' The device file is gone; presence is checked through discovery.
                End Try

                ' Complete lines are scans; a partial last line waits for its newline.
                Dim intEnd As Integer = strPending.LastIndexOf(vbLf)
                If intEnd >= 0 Then
                    Dim intCount As Integer = 0
                    ' Example: pending text "1.5\n2.0\n3." has its last newline after 2.0, so 1.5
                    ' and 2.0 are queued and "3." stays pending; Trim drops a carriage return, and
                    ' lines that don't parse, empty ones included, are skipped and not counted.
                    For Each strLine As String In strPending.Substring(0, intEnd).Split(New Char() {ChrW(10)})
                        Dim dblValue As Double
                        If Double.TryParse(strLine.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, dblValue) Then
                            SyncLock m_qScans
                                m_qScans.Enqueue(dblValue)
                            End SyncLock
                            intCount += 1
                        End If
                    Next
                    strPending = strPending.Substring(intEnd + 1)
                    If intCount >= NewDataMinimum Then RaiseEvent NewData(Me, EventArgs.Empty)
                End If

                Thread.Sleep(POLL_INTERVAL)
            Loop
        End Sub
    End Class
End Namespace
