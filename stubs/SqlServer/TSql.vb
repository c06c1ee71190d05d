' Part of the SQL Server stand-in (see OleDb.vb): turns the T-SQL the code sends into SQLite's dialect.
' Only what the code uses and SQLite rejects or reads differently is translated:
'   N'..' literals; 'True' / 'False' (bit values) become 1 / 0; ? placeholders become @p1, @p2, ...;
'   ISNULL(a, b); CASE ... END + CASE ... END joining text;
'   ON [PRIMARY], TEXTIMAGE_ON [PRIMARY], CLUSTERED / NONCLUSTERED, WITH (PAD_INDEX ...), (max);
'   IDENTITY(1,1), which numbers itself as INTEGER PRIMARY KEY AUTOINCREMENT (a table key holding that
'   column is then dropped, any other becomes UNIQUE);
'   ALTER TABLE t ALTER COLUMN c ..., which only checks that the column exists (SQLite columns take
'   any type);
'   text columns (char, nchar, varchar, nvarchar, text, ntext) that a CREATE TABLE or ALTER TABLE ... ADD
'   declares get COLLATE NOCASE, as SQL Server's usual collation compares text without regard to case;
'   (derived table) x PIVOT (agg(v) FOR c IN ([1], [2], ...)) p, grouped by the derived table's other
'   columns.
' Brackets, DROP COLUMN, single-column ADD and CREATE VIEW work in SQLite as they are.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports System.Text.RegularExpressions

Namespace OleDb

    Friend Module TSql
        Private Const Options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline

        Friend Function Translate(ByVal sql As String) As String
            Dim literals As New List(Of String)
            Dim text As String = Mask(sql, literals)

            text = Regex.Replace(text, "\bISNULL\s*\(", "IFNULL(", Options)
            text = Regex.Replace(text, "\bEND\s*\+\s*CASE\b", "END || CASE", Options)
            text = Regex.Replace(text, "\bWITH\s*\(\s*PAD_INDEX[^)]*\)", "", Options)
            text = Regex.Replace(text, "\b(TEXTIMAGE_)?ON\s+\[PRIMARY\]", "", Options)
            text = Regex.Replace(text, "\b(NON)?CLUSTERED\b", "", Options)
            text = Regex.Replace(text, "(\]|\bn?varchar|\bvarbinary)\s*\(\s*max\s*\)", "$1", Options)
            text = Regex.Replace(text, "^\s*ALTER\s+TABLE\s+(\S+)\s+ALTER\s+COLUMN\s+(\S+).*$", "SELECT $2 FROM $1 WHERE 0", Options)
            text = String.Concat(Regex.Split(text, "(?=\bCREATE\s+TABLE\b)", Options).Select(Function(part) Identity(NoCase(part))))
            text = Pivot(text)

            Return Regex.Replace(text, "\x01(\d+)\x02", Function(m) literals(CInt(m.Groups(1).Value)))
        End Function

        ' Takes the string literals out (as \x01n\x02, without an N prefix), drops comments, and numbers
        ' the ? placeholders. [..] and ".." names are copied as they are.
        Private Function Mask(ByVal sql As String, ByVal literals As List(Of String)) As String
            Dim result As New StringBuilder()
            Dim parameter As Integer = 0
            Dim i As Integer = 0
            While i < sql.Length
                Dim c As Char = sql(i)
                Dim nextChar As Char = If(i + 1 < sql.Length, sql(i + 1), ChrW(0))
                If c = "'"c Then
                    Dim last As Integer = i
                    Do
                        last = sql.IndexOf("'"c, last + 1)
                        If last < 0 Then Throw New ArgumentException("Unclosed quotation mark in: " & sql)
                        If last + 1 < sql.Length AndAlso sql(last + 1) = "'"c Then last += 1 Else Exit Do
                    Loop
                    Dim literal As String = sql.Substring(i, last - i + 1)
                    Dim n As Integer = result.Length
                    If n > 0 AndAlso Char.ToUpperInvariant(result(n - 1)) = "N"c AndAlso (n = 1 OrElse Not IsNamePart(result(n - 2))) Then
                        result.Length = n - 1
                    End If
                    Select Case literal.ToLowerInvariant()
                        Case "'true'" : result.Append("1")
                        Case "'false'" : result.Append("0")
                        Case Else
                            result.Append(ChrW(1) & literals.Count & ChrW(2))
                            literals.Add(literal)
                    End Select
                    i = last + 1
                ElseIf c = "-"c AndAlso nextChar = "-"c Then
                    While i < sql.Length AndAlso sql(i) <> vbLf
                        i += 1
                    End While
                ElseIf c = "/"c AndAlso nextChar = "*"c Then
                    Dim last As Integer = sql.IndexOf("*/", i + 2)
                    i = If(last < 0, sql.Length, last + 2)
                    result.Append(" "c)
                ElseIf c = "["c OrElse c = """"c Then
                    Dim last As Integer = sql.IndexOf(If(c = "["c, "]"c, """"c), i + 1)
                    If last < 0 Then last = sql.Length - 1
                    result.Append(sql, i, last - i + 1)
                    i = last + 1
                ElseIf c = "?"c Then
                    parameter += 1
                    result.Append("@p" & parameter)
                    i += 1
                Else
                    result.Append(c)
                    i += 1
                End If
            End While
            Return result.ToString()
        End Function

        Private Function IsNamePart(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "#"c OrElse c = "$"c
        End Function

        ' A CREATE TABLE or ALTER TABLE ... ADD: its text columns compare without regard to case.
        Private Function NoCase(ByVal text As String) As String
            If Not Regex.IsMatch(text, "^\s*(CREATE\s+TABLE|ALTER\s+TABLE\s+\S+\s+ADD)\s", Options) Then Return text
            Return Regex.Replace(text, "((\[[^\]]+\]|\w+)\s+(\[?n?(var)?char\]?(\s*\(\s*\d+\s*\))?|\[?n?text\]?))(?=[\s,)]|$)", "$1 COLLATE NOCASE", Options)
        End Function

        ' One CREATE TABLE: its IDENTITY column becomes the self-numbering key.
        Private Function Identity(ByVal text As String) As String
            Dim column As Match = Regex.Match(text, "(\[[^\]]+\]|\w+)\s+\[?\w+\]?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", Options)
            If Not column.Success Then Return text
            Dim name As String = column.Groups(1).Value
            text = text.Substring(0, column.Index) & name & " INTEGER PRIMARY KEY AUTOINCREMENT" & text.Substring(column.Index + column.Length)
            Dim bare As String = Regex.Escape(name.Trim("["c, "]"c))
            Return Regex.Replace(text, ",?\s*(CONSTRAINT\s+(\[[^\]]+\]|\w+)\s+)?PRIMARY\s+KEY\s*\(([^)]*)\)",
                Function(key) If(Regex.IsMatch(key.Groups(3).Value, "(^|[\s,\[])" & bare & "($|[\s,\]])", Options),
                                 "", ", UNIQUE (" & key.Groups(3).Value & ")"), Options)
        End Function

        ' (derived) x PIVOT (agg(v) FOR c IN ([1],[2])) p  becomes
        ' (SELECT others, agg(CASE WHEN CAST(c AS TEXT) = '1' THEN v END) AS [1], ... FROM (derived) x GROUP BY others) p
        Private Function Pivot(ByVal text As String) As String
            Dim m As Match = Regex.Match(text, "\)\s*(\w+)\s+PIVOT\s*\(\s*(\w+)\s*\(\s*([\w\[\]]+)\s*\)\s*FOR\s+([\w\[\]]+)\s+IN\s*\(([^)]*)\)\s*\)", Options)
            If Not m.Success Then Return text
            Dim start As Integer = m.Index, depth As Integer = 0
            Do
                If text(start) = ")"c Then depth += 1
                If text(start) = "("c Then depth -= 1
                If depth = 0 Then Exit Do
                start -= 1
            Loop
            Dim derived As String = text.Substring(start + 1, m.Index - start - 1)
            Dim value As String = m.Groups(3).Value, column As String = m.Groups(4).Value
            Dim list As Match = Regex.Match(derived, "^\s*SELECT\s+(.*?)\s+FROM\b", Options)
            If Not list.Success OrElse list.Groups(1).Value.Trim() = "*" Then
                Throw New NotSupportedException("PIVOT needs the derived table's columns named: " & derived)
            End If
            Dim others As List(Of String) = list.Groups(1).Value.Split(","c) _
                .Select(Function(item) Regex.Match(item, "[\w\[\]]+\s*$").Value.Trim()) _
                .Where(Function(name) Not {value, column}.Contains(name, StringComparer.OrdinalIgnoreCase)).ToList()
            Dim columns As New List(Of String)(others)
            For Each item As String In m.Groups(5).Value.Split(","c)
                columns.Add(m.Groups(2).Value & "(CASE WHEN CAST(" & column & " AS TEXT) = '" & item.Trim().Trim("["c, "]"c) &
                            "' THEN " & value & " END) AS " & item.Trim())
            Next
            Dim grouped As String = If(others.Count = 0, "", " GROUP BY " & String.Join(", ", others))
            Return Pivot(text.Substring(0, start) & "(SELECT " & String.Join(", ", columns) & " FROM (" & derived & ") " &
                         m.Groups(1).Value & grouped & ")" & text.Substring(m.Index + m.Length))
        End Function
    End Module

End Namespace
