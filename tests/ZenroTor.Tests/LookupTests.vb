''' <summary>
''' Seeds a fresh database with one device, one door and one time schedule. It then checks that the
''' CommonFunctions lookups return those values and an empty or zero result for anything missing.
''' The second test runs the upgrade and checks user rights, the administrator flag and the
''' fingerprint-use flag against rows it inserts itself.
''' </summary>
Public Class LookupTests

    <Fact>
    Public Sub LookupsFindWhatWasInsertedAndNothingElse()
        TestDatabase.Open()
        TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceName, DeviceIP, DeviceType) VALUES (?, ?, ?, ?, ?)", "1", "2", "Gate", "10.0.0.2", "VC4")
        TestDatabase.Execute("INSERT INTO System_Device_Door (SystemWorkID, DeviceID, DoorID, DoorName, DoorLocationArea, DoorEntryReader) VALUES (?, ?, ?, ?, ?, ?)", "1", "2", "1", "Gate_Door.01", "Lobby", "1")
        TestDatabase.Execute("INSERT INTO System_Timeschedule_Master (TimescheduleID, TimescheduleName) VALUES (?, ?)", "5", "Office hours")

        Assert.Equal("2", CommonFunctions.getID("", "Gate", "Device"))
        Assert.Equal("1", CommonFunctions.getID("2", "Gate_Door.01", "Door"))
        Assert.Equal("5", CommonFunctions.getID("", "Office hours", "Timeschedule"))
        ' A missing time schedule gives "0", while a missing device on the next line gives an
        ' empty string.
        Assert.Equal("0", CommonFunctions.getID("", "Weekends", "Timeschedule"))
        Assert.Equal("", CommonFunctions.getID("", "Garage", "Device"))

        Assert.Equal("Gate", CommonFunctions.getName("2", "", "Device"))
        ' The "Area" kind returns the door's DoorLocationArea, found by device ID 2 and door ID 1.
        Assert.Equal("Lobby", CommonFunctions.getName("2", "1", "Area"))
        Assert.Equal("", CommonFunctions.getName("2", "9", "Door"))

        ' Resolves the device from the door name; an unknown IP on the next line gives an empty
        ' string.
        Assert.Equal("2", CommonFunctions.getDeviceID("Gate_Door.01", "Door"))
        Assert.Equal("", CommonFunctions.getDeviceID("10.0.0.9", "DeviceIP"))
        Assert.Equal("1", CommonFunctions.getSystemWorkID("10.0.0.2", "DeviceIP"))
        Assert.Equal("", CommonFunctions.getSystemWorkID("10.0.0.9", "DeviceIP"))

        Assert.Equal("VC4", CommonFunctions.getFieldValue("DeviceType", "System_Device", "DeviceID", "2"))
        Assert.Equal("", CommonFunctions.getFieldValue("DeviceType", "System_Device", "DeviceID", "3"))
        ' The third argument is a whole WHERE clause; DoorExitReader was never set, so the next
        ' query matches no row and returns empty.
        Assert.Equal("Gate_Door.01", CommonFunctions.getFieldValueWhere("DoorName", "System_Device_Door", "DoorEntryReader IS NOT NULL"))
        Assert.Equal("", CommonFunctions.getFieldValueWhere("DoorName", "System_Device_Door", "DoorExitReader IS NOT NULL"))
    End Sub

    <Fact>
    Public Sub RightsAndFingerprintUseFollowTheirTables()
        ' The upgrade gives admin its rights and creates Data_Person_Fingerprint_BS.
        TestDatabase.Open(upgrade:=True)
        ' UserAdmin is False, and guest gets none of the rights the upgrade gives admin.
        TestDatabase.Execute("INSERT INTO Security_User_Master (UserID, UserPassword, UserName, UserAdmin) VALUES (?, ?, ?, ?)", "guest", "guest", "Guest", False)
        TestDatabase.Execute("INSERT INTO Data_Person_Fingerprint_BS (PersonID, FingerprintUse1) VALUES (?, ?)", "P1", False)
        TestDatabase.Execute("INSERT INTO Data_Person_Fingerprint_BS (PersonID, FingerprintUse1) VALUES (?, ?)", "P2", True)

        Assert.True(CommonFunctions.CheckUserAccountPermissioin("admin", CStr(Common.APP_ADMIN)))
        Assert.False(CommonFunctions.CheckUserAccountPermissioin("guest", CStr(Common.APP_ADMIN)))
        Assert.True(CommonFunctions.CheckUserAdministrator("admin"))
        Assert.False(CommonFunctions.CheckUserAdministrator("guest"))
        ' An unknown user ID is not an administrator either.
        Assert.False(CommonFunctions.CheckUserAdministrator("nobody"))

        Assert.False(CommonFunctions.GetFingerUseOrNotBS("P1"))
        Assert.True(CommonFunctions.GetFingerUseOrNotBS("P2"))
        ' P3 has no row, yet the result is True, the same as for a row whose FingerprintUse1 is
        ' set.
        Assert.True(CommonFunctions.GetFingerUseOrNotBS("P3"))
    End Sub

End Class
