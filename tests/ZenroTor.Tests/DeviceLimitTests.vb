''' <summary>
''' Checks two license rules, each on a fresh database. CheckNewVersionDevice's result must follow
''' controller types and firmware, and CheckDoorLimitation must follow the number of door rows. The
''' firmware test changes one input per step: first an older VC4, then a newer VC8 beside it, then
''' the VC4 updated.
''' </summary>
Public Class DeviceLimitTests

    <Fact>
    Public Sub NewVersionDependsOnTheFirmwareOfOlderControllers()
        ' FirmwareVersion comes with the upgrade.
        TestDatabase.Open(upgrade:=True)
        TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceType, FirmwareVersion) VALUES (?, ?, ?, ?)", "1", "1", "VC4", "02098")
        Assert.Equal("D4XOLDFW", DeviceInformationManagementFunctions.CheckNewVersionDevice())

        TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceType, FirmwareVersion) VALUES (?, ?, ?, ?)", "1", "2", "VC8", "02100")
        Assert.Equal("D4XFWUPGRD", DeviceInformationManagementFunctions.CheckNewVersionDevice())

        TestDatabase.Execute("UPDATE System_Device SET FirmwareVersion = ? WHERE DeviceID = ?", "02100", "1")
        Assert.Equal("NewDevices", DeviceInformationManagementFunctions.CheckNewVersionDevice())
    End Sub

    <Fact>
    Public Sub DoorLimitIsPassedAbove32Doors()
        TestDatabase.Open()
        For iDoor As Integer = 1 To 32
            ' Spreads the 32 doors four per controller. For example, iDoor 5 gives device (5 + 3)
            ' \ 4 = 2 and door (5 - 1) Mod 4 + 1 = 1, so devices 1 to 8 each get doors 1 to 4.
            TestDatabase.Execute("INSERT INTO System_Device_Door (SystemWorkID, DeviceID, DoorID) VALUES (?, ?, ?)", "1", CStr((iDoor + 3) \ 4), CStr((iDoor - 1) Mod 4 + 1))
        Next
        Assert.False(modLicense.CheckDoorLimitation())

        TestDatabase.Execute("INSERT INTO System_Device_Door (SystemWorkID, DeviceID, DoorID) VALUES (?, ?, ?)", "1", "9", "1")
        Assert.True(modLicense.CheckDoorLimitation())
    End Sub

End Class
