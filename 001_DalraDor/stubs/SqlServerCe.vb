' Stand-in for SQL Server Compact (System.Data.SqlServerCe), which can't be had here. It holds only
' the members clsDataStore calls and hands the work on to SQLite through Mono.Data.Sqlite. The few
' SQL Server Compact forms that clsDataStore's SQL uses are turned into SQLite's. As in SQL Server
' Compact, a transaction holds only the commands given it; any other command runs in autocommit mode.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace System.Data.SqlServerCe

    ''' <summary>
    ''' Helpers that the other classes call before any SQLite object is made: one pulls the file
    ''' path out of a connection string, and the other rewrites SQL text into forms SQLite accepts.
    ''' </summary>
    Friend Module SqlCeTranslation

        ''' <summary>The database file named by a "Data Source = file;" connection string.</summary>
        Public Function DataSource(strConnectionString As String) As String
            ' DbConnectionStringBuilder parses the key=value pairs and matches keys without regard
            ' to case, so "data source = DataStore.sdf;" yields DataStore.sdf.
            Dim csbBuilder As New DbConnectionStringBuilder()
            csbBuilder.ConnectionString = strConnectionString
            Return CStr(csbBuilder("Data Source"))
        End Function

        ''' <summary>Rewrites an IDENTITY key, @@IDENTITY and INFORMATION_SCHEMA.TABLES.</summary>
        Public Function ToSqlite(strSQL As String) As String
            ' For example, "ID INT IDENTITY NOT NULL PRIMARY KEY" becomes "ID INTEGER PRIMARY KEY
            ' AUTOINCREMENT NOT NULL", because SQLite numbers rows automatically only for a column
            ' typed exactly INTEGER PRIMARY KEY. The \s+ lets any spacing match, and \b stops a
            ' longer word such as POINT from matching.
            strSQL = Regex.Replace(strSQL, "\bINT\s+IDENTITY\s+NOT\s+NULL\s+PRIMARY\s+KEY\b", "INTEGER PRIMARY KEY AUTOINCREMENT NOT NULL", RegexOptions.IgnoreCase)
            ' last_insert_rowid() reports the last insert on the same SQLite connection. The query
            ' that reads the new id must therefore run on the connection that did the insert,
            ' which means the transaction's connection when the insert was given one.
            strSQL = Regex.Replace(strSQL, "@@IDENTITY", "last_insert_rowid()", RegexOptions.IgnoreCase)
            ' Only the table and the left side of the comparison are rewritten. "FROM
            ' INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'Movements'" becomes "FROM
            ' sqlite_master WHERE type = 'table' AND name = 'Movements'", and the operator and
            ' value stay as they were.
            strSQL = Regex.Replace(strSQL, "INFORMATION_SCHEMA\.TABLES\s+WHERE\s+TABLE_NAME\b", "sqlite_master WHERE type = 'table' AND name", RegexOptions.IgnoreCase)
            Return strSQL
        End Function
    End Module

    Public Class SqlCeEngine
        Implements IDisposable

        ''' <summary>
        ''' Kept only so CreateDatabase can take the file path from it later.
        ''' </summary>
        Private m_strConnectionString As String

        Public Sub New(strConnectionString As String)
            m_strConnectionString = strConnectionString
        End Sub

        Public Sub CreateDatabase()
            ' Creates an empty file at the path; SQLite reads an empty file as a database with no
            ' tables.
            SqliteConnection.CreateFile(DataSource(m_strConnectionString))
        End Sub

        ''' <summary>
        ''' Nothing is held open between calls, so there is nothing to release.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class SqlCeConnection
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection

        Public Sub New(strConnectionString As String)
            ' The string is rebuilt with Data Source only, so any other keys in the SQL Server
            ' Compact string never reach SQLite.
            Connection = New SqliteConnection("Data Source=" & DataSource(strConnectionString))
        End Sub

        Public Sub Open()
            Connection.Open()
        End Sub

        Public Sub Close()
            Connection.Close()
        End Sub

        Public Function BeginTransaction() As SqlCeTransaction
            ' The transaction opens its own connection from this connection's string, so this
            ' connection stays in autocommit. Only commands built with the transaction take part
            ' in it.
            Return New SqlCeTransaction(Connection.ConnectionString)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Connection.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' Runs on a connection of its own to the same file, so that commands not given it stay outside.
    ''' </summary>
    Public Class SqlCeTransaction
        Implements IDisposable

        Friend ReadOnly Connection As SqliteConnection
        Private m_stTransaction As SqliteTransaction

        Friend Sub New(strConnectionString As String)
            Connection = New SqliteConnection(strConnectionString)
            ' Opened here because BeginTransaction needs an open connection.
            Connection.Open()
            ' Deferred: the file is locked from the transaction's first write on, not before.
            m_stTransaction = Connection.BeginTransaction(IsolationLevel.ReadCommitted)
        End Sub

        Public Sub Commit()
            ' Commit and Rollback leave the connection open; Dispose closes it.
            m_stTransaction.Commit()
        End Sub

        Public Sub Rollback()
            m_stTransaction.Rollback()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The transaction is released before the connection it runs on.
            m_stTransaction.Dispose()
            Connection.Dispose()
        End Sub
    End Class

    Public Class SqlCeParameterCollection

        ''' <summary>
        ''' Parameters added through this collection go straight into this SQLite command.
        ''' </summary>
        Private m_scCommand As SqliteCommand

        Friend Sub New(scCommand As SqliteCommand)
            m_scCommand = scCommand
        End Sub

        Public Function Add(strName As String, sdtType As SqlDbType) As DbParameter
            Dim spParameter As New SqliteParameter(strName)
            ' Maps the three SQL types that get their own case; for example, SqlDbType.Int becomes
            ' DbType.Int32, and any other type, NVarChar included, becomes DbType.String.
            Select Case sdtType
                Case SqlDbType.Int
                    spParameter.DbType = DbType.Int32
                Case SqlDbType.Float
                    spParameter.DbType = DbType.Double
                Case SqlDbType.DateTime
                    spParameter.DbType = DbType.DateTime
                Case Else
                    spParameter.DbType = DbType.String
            End Select
            ' Added to the command and also returned, so the caller can set Value on the same
            ' object the command will bind.
            m_scCommand.Parameters.Add(spParameter)
            Return spParameter
        End Function

        Public Function Add(strName As String, sdtType As SqlDbType, intSize As Integer) As DbParameter
            Dim spParameter As DbParameter = Add(strName, sdtType)
            ' Size is set after the type mapping, on the SQLite parameter itself.
            spParameter.Size = intSize
            Return spParameter
        End Function

        Default Public ReadOnly Property Item(strName As String) As DbParameter
            Get
                ' Looks the parameter up by the name given to Add.
                Return m_scCommand.Parameters(strName)
            End Get
        End Property
    End Class

    Public Class SqlCeCommand
        Implements IDisposable

        Friend ReadOnly Command As SqliteCommand
        Private m_spcParameters As SqlCeParameterCollection

        Public Sub New(strSQL As String, sccConnection As SqlCeConnection)
            ' The SQL is translated once, here, and the command starts out bound to the caller's
            ' connection.
            Command = New SqliteCommand(ToSqlite(strSQL), sccConnection.Connection)
            m_spcParameters = New SqlCeParameterCollection(Command)
        End Sub

        ''' <summary>A command given a transaction runs on the transaction's connection.</summary>
        Public Sub New(strSQL As String, sccConnection As SqlCeConnection, sctTransaction As SqlCeTransaction)
            Me.New(strSQL, sccConnection)
            ' The command is moved onto the transaction's connection. Because SQLite keeps
            ' transactions per connection, this is what makes the command part of the transaction.
            Command.Connection = sctTransaction.Connection
        End Sub

        Public ReadOnly Property Parameters As SqlCeParameterCollection
            Get
                Return m_spcParameters
            End Get
        End Property

        Public Function ExecuteNonQuery() As Integer
            Return Command.ExecuteNonQuery()
        End Function

        Public Function ExecuteScalar() As Object
            Return Command.ExecuteScalar()
        End Function

        Public Function ExecuteReader() As SqlCeDataReader
            ' The SQLite reader is wrapped; disposing the wrapper disposes the reader.
            Return New SqlCeDataReader(Command.ExecuteReader())
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Command.Dispose()
        End Sub
    End Class

    Public Class SqlCeDataReader
        Implements IDisposable

        Private m_sdrReader As SqliteDataReader

        Friend Sub New(sdrReader As SqliteDataReader)
            m_sdrReader = sdrReader
        End Sub

        Public Function Read() As Boolean
            Return m_sdrReader.Read()
        End Function

        Default Public ReadOnly Property Item(strName As String) As Object
            Get
                Return m_sdrReader(strName)
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            m_sdrReader.Dispose()
        End Sub
    End Class

    Public Class SqlCeDataAdapter
        Implements IDisposable

        Private m_sdaAdapter As SqliteDataAdapter

        Public Sub New(sccCommand As SqlCeCommand)
            ' The adapter reuses the wrapped command, so its SQL is already translated and its
            ' connection already chosen.
            m_sdaAdapter = New SqliteDataAdapter(sccCommand.Command)
        End Sub

        Public Function Fill(dtTable As DataTable) As Integer
            Return m_sdaAdapter.Fill(dtTable)
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            m_sdaAdapter.Dispose()
        End Sub
    End Class
End Namespace
