''' <summary>
''' Checks that upgrading a new database runs every version block, adding its tables, columns and
''' rows and writing the version to App_Info. It also checks that a second upgrade runs none of the
''' blocks again. A second test checks that a failing query is reported in DatabaseHelper's message
''' window rather than escaping as an exception. COUNT over a column of an empty table gives 0 only
''' when the column exists, so those assertions test the schema.
''' </summary>
Public Class DatabaseTests

    <Fact>
    Public Sub UpgradeRunsEveryBlockOnANewDatabase()
        TestDatabase.Open(upgrade:=True)

        ' Block 11400: its tables, columns and the eleven admin rights.
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(*) FROM Comm_Send_Packet_Fingerprint_UC"))
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(FirmwareVersion) FROM System_Device"))
        ' Expects eleven rights rows for the user admin, each written by admin.
        Assert.Equal(11L, TestDatabase.Value("SELECT COUNT(*) FROM Security_User_Detail WHERE UserID = ? AND LastUpdateLoginID = ?", "admin", "admin"))
        ' Block 11500.
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(ExpansionBoardUse) FROM System_Device"))
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(*) FROM System_Device_ExpBoard"))
        ' Block 21000.
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(*) FROM App_Connect_Log"))
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(IDAccessRightID4) + COUNT(IDAccessRightID10) + COUNT(Unregistered) FROM Data_Person_Cardholder"))
        Assert.Equal(0L, TestDatabase.Value("SELECT COUNT(*) FROM Data_Person_Fingerprint_BS2UserView"))
        ' The version written at the end.
        Assert.Equal(1L, TestDatabase.Value("SELECT COUNT(*) FROM App_Info"))
        Assert.Equal("20300", TestDatabase.Value("SELECT AP_VERSION FROM App_Info"))

        ' The next upgrade runs no block again: the default time schedule keeps its times.
        TestDatabase.Execute("INSERT INTO System_Timeschedule_Default (TimescheduleTime1S) VALUES ('0800')")
        ManageUpgradedDatabase.UpgradeDatabase()
        Assert.Equal("0800", TestDatabase.Value("SELECT TimescheduleTime1S FROM System_Timeschedule_Default"))
    End Sub

    <Fact>
    Public Sub DatabaseErrorIsShownInTheMessageWindow()
        TestDatabase.Open()
        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM No_Such_Table")
        Try
            Assert.True(DatabaseHelper.fMessage.Visible)
            Assert.Contains("no such table: No_Such_Table", DatabaseHelper.fMessage.MemoMessage.Text)
            Assert.Contains("Query: DELETE FROM No_Such_Table", DatabaseHelper.fMessage.MemoMessage.Text)
            DatabaseHelper.fMessage.Close()
            ' Clearing the field means the failing reader call below must set up a fresh window
            ' for its own error.
            DatabaseHelper.fMessage = Nothing

            ' A query that fails returns no reader and shows its error too.
            Assert.Null(DatabaseHelper.cmdExcuteReader("SELECT * FROM No_Such_View"))
            Assert.Contains("no such table: No_Such_View", DatabaseHelper.fMessage.MemoMessage.Text)
        Finally
            ' Closes the second window even if an assertion above fails.
            DatabaseHelper.fMessage.Close()
            DatabaseHelper.fMessage = Nothing
        End Try
    End Sub

End Class
