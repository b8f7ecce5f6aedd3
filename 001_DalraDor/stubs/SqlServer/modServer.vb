' Stand-in for the central SQL Server, which can't be had here. A console program that speaks
' enough TDS (the SQL Server wire protocol) on a loopback port for what DalraDor sends through
' System.Data.SqlClient:
'  - pre-login, answering that encryption is not supported, so no TLS is needed;
'  - login with SQL Server authentication against the user and password given at start; a wrong
'    login, or a database it does not hold, gets SQL Server's error;
'  - the batch "SELECT name FROM master..sysdatabases", answered from the databases it holds
'    (master and those named at start);
'  - parameterised INSERT statements (sp_executesql with typed parameters), each row stored as one
'    line in <data folder>/<table>.txt, values as received, and printed;
'  - anything else gets an error.
' Usage: SqlServerStandIn.exe --port N --user U --password P --data DIR [--database NAME]...
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading

Module modServer

    Private m_strUser As String
    Private m_strPassword As String
    Private m_strDataFolder As String
    Private m_lstDatabases As New List(Of String) From {"master"}
    Private ReadOnly m_objFileLock As New Object

    Public Function Main(astrArgs() As String) As Integer
        Dim intPort As Integer = 0
        For intArg As Integer = 0 To astrArgs.Length - 2 Step 2
            Select Case astrArgs(intArg)
                Case "--port" : intPort = Integer.Parse(astrArgs(intArg + 1))
                Case "--user" : m_strUser = astrArgs(intArg + 1)
                Case "--password" : m_strPassword = astrArgs(intArg + 1)
                Case "--data" : m_strDataFolder = astrArgs(intArg + 1)
                Case "--database" : m_lstDatabases.Add(astrArgs(intArg + 1))
            End Select
        Next
        If m_strUser Is Nothing OrElse m_strPassword Is Nothing OrElse m_strDataFolder Is Nothing Then
            Console.Error.WriteLine("Usage: SqlServerStandIn.exe --port N --user U --password P --data DIR [--database NAME]...")
            Return 2
        End If
        Directory.CreateDirectory(m_strDataFolder)

        Dim tlListener As New TcpListener(IPAddress.Loopback, intPort)
        tlListener.Start()
        ' The first line tells a caller which port was taken (useful with --port 0).
        Console.WriteLine("Listening on 127.0.0.1," & CType(tlListener.LocalEndpoint, IPEndPoint).Port)
        Console.Out.Flush()
        Do
            Dim tcClient As TcpClient = tlListener.AcceptTcpClient()
            Dim tSession As New Thread(AddressOf RunSession)
            tSession.IsBackground = True
            tSession.Start(tcClient)
        Loop
    End Function

    Private Sub RunSession(objClient As Object)
        Using tcClient As TcpClient = DirectCast(objClient, TcpClient)
            Dim sesSession As New TdsSession(tcClient.GetStream())
            Try
                Do
                    Dim bytType As Byte
                    Dim abytMessage() As Byte = sesSession.ReadMessage(bytType)
                    If abytMessage Is Nothing Then Exit Do
                    Select Case bytType
                        Case TdsSession.PRELOGIN
                            sesSession.SendPreLoginAnswer()
                        Case TdsSession.LOGIN7
                            If Not Login(sesSession, abytMessage) Then Exit Do
                        Case TdsSession.SQL_BATCH
                            RunBatch(sesSession, Encoding.Unicode.GetString(abytMessage, sesSession.HeadersLength(abytMessage), abytMessage.Length - sesSession.HeadersLength(abytMessage)))
                        Case TdsSession.RPC
                            RunRpc(sesSession, abytMessage)
                        Case Else
                            sesSession.SendError(102, "Request type " & bytType & " is not supported.")
                    End Select
                Loop
            Catch ex As IOException
                ' The client went away.
            End Try
        End Using
    End Sub

    ''' <summary>Checks a LOGIN7 message against the user, password and databases held.</summary>
    Private Function Login(sesSession As TdsSession, abytLogin() As Byte) As Boolean
        sesSession.ClientVersion = BitConverter.ToUInt32(abytLogin, 4)
        sesSession.PacketSize = BitConverter.ToInt32(abytLogin, 8)
        Dim strUser As String = LoginField(abytLogin, 40)
        Dim strDatabase As String = LoginField(abytLogin, 68)

        ' The protocol sends the password with each byte's nibbles swapped and xor-ed with 0xA5.
        Dim intOffset As Integer = BitConverter.ToUInt16(abytLogin, 44)
        Dim abytPassword(BitConverter.ToUInt16(abytLogin, 46) * 2 - 1) As Byte
        For intByte As Integer = 0 To abytPassword.Length - 1
            Dim bytValue As Byte = abytLogin(intOffset + intByte) Xor CByte(&HA5)
            abytPassword(intByte) = CByte(((bytValue And &HF) << 4) Or (bytValue >> 4))
        Next
        Dim strPassword As String = Encoding.Unicode.GetString(abytPassword)

        If strUser <> m_strUser OrElse strPassword <> m_strPassword Then
            Console.WriteLine("Login refused for user '" & strUser & "'")
            sesSession.SendError(18456, "Login failed for user '" & strUser & "'.", 14)
            Return False
        End If
        If strDatabase.Length = 0 Then strDatabase = "master"
        If Not m_lstDatabases.Contains(strDatabase, StringComparer.OrdinalIgnoreCase) Then
            Console.WriteLine("Login refused for database '" & strDatabase & "'")
            sesSession.SendError(4060, "Cannot open database """ & strDatabase & """ requested by the login. The login failed.", 11)
            Return False
        End If
        sesSession.SendLoginAck(strDatabase)
        Return True
    End Function

    Private Function LoginField(abytLogin() As Byte, intEntry As Integer) As String
        Return Encoding.Unicode.GetString(abytLogin, BitConverter.ToUInt16(abytLogin, intEntry), BitConverter.ToUInt16(abytLogin, intEntry + 2) * 2)
    End Function

    Private Sub RunBatch(sesSession As TdsSession, strSQL As String)
        Console.WriteLine("Batch: " & strSQL.Trim())
        If Regex.IsMatch(strSQL, "^\s*SELECT\s+name\s+FROM\s+master\.\.sysdatabases\s*;?\s*$", RegexOptions.IgnoreCase) Then
            sesSession.SendNameList("name", m_lstDatabases)
        ElseIf Regex.IsMatch(strSQL, "^\s*(exec\s+)?sp_reset_connection\s*$", RegexOptions.IgnoreCase) Then
            ' Sent by the client's connection pool when it reuses a connection.
            sesSession.SendDone(0, False)
        Else
            sesSession.SendError(102, "Statement not supported by this server: " & strSQL.Trim())
        End If
    End Sub

    ''' <summary>Runs sp_executesql for a parameterised INSERT and stores the row.</summary>
    Private Sub RunRpc(sesSession As TdsSession, abytMessage() As Byte)
        Dim rrRequest As New RpcReader(abytMessage, sesSession.HeadersLength(abytMessage))
        Dim strProc As String = rrRequest.ProcedureName()
        If strProc.Equals("sp_reset_connection", StringComparison.OrdinalIgnoreCase) Then
            sesSession.SendRpcDone(0)
            Return
        End If

        Dim lstParams As List(Of KeyValuePair(Of String, String)) = rrRequest.Parameters()
        If Not strProc.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse lstParams.Count < 1 Then
            sesSession.SendError(2812, "Could not find stored procedure '" & strProc & "'.")
            Return
        End If

        Dim strStatement As String = lstParams(0).Value
        Console.WriteLine("Statement: " & strStatement)
        Dim mInsert As Match = Regex.Match(strStatement, "^\s*INSERT\s+INTO\s+\[?(\w+)\]?\s*\(([^)]*)\)\s*VALUES\s*\(([^)]*)\)\s*;?\s*$", RegexOptions.IgnoreCase)
        If Not mInsert.Success Then
            sesSession.SendError(102, "Statement not supported by this server: " & strStatement)
            Return
        End If

        Dim astrColumns() As String = mInsert.Groups(2).Value.Split(","c).Select(Function(s) s.Trim().Trim("["c, "]"c)).ToArray()
        Dim astrValues() As String = mInsert.Groups(3).Value.Split(","c).Select(Function(s) s.Trim()).ToArray()
        If astrColumns.Length <> astrValues.Length Then
            sesSession.SendError(109, "There are more columns in the INSERT statement than values specified in the VALUES clause.")
            Return
        End If

        Dim lstFields As New List(Of String)
        For intColumn As Integer = 0 To astrColumns.Length - 1
            Dim strName As String = astrValues(intColumn)
            Dim kvParam As KeyValuePair(Of String, String) = lstParams.Skip(2).FirstOrDefault(Function(p) p.Key.Equals(strName, StringComparison.OrdinalIgnoreCase))
            If kvParam.Key Is Nothing Then
                sesSession.SendError(137, "Must declare the scalar variable """ & strName & """.")
                Return
            End If
            lstFields.Add(astrColumns(intColumn) & "=" & If(kvParam.Value, "NULL"))
        Next

        Dim strLine As String = String.Join(";", lstFields)
        SyncLock m_objFileLock
            File.AppendAllText(Path.Combine(m_strDataFolder, mInsert.Groups(1).Value & ".txt"), strLine & Environment.NewLine)
        End SyncLock
        Console.WriteLine("Row stored in " & mInsert.Groups(1).Value & ": " & strLine)
        sesSession.SendRpcDone(1)
    End Sub
End Module
