' Stand-in for the sqlcmd command-line tool: runs a T-SQL script through the OleDb stand-in
' (../OleDb.vb), batch by batch on GO lines.
'   sqlcmd -S server -d database [-U id -P password] -i file.sql
' -S names the folder that holds the database file (see OleDb.vb); logins are not checked. Every batch
' runs; each failing one is reported on the error output with its first line number, and the exit
' code is then 1.
Imports System.Collections.Generic
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports OleDb

Public Module Sqlcmd

    Public Function Main(ByVal args As String()) As Integer
        Dim options As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To args.Length - 2 Step 2
            options(args(i)) = args(i + 1)
        Next
        If args.Length Mod 2 <> 0 OrElse Not options.ContainsKey("-d") OrElse Not options.ContainsKey("-i") Then
            Console.Error.WriteLine("usage: sqlcmd -S server -d database [-U id -P password] -i file.sql")
            Return 1
        End If
        Dim value As String = Nothing
        Dim connectionString As String = "Provider=SQLOLEDB.1;Initial Catalog=" & options("-d") &
            ";Data Source=" & If(options.TryGetValue("-S", value), value, "") &
            ";User ID=" & If(options.TryGetValue("-U", value), value, "") &
            ";Password=" & If(options.TryGetValue("-P", value), value, "")

        Dim failures As Integer = 0
        Using connection As New OleDbConnection(connectionString)
            connection.Open()
            Dim batch As New StringBuilder()
            Dim batchLine As Integer = 1, lineNumber As Integer = 0
            For Each line As String In File.ReadAllLines(options("-i")).Concat({"GO"})
                lineNumber += 1
                If Not Regex.IsMatch(line, "^\s*GO\s*$", RegexOptions.IgnoreCase) Then
                    batch.AppendLine(line)
                    Continue For
                End If
                If batch.ToString().Trim() <> "" Then
                    Try
                        Call New OleDbCommand(batch.ToString(), connection).ExecuteNonQuery()
                    Catch ex As Exception
                        Console.Error.WriteLine(options("-i") & ", line " & batchLine & ": " & ex.Message)
                        failures += 1
                    End Try
                End If
                batch.Clear()
                batchLine = lineNumber + 1
            Next
        End Using
        Return If(failures = 0, 0, 1)
    End Function

End Module
