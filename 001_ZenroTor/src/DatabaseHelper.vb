' Keeps one shared OLE DB connection to a SQL Server database and runs queries on it for the rest
' of the program. ConnectDatabase builds the connection string from values held in Common, opens
' it and sets Common.bConnectedDB, while ConnectDatabaseNoMsg does the same without showing
' anything. Each query method first reconnects when the shared connection is closed or when
' reading its state throws, then builds a command on that connection. Most errors appear in one
' reusable UserMessageForm held in fMessage, while the scalar and silent non-query methods show no
' window.
Imports OleDb
Imports System.Windows.Forms
Imports System.Drawing

Public Module DatabaseHelper
    ''' <summary>
    ''' The one error window used by every method here. It is created only when Nothing and reused
    ''' otherwise, and ConnectDatabase closes and clears it after a successful open.
    ''' </summary>
    Public fMessage As UserMessageForm
    ''' <summary>
    ''' The connection every command runs on. It is Nothing until a connect call, and each connect
    ''' attempt or DisconnectDatabase clears it.
    ''' </summary>
    Public gDatabaseConnection As OleDbConnection

    Public Sub ConnectDatabase()
        Dim strSQLConnectionString As String
        Try
            ' Clearing first means a constructor failure leaves Nothing rather than the previous
            ' connection. If Open fails instead, the field keeps the new unopened connection,
            ' whose Closed state makes the next query reconnect.
            gDatabaseConnection = Nothing
            strSQLConnectionString = "Provider=SQLOLEDB.1;Password=" + Common.gDatabaseLoginPassword + ";Persist Security Info=true;User ID=" + Common.gDatabaseLoginID + ";Initial Catalog=" + Common.gDatabaseName + ";Data Source=" + Common.gDatabaseServer
            gDatabaseConnection = New OleDbConnection(strSQLConnectionString)
            gDatabaseConnection.Open()
            Common.bConnectedDB = True
            ' A successful connect dismisses any error window left from an earlier failure.
            If fMessage IsNot Nothing Then
                fMessage.Close()
                fMessage = Nothing
            End If

        Catch ex As Exception
            Common.bConnectedDB = False
            Try
                ' A new window gets orange-red text, and DoEvents lets it paint before control
                ' returns. Any failure while showing it is swallowed by the inner Catch.
                If fMessage Is Nothing Then
                    fMessage = New UserMessageForm
                    fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString
                    fMessage.MemoMessage.ForeColor = Color.OrangeRed
                    fMessage.Show()
                    fMessage.Focus()
                    Application.DoEvents()
                End If
                ' This also refreshes a window that was already open, so it shows the latest
                ' connection error.
                fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString
            Catch
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same connect steps as ConnectDatabase but never opens or closes the error window.
    ''' Only Common.bConnectedDB tells the caller whether it worked.
    ''' </summary>
    Public Sub ConnectDatabaseNoMsg()
        Dim strSQLConnectionString As String
        Try
            gDatabaseConnection = Nothing
            strSQLConnectionString = "Provider=SQLOLEDB.1;Password=" + Common.gDatabaseLoginPassword + ";Persist Security Info=true;User ID=" + Common.gDatabaseLoginID + ";Initial Catalog=" + Common.gDatabaseName + ";Data Source=" + Common.gDatabaseServer
            gDatabaseConnection = New OleDbConnection(strSQLConnectionString)
            gDatabaseConnection.Open()
            Common.bConnectedDB = True
        Catch ex As Exception
            Common.bConnectedDB = False
        End Try
    End Sub
    ''' <summary>
    ''' Closes the shared connection while it reports Open and drops the reference.
    ''' </summary>
    Public Sub DisconnectDatabase()
        Try
            If (gDatabaseConnection Is Nothing) Then Exit Sub
            If (gDatabaseConnection.State = ConnectionState.Open) Then
                gDatabaseConnection.Close()
                gDatabaseConnection = Nothing
            End If
        Catch
            ' If Close throws, the reference is still dropped, so the next query builds a fresh
            ' connection.
            gDatabaseConnection = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Fills a new DataSet with the query's rows in a table named strDsName, so the caller reads
    ''' them from Tables(strDsName). On failure it shows the error and returns Nothing.
    ''' </summary>
    Public Function cmdGetDataSet(ByVal strSQL As String, ByVal strDsName As String) As DataSet
        ' Reading State throws when the connection is Nothing, so the Catch reconnects in that
        ' case as well as when State is Closed. Other states are left unchanged.
        Try
            If gDatabaseConnection.State = ConnectionState.Closed Then
                ConnectDatabase()
            End If
        Catch
            ConnectDatabase()
        End Try

        strSQL = CheckApostropheOfQuery(strSQL)

        Try
            Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter
            Dim dsx As DataSet = New DataSet
            dataAdapter.SelectCommand = New OleDbCommand(strSQL, gDatabaseConnection)
            ' Fill leaves the connection in the state it found it, so the shared connection stays
            ' open after the call.
            dataAdapter.Fill(dsx, strDsName)

            dsx.Dispose()
            dataAdapter.Dispose()
            Return dsx
        Catch ex As Exception
            ' Unlike ConnectDatabase, the text is set only when a new window is made, so a window
            ' that is already open keeps its earlier message.
            If fMessage Is Nothing Then
                fMessage = New UserMessageForm
                fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString
                fMessage.MemoMessage.ForeColor = Color.Red
                fMessage.Show()
                fMessage.Focus()
                Application.DoEvents()
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Works like cmdGetDataSet but fills one unnamed DataTable directly.
    ''' </summary>
    Public Function cmdGetDataTable(ByVal strSQL As String) As DataTable
        Try
            If gDatabaseConnection.State = ConnectionState.Closed Then
                ConnectDatabase()
            End If
        Catch
            ConnectDatabase()
        End Try

        strSQL = CheckApostropheOfQuery(strSQL)

        Try
            Dim dataAdapter As OleDbDataAdapter = New OleDbDataAdapter
            Dim dtb As DataTable = New DataTable
            dataAdapter.SelectCommand = New OleDbCommand(strSQL, gDatabaseConnection)
            dataAdapter.Fill(dtb)

            dtb.Dispose()
            dataAdapter.Dispose()
            Return dtb
        Catch ex As Exception
            If fMessage Is Nothing Then
                fMessage = New UserMessageForm
                fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString
                fMessage.MemoMessage.ForeColor = Color.Red
                fMessage.Show()
                fMessage.Focus()
                Application.DoEvents()
            End If
            Return Nothing
        End Try
    End Function

    Public Function cmdExcuteReader(ByVal strSQL As String, ByVal ParamArray values() As Object) As OleDbDataReader
        Try
            If gDatabaseConnection.State = ConnectionState.Closed Then
                ConnectDatabase()
            End If
        Catch
            ConnectDatabase()
        End Try

        strSQL = CheckApostropheOfQuery(strSQL)

        Dim commandSQL As OleDbCommand

        ' The caller owns the returned reader; a failure is shown as in cmdGetDataTable and returns
        ' Nothing. Each value fills the next ? of the query; Nothing goes as empty text.
        commandSQL = New OleDbCommand(strSQL, gDatabaseConnection)
        For Each oValue As Object In values
            ' OLE DB parameters are positional, so the "?" name is ignored. For example, "WHERE a
            ' = ? AND b = ?" with values 5 and Nothing binds 5, then "".
            commandSQL.Parameters.AddWithValue("?", If(oValue, ""))
        Next
        Try
            Return commandSQL.ExecuteReader()
        Catch ex As Exception
            If fMessage Is Nothing Then
                fMessage = New UserMessageForm
                fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString
                fMessage.MemoMessage.ForeColor = Color.Red
                fMessage.Show()
                fMessage.Focus()
                Application.DoEvents()
            End If
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' With no declared return type the result is Object. It is the first column of the first row,
    ''' Nothing when no row comes back, DBNull.Value for a database NULL, and Nothing on any error,
    ''' with no window shown.
    ''' </summary>
    Public Function cmdExcuteScalar(ByVal strSQL As String)
        Try
            If gDatabaseConnection.State = ConnectionState.Closed Then
                ConnectDatabase()
            End If
        Catch
            ConnectDatabase()
        End Try

        strSQL = CheckApostropheOfQuery(strSQL)

        Dim commandSQL As OleDbCommand

        commandSQL = New OleDbCommand(strSQL, gDatabaseConnection)
        Try
            Return commandSQL.ExecuteScalar
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the count of affected rows. Any caught exception leaves the function without a
    ''' Return, so the caller then gets 0.
    ''' </summary>
    Public Function cmdExcuteNonQuery(ByVal strSQL As String, ByVal ParamArray values() As Object) As Integer
        Try
            If gDatabaseConnection.State = ConnectionState.Closed Then
                ConnectDatabase()
            End If
        Catch
            ConnectDatabase()
        End Try

        strSQL = CheckApostropheOfQuery(strSQL)

        Dim commandSQL As OleDbCommand

        commandSQL = New OleDbCommand(strSQL, gDatabaseConnection)
        ' Each value fills the next ? of the statement; Nothing goes as empty text.
        For Each oValue As Object In values
            commandSQL.Parameters.AddWithValue("?", If(oValue, ""))
        Next
        Try
            ' 600 seconds, ten minutes, as in cmdExcuteNonQueryWithoutErrorMsg; the readers keep the
            ' provider default.
            commandSQL.CommandTimeout = 600
            Return commandSQL.ExecuteNonQuery()
        Catch ex As DBConcurrencyException
            ' A concurrency failure is shown in a plain message box instead of the shared window.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "VantagePoint")
        Catch ex As Exception
            If fMessage Is Nothing Then
                fMessage = New UserMessageForm
                ' The failing SQL text is appended here, unlike the other query methods, so the
                ' window shows which statement failed.
                fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString & vbNewLine & "Query: " & strSQL
                fMessage.Show()
                fMessage.Focus()
                Application.DoEvents()
                ' The one-second pause, with DoEvents before and after it, lets the new window
                ' draw before the thread goes on.
                Threading.Thread.Sleep(1000)
                Application.DoEvents()
            End If
            ' Runs even when the window already exists, so it shows the latest error.
            fMessage.MemoMessage.Text = ex.Message & vbNewLine & vbNewLine & ex.ToString & vbNewLine & "Query: " & strSQL
        End Try
    End Function

    ''' <summary>
    ''' Runs a statement like cmdExcuteNonQuery, but takes no parameter values and gives no result.
    ''' Only a DBConcurrencyException produces a message, shown in a message box.
    ''' </summary>
    Public Sub cmdExcuteNonQueryWithoutErrorMsg(ByVal strSQL As String)
        Try
            If gDatabaseConnection.State = ConnectionState.Closed Then
                ConnectDatabase()
            End If
        Catch
            ConnectDatabase()
        End Try

        strSQL = CheckApostropheOfQuery(strSQL)

        Dim commandSQL As OleDbCommand

        commandSQL = New OleDbCommand(strSQL, gDatabaseConnection)
        Try
            commandSQL.CommandTimeout = 600
            commandSQL.ExecuteNonQuery()
        Catch ex As DBConcurrencyException
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "VantagePoint")
        Catch ex As Exception
            If fMessage Is Nothing Then
            End If
        End Try
    End Sub
    Private Function CheckApostropheOfQuery(ByVal strSQL As String) As String
        Return strSQL
    End Function
End Module
