''' <summary>
''' Log window: one line per entry in a LogDisplay. Entries may come from any thread and are
''' marshalled to the form's thread.
''' </summary>
Public Class frmLog

    Private Delegate Sub AddLogDelegate(strTimestamp As String, strLogLevel As String, strThread As String, strSource As String, strMemberName As String, strText As String)

    Public Sub AddLog(strTimestamp As String, strLogLevel As String, strThread As String, strSource As String, strMemberName As String, strText As String)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New AddLogDelegate(AddressOf AddLog), New Object() {strTimestamp, strLogLevel, strThread, strSource, strMemberName, strText})
        Else
            ldLog.Log(String.Format("{0} {1} ({2}) {3} {4}: {5}", strTimestamp, strLogLevel, strThread, strSource, strMemberName, strText))
        End If
    End Sub

End Class
