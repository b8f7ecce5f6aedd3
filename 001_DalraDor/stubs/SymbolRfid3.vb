' Stand-in for the Symbol RFID3 reader library (Symbol.RFID3) of the FX7500 reader, which can't be
' had here. It holds only the members RfidFX7500 and clsRfidFX7500 call. RFIDReader connects over
' TCP to the reader host; while an inventory runs, each line "TAGID,RSSI" that the peer sends is one
' read. When the peer goes away IsConnected turns False and StatusNotify is raised.
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading

Namespace Symbol.RFID3

    ''' <summary>
    ''' One read: a tag's id and the signal strength it was read at.
    ''' </summary>
    Public Class TagData
        Public Property TagID As String
        Public Property PeakRSSI As Short
    End Class

    Public Class ReadEventData
        Public Property TagData As TagData
    End Class

    Public Class Events

        Public Class ReadEventArgs
            Inherits EventArgs

            Public Property ReadEventData As ReadEventData
        End Class

        Public Class StatusEventArgs
            Inherits EventArgs
        End Class

        Public Delegate Sub ReadNotifyHandler(sender As Object, e As ReadEventArgs)
        Public Delegate Sub StatusNotifyHandler(sender As Object, e As StatusEventArgs)

        Public Event ReadNotify As ReadNotifyHandler
        Public Event StatusNotify As StatusNotifyHandler

        Public Property AttachTagDataWithReadEvent As Boolean

        ''' <summary>
        ''' The tag is attached only when AttachTagDataWithReadEvent is set. Otherwise handlers get
        ''' a ReadEventData whose TagData is Nothing.
        ''' </summary>
        Friend Sub OnRead(objSender As Object, tdTag As TagData)
            Dim reaArgs As New ReadEventArgs()
            reaArgs.ReadEventData = New ReadEventData()
            If AttachTagDataWithReadEvent Then reaArgs.ReadEventData.TagData = tdTag
            ' Raised on the reading thread, not the thread that called Connect, so a handler that
            ' touches a form has to pass the work to that form's thread.
            RaiseEvent ReadNotify(objSender, reaArgs)
        End Sub

        Friend Sub OnStatus(objSender As Object)
            RaiseEvent StatusNotify(objSender, New StatusEventArgs())
        End Sub
    End Class

    Public Class Inventory

        ''' <summary>
        ''' ReadTags checks this for each line, and lines that arrive while it is False are dropped
        ''' rather than kept for later.
        ''' </summary>
        Friend Property Running As Boolean

        Public Sub Perform()
            Running = True
        End Sub

        Public Sub [Stop]()
            Running = False
        End Sub
    End Class

    Public Class Actions
        Public ReadOnly Property Inventory As New Inventory()
    End Class

    Public Class RFIDReader

        ''' <summary>The reader's port when none is given.</summary>
        Private Const DEFAULT_PORT As Integer = 5084

        Private m_strHost As String
        Private m_intPort As Integer
        Private m_intTimeout As Integer
        Private m_tcClient As TcpClient
        Private m_tReader As Thread
        Private m_blnConnected As Boolean

        Public ReadOnly Property Events As New Events()
        Public ReadOnly Property Actions As New Actions()

        Public Sub New(strHost As String, uintPort As UInteger, uintTimeout As UInteger)
            m_strHost = strHost
            ' A port of 0 means the default, so New RFIDReader(host, 0, 0) connects to port 5084.
            m_intPort = If(uintPort = 0, DEFAULT_PORT, CInt(uintPort))
            ' The timeout is in milliseconds; 0 means Connect waits without a limit.
            m_intTimeout = CInt(uintTimeout)
        End Sub

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return m_blnConnected
            End Get
        End Property

        Public Sub Connect()
            m_tcClient = New TcpClient()
            If m_intTimeout > 0 Then
                ' With a timeout of 3000, Wait gives up after 3 s and returns False; the half-open
                ' client is closed before the exception is thrown.
                If Not m_tcClient.ConnectAsync(m_strHost, m_intPort).Wait(m_intTimeout) Then
                    m_tcClient.Close()
                    Throw New TimeoutException("No answer from RFID reader " & m_strHost & ":" & m_intPort)
                End If
            Else
                m_tcClient.Connect(m_strHost, m_intPort)
            End If
            ' Set before the thread starts, so a peer that drops straight away is still reported
            ' by ReadTags.
            m_blnConnected = True

            m_tReader = New Thread(AddressOf ReadTags)
            m_tReader.IsBackground = True
            m_tReader.Name = "RFID3 stand-in reader"
            ' The client is passed in as an argument, so the thread keeps reading the client it
            ' was started with.
            m_tReader.Start(m_tcClient)
        End Sub

        Public Sub Disconnect()
            ' Cleared before Close. Closing ends ReadTags's stream, and the cleared flag keeps it
            ' from raising StatusNotify for a disconnect the caller asked for.
            m_blnConnected = False
            If m_tcClient IsNot Nothing Then m_tcClient.Close()
        End Sub

        Private Sub ReadTags(objClient As Object)
            Try
                Using srReader As New StreamReader(DirectCast(objClient, TcpClient).GetStream())
                    Dim strLine As String = srReader.ReadLine()
                    Do While strLine IsNot Nothing
                        ' For example, "E2801160,-52" gives tag E2801160 with RSSI -52. A line
                        ' with other than two fields, or with an RSSI that is not an integer or
                        ' does not fit in a Short, is skipped.
                        Dim astrFields() As String = strLine.Trim().Split(","c)
                        Dim shtRSSI As Short
                        If Actions.Inventory.Running AndAlso astrFields.Length = 2 AndAlso Short.TryParse(astrFields(1), NumberStyles.Integer, CultureInfo.InvariantCulture, shtRSSI) Then
                            Dim tdTag As New TagData()
                            tdTag.TagID = astrFields(0)
                            tdTag.PeakRSSI = shtRSSI
                            Events.OnRead(Me, tdTag)
                        End If
                        ' ReadLine returns Nothing once the peer has closed the stream, which ends
                        ' the loop.
                        strLine = srReader.ReadLine()
                    Loop
                End Using
            Catch ex As IOException
            Catch ex As ObjectDisposedException
            End Try

            ' Only a peer that went away is reported; a Disconnect has already cleared the flag.
            If m_blnConnected Then
                ' Cleared before the event is raised, so a handler that checks IsConnected already
                ' sees False.
                m_blnConnected = False
                Events.OnStatus(Me)
            End If
        End Sub
    End Class
End Namespace
