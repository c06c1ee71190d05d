''' <summary>
''' The default rows of a new controller and its expansion boards, and the event
''' output links and times, each on a new upgraded database.
''' </summary>
Public Class DeviceTests

    Private Shared Function Count(ByVal table As String, Optional ByVal where As String = "1 = 1") As Long
        Return CLng(TestDatabase.Value("SELECT COUNT(*) FROM " & table & " WHERE " & where))
    End Function

    ''' <summary>
    ''' Reads the one row of event type 0 with the reader as EventID. It joins mode, on time, off
    ''' time and operation count with spaces, e.g. "1 3 0 1".
    ''' </summary>
    Private Shared Function LocalOutput(ByVal reader As String, ByVal eventNo As String, ByVal output As String) As String
        Dim row As String = ""
        For Each column As String In {"LocalOutputMode", "LocalOutputONTime", "LocalOutputOFFTime", "LocalOutputOperationCount"}
            row &= TestDatabase.Value("SELECT " & column & " FROM System_Device_Event_Local_Output_Time WHERE EventType = '0' AND EventID = ? AND EventNo = ? AND LocalOutputID = ?", reader, eventNo, output).ToString() & " "
        Next
        Return row.Trim()
    End Function

    <Fact>
    Public Sub NewControllerGetsItsDefaultRows()
        TestDatabase.Open(upgrade:=True)
        TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceName, DeviceIP, DeviceType, DeviceEnable, FirmwareVersion) VALUES ('1', '2', 'Gate', '10.0.0.2', 'VC4', '1', '02100')")

        ' VC4 "2": doors 1 and 2 have one reader each, door 3 has readers 3 and 4 and relay 5.
        DeviceInformationManagementFunctions.InsertReaderDoorInputOutputDefaultData("1", "2", "VC4", "Gate", "2", "2")

        ' Expects four readers, each with one function row.
        Assert.Equal(4L, Count("System_Device_Reader"))
        Assert.Equal(4L, Count("System_Device_Reader_Function"))
        Assert.Equal(3L, Count("System_Device_Door"))
        Assert.Equal("3 4 5", String.Join(" ", TestDatabase.Value("SELECT DoorEntryReader FROM System_Device_Door WHERE DoorID = '3'"), TestDatabase.Value("SELECT DoorExitReader FROM System_Device_Door WHERE DoorID = '3'"), TestDatabase.Value("SELECT DoorRelay FROM System_Device_Door WHERE DoorID = '3'")))
        Assert.Equal(8L, Count("System_Device_Input", "InputStatusType = '0'"))
        Assert.Equal(4L, Count("System_Device_Input", "InputStatusType = '1'"))
        Assert.Equal(8L, Count("System_Device_Output"))
        ' Device 8 × 8, readers 4 × 45 × 8, inputs 8 × 8 × 8, system inputs 4 × 5 × 8; links 12 × 8.
        Assert.Equal(64L + 1440 + 512 + 160, Count("System_Device_Event_Local_Output_Time"))
        Assert.Equal(96L, Count("System_Device_Event_Input_Local_Link_Output_Time"))
        ' The all-readers right '000' is expected to get one detail row per reader, each with
        ' schedule '0'.
        Assert.Equal(4L, Count("Data_AccessRight_Detail", "AccessRightID = '000' AND TimescheduleID = '0'"))

        ' A granted access switches the door's relay on for 3 seconds once; a refusal does nothing.
        Assert.Equal("1 3 0 1", LocalOutput("1", CStr(Common.EVENT_READER_NORMAL_ACCESS_GRNT), "1"))
        ' Reader 4 belongs to door 3, so its master grant drives that door's relay 5 the same way.
        Assert.Equal("1 3 0 1", LocalOutput("4", CStr(Common.EVENT_READER_MASTER_GRNT), "5"))
        ' Any other output, and every output on a refused event, gets mode 3 with zero times.
        Assert.Equal("3 0 0 0", LocalOutput("1", CStr(Common.EVENT_READER_NORMAL_ACCESS_GRNT), "2"))
        Assert.Equal("3 0 0 0", LocalOutput("1", CStr(Common.EVENT_READER_ACCESS_LEVEL_ERR), "1"))
    End Sub

    <Fact>
    Public Sub ExpansionBoardsAreAddedOnceThenOnlyEnabled()
        TestDatabase.Open(upgrade:=True)

        ' Slots 0 and 1 are input boards (16 inputs and 4 system inputs each).
        DeviceInformationManagementFunctions.InsertExpansionBoardDefaultData("1", "2", "VC4", "Gate", "10", True)
        Assert.Equal(2L, Count("System_Device_ExpBoard"))
        ' 40 inputs: 16 inputs and 4 system inputs for each of the two boards.
        Assert.Equal(40L, Count("System_Device_Input_Exp"))
        Assert.Equal("0", TestDatabase.Value("SELECT ExpBoardEnable FROM System_Device_ExpBoard WHERE ExpBoardType = '0' AND ExpBoardIndex = '1'"))
        ' A changed name shows whether the next call re-creates slot 1 or keeps its row.
        TestDatabase.Execute("UPDATE System_Device_ExpBoard SET ExpBoardName = 'Hall' WHERE ExpBoardIndex = '1'")

        ' Slot 1 is only enabled, with its ports; slot 2 is a new output board.
        DeviceInformationManagementFunctions.InsertExpansionBoardDefaultData("1", "2", "VC4", "Gate", "011", False)
        Assert.Equal(3L, Count("System_Device_ExpBoard"))
        ' Slot 1 keeps the name Hall, so the second call only switched it on.
        Assert.Equal({"1", "Hall"}, {TestDatabase.Value("SELECT ExpBoardEnable FROM System_Device_ExpBoard WHERE ExpBoardType = '0' AND ExpBoardIndex = '1'"), TestDatabase.Value("SELECT ExpBoardName FROM System_Device_ExpBoard WHERE ExpBoardType = '0' AND ExpBoardIndex = '1'")})
        ' Enabling the board enables all 20 of its inputs.
        Assert.Equal(20L, Count("System_Device_Input_Exp", "ExpBoardType = '0' AND ExpBoardIndex = '1' AND InputEnable = '1'"))
        ' Four more input rows than before (40 to 44) come with the new board.
        Assert.Equal(44L, Count("System_Device_Input_Exp"))
        ' The new slot 2 is stored as board type '1', index '0', with 16 outputs.
        Assert.Equal(16L, Count("System_Device_Output_Exp", "ExpBoardType = '1' AND ExpBoardIndex = '0'"))
    End Sub

    <Fact>
    Public Sub EventGlobalOutputsAndLinksAreAppliedThenRemoved()
        TestDatabase.Open(upgrade:=True)
        ' The global output is found by its name, which maps Lift_Output.02 to device 3, output 2.
        TestDatabase.Execute("INSERT INTO System_Device_Output (SystemWorkID, DeviceID, OutputID, OutputName) VALUES ('1', '3', '2', 'Lift_Output.02')")
        Const Events As String = "System_Device_Event_Global_Output_Time"
        Const Links As String = "System_Device_Event_Input_Global_Link_Output_Time"

        DeviceInformationManagementFunctions.ApplyEventGlobalOutput("1", "2", "", "Lift_Output.02", "0", "1", "0", "1", "30", "0", "1")
        DeviceInformationManagementFunctions.ApplyEventGlobalOutput("1", "2", "", "Lift_Output.02", "0", "1", "0", "2", "50", "10", "3")
        ' The second call replaced the first row rather than adding one: one row remains, with
        ' mode 2 and on time 50.
        Assert.Equal(1L, Count(Events, "DeviceID = '2' AND EventID = '1' AND GlobalDeviceID = '3' AND GlobalOutputID = '2' AND GlobalOutputMode = '2' AND GlobalOutputONTime = '50'"))
        Assert.Equal(1L, Count(Events))
        ' Removal also goes by output name and must leave no row.
        DeviceInformationManagementFunctions.RemoveEventGlobalOutput("1", "2", "", "Lift_Output.02", "0", "1", "0")
        Assert.Equal(0L, Count(Events))

        DeviceInformationManagementFunctions.ApplyEventGlobalLinkOutput("1", "2", "", "Lift_Output.02", "0", "4", "1", "30", "0", "1")
        DeviceInformationManagementFunctions.ApplyEventGlobalLinkOutput("1", "2", "", "Lift_Output.02", "0", "4", "2", "50", "10", "3")
        ' The same replace rule holds for an input link (input 4).
        Assert.Equal(1L, Count(Links, "InputID = '4' AND GlobalDeviceID = '3' AND GlobalOutputID = '2' AND GlobalOutputMode = '2' AND GlobalOutputOnTime = '50'"))
        Assert.Equal(1L, Count(Links))
        DeviceInformationManagementFunctions.RemoveEventGlobalLinkOutput("1", "2", "", "Lift_Output.02", "0", "4")
        Assert.Equal(0L, Count(Links))

        ' An output name with an apostrophe.
        TestDatabase.Execute("INSERT INTO System_Device_Output (SystemWorkID, DeviceID, OutputID, OutputName) VALUES ('1', '4', '1', 'Lobby''s lift')")
        DeviceInformationManagementFunctions.ApplyEventGlobalLinkOutput("1", "2", "", "Lobby's lift", "0", "4", "1", "30", "0", "1")
        Assert.Equal(1L, Count(Links, "GlobalDeviceID = '4'"))
        DeviceInformationManagementFunctions.RemoveEventGlobalLinkOutput("1", "2", "", "Lobby's lift", "0", "4")
        Assert.Equal(0L, Count(Links))
    End Sub

    <Fact>
    Public Sub EventOutputTimesAreInsertedThenUpdated()
        TestDatabase.Open(upgrade:=True)
        ' A login ID with an apostrophe goes into every row.
        Common.gLoginID = "O'Neil"

        ' Each table gets one insert with mode 1, on 3, off 0 and count 1. It then gets an update
        ' to mode 2, on 5, off 1 and count 4.
        DeviceInformationManagementFunctions.InsertEventLocalOutput("1", "2", "0", "1", "0", "1", "1", "3", "0", "1")
        DeviceInformationManagementFunctions.UpdateEventLocalOutput("1", "2", "0", "1", "0", "1", "2", "5", "1", "4")
        DeviceInformationManagementFunctions.InsertEventLocalLinkOutput("1", "2", "0", "3", "1", "1", "3", "0", "1")
        DeviceInformationManagementFunctions.UpdateEventLocalLinkOutput("1", "2", "0", "3", "1", "2", "5", "1", "4")
        DeviceInformationManagementFunctions.InsertEventLocalMainOutputTime("1", "2", "0", "0", "0", "0", "1", "1", "0", "1", "1", "3", "0", "1")
        DeviceInformationManagementFunctions.UpdateEventLocalMainOutputTime("1", "2", "0", "0", "0", "0", "1", "1", "0", "1", "2", "5", "1", "4")
        DeviceInformationManagementFunctions.InsertEventLocalExpOutputTime("1", "2", "0", "0", "0", "0", "1", "1", "0", "1", "7", "1", "3", "0", "1")
        DeviceInformationManagementFunctions.UpdateEventLocalExpOutputTime("1", "2", "0", "0", "0", "0", "1", "1", "0", "1", "7", "2", "5", "1", "4")
        DeviceInformationManagementFunctions.InsertEventGlobalOutput("1", "2", "0", "1", "0", "3", "2", "1", "3", "0", "1")
        DeviceInformationManagementFunctions.UpdateEventGlobalOutput("1", "2", "0", "1", "0", "3", "2", "2", "5", "1", "4")
        DeviceInformationManagementFunctions.InsertEventGlobalLinkOutput("1", "2", "0", "3", "3", "2", "1", "3", "0", "1")
        DeviceInformationManagementFunctions.UpdateEventGlobalLinkOutput("1", "2", "0", "3", "3", "2", "2", "5", "1", "4")

        ' {0} is each table's column prefix, e.g. ExpBDOutput for the expansion output table.
        Dim changed As String = " WHERE SystemWorkID = '1' AND DeviceID = '2' AND {0}Mode = '2' AND {0}ONTime = '5' AND {0}OFFTime = '1' AND {0}OperationCount = '4'"
        For Each table As String In {"Event_Local_Output_Time LocalOutput", "Event_Input_Local_Link_Output_Time LocalOutput", "Event_Output_Local_Main_Output_Time LocalOutput", "Event_Output_Local_Exp_Output_Time ExpBDOutput", "Event_Global_Output_Time GlobalOutput", "Event_Input_Global_Link_Output_Time GlobalOutput"}
            Dim parts() As String = table.Split(" "c)
            Assert.Equal(1L, TestDatabase.Value("SELECT COUNT(*) FROM System_Device_" & parts(0) & String.Format(changed, parts(1))))
            ' Exactly one row per table shows that the update changed the inserted row instead of
            ' adding another.
            Assert.Equal(1L, TestDatabase.Value("SELECT COUNT(*) FROM System_Device_" & parts(0)))
        Next
    End Sub

End Class
