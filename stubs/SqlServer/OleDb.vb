' Stand-in for SQL Server reached through its OLE DB provider (System.Data.OleDb, which Mono does not
' implement): the OleDbConnection, OleDbCommand, OleDbDataReader and OleDbDataAdapter members the code
' calls, handing the work to SQLite (Mono.Data.Sqlite). Each catalog is one SQLite file,
' <Initial Catalog>.db, in the folder named by Data Source when that folder exists, else in this
' assembly's folder; a missing file is created empty. Logins are not checked: User ID and Password
' are read past. The T-SQL the code sends is translated by TSql.vb.
' Several connections and readers may be open at once, in one process or several: the files run in
' WAL mode with a busy timeout, and a reader holds its rows in memory, so other commands run while
' it is open.
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports Mono.Data.Sqlite

Namespace OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly mConnectionString As String
        Friend Link As SqliteConnection

        Public Sub New(ByVal connectionString As String)
            mConnectionString = connectionString
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(Link Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Sub Open()
            If Link IsNot Nothing Then Throw New InvalidOperationException("The connection is already open.")
            Dim keys As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each part As String In mConnectionString.Split(";"c)
                Dim equals As Integer = part.IndexOf("="c)
                If equals > 0 Then keys(part.Substring(0, equals).Trim()) = part.Substring(equals + 1).Trim()
            Next
            Dim catalog As String = Nothing, folder As String = Nothing
            If Not keys.TryGetValue("Initial Catalog", catalog) OrElse catalog = "" Then
                Throw New InvalidOperationException("The connection string names no Initial Catalog.")
            End If
            If Not keys.TryGetValue("Data Source", folder) OrElse folder = "" OrElse Not Directory.Exists(folder) Then
                folder = Path.GetDirectoryName(New Uri(GetType(OleDbConnection).Assembly.CodeBase).LocalPath)
            End If
            ' Journal Mode=Default keeps Mono.Data.Sqlite from setting its own mode on each open.
            Dim newLink As New SqliteConnection("Data Source=" & Path.Combine(folder, catalog & ".db") & ";Journal Mode=Default")
            newLink.Open()
            Using pragma As SqliteCommand = newLink.CreateCommand()
                pragma.CommandText = "PRAGMA busy_timeout=30000"
                pragma.ExecuteNonQuery()
                pragma.CommandText = "PRAGMA journal_mode"
                If CStr(pragma.ExecuteScalar()) <> "wal" Then
                    pragma.CommandText = "PRAGMA journal_mode=WAL"
                    pragma.ExecuteNonQuery()
                End If
            End Using
            Link = newLink
        End Sub

        Public Sub Close()
            If Link Is Nothing Then Return
            Link.Dispose()
            Link = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class

    Public Class OleDbCommand
        Private ReadOnly mText As String
        Friend ReadOnly Connection As OleDbConnection

        Public Property CommandTimeout As Integer = 30
        Public ReadOnly Property Parameters As New OleDbParameterCollection()

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            mText = commandText
            Me.Connection = connection
        End Sub

        ''' <summary>Returns the rows affected.</summary>
        Public Function ExecuteNonQuery() As Integer
            Using command As SqliteCommand = Prepare()
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(Query())
        End Function

        ''' <summary>The first column of the first row, or Nothing when there is no row.</summary>
        Public Function ExecuteScalar() As Object
            Dim table As DataTable = Query()
            If table.Rows.Count = 0 OrElse table.Columns.Count = 0 Then Return Nothing
            Return table.Rows(0)(0)
        End Function

        ''' <summary>Runs the command and reads all of its rows.</summary>
        Friend Function Query() As DataTable
            Dim rows As New List(Of Object())
            Dim table As New DataTable()
            Using command As SqliteCommand = Prepare(), reader As SqliteDataReader = command.ExecuteReader()
                While reader.Read()
                    Dim values(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        values(i) = ValueAt(reader, i)
                    Next
                    rows.Add(values)
                End While
                For i As Integer = 0 To reader.FieldCount - 1
                    ' The type all values of the column share, else Object.
                    Dim type As Type = Nothing
                    For Each values As Object() In rows
                        If values(i) Is DBNull.Value Then Continue For
                        If type Is Nothing Then
                            type = values(i).GetType()
                        ElseIf type IsNot values(i).GetType() Then
                            type = GetType(Object)
                        End If
                    Next
                    Dim name As String = reader.GetName(i)
                    If name = "" Then name = "Column" & (i + 1)
                    While table.Columns.Contains(name)
                        name &= "1"
                    End While
                    table.Columns.Add(name, If(type, GetType(String)))
                Next
            End Using
            For Each values As Object() In rows
                table.Rows.Add(values)
            Next
            Return table
        End Function

        Private Function Prepare() As SqliteCommand
            If Connection Is Nothing OrElse Connection.Link Is Nothing Then
                Throw New InvalidOperationException("The command's connection is not open.")
            End If
            Dim command As SqliteCommand = Connection.Link.CreateCommand()
            command.CommandText = TSql.Translate(mText)
            ' Comments alone are a valid batch that returns nothing.
            If command.CommandText.Trim() = "" Then command.CommandText = "SELECT NULL WHERE 0"
            command.CommandTimeout = CommandTimeout
            ' The ? placeholders became @p1, @p2, ... in order.
            For i As Integer = 0 To Parameters.Items.Count - 1
                command.Parameters.AddWithValue("@p" & (i + 1), If(Parameters.Items(i).Value, DBNull.Value))
            Next
            Return command
        End Function

        ' A bit column reads as Boolean and a datetime column as DateTime, as from the server; text in a
        ' datetime column that is no date comes back as it is.
        Private Shared Function ValueAt(ByVal reader As SqliteDataReader, ByVal i As Integer) As Object
            Try
                Return reader.GetValue(i)
            Catch ex As FormatException
                Try
                    Return reader.GetString(i)
                Catch
                    Return reader.GetDouble(i)
                End Try
            End Try
        End Function
    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    ''' <summary>Parameters bind to the ? placeholders by position; their names are not used.</summary>
    Public Class OleDbParameterCollection
        Friend ReadOnly Items As New List(Of OleDbParameter)

        Public Function AddWithValue(ByVal parameterName As String, ByVal value As Object) As OleDbParameter
            Dim parameter As New OleDbParameter With {.ParameterName = parameterName, .Value = value}
            Items.Add(parameter)
            Return parameter
        End Function
    End Class

    ''' <summary>Reads forward through rows the command has already fetched.</summary>
    Public Class OleDbDataReader
        Private ReadOnly mTable As DataTable
        Private mRow As Integer = -1

        Friend Sub New(ByVal table As DataTable)
            mTable = table
        End Sub

        Public ReadOnly Property HasRows As Boolean
            Get
                Return mTable.Rows.Count > 0
            End Get
        End Property

        Public Function Read() As Boolean
            If mRow < mTable.Rows.Count Then mRow += 1
            Return mRow < mTable.Rows.Count
        End Function

        Default Public ReadOnly Property Item(ByVal name As String) As Object
            Get
                Dim column As DataColumn = mTable.Columns(name)
                If column Is Nothing Then Throw New IndexOutOfRangeException(name)
                Return Item(column.Ordinal)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Object
            Get
                If mRow < 0 OrElse mRow >= mTable.Rows.Count Then Throw New InvalidOperationException("No data exists for the row/column.")
                Return mTable.Rows(mRow)(index)
            End Get
        End Property

        Public Sub Close()
            mRow = mTable.Rows.Count
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Implements IDisposable

        Public Property SelectCommand As OleDbCommand

        Public Sub New()
        End Sub

        Public Sub New(ByVal selectCommandText As String, ByVal selectConnection As OleDbConnection)
            SelectCommand = New OleDbCommand(selectCommandText, selectConnection)
        End Sub

        Public Function Fill(ByVal dataSet As DataSet) As Integer
            Return Fill(dataSet, "Table")
        End Function

        Public Function Fill(ByVal dataSet As DataSet, ByVal srcTable As String) As Integer
            If Not dataSet.Tables.Contains(srcTable) Then dataSet.Tables.Add(srcTable)
            Return Fill(dataSet.Tables(srcTable))
        End Function

        ''' <summary>Adds the rows to the table; a closed connection is opened for it and closed again.</summary>
        Public Function Fill(ByVal dataTable As DataTable) As Integer
            Dim connection As OleDbConnection = SelectCommand.Connection
            Dim opened As Boolean = connection.State = ConnectionState.Closed
            If opened Then connection.Open()
            Try
                Dim rows As DataTable = SelectCommand.Query()
                dataTable.Merge(rows)
                Return rows.Rows.Count
            Finally
                If opened Then connection.Close()
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
