' Writes levelled messages to application.log in the settings folder and, when a log window is
' set, also passes them to that window. Each public method first drops the message if Settings is
' not yet assigned or its level is above Settings.LogLevel. It then hands the message to WriteLog,
' which adds a timestamp, the thread and the caller's file, line and member; caller-info
' attributes fill in the file, line and member. The exception variants append a report that walks
' the chain of inner exceptions. One shared lock covers the run header, every file append and the
' window update.
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Threading

Public NotInheritable Class Log
 ''' <summary>
 ''' The methods test Settings.LogLevel &lt; level, so a message is written when the setting is at
 ''' least its level. For example, with Warning (2), LogInfo (3) is skipped while LogWarning and
 ''' LogException are written; None (0) suppresses everything.
 ''' </summary>
 Public Enum LogLevel
  None = 0
  Exception = 1
  Warning = 2
  Info = 3
  Trace = 4
 End Enum

 ''' <summary>
 ''' The one lock for the header flag, all file appends and the log window.
 ''' </summary>
 Private Shared m_objSyncObject As New Object
 Private Shared m_frmLogWindow As frmLog
 ''' <summary>
 ''' False until the first message of this process, so the header is written once per run.
 ''' </summary>
 Private Shared m_blnNotFirstMessage As Boolean

 Public Shared Sub LogTrace(strText As String,
                  <CallerFilePath> Optional strFilePath As String = Nothing,
                 <CallerLineNumber> Optional intLineNumber As Integer = 0,
                 <CallerMemberName> Optional strMemberName As String = Nothing)
  ' Messages sent before Main assigns Settings are dropped rather than written.
  If Settings Is Nothing OrElse Settings.LogLevel < LogLevel.Trace Then Exit Sub

  WriteLog(strFilePath, intLineNumber, strMemberName, "Trace", strText)
 End Sub

 Public Shared Sub LogTraceException(strText As String, Optional ex As Exception = Nothing,
                  <CallerFilePath> Optional strFilePath As String = Nothing,
                 <CallerLineNumber> Optional intLineNumber As Integer = 0,
                 <CallerMemberName> Optional strMemberName As String = Nothing)
  If Settings Is Nothing OrElse Settings.LogLevel < LogLevel.Trace Then Exit Sub

  ' The exception report is appended on a new line; with no exception the report is empty, leaving
  ' only the text and a trailing line break.
  WriteLog(strFilePath, intLineNumber, strMemberName, "TraceException", strText & vbNewLine & CompileExceptionReport(ex))
 End Sub

 Public Shared Sub LogInfo(strText As String,
                  <CallerFilePath> Optional strFilePath As String = Nothing,
                 <CallerLineNumber> Optional intLineNumber As Integer = 0,
                 <CallerMemberName> Optional strMemberName As String = Nothing)
  If Settings Is Nothing OrElse Settings.LogLevel < LogLevel.Info Then Exit Sub

  WriteLog(strFilePath, intLineNumber, strMemberName, "Info", strText)
 End Sub

 Public Shared Sub LogWarning(strText As String,
                  <CallerFilePath> Optional strFilePath As String = Nothing,
                 <CallerLineNumber> Optional intLineNumber As Integer = 0,
                 <CallerMemberName> Optional strMemberName As String = Nothing)
  If Settings Is Nothing OrElse Settings.LogLevel < LogLevel.Warning Then Exit Sub

  WriteLog(strFilePath, intLineNumber, strMemberName, "Warning", strText)
 End Sub

 Public Shared Sub LogException(strText As String, Optional ex As Exception = Nothing,
                  <CallerFilePath> Optional strFilePath As String = Nothing,
                 <CallerLineNumber> Optional intLineNumber As Integer = 0,
                 <CallerMemberName> Optional strMemberName As String = Nothing)
  If Settings Is Nothing OrElse Settings.LogLevel < LogLevel.Exception Then Exit Sub

  WriteLog(strFilePath, intLineNumber, strMemberName, "Exception", strText & vbNewLine & CompileExceptionReport(ex))
 End Sub

 Private Shared Sub WriteLog(strFilePath As String, intLineNumber As Integer, strMemberName As String, strLogLevel As String, strText As String)
  ' Writes a header once per run so that separate runs stand apart in the appended file. The flag
  ' is tested and set under the file lock, so two first messages write one header.
  SyncLock m_objSyncObject
   If Not m_blnNotFirstMessage Then
    m_blnNotFirstMessage = True

    ' AppendLogFile takes the same lock again while it is held here; SyncLock is reentrant on one
    ' thread, so this does not deadlock.
    AppendLogFile(vbNewLine & vbNewLine & vbNewLine & "*** LOG BEGIN: App version = " & Assembly.GetExecutingAssembly.GetName.Version.ToString)
   End If
  End SyncLock

  Dim strSource As String
  Dim strThread As String
  Dim strTimestamp As String

  With Thread.CurrentThread
   ' The timestamp has five fractional-second digits and is taken after the header is written.
   strTimestamp = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fffff")
   If String.IsNullOrEmpty(.Name) Then
    ' For example, managed thread 7 with no name becomes "7:Unnamed Thread".
    strThread = .ManagedThreadId & ":Unnamed Thread"
   Else
    strThread = .ManagedThreadId & ":" & .Name
   End If
  End With

  If strFilePath IsNot Nothing AndAlso intLineNumber > 0 Then
   strSource = New FileInfo(strFilePath).Name & ":" & intLineNumber
  Else
   strSource = "UnknownSource:0"
  End If

  If String.IsNullOrEmpty(strMemberName) Then strMemberName = "UnknownMember"

  ' The line reads timestamp, level, thread in parentheses, source, member, then a colon and the
  ' text.
  AppendLogFile(String.Format("{0} {1} ({2}) {3} {4}: {5}", strTimestamp, strLogLevel, strThread, strSource, strMemberName, strText))

  SyncLock m_objSyncObject
   If m_frmLogWindow IsNot Nothing Then m_frmLogWindow.AddLog(strTimestamp, strLogLevel, strThread, strSource, strMemberName, strText)
  End SyncLock
 End Sub

 Private Shared Function GetLogLineLeader(strFilePath As String, intLineNumber As Integer, strMemberName As String, strLogLevel As String) As String
  Dim strSource As String
  Dim strThread As String
  Dim strTimestamp As String

  With Thread.CurrentThread
   strTimestamp = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss.fffff")
   If String.IsNullOrEmpty(.Name) Then
    strThread = "(" & .ManagedThreadId & ":Unnamed Thread)"
   Else
    strThread = "(" & .ManagedThreadId & ":" & .Name & ")"
   End If
  End With

  If strFilePath IsNot Nothing AndAlso intLineNumber > 0 Then
   strSource = New FileInfo(strFilePath).Name & ":" & intLineNumber
  Else
   strSource = "UnknownSource:0"
  End If

  If String.IsNullOrEmpty(strMemberName) Then strMemberName = "UnknownMember"

  Return String.Format("{0} {1} {2} {3} {4}", strTimestamp, strLogLevel, strThread, strSource, strMemberName)
 End Function

 ''' <summary>
 ''' Returns an empty string for Nothing; otherwise the report starts indented by four spaces.
 ''' </summary>
 Private Shared Function CompileExceptionReport(ex As Exception) As String
  Dim sbBuilder As New Text.StringBuilder

  If ex IsNot Nothing Then RecurseException(sbBuilder, "    ", ex)

  Return sbBuilder.ToString
 End Function

 ''' <summary>
 ''' Each level of inner exception adds four spaces. An exception with one inner exception puts the
 ''' outer details at four spaces and the inner details at eight.
 ''' </summary>
 Private Shared Sub RecurseException(sbBuilder As Text.StringBuilder, strLeader As String, ex As Exception)
  sbBuilder.AppendLine(strLeader & "Exception type: " & ex.GetType.Name)
  ' Continuation lines of a multi-line message are indented one step deeper than the label.
  sbBuilder.AppendLine(strLeader & "Message: " & FixTextOffset(ex.Message, strLeader & "    "))
  sbBuilder.AppendLine(strLeader & "Call stack:")
  ' An exception that was never thrown has no stack trace; its call stack is left empty.
  sbBuilder.AppendLine(strLeader & "    " & FixTextOffset(If(ex.StackTrace, ""), strLeader & "    "))

  If ex.InnerException IsNot Nothing Then
   sbBuilder.AppendLine(strLeader & "Inner exception:")
   RecurseException(sbBuilder, strLeader & "    ", ex.InnerException)
  End If
 End Sub

 ''' <summary>
 ''' CChar(vbCrLf) takes only the carriage return, so the text is split at CR. Trim then strips the
 ''' leftover line feed and the surrounding spaces from each piece. For example, "a" CR LF "  b"
 ''' becomes "a", a new line, then the leader followed by "b".
 ''' </summary>
 Private Shared Function FixTextOffset(strText As String, strLeader As String) As String
  Dim sbBuilder As New Text.StringBuilder
  Dim astrLines() As String = strText.Split(CChar(vbCrLf))
  Dim intLoop As Integer

  For intLoop = 0 To astrLines.Length - 1
   If intLoop = 0 Then
    sbBuilder.Append(astrLines(intLoop).Trim)
   Else
    sbBuilder.AppendLine()
    sbBuilder.Append(strLeader & astrLines(intLoop).Trim)
   End If
  Next

  Return sbBuilder.ToString
 End Function

 ''' <summary>
 ''' Opens the file in append mode, which creates it if it is missing. The file is closed after
 ''' every line, so it is never held open between messages.
 ''' </summary>
 Private Shared Sub AppendLogFile(strLine As String)
  SyncLock m_objSyncObject
   Using sw As New StreamWriter(Path.Combine(clsSettings.SettingsPath, "application.log"), True)
    sw.WriteLine(strLine)
   End Using
  End SyncLock
 End Sub
End Class
