''' <summary>
''' Checks on a fresh test database that the all-doors access right "000" is created once however
''' often it is checked, and that adding a reader to it stores one detail row with schedule "0",
''' which a repeat call updates rather than duplicates.
''' </summary>
Public Class AccessRightTests

    <Fact>
    Public Sub AllDoorsRightIsMadeOnceAndItsReadersInsertedThenUpdated()
        TestDatabase.Open()

        AccessRightIDMgnt.CheckAccessRightMaster_ID_ALL()
        ' The second check must find the existing master row and add nothing.
        AccessRightIDMgnt.CheckAccessRightMaster_ID_ALL()
        ' COUNT(*) comes back from SQLite as a 64-bit integer, hence 1L.
        Assert.Equal(1L, TestDatabase.Value("SELECT COUNT(*) FROM Data_AccessRight_Master"))
        Assert.Equal("All", TestDatabase.Value("SELECT AccessRightName FROM Data_AccessRight_Master WHERE AccessRightID = ?", "000"))

        AccessRightIDMgnt.AddDoorToAccessRightDetail_ID_ALL("1", "2", "1", "1", "5")
        Assert.Equal("0", TestDatabase.Value("SELECT TimescheduleID FROM Data_AccessRight_Detail WHERE AccessRightID = ? AND DeviceID = ? AND DoorID = ? AND ReaderID = ?", "000", "2", "1", "1"))

        ' A second call on the same reader updates its row: the schedule returns to '0'.
        TestDatabase.Execute("UPDATE Data_AccessRight_Detail SET TimescheduleID = ?", "7")
        AccessRightIDMgnt.AddDoorToAccessRightDetail_ID_ALL("1", "2", "1", "1", "5")
        Assert.Equal(1L, TestDatabase.Value("SELECT COUNT(*) FROM Data_AccessRight_Detail"))
        Assert.Equal("0", TestDatabase.Value("SELECT TimescheduleID FROM Data_AccessRight_Detail"))
    End Sub

End Class
