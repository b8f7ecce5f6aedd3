''' <summary>
''' One client connection of the SQL Server stand-in: reads TDS messages and writes the tokens of
''' the answers (TDS 7.x, the version the client asks for).
''' </summary>
Public Class TdsSession

    ''' <summary>
    ''' Message types found in the first byte of each packet header; every answer here goes out as
    ''' TABULAR.
    ''' </summary>
    Public Const SQL_BATCH As Byte = &H1
    Public Const RPC As Byte = &H3
    Public Const TABULAR As Byte = &H4
    Public Const LOGIN7 As Byte = &H10
    Public Const PRELOGIN As Byte = &H12

    ''' <summary>SQL_Latin1_General_CP1_CI_AS.</summary>
    Public Shared ReadOnly COLLATION() As Byte = {&H9, &H4, &HD0, &H0, &H34}

    Private m_sStream As Stream
    ''' <summary>
    ''' Starts at 4096 and changes only through PacketSize; SendMessage splits answers by it.
    ''' </summary>
    Private m_intPacketSize As Integer = 4096

    ''' <summary>The packet size the client asked for at login.</summary>
    Public WriteOnly Property PacketSize As Integer
        Set(intValue As Integer)
            ' Values under 512 are ignored and larger ones capped: 8000 is kept, 40000 becomes
            ' 32767 and 100 leaves 4096.
            If intValue >= 512 Then m_intPacketSize = Math.Min(intValue, 32767)
        End Set
    End Property

    ''' <summary>The TDS version from the client's login, as the DWORD it sent (0x71000001 for 7.1).</summary>
    Public Property ClientVersion As UInteger = &H71000001UI

    Public Sub New(sStream As Stream)
        m_sStream = sStream
    End Sub

    Private ReadOnly Property Is72 As Boolean
        Get
            ' Compares the version's top byte, so the default 0x71000001 gives 0x71 and the
            ' pre-7.2 layouts.
            Return (ClientVersion >> 24) >= &H72
        End Get
    End Property

    ''' <summary>Reads the packets of one message; Nothing when the client has gone.</summary>
    Public Function ReadMessage(ByRef bytType As Byte) As Byte()
        ' Each packet has an eight-byte header: type in byte 0, an end-of-message bit in byte 1
        ' and the total length, big-endian, in bytes 2 and 3; packets are appended until that bit
        ' is set, and the type kept is the last packet's.
        Dim msMessage As New MemoryStream()
        Do
            Dim abytHeader(7) As Byte
            If Not ReadExactly(abytHeader) Then Return Nothing
            bytType = abytHeader(0)
            ' The data size is the total less the header: a length of 0x0010 leaves 8 bytes.
            Dim abytData((abytHeader(2) * 256 + abytHeader(3)) - 8 - 1) As Byte
            If Not ReadExactly(abytData) Then Return Nothing
            msMessage.Write(abytData, 0, abytData.Length)
            If (abytHeader(1) And 1) = 1 Then Return msMessage.ToArray()
        Loop
    End Function

    ''' <summary>
    ''' Stream.Read can return fewer bytes than asked, so it loops until the buffer is full; a read
    ''' of 0 means the connection closed and gives False.
    ''' </summary>
    Private Function ReadExactly(abytBuffer() As Byte) As Boolean
        Dim intRead As Integer = 0
        Do While intRead < abytBuffer.Length
            Dim intCount As Integer = m_sStream.Read(abytBuffer, intRead, abytBuffer.Length - intRead)
            If intCount = 0 Then Return False
            intRead += intCount
        Loop
        Return True
    End Function

    ''' <summary>From TDS 7.2 on, batches and RPCs begin with ALL_HEADERS; its length, else 0.</summary>
    Public Function HeadersLength(abytMessage() As Byte) As Integer
        ' Otherwise the first four bytes are the block's total length, its own four included, so
        ' callers skip exactly that many.
        If Not Is72 OrElse abytMessage.Length < 4 Then Return 0
        Return BitConverter.ToInt32(abytMessage, 0)
    End Function

    Private Sub SendMessage(bytType As Byte, abytData() As Byte)
        Dim intOffset As Integer = 0
        Dim bytPacket As Byte = 1
        Do
            ' Each packet holds at most the packet size less the 8-byte header: with 4096, 10000
            ' bytes go as 4088, 4088 and 1824; empty data still makes one header-only packet,
            ' marked last.
            Dim intLength As Integer = Math.Min(m_intPacketSize - 8, abytData.Length - intOffset)
            Dim blnLast As Boolean = (intOffset + intLength = abytData.Length)
            ' The length is big-endian and includes the header; bytes 4 and 5 stay 0, and the
            ' packet number starts at 1 and wraps from 255 to 0.
            Dim abytHeader() As Byte = {bytType, CByte(If(blnLast, 1, 0)), CByte((intLength + 8) >> 8), CByte((intLength + 8) And &HFF), 0, 0, bytPacket, 0}
            m_sStream.Write(abytHeader, 0, 8)
            m_sStream.Write(abytData, intOffset, intLength)
            intOffset += intLength
            bytPacket = CByte((bytPacket + 1) And &HFF)
            If blnLast Then Exit Do
        Loop
        m_sStream.Flush()
    End Sub

    ''' <summary>Answers PRELOGIN: version, encryption not supported, no instance, no MARS.</summary>
    Public Sub SendPreLoginAnswer()
        ' Option data in token order; each option's token is its index in this array.
        Dim abytOptions()() As Byte = {
            New Byte() {0, 10, 0, 0, 0, 0},
            New Byte() {2},
            New Byte() {0},
            New Byte() {0, 0, 0, 0},
            New Byte() {0}}
        Dim msAnswer As New MemoryStream()
        ' Data starts after a 5-byte entry per option and the 0xFF terminator: 5 * 5 + 1 = 26,
        ' giving offsets 26, 32, 33, 34 and 38.
        Dim intOffset As Integer = abytOptions.Length * 5 + 1
        For intOption As Integer = 0 To abytOptions.Length - 1
            ' Each entry is the token, a big-endian two-byte offset and a big-endian two-byte
            ' length whose high byte is 0.
            msAnswer.Write({CByte(intOption), CByte(intOffset >> 8), CByte(intOffset And &HFF), 0, CByte(abytOptions(intOption).Length)}, 0, 5)
            intOffset += abytOptions(intOption).Length
        Next
        msAnswer.WriteByte(&HFF)
        For Each abytOption As Byte() In abytOptions
            msAnswer.Write(abytOption, 0, abytOption.Length)
        Next
        SendMessage(TABULAR, msAnswer.ToArray())
    End Sub

    Public Sub SendLoginAck(strDatabase As String)
        Dim twTokens As New TokenWriter()
        ' Environment changes for database, collation and packet size precede the acknowledgement;
        ' master is given as the old database, and the packet size appears as both old and new.
        twTokens.EnvChange(1, strDatabase, "master")
        twTokens.EnvChange(7, COLLATION)
        twTokens.EnvChange(4, m_intPacketSize.ToString(), m_intPacketSize.ToString())

        Dim twAck As New TokenWriter()
        ' LOGINACK body: interface byte 1, the client's version echoed most significant byte
        ' first, the server name and four version bytes.
        twAck.Byte(1)
        twAck.Bytes({CByte(ClientVersion >> 24), CByte((ClientVersion >> 16) And &HFF), CByte((ClientVersion >> 8) And &HFF), CByte(ClientVersion And &HFF)})
        twAck.BVarChar("Microsoft SQL Server")
        twAck.Bytes({10, 0, 0, 0})
        twTokens.Token(&HAD, twAck)

        Done(twTokens, &HFD, 0, 0, False)
        SendMessage(TABULAR, twTokens.ToArray())
    End Sub

    Public Sub SendError(intNumber As Integer, strMessage As String, Optional bytClass As Byte = 16)
        ' Every error is also printed on the console.
        Console.WriteLine("Error " & intNumber & ": " & strMessage)
        Dim twTokens As New TokenWriter()
        Dim twError As New TokenWriter()
        twError.Int(intNumber)
        twError.Byte(1)
        twError.Byte(bytClass)
        twError.UsVarChar(strMessage)
        twError.BVarChar("DALRADOR-STANDIN")
        twError.BVarChar("")
        If Is72 Then twError.Int(1) Else twError.Short(1)
        twTokens.Token(&HAA, twError)
        ' Status 0x2 marks the DONE as ending in error.
        Done(twTokens, &HFD, &H2, 0, False)
        SendMessage(TABULAR, twTokens.ToArray())
    End Sub

    ''' <summary>A result set of one nvarchar column.</summary>
    Public Sub SendNameList(strColumn As String, lstValues As IEnumerable(Of String))
        Dim twTokens As New TokenWriter()
        ' COLMETADATA for one column: the user type is four bytes from 7.2 on, flags 0x0001, then
        ' nvarchar with a maximum of 256 bytes, the collation and the column name.
        twTokens.Byte(&H81)
        twTokens.Short(1)
        If Is72 Then twTokens.Int(0) Else twTokens.Short(0)
        twTokens.Short(&H1)
        twTokens.Byte(&HE7)
        twTokens.Short(256)
        twTokens.Bytes(COLLATION)
        twTokens.BVarChar(strColumn)
        Dim intRows As Integer = 0
        For Each strValue As String In lstValues
            ' Each row token carries the value's byte length: "master" takes 12 bytes in UTF-16.
            twTokens.Byte(&HD1)
            Dim abytValue() As Byte = Encoding.Unicode.GetBytes(strValue)
            twTokens.Short(abytValue.Length)
            twTokens.Bytes(abytValue)
            intRows += 1
        Next
        ' Status 0x10 says the row count is valid.
        Done(twTokens, &HFD, &H10, intRows, False)
        SendMessage(TABULAR, twTokens.ToArray())
    End Sub

    Public Sub SendDone(intRows As Integer, blnCount As Boolean)
        Dim twTokens As New TokenWriter()
        ' Without blnCount the row count is still sent but not flagged as valid.
        Done(twTokens, &HFD, CShort(If(blnCount, &H10, 0)), intRows, False)
        SendMessage(TABULAR, twTokens.ToArray())
    End Sub

    ''' <summary>The end of an RPC that changed the given number of rows.</summary>
    Public Sub SendRpcDone(intRows As Integer)
        Dim twTokens As New TokenWriter()
        ' DONEINPROC with the more bit and the row count, then return status 0, then DONEPROC
        ' closing the procedure.
        Done(twTokens, &HFF, &H10, intRows, True)
        twTokens.Byte(&H79)
        twTokens.Int(0)
        Done(twTokens, &HFE, 0, 0, False)
        SendMessage(TABULAR, twTokens.ToArray())
    End Sub

    Private Sub Done(twTokens As TokenWriter, bytToken As Byte, shtStatus As Short, intRows As Integer, blnMore As Boolean)
        twTokens.Byte(bytToken)
        twTokens.Short(CShort(shtStatus Or If(blnMore, &H1, 0)))
        ' The current-command field is 0 for a plain DONE and 0xE0 for the procedure ones.
        twTokens.Short(If(bytToken = &HFD, 0, &HE0))
        ' The row count is eight bytes from 7.2 on, four before.
        If Is72 Then twTokens.Long(intRows) Else twTokens.Int(intRows)
    End Sub
End Class

''' <summary>Builds the bytes of a token stream, little-endian as TDS has them.</summary>
Public Class TokenWriter
    Private m_msData As New MemoryStream()

    Public Sub [Byte](bytValue As Byte)
        m_msData.WriteByte(bytValue)
    End Sub

    Public Sub Bytes(abytValue() As Byte)
        m_msData.Write(abytValue, 0, abytValue.Length)
    End Sub

    Public Sub [Short](intValue As Integer)
        ' Only the low 16 bits are kept: -1 is written as FF FF.
        Bytes(BitConverter.GetBytes(CUShort(intValue And &HFFFF)))
    End Sub

    Public Sub Int(intValue As Integer)
        Bytes(BitConverter.GetBytes(intValue))
    End Sub

    Public Sub [Long](lngValue As Long)
        Bytes(BitConverter.GetBytes(lngValue))
    End Sub

    Public Sub BVarChar(strValue As String)
        ' The length byte counts characters, not bytes; CByte throws OverflowException for strings
        ' over 255 characters.
        [Byte](CByte(strValue.Length))
        Bytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    Public Sub UsVarChar(strValue As String)
        ' The two-byte length counts characters, not bytes.
        [Short](strValue.Length)
        Bytes(Encoding.Unicode.GetBytes(strValue))
    End Sub

    ''' <summary>A token with a two-byte length before its body.</summary>
    Public Sub Token(bytToken As Byte, twBody As TokenWriter)
        [Byte](bytToken)
        Dim abytBody() As Byte = twBody.ToArray()
        [Short](abytBody.Length)
        Bytes(abytBody)
    End Sub

    Public Sub EnvChange(bytType As Byte, strNew As String, strOld As String)
        Dim twBody As New TokenWriter()
        twBody.Byte(bytType)
        twBody.BVarChar(strNew)
        twBody.BVarChar(strOld)
        Token(&HE3, twBody)
    End Sub

    ''' <summary>
    ''' Binary form: type, the new value with a one-byte length, and an empty old value.
    ''' </summary>
    Public Sub EnvChange(bytType As Byte, abytNew() As Byte)
        Dim twBody As New TokenWriter()
        twBody.Byte(bytType)
        twBody.Byte(CByte(abytNew.Length))
        twBody.Bytes(abytNew)
        twBody.Byte(0)
        Token(&HE3, twBody)
    End Sub

    Public Function ToArray() As Byte()
        Return m_msData.ToArray()
    End Function
End Class
