''' <summary>
''' Checks that the two log writers store the user's display name, "Administrator" for admin, rather
''' than the ID. It also checks that the connection type stored is the text from the current
''' language file, even when that text holds an apostrophe.
''' </summary>
Public Class LogTests

    <Fact>
    Public Sub LogRowsCarryTheUsersName()
        ' App_Connect_Log and App_Cardholder_Mngt_Log come with the upgrade.
        TestDatabase.Open(upgrade:=True)

        LogManagement.SaveConnectionLog("admin", "Connect", "Login", "from the test")
        LogManagement.SaveUserManagementLog("admin", "P0001", "ADD", "Add", "new card holder", "from the test")

        Assert.Equal("Administrator", TestDatabase.Value("SELECT ConLog_ID_Name FROM App_Connect_Log WHERE ConLog_ID = ? AND ConLog_ConType = ?", "admin", "Login"))
        Assert.Equal("Administrator", TestDatabase.Value("SELECT Cardholder_Mngt_UserName FROM App_Cardholder_Mngt_Log WHERE Cardholder_Mngt_UserID = ? AND Cardholder_Mngt_CardholderID = ?", "admin", "P0001"))

        ' A language file whose login text has an apostrophe.
        Common.gLanguage = "Lang_Test_" & Guid.NewGuid().ToString("N") & ".xml"
        Dim strFile As String = IO.Path.Combine(Application.StartupPath, Common.gLanguage)
        ' Copies the English file with only the login text changed, so the expected connection
        ' type becomes "Log'in".
        IO.File.WriteAllText(strFile, IO.File.ReadAllText(IO.Path.Combine(Application.StartupPath, "Lang_English.xml")).Replace("<tabLogin>Login</tabLogin>", "<tabLogin>Log'in</tabLogin>"))
        Try
            LogManagement.SaveConnectionLog("admin", "Connect", "Login", "")
        Finally
            ' Deleted even if the save throws, so no stray language file stays beside the
            ' application.
            IO.File.Delete(strFile)
        End Try
        ' Only the third row has an empty remark, so this query finds it.
        Assert.Equal("Log'in", TestDatabase.Value("SELECT ConLog_ConType FROM App_Connect_Log WHERE ConLog_Remark = ''"))
    End Sub

End Class
