' Part of the Jet 4.0 stand-in (see JetConnection.vb): commands, their ? parameters, the data
' reader and the data adapter, handing on to Mono.Data.Sqlite.
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.Jet

    Public Class JetCommand
        Inherits DbCommand

        Private ReadOnly _parameters As New JetParameterCollection
        Private _connection As JetConnection

        Public Sub New()
        End Sub

        Public Sub New(commandText As String, connection As JetConnection)
            Me.CommandText = commandText
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String = String.Empty
        Public Overrides Property CommandTimeout As Integer = 30
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource = UpdateRowSource.None
        ''' <summary>
        ''' The transaction set here is stored and never read. A command runs inside whatever SQLite
        ''' transaction its connection has open, and nothing checks that the command was given the
        ''' connection's pending transaction. OleDbCommand throws InvalidOperationException in that
        ''' case.
        ''' </summary>
        Protected Overrides Property DbTransaction As DbTransaction

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(value As DbConnection)
                _connection = DirectCast(value, JetConnection)
            End Set
        End Property

        Public Shadows ReadOnly Property Parameters As JetParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        ''' <summary>
        ''' Cancel has an empty body, so a running command is not stopped; OleDbCommand.Cancel asks
        ''' the provider to cancel it.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare has an empty body and checks nothing, whereas OleDbCommand.Prepare throws
        ''' InvalidOperationException when the connection is not set or not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New JetParameter()
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Dim memory As SqliteConnection = Nothing
            Try
                Using cmd As SqliteCommand = BuildSqlite(memory)
                    Return Run(Function() cmd.ExecuteNonQuery())
                End Using
            Finally
                If memory IsNot Nothing Then memory.Dispose()
            End Try
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Dim memory As SqliteConnection = Nothing
            Try
                Using cmd As SqliteCommand = BuildSqlite(memory)
                    Return Run(Function() cmd.ExecuteScalar())
                End Using
            Finally
                If memory IsNot Nothing Then memory.Dispose()
            End Try
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Dim memory As SqliteConnection = Nothing
            Dim cmd As SqliteCommand = BuildSqlite(memory)
            Dim inner As SqliteDataReader = Run(Function() cmd.ExecuteReader())
            ' CloseConnection is the only behavior flag that takes effect. With SchemaOnly the
            ' query still runs and returns its rows, whereas OleDb then gives column information
            ' without rows.
            Return New JetDataReader(inner, cmd, memory, If((behavior And CommandBehavior.CloseConnection) <> 0, _connection, Nothing))
        End Function

        ' The translated statement on the connection's SQLite file, or for the text driver on an
        ' in-memory database loaded with the CSV files it names; the ? markers bound in order.
        Private Function BuildSqlite(ByRef memory As SqliteConnection) As SqliteCommand
            If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The command requires an open and available Connection.")
            End If
            Dim markers As Integer
            Dim sql As String = JetSql.Translate(CommandText, markers)
            Dim target As SqliteConnection = _connection.Sqlite
            If _connection.IsText Then
                memory = JetText.Load(JetPath.Resolve(_connection.DataSource), sql)
                target = memory
            Else
                sql = AttachExternal(sql, target)
            End If
            Dim cmd As SqliteCommand = target.CreateCommand()
            cmd.CommandText = sql
            For i As Integer = 0 To markers - 1
                If i >= _parameters.Count Then Throw New JetException("No value given for one or more required parameters.", &H80040E10)
                Dim value As Object = _parameters(i).Value
                ' A Boolean given to a parameter typed as text is stored as its text, as OleDb converts it.
                If TypeOf value Is Boolean AndAlso _parameters.Item(i).IsText Then value = value.ToString()
                cmd.Parameters.Add(New SqliteParameter("@jp" & i, SqliteValue(value)))
            Next
            Return cmd
        End Function

        ' Jet's "FROM table [alias] IN database" (a path as the program writes it, from its current
        ' folder; quoted, it may hold spaces): that database is attached to the connection (unless it
        ' is the connection's own) and its table named through it.
        Private Shared Function AttachExternal(sql As String, cn As SqliteConnection) As String
            Return Regex.Replace(sql, "(\[[^\]]+\]|\w+)((?:\s+AS)?\s+\w+)?\s+IN\s+(?:'([^']+\.(?:mdb|src))'|([^\s'()]+\.(?:mdb|src)))",
                Function(m)
                    Dim file As String = Path.GetFullPath(JetPath.Resolve(m.Groups(3).Value & m.Groups(4).Value))
                    Dim schema As String = Nothing
                    Dim count As Integer = 0
                    Using list As SqliteCommand = cn.CreateCommand()
                        list.CommandText = "PRAGMA database_list"
                        Using reader As SqliteDataReader = list.ExecuteReader()
                            While reader.Read()
                                count += 1
                                If Convert.ToString(reader(2)) = file Then schema = reader.GetString(1)
                            End While
                        End Using
                    End Using
                    If schema Is Nothing Then
                        schema = "jet" & count
                        Using attach As SqliteCommand = cn.CreateCommand()
                            attach.CommandText = "ATTACH DATABASE @file AS " & schema
                            attach.Parameters.Add(New SqliteParameter("@file", file))
                            attach.ExecuteNonQuery()
                        End Using
                    End If
                    Return schema & "." & m.Groups(1).Value & m.Groups(2).Value
                End Function, RegexOptions.IgnoreCase)
        End Function

        Friend Shared Function SqliteValue(value As Object) As Object
            If value Is Nothing Then Return DBNull.Value
            If TypeOf value Is [Enum] Then Return Convert.ToInt64(value)
            If TypeOf value Is Char Then Return value.ToString()
            Return value
        End Function

        ''' <summary>Runs a SQLite call, reporting its errors as Jet's where the code tests them.</summary>
        Friend Shared Function Run(Of T)(action As Func(Of T)) As T
            Try
                Return action()
            Catch ex As SqliteException
                If ex.Message.Contains("no such column") Then Throw New JetException("No value given for one or more required parameters. (" & ex.Message & ")", &H80040E10)
                Throw New JetException(ex.Message)
            End Try
        End Function
    End Class

    Public Class JetParameter
        Inherits DbParameter

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        Public Sub New(name As String, type As OleDbType, Optional size As Integer = 0, Optional sourceColumn As String = Nothing)
            ParameterName = name
            OleDbType = type
            IsText = Array.IndexOf({OleDbType.Char, OleDbType.VarChar, OleDbType.LongVarChar, OleDbType.WChar, OleDbType.VarWChar, OleDbType.LongVarWChar, OleDbType.BSTR}, type) >= 0
            Me.Size = size
            Me.SourceColumn = sourceColumn
        End Sub

        ''' <summary>
        ''' OleDbType and DbType are kept apart here: setting one leaves the other as it was, and
        ''' only the typed constructor sets IsText. In OleDbParameter, setting either type also sets
        ''' the other.
        ''' </summary>
        Public Property OleDbType As OleDbType = OleDbType.VarWChar
        ' Made with a text type; else the type follows the value.
        Friend Property IsText As Boolean
        Public Overrides Property DbType As DbType = DbType.String
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String = String.Empty
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String = String.Empty
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion = DataRowVersion.Current
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
            DbType = DbType.String
        End Sub
    End Class

    ''' <summary>The parameters, bound to the ? markers by position as Jet does; names are labels.</summary>
    Public Class JetParameterCollection
        Inherits DbParameterCollection

        Private ReadOnly _items As New List(Of JetParameter)

        Public Overloads Function Add(parameter As JetParameter) As JetParameter
            ' No check is made here: Nothing, or a parameter already in this or another
            ' collection, is simply added. OleDbParameterCollection refuses the first with
            ' ArgumentNullException and the second with ArgumentException.
            _items.Add(parameter)
            Return parameter
        End Function

        Public Overloads Function Add(name As String, type As OleDbType, Optional size As Integer = 0, Optional sourceColumn As String = Nothing) As JetParameter
            Return Add(New JetParameter(name, type, size, sourceColumn))
        End Function

        Public Function AddWithValue(name As String, value As Object) As JetParameter
            Return Add(New JetParameter(name, value))
        End Function

        Public Overrides Function Add(value As Object) As Integer
            Add(DirectCast(value, JetParameter))
            Return _items.Count - 1
        End Function

        Public Shadows Property Item(index As Integer) As JetParameter
            Get
                Return _items(index)
            End Get
            Set(value As JetParameter)
                _items(index) = value
            End Set
        End Property

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return _items
            End Get
        End Property

        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub

        Public Overrides Sub Clear()
            _items.Clear()
        End Sub

        Public Overrides Function Contains(value As Object) As Boolean
            Return _items.Contains(TryCast(value, JetParameter))
        End Function

        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function

        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(_items, ICollection).CopyTo(array, index)
        End Sub

        Public Overrides Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Overrides Function IndexOf(value As Object) As Integer
            Return _items.IndexOf(TryCast(value, JetParameter))
        End Function

        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return _items.FindIndex(Function(p) String.Equals(p.ParameterName, parameterName, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Overrides Sub Insert(index As Integer, value As Object)
            _items.Insert(index, DirectCast(value, JetParameter))
        End Sub

        Public Overrides Sub Remove(value As Object)
            _items.Remove(TryCast(value, JetParameter))
        End Sub

        Public Overrides Sub RemoveAt(index As Integer)
            _items.RemoveAt(index)
        End Sub

        Public Overrides Sub RemoveAt(parameterName As String)
            ' A name that is not found gives index -1, so the list throws
            ' ArgumentOutOfRangeException; OleDbParameterCollection throws
            ' IndexOutOfRangeException for an unknown name.
            RemoveAt(IndexOf(parameterName))
        End Sub

        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return _items(index)
        End Function

        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return _items(IndexOf(parameterName))
        End Function

        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            _items(index) = DirectCast(value, JetParameter)
        End Sub

        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            _items(IndexOf(parameterName)) = DirectCast(value, JetParameter)
        End Sub
    End Class

    ''' <summary>The rows of a query; closing it frees the statement (and its text-driver database).</summary>
    Public Class JetDataReader
        Inherits DbDataReader

        Private _inner As SqliteDataReader
        Private _command As SqliteCommand
        Private _memory As SqliteConnection
        Private _closeConnection As JetConnection

        Friend Sub New(inner As SqliteDataReader, command As SqliteCommand, memory As SqliteConnection, closeConnection As JetConnection)
            _inner = inner
            _command = command
            _memory = memory
            _closeConnection = closeConnection
        End Sub

        ''' <summary>Takes over another reader (for the OleDbDataReader of a project).</summary>
        Protected Sub New(other As JetDataReader)
            Me.New(other._inner, other._command, other._memory, other._closeConnection)
        End Sub

        Public Overrides Sub Close()
            If _inner Is Nothing Then Return
            _inner.Close()
            _command.Dispose()
            If _memory IsNot Nothing Then _memory.Dispose()
            If _closeConnection IsNot Nothing Then _closeConnection.Close()
            _inner = Nothing
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Close()
            MyBase.Dispose(disposing)
        End Sub

        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return _inner Is Nothing
            End Get
        End Property

        Public Overrides Function Read() As Boolean
            Return _inner.Read()
        End Function

        Public Overrides Function NextResult() As Boolean
            Return False
        End Function

        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return _inner.HasRows
            End Get
        End Property

        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return _inner.FieldCount
            End Get
        End Property

        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return 0
            End Get
        End Property

        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return _inner.RecordsAffected
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(ordinal As Integer) As Object
            Get
                Return GetValue(ordinal)
            End Get
        End Property

        Default Public Overloads Overrides ReadOnly Property Item(name As String) As Object
            Get
                Return GetValue(GetOrdinal(name))
            End Get
        End Property

        Public Overrides Function GetName(ordinal As Integer) As String
            Return _inner.GetName(ordinal)
        End Function

        Public Overrides Function GetOrdinal(name As String) As Integer
            Return _inner.GetOrdinal(name)
        End Function

        Public Overrides Function GetDataTypeName(ordinal As Integer) As String
            Return _inner.GetDataTypeName(ordinal)
        End Function

        ' SQLite's integers are Int64; Jet's (Integer, Count) are Int32.
        Public Overrides Function GetFieldType(ordinal As Integer) As Type
            Dim type As Type = _inner.GetFieldType(ordinal)
            Return If(type Is GetType(Long), GetType(Integer), type)
        End Function

        Public Overrides Function GetSchemaTable() As DataTable
            Return _inner.GetSchemaTable()
        End Function

        Public Overrides Function GetValue(ordinal As Integer) As Object
            Dim value As Object
            Try
                value = _inner.GetValue(ordinal)
            Catch ex As FormatException
                ' Jet turns a date written as text ("12/14/2026 3:31:49 PM") into a date; SQLite keeps the text.
                Return Date.Parse(_inner.GetString(ordinal), Globalization.CultureInfo.GetCultureInfo("en-US"))
            End Try
            ' Any integer in Int32 range comes back as Integer whatever the column's type, so a
            ' Byte or SMALLINT field arrives as Integer, where OleDb gives Byte or Short. A value
            ' outside that range stays Long.
            If TypeOf value Is Long AndAlso CLng(value) >= Integer.MinValue AndAlso CLng(value) <= Integer.MaxValue Then Return CInt(value)
            Return value
        End Function

        Public Overrides Function GetValues(values() As Object) As Integer
            Dim n As Integer = Math.Min(values.Length, FieldCount)
            For i As Integer = 0 To n - 1
                values(i) = GetValue(i)
            Next
            Return n
        End Function

        Public Overrides Function IsDBNull(ordinal As Integer) As Boolean
            Return _inner.IsDBNull(ordinal)
        End Function

        Public Overrides Function GetString(ordinal As Integer) As String
            Return DirectCast(GetValue(ordinal), String)
        End Function

        Public Overrides Function GetBoolean(ordinal As Integer) As Boolean
            Return Convert.ToBoolean(GetValue(ordinal))
        End Function

        Public Overrides Function GetByte(ordinal As Integer) As Byte
            Return Convert.ToByte(GetValue(ordinal))
        End Function

        Public Overrides Function GetBytes(ordinal As Integer, dataOffset As Long, buffer() As Byte, bufferOffset As Integer, length As Integer) As Long
            Return _inner.GetBytes(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetChar(ordinal As Integer) As Char
            Return Convert.ToChar(GetValue(ordinal))
        End Function

        Public Overrides Function GetChars(ordinal As Integer, dataOffset As Long, buffer() As Char, bufferOffset As Integer, length As Integer) As Long
            Return _inner.GetChars(ordinal, dataOffset, buffer, bufferOffset, length)
        End Function

        Public Overrides Function GetDateTime(ordinal As Integer) As Date
            Return Convert.ToDateTime(GetValue(ordinal))
        End Function

        Public Overrides Function GetDecimal(ordinal As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(ordinal))
        End Function

        Public Overrides Function GetDouble(ordinal As Integer) As Double
            Return Convert.ToDouble(GetValue(ordinal))
        End Function

        Public Overrides Function GetFloat(ordinal As Integer) As Single
            Return Convert.ToSingle(GetValue(ordinal))
        End Function

        Public Overrides Function GetGuid(ordinal As Integer) As Guid
            Return DirectCast(GetValue(ordinal), Guid)
        End Function

        Public Overrides Function GetInt16(ordinal As Integer) As Short
            Return Convert.ToInt16(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt32(ordinal As Integer) As Integer
            Return Convert.ToInt32(GetValue(ordinal))
        End Function

        Public Overrides Function GetInt64(ordinal As Integer) As Long
            Return Convert.ToInt64(GetValue(ordinal))
        End Function

        Public Overrides Function GetEnumerator() As IEnumerator
            Return New DbEnumerator(Me)
        End Function
    End Class

    ''' <summary>Fill through DbDataAdapter; a project's OleDbDataAdapter sets its typed commands.</summary>
    Public Class JetDataAdapter
        Inherits DbDataAdapter
    End Class

End Namespace
