' Stand-in for ADOX (Microsoft ADO Ext. for DDL and Security) over the Jet 4.0 stand-in (see
' JetConnection.vb): Catalog.Create makes a new, empty database file; Catalog.Tables lists its
' tables. Created by CreateObject("ADOX.Catalog") / ("ADOX.Table"); only the called members.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Jet

Namespace Global.ADOX

    <ProgId("ADOX.Catalog"), ComVisible(True)>
    Public Class Catalog
        Private _path As String
        Private _connection As ADODB.Connection

        ''' <summary>Creates the database file of the connection string; fails when it exists.</summary>
        Public Function Create(ConnectString As String) As Object
            Dim path As String = JetPath.Resolve(JetConnection.Setting(ConnectString, "Data Source"))
            If File.Exists(path) Then Throw New JetException("Database already exists.", &H80040E14)
            Using cn = JetConnection.OpenSqlite(path), cmd = cn.CreateCommand()
                ' Write-ahead logging lets a reader and a writer on two connections go on together,
                ' as Jet allows.
                cmd.CommandText = "PRAGMA journal_mode=WAL"
                cmd.ExecuteNonQuery()
            End Using
            _path = path
            _connection = New ADODB.Connection()
            _connection.Open(ConnectString)
            Return _connection
        End Function

        ''' <summary>Set: a connection string or an open ADODB.Connection. Get: the catalog's
        ''' ADODB.Connection (opened at the first get after a string), which the caller may Close.</summary>
        Public Property ActiveConnection As Object
            Get
                If _connection Is Nothing Then
                    _connection = New ADODB.Connection()
                    _connection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _path)
                End If
                Return _connection
            End Get
            Set(value As Object)
                Dim cn As ADODB.Connection = TryCast(value, ADODB.Connection)
                Dim path As String = If(cn IsNot Nothing, cn.Jet.DataSource, JetConnection.Setting(CStr(value), "Data Source"))
                path = JetPath.Resolve(path)
                If Not File.Exists(path) Then Throw New JetException("Could not find file '" & path & "'.")
                _path = path
                _connection = cn
            End Set
        End Property

        Public ReadOnly Property Tables As Tables
            Get
                Dim result As New Tables
                Using cn = JetConnection.OpenSqlite(_path), cmd = cn.CreateCommand()
                    cmd.CommandText = "SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name"
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim name As String = reader.GetString(0)
                            result.Add(New Table With {.Name = name, .Type = If(name.StartsWith("sqlite_"), "SYSTEM TABLE", "TABLE")})
                        End While
                    End Using
                End Using
                Return result
            End Get
        End Property
    End Class

    Public Class Tables
        Inherits List(Of Table)
    End Class

    <ProgId("ADOX.Table"), ComVisible(True)>
    Public Class Table
        Public Property Name As String = String.Empty
        ''' <summary>"TABLE" for a user table, "SYSTEM TABLE" for the engine's own.</summary>
        Public Property Type As String = "TABLE"
    End Class

End Namespace
