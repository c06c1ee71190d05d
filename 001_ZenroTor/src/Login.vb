Imports ZenroTor.Common
''' <summary>
''' The main form: CheckLogin checks the licence and the user; on success the database is
''' upgraded and the login is logged.
''' </summary>
Public Class Login

    Private Sub btLogin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLogin.Click
        If CommonFunctions.CheckLogin(teUserID.Text, tePassword.Text) Then
            ManageUpgradedDatabase.UpgradeDatabase()
            LogManagement.SaveConnectionLog(gLoginID, modLicense.SOFTWARE_TITLE, "Login", "")
        End If
    End Sub

End Class
