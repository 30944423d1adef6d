' Stand-in for the Microsoft Jet 4.0 OLE DB provider (Provider=Microsoft.Jet.OLEDB.4.0): the engine
' that the System.Data.OleDb classes of OleDb.vb, and ADODB and ADOX here, hand on to. A database
' file (.mdb, .src) is a SQLite file under its own name, reached through Mono.Data.Sqlite; the Jet
' SQL the program issues is translated by JetSql. With Extended Properties 'text;HDR=Yes' the Data
' Source is a folder and each CSV file in it is a table (the Jet text driver, JetText).
'
' How a project joins it (System.Data.OleDb comes from OleDb.vb, compiled into the project, so VB
' takes it over the framework's classes; the engine is this assembly):
'   <Compile Include="..\stubs\Jet\OleDb.vb" Link="OleDb.vb" />
'   <ProjectReference Include="..\stubs\Jet\Jet.vbproj" />
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.Jet

    ''' <summary>A Jet connection: a SQLite file, or with the text driver a folder of CSV files.</summary>
    Public Class JetConnection
        Inherits DbConnection

        Private _connectionString As String = String.Empty
        Private _state As ConnectionState = ConnectionState.Closed
        Private _sqlite As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(value As String)
                _connectionString = If(value, String.Empty)
            End Set
        End Property

        ''' <summary>The Data Source of the connection string, with '/' for '\'.</summary>
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return JetPath.Normalize(Setting(_connectionString, "Data Source"))
            End Get
        End Property

        ''' <summary>True for the text driver (Extended Properties 'text;...').</summary>
        Public ReadOnly Property IsText As Boolean
            Get
                Return Setting(_connectionString, "Extended Properties").Trim().StartsWith("text", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return _state
            End Get
        End Property

        ''' <summary>The open SQLite connection (Nothing for the text driver).</summary>
        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                Return _sqlite
            End Get
        End Property

        Public Overrides Sub Open()
            If _state = ConnectionState.Open Then Throw New InvalidOperationException("The connection is already open.")
            Dim path As String = JetPath.Resolve(DataSource)
            If IsText Then
                If Not Directory.Exists(path) Then Throw New JetException("'" & DataSource & "' is not a valid path.")
            Else
                If Not File.Exists(path) Then Throw New JetException("Could not find file '" & DataSource & "'.")
                _sqlite = OpenSqlite(path)
            End If
            _state = ConnectionState.Open
        End Sub

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(JetFormat))
            SqliteFunction.RegisterFunction(GetType(JetTextCollation))
        End Sub

        Friend Shared Function OpenSqlite(path As String) As SqliteConnection
            ' Mono.Data.Sqlite sets the journal mode on each opening (Delete unless told): kept as the
            ' database was created, write-ahead, so that a reader and a writer on two connections go
            ' on together as Jet allows.
            Dim cn As New SqliteConnection("Data Source=" & path & ";Version=3;Journal Mode=WAL")
            cn.Open()
            Using cmd As SqliteCommand = cn.CreateCommand()
                cmd.CommandText = "PRAGMA busy_timeout=10000; PRAGMA synchronous=NORMAL"
                cmd.ExecuteNonQuery()
            End Using
            Return cn
        End Function

        Public Overrides Sub Close()
            If _sqlite IsNot Nothing Then
                _sqlite.Dispose()
                _sqlite = Nothing
            End If
            _state = ConnectionState.Closed
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New JetTransaction(Me)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New JetCommand(String.Empty, Me)
        End Function

        ''' <summary>A value of an OLE DB connection string ("key = value; ..."), '' when absent.</summary>
        Public Shared Function Setting(connectionString As String, key As String) As String
            For Each part As String In SplitSettings(If(connectionString, String.Empty))
                Dim eq As Integer = part.IndexOf("="c)
                If eq > 0 AndAlso String.Equals(part.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Dim value As String = part.Substring(eq + 1).Trim()
                    If value.Length >= 2 AndAlso (value(0) = "'"c OrElse value(0) = """"c) AndAlso value(value.Length - 1) = value(0) Then value = value.Substring(1, value.Length - 2)
                    Return value
                End If
            Next
            Return String.Empty
        End Function

        ' Splits on ';' outside quotes, so that Extended Properties='text;HDR=Yes' stays whole.
        Private Shared Iterator Function SplitSettings(s As String) As IEnumerable(Of String)
            Dim start As Integer = 0
            Dim quote As Char = Nothing
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If quote <> Nothing Then
                    If c = quote Then quote = Nothing
                ElseIf c = "'"c OrElse c = """"c Then
                    quote = c
                ElseIf c = ";"c Then
                    Yield s.Substring(start, i - start)
                    start = i + 1
                End If
            Next
            Yield s.Substring(start)
        End Function
    End Class

    ''' <summary>A transaction: the SQLite file's own, so every command on the connection is in it.</summary>
    Public Class JetTransaction
        Inherits DbTransaction

        Private ReadOnly _connection As JetConnection
        Private ReadOnly _sqlite As SqliteTransaction

        Public Sub New(connection As JetConnection)
            If connection.Sqlite Is Nothing Then Throw New InvalidOperationException("The transaction requires an open database connection.")
            _connection = connection
            _sqlite = connection.Sqlite.BeginTransaction()
        End Sub

        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
        End Property

        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return _sqlite.IsolationLevel
            End Get
        End Property

        Public Overrides Sub Commit()
            _sqlite.Commit()
        End Sub

        Public Overrides Sub Rollback()
            _sqlite.Rollback()
        End Sub
    End Class

    ''' <summary>An error of the Jet stand-in, with the provider's HRESULT where the code tests it.</summary>
    Public Class JetException
        Inherits Runtime.InteropServices.ExternalException

        Public Sub New(message As String, Optional hresult As Integer = &H80004005)
            MyBase.New(message, hresult)
        End Sub
    End Class

    ''' <summary>Paths as the program writes them (backslashes, any case) turned into real ones.</summary>
    Public Module JetPath

        Public Function Normalize(path As String) As String
            Return If(path, String.Empty).Trim().Replace("\"c, "/"c)
        End Function

        ''' <summary>Each part of the path matched case-insensitively when it is not there as written.</summary>
        Public Function Resolve(path As String) As String
            Return ExactCase(Normalize(path))
        End Function

        Private Function ExactCase(path As String) As String
            Dim parts() As String = path.Split("/"c)
            Dim current As String = If(path.StartsWith("/"), "/", Directory.GetCurrentDirectory())
            Dim result As String = If(path.StartsWith("/"), "", Nothing)
            For Each part As String In parts
                If part.Length = 0 OrElse part = "." Then Continue For
                Dim found As String = part
                If part <> ".." AndAlso Directory.Exists(current) Then
                    For Each entry As String In Directory.GetFileSystemEntries(current)
                        Dim name As String = IO.Path.GetFileName(entry)
                        If name = part Then found = name : Exit For
                        If String.Equals(name, part, StringComparison.OrdinalIgnoreCase) Then found = name
                    Next
                End If
                current = IO.Path.Combine(current, found)
                result = If(result Is Nothing, found, result & "/" & found)
            Next
            Return If(result, String.Empty)
        End Function
    End Module

End Namespace
