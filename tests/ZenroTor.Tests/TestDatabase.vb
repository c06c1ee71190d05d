Imports System.IO
Imports OleDb

''' <summary>
''' Gives a test a new database of its own, made from Database.sql by the sqlcmd stand-in as an
''' install makes it, in a folder under the temp folder that is deleted when the run ends.
'''   Open(Optional upgrade As Boolean = False): makes the database; sets Common.gDatabaseServer,
'''     gDatabaseName, gDatabaseLoginID and gDatabaseLoginPassword to it, gLanguage to
'''     "Lang_English.xml" and gLoginID to "admin"; opens DatabaseHelper.ConnectDatabase(); and, when
'''     upgrade is True, runs ManageUpgradedDatabase.UpgradeDatabase().
'''   Execute(sql, values...): runs one statement on that connection, its ? placeholders filled from
'''     values in order, and returns the rows affected.
'''   Value(sql, values...): the same for a query; returns the first column of the first row, or
'''     Nothing.
''' </summary>
Public Module TestDatabase
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "ZenroTor.Tests." & Process.GetCurrentProcess().Id)

    Public Sub Open(Optional ByVal upgrade As Boolean = False)
        If Not Directory.Exists(mFolder) Then
            Directory.CreateDirectory(mFolder)
            AddHandler AppDomain.CurrentDomain.DomainUnload, AddressOf DeleteFolder
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf DeleteFolder
        End If
        Dim strName As String = "T" & Guid.NewGuid().ToString("N")
        Assert.Equal(0, Sqlcmd.Main({"-S", mFolder, "-d", strName, "-U", "sa", "-P", "sa", "-i", Path.Combine(Application.StartupPath, "Database.sql")}))

        Common.gDatabaseServer = mFolder
        Common.gDatabaseName = strName
        Common.gDatabaseLoginID = "sa"
        Common.gDatabaseLoginPassword = "sa"
        Common.gLanguage = "Lang_English.xml"
        Common.gLoginID = "admin"
        DatabaseHelper.ConnectDatabase()
        Assert.True(Common.bConnectedDB)
        If upgrade Then ManageUpgradedDatabase.UpgradeDatabase()
    End Sub

    Public Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
        Return Command(sql, values).ExecuteNonQuery()
    End Function

    Public Function Value(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Return Command(sql, values).ExecuteScalar()
    End Function

    Private Function Command(ByVal sql As String, ByVal values() As Object) As OleDbCommand
        Dim oCmd As New OleDbCommand(sql, DatabaseHelper.gDatabaseConnection)
        For Each oValue As Object In values
            oCmd.Parameters.AddWithValue("?", oValue)
        Next
        Return oCmd
    End Function

    Private Sub DeleteFolder(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Directory.Delete(mFolder, True)
        Catch
        End Try
    End Sub
End Module
