' Part of the Jet 4.0 stand-in (see JetConnection.vb): turns the Jet SQL that the program issues
' into SQLite's, only as far as those statements need.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.Jet

    Public Module JetSql

        ''' <summary>
        ''' Jet SQL to SQLite: "text" strings become 'text', #dates# ISO text, ? markers @jp0, @jp1 ...
        ''' (markers counts them), &amp; becomes ||, DELETE * FROM loses its *, SELECT ... INTO t FROM
        ''' becomes CREATE TABLE t AS SELECT, Jet column types get SQLite names that keep Jet's
        ''' types and its case-insensitive text, and [x] escapes in LIKE patterns become ESCAPE ones.
        ''' </summary>
        Public Function Translate(sql As String, ByRef markers As Integer) As String
            Dim literals As New List(Of String)
            Dim code As New StringBuilder
            markers = 0
            Dim i As Integer = 0
            sql = If(sql, String.Empty)
            While i < sql.Length
                Dim c As Char = sql(i)
                Select Case c
                    Case "'"c, """"c
                        Dim text As New StringBuilder
                        Dim j As Integer = i + 1
                        While j < sql.Length
                            If sql(j) = c Then
                                If j + 1 < sql.Length AndAlso sql(j + 1) = c Then
                                    text.Append(c) : j += 2 : Continue While
                                End If
                                Exit While
                            End If
                            text.Append(sql(j)) : j += 1
                        End While
                        code.Append(Hold(literals, "'" & text.ToString().Replace("'", "''") & "'"))
                        i = j + 1
                    Case "["c
                        Dim j As Integer = sql.IndexOf("]"c, i)
                        If j < 0 Then j = sql.Length - 1
                        code.Append(Hold(literals, sql.Substring(i, j - i + 1)))
                        i = j + 1
                    Case "#"c
                        Dim j As Integer = sql.IndexOf("#"c, i + 1)
                        Dim d As Date
                        If j > i AndAlso Date.TryParse(sql.Substring(i + 1, j - i - 1), CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, d) Then
                            code.Append(Hold(literals, "'" & d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"))
                            i = j + 1
                        Else
                            code.Append(c) : i += 1
                        End If
                    Case "?"c
                        code.Append("@jp" & markers)
                        markers += 1 : i += 1
                    Case "&"c
                        code.Append(" || ") : i += 1
                    Case Else
                        code.Append(c) : i += 1
                End Select
            End While

            Dim s As String = code.ToString()
            s = Regex.Replace(s, "^\s*DELETE\s+\*\s+FROM\b", "DELETE FROM", RegexOptions.IgnoreCase)
            If Regex.IsMatch(s, "^\s*(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase) Then
                s = Regex.Replace(s, "\b(text|char|varchar|memo|longtext|number|double|float|yesno|bit|logical|integer|long|int|datetime|date)\b(\s*\(\s*\d+\s*\))?",
                                  AddressOf ColumnType, RegexOptions.IgnoreCase)
            End If
            s = Regex.Replace(s, "^\s*SELECT\s+(.*?)\s+INTO\s+(\S+)\s+FROM\b", "CREATE TABLE $2 AS SELECT $1 FROM", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            s = Regex.Replace(s, "\bLIKE(\s+)\x01(\d+)\x01", Function(m) "LIKE" & m.Groups(1).Value & LikePattern(literals(CInt(m.Groups(2).Value))), RegexOptions.IgnoreCase)
            Return Regex.Replace(s, "\x01(\d+)\x01", Function(m) literals(CInt(m.Groups(1).Value)))
        End Function

        ' Literals and bracketed names are held out of the rewrites above, and put back at the end.
        Private Function Hold(literals As List(Of String), text As String) As String
            literals.Add(text)
            Return ChrW(1) & (literals.Count - 1) & ChrW(1)
        End Function

        ' Jet's column types under the names Mono.Data.Sqlite reads back as Jet does (memo as text,
        ' number as Double, yesno as Boolean); text compares as in Jet (JetTextCollation).
        Private Function ColumnType(m As Match) As String
            Select Case m.Groups(1).Value.ToLowerInvariant()
                Case "text", "char", "varchar" : Return "TEXT" & m.Groups(2).Value.Replace(" ", "") & " COLLATE JETTEXT"
                Case "memo", "longtext" : Return "LONGTEXT COLLATE JETTEXT"
                Case "number", "double", "float" : Return "DOUBLE"
                Case "yesno", "bit", "logical" : Return "YESNO"
                Case "datetime", "date" : Return "DATETIME"
                Case Else : Return "INTEGER"
            End Select
        End Function

        ' In a Jet LIKE pattern [%], [_] and [[] stand for the character itself.
        Private Function LikePattern(literal As String) As String
            If literal.IndexOf("["c) < 0 AndAlso literal.IndexOf("\"c) < 0 Then Return literal
            Dim body As String = literal.Substring(1, literal.Length - 2).Replace("\", "\\")
            body = Regex.Replace(body, "\[(.)\]", "\$1")
            Return "'" & body & "' ESCAPE '\'"
        End Function
    End Module

    ''' <summary>Jet's text comparison: without case, and trailing spaces do not count ('abc ' = 'abc').</summary>
    <SqliteFunction(Name:="JETTEXT", FuncType:=FunctionType.Collation)>
    Public Class JetTextCollation
        Inherits SqliteFunction

        Public Overrides Function Compare(param1 As String, param2 As String) As Integer
            Return String.Compare(param1.TrimEnd(" "c), param2.TrimEnd(" "c), StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>Jet's Format(date, pattern) in SQL, e.g. format([Col], 'yyyymmddhhMMss') (VBA patterns:
    ''' case-insensitive, m after h is minutes); a value that is no date comes back as text.</summary>
    <SqliteFunction(Name:="format", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Public Class JetFormat
        Inherits SqliteFunction

        Public Overrides Function Invoke(args() As Object) As Object
            Dim d As Date
            If args(0) Is Nothing OrElse TypeOf args(0) Is DBNull Then Return DBNull.Value
            If Not Date.TryParse(Convert.ToString(args(0), CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return Convert.ToString(args(0))
            Dim pattern As New StringBuilder
            Dim afterHour As Boolean = False
            For Each m As Match In Regex.Matches(Convert.ToString(args(1)), "(?i)yyyy|yy|mm|m|dd|d|hh|h|nn|n|ss|s|.")
                Dim token As String = m.Value.ToLowerInvariant()
                Select Case token(0)
                    Case "y"c, "d"c, "s"c : pattern.Append(token)
                    Case "h"c : pattern.Append(token.ToUpperInvariant())
                    Case "n"c : pattern.Append(token.Replace("n", "m"))
                    Case "m"c : pattern.Append(If(afterHour, token, token.ToUpperInvariant()))
                    Case Else : pattern.Append("\" & m.Value)
                End Select
                afterHour = token(0) = "h"c
            Next
            Return d.ToString(pattern.ToString(), CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
