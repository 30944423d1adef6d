' Stand-in for the System.Data.OleDb classes that the program uses with the Jet 4.0 provider
' (Mono's System.Data.OleDb throws "not implemented"). They hand on to the Jet stand-in engine
' (stubs/Jet, assembly Jet: SQLite files through Mono.Data.Sqlite). OleDbType and OleDbException
' stay the framework's: the code only names them.
'
' How a project joins it: this file is compiled into the project, where VB takes its types over the
' framework's ones of the same name; the engine is referenced. Add to the project's .vbproj:
'   <Compile Include="..\stubs\Jet\OleDb.vb" Link="OleDb.vb" />
'   <ProjectReference Include="..\stubs\Jet\Jet.vbproj" />
' Each project thus has its own OleDb types of the same names. A method that takes another
' project's connection ByRef takes it as a type parameter, e.g. Pelvera.ARKIIS.Common DataBase.OpenConnection(Of T As
' {Jet.JetConnection, New})(ByRef dbConnection As T, ...), so the caller's own type is kept.
Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Inherits Global.Jet.JetConnection

        Public Sub New()
        End Sub

        Public Sub New(connectionString As String)
            MyBase.New(connectionString)
        End Sub

        Public Shadows Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Me)
        End Function
    End Class

    Public Class OleDbTransaction
        Inherits Global.Jet.JetTransaction

        Friend Sub New(connection As Global.Jet.JetConnection)
            MyBase.New(connection)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits Global.Jet.JetCommand

        Public Sub New()
        End Sub

        Public Sub New(cmdText As String)
            MyBase.New(cmdText, Nothing)
        End Sub

        Public Sub New(cmdText As String, connection As Global.Jet.JetConnection)
            MyBase.New(cmdText, connection)
        End Sub

        Public Sub New(cmdText As String, connection As Global.Jet.JetConnection, transaction As Global.Jet.JetTransaction)
            MyBase.New(cmdText, connection)
            Me.Transaction = transaction
        End Sub

        Public Shadows Function ExecuteReader() As OleDbDataReader
            Return ExecuteReader(CommandBehavior.Default)
        End Function

        Public Shadows Function ExecuteReader(behavior As CommandBehavior) As OleDbDataReader
            Return New OleDbDataReader(DirectCast(MyBase.ExecuteReader(behavior), Global.Jet.JetDataReader))
        End Function
    End Class

    Public Class OleDbDataReader
        Inherits Global.Jet.JetDataReader

        Friend Sub New(reader As Global.Jet.JetDataReader)
            MyBase.New(reader)
        End Sub
    End Class

    Public Class OleDbParameter
        Inherits Global.Jet.JetParameter

        Public Sub New()
        End Sub

        Public Sub New(name As String, value As Object)
            MyBase.New(name, value)
        End Sub

        Public Sub New(name As String, dataType As OleDbType, size As Integer, sourceColumn As String)
            MyBase.New(name, dataType, size, sourceColumn)
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits Global.Jet.JetDataAdapter

        Public Sub New()
        End Sub

        Public Sub New(selectCommand As OleDbCommand)
            Me.SelectCommand = selectCommand
        End Sub

        Public Sub New(selectCommandText As String, selectConnection As Global.Jet.JetConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Sub New(selectCommandText As String, selectConnectionString As String)
            SelectCommand = New OleDbCommand(selectCommandText, New OleDbConnection(selectConnectionString))
        End Sub

        Public Shadows Property SelectCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.SelectCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.SelectCommand = value
            End Set
        End Property

        Public Shadows Property InsertCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.InsertCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.InsertCommand = value
            End Set
        End Property

        Public Shadows Property UpdateCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.UpdateCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.UpdateCommand = value
            End Set
        End Property

        Public Shadows Property DeleteCommand As OleDbCommand
            Get
                Return DirectCast(MyBase.DeleteCommand, OleDbCommand)
            End Get
            Set(value As OleDbCommand)
                MyBase.DeleteCommand = value
            End Set
        End Property
    End Class

End Namespace
