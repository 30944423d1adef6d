' Part of the Jet 4.0 stand-in (see JetConnection.vb): the Jet text driver
' (Extended Properties='text;HDR=Yes'). The Data Source is a folder and each CSV file in it is a
' table, named [file.csv] or file#csv; the first line holds the column names, an empty field is Null.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.Jet

    Public Module JetText

        ''' <summary>
        ''' An in-memory database holding, as tables, the CSV files of the folder that the (translated)
        ''' statement names; file#csv names are rewritten to [file.csv].
        ''' </summary>
        Public Function Load(folder As String, ByRef sql As String) As SqliteConnection
            sql = Regex.Replace(sql, "(?<![\w\[.])([\w\-]+)#(\w+)\b", "[$1.$2]")
            Dim memory As New SqliteConnection("Data Source=:memory:;Version=3")
            memory.Open()
            Dim loaded As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each m As Match In Regex.Matches(sql, "\[([^\]]+)\]")
                Dim name As String = m.Groups(1).Value
                Dim file As String = JetPath.Resolve(folder & "/" & name)
                If loaded.Contains(name) OrElse Not IO.File.Exists(file) Then Continue For
                loaded.Add(name)
                LoadFile(memory, name, file)
            Next
            ' The tables live only in this in-memory copy, so an INSERT never reaches the CSV
            ' file, unlike the Jet text driver, which appends the row to the file.
            Return memory
        End Function

        Private Sub LoadFile(memory As SqliteConnection, table As String, file As String)
            Dim rows As List(Of List(Of String)) = ParseCsv(IO.File.ReadAllText(file, Encoding.Default))
            If rows.Count = 0 Then rows.Add(New List(Of String) From {"F1"})
            Dim columns As New List(Of String)
            For i As Integer = 0 To rows(0).Count - 1
                Dim name As String = rows(0)(i).Trim()
                If name.Length = 0 OrElse columns.Contains(name, StringComparer.OrdinalIgnoreCase) Then name = "F" & (i + 1)
                columns.Add(name)
            Next
            Using tx As SqliteTransaction = memory.BeginTransaction(), cmd As SqliteCommand = memory.CreateCommand()
                ' In this stub every column is TEXT compared without case, whereas the Jet text
                ' driver guesses each column's type from the first rows (or schema.ini), so
                ' numbers and dates come back here as strings.
                cmd.CommandText = "CREATE TABLE " & Quote(table) & " (" & String.Join(", ", columns.Select(Function(c) Quote(c) & " TEXT COLLATE NOCASE")) & ")"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO " & Quote(table) & " VALUES (" & String.Join(", ", columns.Select(Function(c, i) "@v" & i)) & ")"
                For r As Integer = 1 To rows.Count - 1
                    cmd.Parameters.Clear()
                    For i As Integer = 0 To columns.Count - 1
                        Dim value As String = If(i < rows(r).Count, rows(r)(i), String.Empty)
                        cmd.Parameters.Add(New SqliteParameter("@v" & i, If(value.Length = 0, CObj(DBNull.Value), value)))
                    Next
                    cmd.ExecuteNonQuery()
                Next
                tx.Commit()
            End Using
        End Sub

        Private Function Quote(name As String) As String
            Return """" & name.Replace("""", """""") & """"
        End Function

        ''' <summary>CSV lines into fields: "quoted" fields may hold commas, "" and line breaks.</summary>
        Public Function ParseCsv(text As String) As List(Of List(Of String))
            Dim rows As New List(Of List(Of String))
            Dim row As New List(Of String)
            Dim field As New StringBuilder
            Dim quoted As Boolean = False
            Dim i As Integer = 0
            While i < text.Length
                Dim c As Char = text(i)
                If quoted Then
                    If c = """"c AndAlso i + 1 < text.Length AndAlso text(i + 1) = """"c Then
                        field.Append(c) : i += 1
                    ElseIf c = """"c Then
                        quoted = False
                    Else
                        field.Append(c)
                    End If
                ElseIf c = """"c Then
                    quoted = True
                ElseIf c = ","c Then
                    row.Add(field.ToString()) : field.Clear()
                ElseIf c = ControlChars.Cr OrElse c = ControlChars.Lf Then
                    If c = ControlChars.Cr AndAlso i + 1 < text.Length AndAlso text(i + 1) = ControlChars.Lf Then i += 1
                    row.Add(field.ToString()) : field.Clear()
                    If row.Count > 1 OrElse row(0).Length > 0 Then rows.Add(row)
                    row = New List(Of String)
                Else
                    field.Append(c)
                End If
                i += 1
            End While
            If field.Length > 0 OrElse row.Count > 0 Then
                row.Add(field.ToString())
                rows.Add(row)
            End If
            Return rows
        End Function
    End Module

End Namespace
