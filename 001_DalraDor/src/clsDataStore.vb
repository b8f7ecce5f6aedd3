' Keeps a local SQL Server Compact database of stillage movements and stillage names, and copies
' finished movements to an external SQL Server from a background thread. The constructor creates
' the database and tables if needed, reloads the ID of a movement begun but not ended, and then
' starts the upload thread. StartMove inserts an active row and remembers its ID, EndMove fills in
' the end fields, clears the flag and wakes the thread, and CancelMove deletes the active row. The
' thread waits on an exit event and an upload event, reads every inactive row, inserts it remotely
' and deletes it locally only after that insert succeeds. A shared lock object guards the movement
' table work and m_intActiveEntryID, and Dispose signals the thread to stop.
Imports System.Data.SqlServerCe
Imports System.Data.SqlClient
Imports System.Threading

Public Class clsDataStore
    Implements IDisposable

    ''' <summary>Protects access to the active movement ID field.</summary>
    Private Shared m_objSyncObject As New Object

    ''' <summary>Whether a movement began has been stored, but not a matching movement end.</summary>
    Public ReadOnly Property MovementInProgress As Boolean
        Get
            ' -1 is the sentinel for "no open movement"; EndMove, CancelMove and LoadActiveEntry
            ' all treat it that way.
            Return (m_intActiveEntryID > -1)
        End Get
    End Property

    ''' <summary>Database file name.</summary>
    Private ReadOnly Property DatabaseFile As String
        Get
            ' The database sits in the settings folder, so open movements and pending uploads
            ' persist across restarts.
            Return IO.Path.Combine(clsSettings.SettingsPath, "DataStore.sdf")
        End Get
    End Property

    ''' <summary>Connection string to the database.</summary>
    Private ReadOnly Property ConnectionString As String
        Get
            ' Only the data source is set; SqlCeEngine and every SqlCeConnection in this class use
            ' this same string.
            Return "Data Source = " + DatabaseFile + ";"
        End Get
    End Property

    ''' <summary>The ID of the active movement (ie that which has not been ended).</summary>
    Private m_intActiveEntryID As Integer = -1

#Region "Start-up and upload"

    ''' <summary>
    ''' The order matters: the tables must exist before LoadActiveEntry queries Movements, and the
    ''' thread starts last so it never finds a missing table. The upload event is created signalled,
    ''' so the thread makes one pass straight away and sends rows left over from an earlier run.
    ''' </summary>
    Public Sub New()
        Log.LogInfo("Local data store loading")

        ' Create database and tables
        CreateDatabase()

        ' Retrieve ID of last movement in progress (if any)
        LoadActiveEntry()

        ' Begin upload thread
        m_tUploadThread = New Thread(AddressOf UploadThreadProc)
        m_tUploadThread.Name = "Record upload thread"
        m_tUploadThread.Start()
    End Sub

    ''' <summary>Creates the local data store, if necessary.</summary>
    Private Sub CreateDatabase()
        ' Safe to run on every start: the file and each table are created only when absent.
        Dim strSQL As String

        ' Create the database file
        If IO.File.Exists(DatabaseFile) = False Then
            ' Only a missing file triggers creation; an existing file is reused as it stands.
            Log.LogTrace("Creating local data store database")
            Using seEngine As New SqlCeEngine(ConnectionString)
                seEngine.CreateDatabase()
            End Using
        End If

        ' Create tables
        Log.LogTrace("Creating local data store table")
        ' Each table is checked separately, so a file holding only one of them gets the other
        ' added.
        Using cnConnection As New SqlCeConnection(ConnectionString)
            cnConnection.Open()

            ' MOVEMENTS {
            If TableExists(cnConnection, "Movements") = False Then

                ' Create the table
                strSQL = "CREATE TABLE [Movements] (" & vbCrLf & _
                    "[EntryID] INT IDENTITY NOT NULL PRIMARY KEY," & vbCrLf & _
                    "[RFID] NVARCHAR(50) NOT NULL," & vbCrLf & _
                    "[STARTDATE] DATETIME NOT NULL," & vbCrLf & _
                    "[STARTLOCATION] NVARCHAR(20) NOT NULL," & vbCrLf & _
                    "[STARTHEIGHT] FLOAT NOT NULL," & vbCrLf & _
                    "[ENDDATE] DATETIME NULL," & vbCrLf & _
                    "[ENDLOCATION] NVARCHAR(20) NULL," & vbCrLf & _
                    "[ENDHEIGHT] FLOAT NULL," & vbCrLf & _
                    "[USERNAME] NVARCHAR(50) NOT NULL," & vbCrLf & _
                    "[Active] BIT NOT NULL" & vbCrLf & _
                    ")" & vbCrLf
                ' The end columns allow NULL because the row is inserted at movement start and
                ' completed at movement end. Active is 1 while the movement is open and 0 once it
                ' is ready for upload.
                Using cmdCreate As New SqlCeCommand(strSQL, cnConnection)
                    cmdCreate.ExecuteNonQuery()
                End Using
            End If
            ' }


            ' STILLAGENAME {
            If TableExists(cnConnection, "StillageName") = False Then

                ' Create the table
                strSQL = "CREATE TABLE [StillageName] (" & vbCrLf & _
                    "[RFID] NVARCHAR(50) NOT NULL PRIMARY KEY," & vbCrLf & _
                    "[Name] NVARCHAR(50) NOT NULL" & vbCrLf & _
                    ")"
                ' RFID is the primary key, so a duplicate RFID passed to StoreStillageNames makes
                ' its insert fail and rolls back the whole replacement.
                Using cmdCreate As New SqlCeCommand(strSQL, cnConnection)
                    cmdCreate.ExecuteNonQuery()
                End Using
            End If
            ' }


            cnConnection.Close()
        End Using
    End Sub

    ''' <summary>Returns whether a table with the given name exists.</summary>
    Private Function TableExists(sccConnection As SqlCeConnection, strTableName As String) As Boolean
        Dim strSQL As String, intCount As Integer

        ' The table name is passed as a parameter and counted in INFORMATION_SCHEMA.TABLES rather
        ' than built into the SQL text.
        strSQL = "SELECT COUNT(*) FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @TableName"

        Using cmdSelect As New SqlCeCommand(strSQL, sccConnection)
            cmdSelect.Parameters.Add("@TableName", SqlDbType.NVarChar).Value = strTableName
            intCount = CInt(cmdSelect.ExecuteScalar())
        End Using

        ' Any count above zero means the table exists.
        Return (intCount > 0)
    End Function

    ''' <summary>Retrieves the entry ID of the currently active entry (if any).</summary>
    Private Sub LoadActiveEntry()
        Log.LogTrace("Loading local data store active entry")

        ' Runs before the upload thread starts, but still takes the lock that every other writer
        ' of m_intActiveEntryID uses.
        SyncLock m_objSyncObject
            Using cnConnection As New SqlCeConnection(ConnectionString)
                cnConnection.Open()

                Dim strSQL As String

                strSQL = "SELECT [EntryID] FROM [Movements] WHERE [Active] = 1;"

                Using cmdSelect As New SqlCeCommand(strSQL, cnConnection)
                Using rdrSelect As SqlCeDataReader = cmdSelect.ExecuteReader()
                    ' Only the first active row is read. StartMove deletes active rows before
                    ' inserting, which normally leaves at most one. With no row the ID stays -1.
                    If rdrSelect.Read() Then
                        m_intActiveEntryID = CInt(rdrSelect("EntryID"))
                    End If
                End Using
                End Using

                cnConnection.Close()

            End Using
        End SyncLock
    End Sub
#End Region

#Region "Stillage names"

    ''' <summary>
    ''' Replaces the whole name table in one transaction: delete all, then insert each row. If any
    ''' step fails, the rollback restores the old names and the exception is rethrown. An empty
    ''' input table leaves no names stored. This method does not take the shared lock.
    ''' </summary>
    Public Sub StoreStillageNames(dtStillageNames As DataTable)
        Using cnConnection As New SqlCeConnection(ConnectionString)
            cnConnection.Open()

            Using tTransaction As SqlCeTransaction = cnConnection.BeginTransaction()
                Try

                    Dim strSQL As String

                    ' Delete existing entries
                    strSQL = "DELETE FROM [StillageName];"
                    Using cmdDelete As New SqlCeCommand(strSQL, cnConnection, tTransaction)
                        cmdDelete.ExecuteNonQuery()
                    End Using

                    ' Insert new entries
                    strSQL = "INSERT INTO [StillageName] ([RFID], [Name]) VALUES (@RFID, @Name);"
                    Using cmdInsert As New SqlCeCommand(strSQL, cnConnection, tTransaction)
                        ' The sizes match the NVARCHAR(50) columns. The parameters are created
                        ' once and only their values change on each pass of the loop.
                        cmdInsert.Parameters.Add("@RFID", SqlDbType.NVarChar, 50)
                        cmdInsert.Parameters.Add("@Name", SqlDbType.NVarChar, 50)

                        ' Each input row must have RFID and Name columns; a missing column throws
                        ' and rolls everything back.
                        For Each drStillageName As DataRow In dtStillageNames.Rows
                            cmdInsert.Parameters("@RFID").Value = drStillageName("RFID")
                            cmdInsert.Parameters("@Name").Value = drStillageName("Name")
                            cmdInsert.ExecuteNonQuery()
                        Next
                    End Using

                    tTransaction.Commit()
                Catch ex As Exception
                    ' Rollback comes before the rethrow, and the bare Throw keeps the original
                    ' exception and stack trace for the caller.
                    tTransaction.Rollback()
                    cnConnection.Close()
                    Throw
                End Try
            End Using
            cnConnection.Close()
        End Using
    End Sub

    Public Function GetStillageName(strRfid As String) As String
        Dim objName As Object

        Using cnConnection As New SqlCeConnection(ConnectionString)
            cnConnection.Open()

            Dim strSQL As String

            ' Retrieve entry
            strSQL = "SELECT [Name] FROM [StillageName] WHERE [RFID] = @RFID;"
            Using cmdSelect As New SqlCeCommand(strSQL, cnConnection)
                ' The lookup key is normalised by removing spaces and dashes and converting to
                ' upper case, so "ab-12 cd" is searched as "AB12CD". A stored RFID matches only if
                ' it was saved in that form.
                cmdSelect.Parameters.Add("@RFID", SqlDbType.NVarChar).Value = strRfid.Replace(" ", "").Replace("-", "").ToUpper()
                objName = cmdSelect.ExecuteScalar()
            End Using

            cnConnection.Close()
        End Using

        ' Nothing means no row was found and DBNull means a null value; either case falls through
        ' to the fallback.
        If objName IsNot Nothing AndAlso TypeOf (objName) IsNot DBNull Then
            Return CStr(objName)
        End If

        ' Without a name, the RFID comes back exactly as passed, not normalised: "ab-12" is
        ' returned as "ab-12".
        Return strRfid
    End Function

#End Region

#Region "Movement begin and end"

    ''' <summary>The current worker thread.</summary>
    Private m_tUploadThread As Thread

    ''' <summary>Trigger for waking the worker thread.</summary>
    Private m_areUploadTrigger As New AutoResetEvent(True)

    ''' <summary>Trigger for shutting down a thread.</summary>
    Private m_mreExitTrigger As New ManualResetEvent(False)

    ''' <summary>Stores a movement begin.</summary>
    ''' <remarks>If any existing movement begin records are present, they are removed first.</remarks>
    Public Sub StartMove(strRfid As String, dtDate As Date, strLocation As String, decHeight As Decimal)
        Log.LogTrace("Storing move begin in local data store")
        Dim objEntryID As Object, strSQL As String

        ' The delete and insert run under the lock, so the upload thread never reads a moment with
        ' two active rows.
        SyncLock m_objSyncObject
            Using cnConnection As New SqlCeConnection(ConnectionString)
                cnConnection.Open()

                ' Remove any existing movement begin records
                strSQL = "DELETE FROM [Movements] WHERE [Active] = 1;"
                ' Any movement still open is discarded here without being uploaded; only one
                ' movement can be in progress at a time.
                Using cmdRemove As New SqlCeCommand(strSQL, cnConnection)
                    cmdRemove.ExecuteNonQuery()
                End Using

                ' Record new movement begin
                strSQL = "INSERT INTO [Movements] ([RFID], [STARTDATE], [STARTLOCATION], [STARTHEIGHT], [USERNAME], [Active]) VALUES (@RFID, @STARTDATE, @STARTLOCATION, @STARTHEIGHT, @USERNAME, 1);"
                Using cmdStart As New SqlCeCommand(strSQL, cnConnection)
                    cmdStart.Parameters.Add("@RFID", SqlDbType.NVarChar).Value = strRfid
                    cmdStart.Parameters.Add("@STARTDATE", SqlDbType.DateTime).Value = dtDate
                    cmdStart.Parameters.Add("@STARTLOCATION", SqlDbType.NVarChar).Value = strLocation
                    cmdStart.Parameters.Add("@STARTHEIGHT", SqlDbType.Float).Value = decHeight
                    ' USERNAME is NOT NULL in the schema, so an empty string is always written.
                    cmdStart.Parameters.Add("@USERNAME", SqlDbType.NVarChar).Value = ""
                    cmdStart.ExecuteNonQuery()
                End Using

                ' Obtain ID of new row
                strSQL = "SELECT @@IDENTITY;"
                ' @@IDENTITY has to run on the same open connection right after the insert to
                ' return the new row's EntryID.
                Using cmdIdentity As New SqlCeCommand(strSQL, cnConnection)
                    objEntryID = cmdIdentity.ExecuteScalar()
                    If objEntryID Is Nothing OrElse TypeOf (objEntryID) Is DBNull Then
                        Throw New Exception("Failed to get ID of new movement record.")
                    End If
                    ' EndMove later uses this ID to update the row and sets it back to -1.
                    m_intActiveEntryID = CInt(objEntryID)
                End Using

                cnConnection.Close()
            End Using
        End SyncLock
    End Sub

    ''' <summary>Stores a movement end.</summary>
    Public Sub EndMove(dtDate As Date, strLocation As String, decHeight As Decimal)
        ' The ID is checked before the lock is taken; a call with no open movement throws instead
        ' of writing anything.
        If m_intActiveEntryID = -1 Then
            Log.LogWarning("Tried to store a move end in local data store, but no existing move begin found")
            Throw New Exception("A movement start must be executed before executing a movement end.")
        End If

        Log.LogTrace("Storing move end in local data store")

        SyncLock m_objSyncObject
            Using cnConnection As New SqlCeConnection(ConnectionString)
                cnConnection.Open()

                Dim strSQL As String

                ' Update movement with end information
                strSQL = "UPDATE [Movements] SET [ENDDATE] = @ENDDATE, [ENDLOCATION] = @ENDLOCATION, [ENDHEIGHT] = @ENDHEIGHT, [Active] = 0 WHERE [EntryID] = @EntryID;"
                ' The row is found by its stored ID, not by the Active flag. Setting Active to 0
                ' makes it visible to GetEntriesPendingUpload.
                Using cmdUpdate As New SqlCeCommand(strSQL, cnConnection)
                    cmdUpdate.Parameters.Add("@ENDDATE", SqlDbType.DateTime).Value = dtDate
                    cmdUpdate.Parameters.Add("@ENDLOCATION", SqlDbType.NVarChar).Value = strLocation
                    cmdUpdate.Parameters.Add("@ENDHEIGHT", SqlDbType.Float).Value = decHeight
                    cmdUpdate.Parameters.Add("@EntryID", SqlDbType.Int).Value = m_intActiveEntryID
                    cmdUpdate.ExecuteNonQuery()
                End Using
                ' Reset happens even if the update matched no row, so the next EndMove needs a new
                ' StartMove.
                m_intActiveEntryID = -1

                ' Close
                cnConnection.Close()
            End Using
        End SyncLock

        ' Trigger uploading the record
        Log.LogTrace("Triggering record upload from local data store")
        ' The event is set after the lock is released. Because it is an AutoResetEvent, several
        ' calls to EndMove before the thread wakes collapse into one pass, and that pass still
        ' picks up every inactive row.
        m_areUploadTrigger.Set()
    End Sub

    ''' <summary>Cancels a movement.</summary>
    Public Sub CancelMove()
        ' Unlike EndMove, a cancel with no open movement is ignored rather than an error.
        If m_intActiveEntryID = -1 Then
            Log.LogWarning("Tried to cancel a move in local data store, but no existing move begin found. Operation ignored.")
            Return
        End If

        Log.LogTrace("Cancelling move in local data store")

        SyncLock m_objSyncObject
            Using cnConnection As New SqlCeConnection(ConnectionString)
                cnConnection.Open()

                ' Remove the active record
                Dim strSQL As String
                strSQL = "DELETE FROM [Movements] WHERE [Active] = 1;"
                ' Deletes by the Active flag rather than by the stored ID, which also clears a
                ' stray active row left by an earlier run.
                Using cmdRemove As New SqlCeCommand(strSQL, cnConnection)
                    cmdRemove.ExecuteNonQuery()
                End Using

                m_intActiveEntryID = -1

                ' Close
                cnConnection.Close()
            End Using
        End SyncLock
    End Sub

#End Region

#Region "Record upload"

    ''' <summary>
    ''' Retrieves the list of entries which need uploading.
    ''' </summary>
    Private Function GetEntriesPendingUpload() As DataTable
        ' Returns a disconnected snapshot, so the lock is released before any network work. Rows
        ' ended after the fill wait for the next trigger.
        Dim dtEntries As DataTable = Nothing

        Log.LogTrace("Retrieving pending uploads from local data store")

        SyncLock m_objSyncObject

            Using cnConnection As New SqlCeConnection(ConnectionString)
                cnConnection.Open()

                ' Retrieve pending entries
                Dim strSQL As String
                ' Active = 0 selects completed movements only. EntryID is included so each row can
                ' be removed after it is uploaded.
                strSQL = "SELECT [EntryID], [RFID], [STARTDATE], [STARTLOCATION], [STARTHEIGHT], [ENDDATE], [ENDLOCATION], [ENDHEIGHT], [USERNAME] FROM [Movements] WHERE [Active] = 0;"
                Using cmdSelect As New SqlCeCommand(strSQL, cnConnection)
                    Using daEntries As New SqlCeDataAdapter(cmdSelect)
                        dtEntries = New DataTable
                        daEntries.Fill(dtEntries)
                    End Using
                End Using

                cnConnection.Close()
            End Using
        End SyncLock

        Return dtEntries
    End Function

    ''' <summary>
    ''' Removes the given entry from the local data store.
    ''' </summary>
    Private Sub RemoveEntry(intEntryID As Integer)
        Log.LogTrace("Removing pending upload from local data store")

        SyncLock m_objSyncObject

            Using cnConnection As New SqlCeConnection(ConnectionString)
                cnConnection.Open()

                ' Delete the entry
                Dim strSQL As String
                strSQL = "DELETE FROM [Movements] WHERE [EntryID] = @EntryID;"
                Using cmdDelete As New SqlCeCommand(strSQL, cnConnection)
                    ' Deletes exactly one uploaded row by its key; it is called only after that
                    ' row's remote insert succeeds.
                    cmdDelete.Parameters.Add("@EntryID", SqlDbType.Int).Value = intEntryID
                    cmdDelete.ExecuteNonQuery()
                End Using

                cnConnection.Close()
            End Using
        End SyncLock
    End Sub

    Private Sub UploadEntry(drEntry As DataRow)
        Log.LogTrace("Uploading movement to external database")

        ' A new connection to the external server is opened for each entry and closed after its
        ' single insert.
        Using cnConnection As New SqlConnection(Settings.CleartextConnectionString)
            cnConnection.Open()

            Dim strSQL As String

            ' Insert row into movement table
            strSQL = "INSERT INTO [RTX_SIMS_TRAN_MOVEMENTS] ([RFID], [STARTDATE], [STARTLOCATION], [STARTHEIGHT], [ENDDATE], [ENDLOCATION], [ENDHEIGHT], [PROCESSEDDATE]) VALUES (@RFID, @STARTDATE, @STARTLOCATION, @STARTHEIGHT, @ENDDATE, @ENDLOCATION, @ENDHEIGHT, @PROCESSEDDATE);"
            Using cmdInsert As New SqlCommand(strSQL, cnConnection)
                ' Local NVARCHAR values are sent as VarChar with the same lengths, 50 for RFID and
                ' 20 for locations. The FLOAT heights are sent as Decimal.
                cmdInsert.Parameters.Add("@RFID", SqlDbType.VarChar, 50).Value = drEntry("RFID")
                cmdInsert.Parameters.Add("@STARTDATE", SqlDbType.DateTime).Value = drEntry("STARTDATE")
                cmdInsert.Parameters.Add("@STARTLOCATION", SqlDbType.VarChar, 20).Value = drEntry("STARTLOCATION")
                cmdInsert.Parameters.Add("@STARTHEIGHT", SqlDbType.Decimal).Value = drEntry("STARTHEIGHT")
                cmdInsert.Parameters.Add("@ENDDATE", SqlDbType.DateTime).Value = drEntry("ENDDATE")
                cmdInsert.Parameters.Add("@ENDLOCATION", SqlDbType.VarChar, 20).Value = drEntry("ENDLOCATION")
                cmdInsert.Parameters.Add("@ENDHEIGHT", SqlDbType.Decimal).Value = drEntry("ENDHEIGHT")
                ' PROCESSEDDATE is always sent as NULL.
                cmdInsert.Parameters.Add("@PROCESSEDDATE", SqlDbType.DateTime).Value = DBNull.Value
                cmdInsert.ExecuteNonQuery()
            End Using

            ' Close
            cnConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Uploads a record to the server.
    ''' </summary>
    Private Sub UploadEntries()
        ' Reads inside the lock and uploads outside it, so StartMove and EndMove are not blocked
        ' by the external server.
        Dim dtEntries As DataTable = GetEntriesPendingUpload()
        Log.LogTrace(dtEntries.Rows.Count & " movement(s) to upload.")

        ' Upload entries to the server
        For Each drEntry As DataRow In dtEntries.Rows
            ' Each entry has its own try block, so one failure is logged and the loop moves on. A
            ' row whose upload fails stays local with Active = 0 and is tried again on the next
            ' trigger. Removal comes after upload, so a failed upload never loses the local row.
            ' If only the removal fails, the row is sent again on a later pass.
            Try
                Log.LogTrace("Uploading movement ID " & CInt(drEntry("EntryID")) & "...")
                UploadEntry(drEntry)

                Log.LogTrace("Removing movement ID " & CInt(drEntry("EntryID")) & "...")
                RemoveEntry(CInt(drEntry("EntryID")))

                Log.LogTrace("Upload successful.")

            Catch ex As Exception
                Log.LogException("Upload threw an error.", ex)
            End Try
        Next

        Log.LogTrace("All uploads complete.")
    End Sub

    ''' <summary>
    ''' Uploads any pending records to the server.
    ''' </summary>
    Private Sub UploadThreadProc()
        Try
            Log.LogTrace("Upload thread started.")

            While True

                ' Wait until we are triggered
                Dim index As Integer = WaitHandle.WaitAny(New WaitHandle() {m_mreExitTrigger, m_areUploadTrigger})
                If index = 0 Then
                    Log.LogTrace("Upload thread stopping.")
                    Return
                End If

                ' Upload
                Log.LogTrace("Upload triggered.")
                ' This inner catch keeps the thread alive after errors in a pass, for example when
                ' the external server cannot be reached.
                Try
                    UploadEntries()
                Catch ex As Exception
                    Log.LogException("Non-fatal exception in upload thread.", ex)
                End Try
            End While

        Catch ex As Exception
            ' Reached only by errors outside the inner try, such as a failure in WaitAny or in
            ' logging. The thread ends, and the whole application is closed after a message box.
            Log.LogException("Fatal exception in upload thread.", ex)
            MsgBox("Fatal exception in local data store." & vbCrLf & vbCrLf & _
                    ex.GetType().Name & ": " & ex.Message & vbCrLf & vbCrLf & _
                    "Applicaiton will now exit.", MsgBoxStyle.Critical, "Error")
            Application.Exit()
        End Try
    End Sub

#End Region

#Region "IDisposable implementation"

    Private m_blnDisposed As Boolean

    ''' <summary>
    ''' Stops the upload thread only by signalling the exit event. It does not wait for a pass
    ''' already running, and it does not dispose the wait handles.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.m_blnDisposed Then
            If disposing Then

                ' Dispose managed resources.
                m_mreExitTrigger.Set()
            End If

            ' Note that this is not thread safe.
        End If

        ' The flag is set on every call, so a second Dispose does nothing.
        Me.m_blnDisposed = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' There is no finalizer work to skip, but this follows the standard dispose pattern for
        ' derived types.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
