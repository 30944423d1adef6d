' Stand-in for ADO (COM ADODB 2.x) over the Jet 4.0 stand-in (see JetConnection.vb): Connection,
' Recordset, Field(s), Command and Parameter(s), created by CreateObject("ADODB.…") through their
' ProgIds; only the members the program calls. A Recordset reads its rows at Open (a client-side
' snapshot); AddNew ... Update inserts the new row into the table the query reads.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports Jet

Namespace Global.ADODB

    <ProgId("ADODB.Connection"), ComVisible(True)>
    Public Class Connection
        Friend Jet As JetConnection

        Public Property Provider As String = "MSDASQL"
        Public Property ConnectionString As String = String.Empty
        Public Property CursorLocation As Integer = 2

        ''' <summary>1 (adStateOpen) when open, else 0 (adStateClosed).</summary>
        Public ReadOnly Property State As Integer
            Get
                Return If(Jet IsNot Nothing AndAlso Jet.State = ConnectionState.Open, 1, 0)
            End Get
        End Property

        ''' <summary>A bare path is the Data Source of the Provider already set.</summary>
        Public Sub Open(Optional ConnectionString As String = Nothing, Optional UserID As String = Nothing, Optional Password As String = Nothing, Optional Options As Integer = -1)
            If Not String.IsNullOrEmpty(ConnectionString) Then Me.ConnectionString = ConnectionString
            If Me.ConnectionString.IndexOf("="c) < 0 Then Me.ConnectionString = "Provider=" & Provider & ";Data Source=" & Me.ConnectionString
            Dim cn As New JetConnection(Me.ConnectionString)
            cn.Open()
            Jet = cn
        End Sub

        ''' <summary>Runs a statement; a row-returning one gives an open Recordset.</summary>
        Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
            ' RecordsAffected is never assigned in this stub, unlike ADO, which sets it to the
            ' number of records the statement affected.
            Return Recordset.Run(Me, CommandText, Nothing, Options)
        End Function

        Public Sub Close()
            If Jet Is Nothing Then Throw New JetException("Operation is not allowed when the object is closed.", &H800A0E78)
            Jet.Close()
            Jet = Nothing
        End Sub

        ''' <summary>The connection's transaction (JetTransaction); closing rolls back.</summary>
        Private _transaction As JetTransaction

        Public Function BeginTrans() As Integer
            If Jet Is Nothing OrElse Jet.Sqlite Is Nothing Then Throw New JetException("Operation is not allowed when the object is closed.", &H800A0E78)
            _transaction = New JetTransaction(Jet)
            Return 1
        End Function

        Public Sub CommitTrans()
            _transaction.Commit()
            _transaction = Nothing
        End Sub

        Public Sub RollbackTrans()
            _transaction.Rollback()
            _transaction = Nothing
        End Sub
    End Class

    <ProgId("ADODB.Recordset"), ComVisible(True)>
    Public Class Recordset
        Private _table As DataTable
        Private _position As Integer
        Private _newRow As DataRow
        Private _source As String
        Private _fields As Fields

        Public Property CursorLocation As Integer = 2
        Public Property CursorType As Integer = 0
        Public Property LockType As Integer = 1
        Public Property ActiveConnection As Object

        Public ReadOnly Property State As Integer
            Get
                Return If(_table Is Nothing, 0, 1)
            End Get
        End Property

        ''' <summary>Runs Source on ActiveConnection (a Connection or a connection string).</summary>
        Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, Optional CursorType As Integer = -1, Optional LockType As Integer = -1, Optional Options As Integer = -1)
            If ActiveConnection IsNot Nothing Then Me.ActiveConnection = ActiveConnection
            If CursorType <> -1 Then Me.CursorType = CursorType
            If LockType <> -1 Then Me.LockType = LockType
            If Source IsNot Nothing Then _source = CStr(Source)
            Dim cn As Connection = TryCast(Me.ActiveConnection, Connection)
            If cn Is Nothing Then
                cn = New Connection()
                cn.Open(CStr(Me.ActiveConnection))
                Me.ActiveConnection = cn
            End If
            ' CursorType and LockType are stored but never used, so every recordset is a full
            ' snapshot. AddNew also works at LockType 1 (adLockReadOnly), unlike ADO, which raises
            ' an error there.
            Dim cmd As New JetCommand(_source, cn.Jet)
            Using reader As JetDataReader = DirectCast(cmd.ExecuteReader(), JetDataReader)
                Load(reader)
            End Using
        End Sub

        Friend Shared Function Run(cn As Connection, sql As String, parameters As IEnumerable(Of Parameter), options As Integer) As Recordset
            If cn Is Nothing OrElse cn.State = 0 Then Throw New JetException("Operation is not allowed when the object is closed.", &H800A0E78)
            Dim cmd As New JetCommand(sql, cn.Jet)
            If parameters IsNot Nothing Then
                For Each p As Parameter In parameters
                    cmd.Parameters.AddWithValue(p.Name, p.Value)
                Next
            End If
            Dim rs As New Recordset With {.ActiveConnection = cn, ._source = sql}
            Dim noRecords As Boolean = options <> -1 AndAlso (options And 128) <> 0     ' adExecuteNoRecords
            If Regex.IsMatch(sql, "^\s*(SELECT|TRANSFORM)\b", RegexOptions.IgnoreCase) AndAlso Not noRecords Then
                Using reader As JetDataReader = DirectCast(cmd.ExecuteReader(), JetDataReader)
                    rs.Load(reader)
                End Using
                Return rs
            End If
            cmd.ExecuteNonQuery()
            Return If(noRecords, Nothing, rs)
        End Function

        Private Sub Load(reader As JetDataReader)
            Dim table As New DataTable()
            Dim types As New List(Of Integer)
            For i As Integer = 0 To reader.FieldCount - 1
                table.Columns.Add(reader.GetName(i), reader.GetFieldType(i))
                types.Add(AdoType(reader.GetDataTypeName(i), reader.GetFieldType(i)))
            Next
            Dim values(reader.FieldCount - 1) As Object
            While reader.Read()
                reader.GetValues(values)
                table.Rows.Add(values)
            End While
            _table = table
            _fields = New Fields(Me, types)
            _position = 0
            _newRow = Nothing
        End Sub

        ' ADO's DataTypeEnum for a Jet column type.
        Private Shared Function AdoType(declared As String, type As Type) As Integer
            declared = If(declared, String.Empty).ToUpperInvariant()
            If declared.StartsWith("LONGTEXT") Then Return 203          ' adLongVarWChar (memo)
            If declared.StartsWith("TEXT") Then Return 202              ' adVarWChar
            Select Case Type.GetTypeCode(type)
                Case TypeCode.Boolean : Return 11                       ' adBoolean
                Case TypeCode.DateTime : Return 7                       ' adDate
                Case TypeCode.Double, TypeCode.Single : Return 5        ' adDouble
                Case TypeCode.Int16 : Return 2                          ' adSmallInt
                Case TypeCode.Int32, TypeCode.Int64 : Return 3          ' adInteger
                Case Else : Return 202
            End Select
        End Function

        Friend ReadOnly Property Table As DataTable
            Get
                CheckOpen()
                Return _table
            End Get
        End Property

        ''' <summary>The row under the cursor (the new one after AddNew).</summary>
        Friend ReadOnly Property CurrentRow As DataRow
            Get
                CheckOpen()
                If _newRow IsNot Nothing Then Return _newRow
                If _position < 0 OrElse _position >= _table.Rows.Count Then Throw New JetException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.", &H800A0BCD)
                Return _table.Rows(_position)
            End Get
        End Property

        Private Sub CheckOpen()
            If _table Is Nothing Then Throw New JetException("Operation is not allowed when the object is closed.", &H800A0E78)
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                CheckOpen()
                Return _fields
            End Get
        End Property

        ''' <summary>rs("name") is the Field; rs("name") = value sets its Value.</summary>
        Default Public Property Item(Index As Object) As Object
            Get
                Return Fields(Index)
            End Get
            Set(value As Object)
                Fields(Index).Value = value
            End Set
        End Property

        Public ReadOnly Property EOF As Boolean
            Get
                Return Table.Rows.Count = 0 OrElse _position >= _table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property BOF As Boolean
            Get
                Return Table.Rows.Count = 0 OrElse _position < 0
            End Get
        End Property

        Public ReadOnly Property RecordCount As Integer
            Get
                ' This is always the number of rows read at Open, unlike ADO, which gives -1 for a
                ' forward-only server-side cursor (the defaults CursorType 0 and CursorLocation
                ' 2).
                Return Table.Rows.Count
            End Get
        End Property

        Public Sub MoveNext()
            If EOF Then Throw New JetException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.", &H800A0BCD)
            _position += 1
        End Sub

        Public Sub MoveFirst()
            CheckOpen()
            _position = 0
        End Sub

        Public Sub AddNew()
            CheckOpen()
            _newRow = _table.NewRow()
        End Sub

        ''' <summary>Writes the row added by AddNew into the table the query reads (its FROM).</summary>
        Public Sub Update()
            ' Without a pending AddNew this returns and writes nothing. Values set through
            ' Field.Value on an existing row stay in this recordset only, unlike ADO, where Update
            ' saves the edited current record.
            If _newRow Is Nothing Then Return
            Dim m As Match = Regex.Match(_source, "\bFROM\s+(\[[^\]]+\]|[\w]+)", RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New JetException("Cannot update. Database or object is read-only.")
            Dim names As New List(Of String)
            Dim cmd As New JetCommand(String.Empty, DirectCast(ActiveConnection, Connection).Jet)
            For Each column As DataColumn In _table.Columns
                If _newRow.IsNull(column) Then Continue For
                names.Add("[" & column.ColumnName & "]")
                cmd.Parameters.AddWithValue(column.ColumnName, _newRow(column))
            Next
            cmd.CommandText = "INSERT INTO " & m.Groups(1).Value & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", names.Select(Function(n) "?")) & ")"
            cmd.ExecuteNonQuery()
            _table.Rows.Add(_newRow)
            _position = _table.Rows.Count - 1
            _newRow = Nothing
        End Sub

        Public Sub CancelUpdate()
            _newRow = Nothing
        End Sub

        Public Sub Requery(Optional Options As Integer = -1)
            CheckOpen()
            Open()
        End Sub

        ''' <summary>A second recordset over the same rows.</summary>
        Public Function Clone(Optional LockType As Integer = -1) As Recordset
            ' The clone gets its own copy of the rows, so rows added through one recordset are not
            ' seen by the other, unlike ADO, whose clones share the original's records.
            Dim copy As New Recordset With {.ActiveConnection = ActiveConnection, ._source = _source, ._table = Table.Copy()}
            copy._fields = New Fields(copy, _fields.Types)
            If LockType <> -1 Then copy.LockType = LockType
            Return copy
        End Function

        Public Sub Close()
            CheckOpen()
            _table = Nothing
            _newRow = Nothing
        End Sub
    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _recordset As Recordset
        Friend ReadOnly Types As List(Of Integer)

        Friend Sub New(recordset As Recordset, types As List(Of Integer))
            _recordset = recordset
            Me.Types = types
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Types.Count
            End Get
        End Property

        ''' <summary>By position or by name (any case).</summary>
        Default Public ReadOnly Property Item(Index As Object) As Field
            Get
                Dim columns As DataColumnCollection = _recordset.Table.Columns
                Dim ordinal As Integer = If(TypeOf Index Is String, columns.IndexOf(CStr(Index)), Convert.ToInt32(Index))
                If ordinal < 0 OrElse ordinal >= columns.Count Then Throw New JetException("Item cannot be found in the collection corresponding to the requested name or ordinal.", &H800A0CC1)
                Return New Field(_recordset, ordinal, Types(ordinal))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(0, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class

    Public Class Field
        Private ReadOnly _recordset As Recordset
        Private ReadOnly _ordinal As Integer

        Friend Sub New(recordset As Recordset, ordinal As Integer, type As Integer)
            _recordset = recordset
            _ordinal = ordinal
            Me.Type = type
        End Sub

        ''' <summary>ADO's DataTypeEnum value of the column.</summary>
        Public ReadOnly Property Type As Integer

        Public ReadOnly Property Name As String
            Get
                Return _recordset.Table.Columns(_ordinal).ColumnName
            End Get
        End Property

        Public Property Value As Object
            Get
                Return _recordset.CurrentRow(_ordinal)
            End Get
            Set(value As Object)
                Dim row As DataRow = _recordset.CurrentRow
                Dim column As DataColumn = row.Table.Columns(_ordinal)
                row(_ordinal) = If(value Is Nothing OrElse TypeOf value Is DBNull, DBNull.Value, Convert.ChangeType(value, column.DataType))
            End Set
        End Property
    End Class

    <ProgId("ADODB.Command"), ComVisible(True)>
    Public Class Command
        Public Property ActiveConnection As Object
        Public Property CommandText As String = String.Empty
        Public ReadOnly Property Parameters As New Parameters

        Public Function CreateParameter(Optional Name As String = "", Optional Type As Integer = 0, Optional Direction As Integer = 1, Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
            Return New Parameter With {.Name = Name, .Type = Type, .Direction = Direction, .Size = Size, .Value = Value}
        End Function

        ''' <summary>Runs CommandText with the appended parameters bound to its ? markers.</summary>
        Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, Optional Options As Integer = -1) As Recordset
            ' The Parameters and RecordsAffected arguments are ignored. ADO would bind the passed
            ' array in place of the appended parameters and report the affected count.
            Return Recordset.Run(TryCast(ActiveConnection, Connection), CommandText, Me.Parameters, Options)
        End Function
    End Class

    Public Class Parameters
        Inherits List(Of Parameter)

        Public Sub Append(Parameter As Parameter)
            Add(Parameter)
        End Sub
    End Class

    Public Class Parameter
        Public Property Name As String
        Public Property Type As Integer
        Public Property Direction As Integer
        Public Property Size As Integer
        Public Property Value As Object
    End Class

End Namespace
