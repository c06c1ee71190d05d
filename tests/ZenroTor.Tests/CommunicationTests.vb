''' <summary>
''' The queue tables the communication servers work off, and the servers themselves
''' (the stand-ins in bin/), started and stopped as the product does, each on a new upgraded
''' database. A test that starts servers stops them again, also when it fails.
''' </summary>
Public Class CommunicationTests
    ''' <summary>
    ''' Sender IP of every queued packet and control row in these tests.
    ''' </summary>
    Private Const Host As String = "10.0.0.1"

    Private Shared Function Count(ByVal table As String, Optional ByVal where As String = "1 = 1") As Long
        Return CLng(TestDatabase.Value("SELECT COUNT(*) FROM " & table & " WHERE " & where))
    End Function

    ' The running servers of that name, once the count has settled (a killed one takes a moment).
    Private Shared Function Running(ByVal name As String, ByVal expected As Integer) As Integer
        ' Polls for up to five seconds and returns the last count even when it differs, so a
        ' failing assertion shows what was actually found.
        Dim until As Date = Now.AddSeconds(5)
        Do
            Dim found As Integer = Process.GetProcessesByName(name).Length
            If found = expected OrElse Now > until Then Return found
            Threading.Thread.Sleep(50)
        Loop
    End Function

    Private Shared Sub AddDevice(ByVal id As String)
        ' Controllers get IP 10.0.0.<id>, port 2005 and password 12345678; the password is checked
        ' in Comm_Device_Status later.
        TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceName, DeviceIP, DevicePort, DeviceType, DevicePassword, DeviceEnable) VALUES ('1', ?, ?, ?, '2005', 'VC4', '12345678', '1')", id, "Gate" & id, "10.0.0." & id)
    End Sub

    Private Shared Sub AddFingerprintReader(ByVal id As String, ByVal enable As Integer, ByVal model As String)
        ' All fingerprint readers sit on controller 2. The reader ID doubles as
        ' FingerprintDeviceID and gives IP 10.0.1.<id>.
        TestDatabase.Execute("INSERT INTO System_Device_Reader_Fingerprint (SystemWorkID, DeviceID, ReaderID, ReaderEnable, ReaderName, FingerprintModel, FingerprintDeviceID, FingerprintIP, FingerprintPort) VALUES ('1', '2', ?, ?, 'Finger', ?, ?, ?, '1470')", id, enable, model, id, "10.0.1." & id)
    End Sub

    <Fact>
    Public Sub PacketsAreQueuedResetAndControlled()
        TestDatabase.Open(upgrade:=True)

        ' The arguments run SystemWorkID, DeviceID, sender, destination and command, then the
        ' person, card, two flag fields, the schedule field, an empty field and the status.
        CommunicationFunctions.InsertUploadDataToDevice("1", "2", Host, "10.0.0.2", "IDR0", "P1", "C1", "1111", "1111", "000000000000", "", "SW")
        Assert.Equal(1L, Count("Comm_Send_Packet", "DeviceID = '2' AND DestIPAddress = '10.0.0.2' AND PacketCommand = 'IDR0' AND PacketData5 = '000000000000' AND PacketStatus = 'SW' AND PacketResult = ''"))
        CommunicationFunctions.ResetCommunication()
        Assert.Equal(1L, Count("Comm_Send_Packet", "SenderIPAddress = '0.0.0.0' AND DeviceID = '0' AND PacketCommand = 'RST0'"))

        ' One row per sender and device: inserted, then updated; "ALL" updates every row.
        CommunicationFunctions.CommunicationModuleControl(Host, "10.0.0.2", "RSTART", "1", "2")
        CommunicationFunctions.CommunicationModuleControl(Host, "10.0.0.3", "RSTART", "1", "3")
        CommunicationFunctions.CommunicationModuleControl(Host, "10.0.0.2", "CSTOP", "1", "2")
        Assert.Equal({"CSTOP", "RSTART"}, {TestDatabase.Value("SELECT CommCommand FROM Comm_Control WHERE DeviceID = '2'"), TestDatabase.Value("SELECT CommCommand FROM Comm_Control WHERE DeviceID = '3'")})
        CommunicationFunctions.CommunicationModuleControl("ALL", "", "CEND", "ALL", "ALL")
        ' "ALL" switches both existing rows to CEND but inserts none, so the table still holds two
        ' rows.
        Assert.Equal(2L, Count("Comm_Control", "CommCommand = 'CEND' AND SenderIPAddress = '" & Host & "'"))
        Assert.Equal(2L, Count("Comm_Control"))
    End Sub

    <Fact>
    Public Sub GarbageLogsFollowPacketsAndStatusAreHandled()
        TestDatabase.Open(upgrade:=True)
        AddDevice("2")
        AddFingerprintReader("1", 1, "F1")
        For Each packet As String In {"10.0.0.2 IDR0", "10.0.0.2 IDD0", "10.0.0.3 IDR0", "10.0.1.1 EVC0", "10.0.9.9 IDR0"}
            Dim parts() As String = packet.Split(" "c)
            CommunicationFunctions.InsertUploadDataToDevice("1", parts(0).Substring(7), Host, parts(0), parts(1), "P1", "", "", "", "", "", "SW")
        Next
        ' No destination, and no sender.
        TestDatabase.Execute("INSERT INTO Comm_Send_Packet (SenderIPAddress, PacketCommand) VALUES (?, 'IDR0')", Host)
        TestDatabase.Execute("INSERT INTO Comm_Send_Packet (DestIPAddress, PacketCommand) VALUES ('10.0.0.2', 'IDR0')")

        ' Only packets for a controller or a fingerprint reader, with a sender and a destination, stay.
        CommunicationFunctions.CleanGarbagePacket()
        Assert.Equal(3L, Count("Comm_Send_Packet"))
        Assert.Equal(0L, Count("Comm_Send_Packet", "DestIPAddress IN ('10.0.0.3', '10.0.9.9') OR SenderIPAddress IS NULL"))

        ' One FLW0 per controller that has packets of that command from this sender.
        CommunicationFunctions.InsertFLWDataToDevice(Host, "IDR0")
        ' Only controller 2 holds an IDR0 packet from Host, so one FLW0 is queued, carrying that
        ' command in PacketData1.
        Assert.Equal(1L, Count("Comm_Send_Packet", "PacketCommand = 'FLW0'"))
        Assert.Equal(1L, Count("Comm_Send_Packet", "PacketCommand = 'FLW0' AND DeviceID = '2' AND DestIPAddress = '10.0.0.2' AND PacketData1 = 'IDR0' AND PacketStatus = 'SW'"))

        CommunicationFunctions.InsertUserControlEvent("1", "2", "u", "01", "Door open", "", "", "", "", "", "2", "10.0.0.2", "Gate2", "1", "Reader", "1", "Door", "", "", "", "", "Lobby", "1F", "", "", "", "", "", "", "", "", "")
        For Each table As String In {"Log_Device_Normal", "Log_Device_Normal_View"}
            ' The event must land in both log tables, stamped with today's date as yyyyMMdd.
            Assert.Equal(1L, Count(table, "LogType = 'u' AND LogStatusName = 'Door open' AND LogDoorName = 'Door' AND LogSystemWorkID = '1' AND LogDate = '" & Format(Now, "yyyyMMdd") & "'"))
        Next

        TestDatabase.Execute("INSERT INTO Comm_Device_Status (SystemWorkID, DeviceID) VALUES ('1', '2')")
        CommunicationFunctions.DeleteCommDeviceStatus()
        ' DeleteCommDeviceStatus must empty Comm_Control, Comm_Device_Status and Comm_Send_Packet
        ' alike.
        Assert.Equal(0L, Count("Comm_Control") + Count("Comm_Device_Status") + Count("Comm_Send_Packet"))
    End Sub

    <Fact>
    Public Sub ServersStartPerControllerAndBiometricReaderAndStop()
        TestDatabase.Open(upgrade:=True)
        AddDevice("2") : AddDevice("3")
        AddFingerprintReader("1", 1, "F1")
        ' Reader 2 is disabled and must not start a server.
        AddFingerprintReader("2", 0, "F1")
        ' The language file names the default model, which this server does not serve.
        AddFingerprintReader("3", 1, XmlHelper.ReadXMLFile(Application.StartupPath & "/Lang_English.xml").Tables("SetupFormItem").Rows(0)("itm2021").ToString().Trim())
        ' The iris reader also needs a biometric server.
        TestDatabase.Execute("INSERT INTO System_Device_Reader_Iris (SystemWorkID, DeviceID, ReaderID, IrisModel, IrisIP) VALUES ('1', '2', '1', 'I1', '10.0.2.1')")
        ' The servers are real processes, so Finally kills them and a failed assertion leaves none
        ' running for the next test.
        Try
            CommunicationFunctions.GetDeviceInformation()
            ' Expects one status row per controller, starting disconnected with the fixed alive
            ' time and the controller's password.
            Assert.Equal(2L, Count("Comm_Device_Status", "ConnectionStatus = '0' AND DevicePassword = '12345678' AND CommAliveTime = '1900-01-01 00:00:00'"))
            ' Expects one ZENMELINComm process per controller.
            Assert.Equal(2, Running("ZENMELINComm", 2))
            CommunicationFunctions.KillCommModule()
            Assert.Equal(0, Running("ZENMELINComm", 0))

            ' The enabled fingerprint reader not of the default model, and the iris reader.
            CommunicationFunctions.GetBioMetricsDeviceInformation()
            ' Expects two processes, one for reader 1 of model F1 and one for the iris reader.
            ' Reader 2 is disabled, and reader 3 has the default model.
            Assert.Equal(2, Running("ZENMELINCommBioMetrics", 2))
            CommunicationFunctions.KillCommBioMetricsModule()
            Assert.Equal(0, Running("ZENMELINCommBioMetrics", 0))
        Finally
            CommunicationFunctions.KillCommModule()
            CommunicationFunctions.KillCommBioMetricsModule()
        End Try
    End Sub

    <Fact>
    Public Sub FingerprintPacketsAreQueuedResetControlledAndCleaned()
        TestDatabase.Open(upgrade:=True)
        AddDevice("2")

        ' This queue addresses a terminal ('1') rather than a device, and the person ID goes into
        ' PacketData1.
        CommunicationFunctionsFingerprintUC.InsertUploadDataToDevice_FingerprintUC("1", Host, "10.0.0.2", "REG", "P1", "", "", "", "", "", "SW")
        Assert.Equal(1L, Count("Comm_Send_Packet_Fingerprint_UC", "TerminalID = '1' AND DestIPAddress = '10.0.0.2' AND PacketCommand = 'REG' AND PacketData1 = 'P1' AND PacketStatus = 'SW' AND PacketResult = ''"))
        CommunicationFunctionsFingerprintUC.ResetCommunication_FingerprintUC()
        Assert.Equal(1L, Count("Comm_Send_Packet_Fingerprint_UC", "SenderIPAddress = '0.0.0.0' AND TerminalID = '0' AND PacketCommand = 'RST0'"))

        CommunicationFunctionsFingerprintUC.CommunicationModuleControl_FingerprintUC(Host, "RSTART")
        CommunicationFunctionsFingerprintUC.CommunicationModuleControl_FingerprintUC("10.0.0.5", "RSTART")
        CommunicationFunctionsFingerprintUC.CommunicationModuleControl_FingerprintUC(Host, "CSTOP")
        Assert.Equal("CSTOP", TestDatabase.Value("SELECT CommCommand FROM Comm_Control_Fingerprint_UC WHERE SenderIPAddress = ?", Host))
        CommunicationFunctionsFingerprintUC.CommunicationModuleControl_FingerprintUC("ALL", "CEND")
        ' "ALL" switches both sender rows to CEND.
        Assert.Equal(2L, Count("Comm_Control_Fingerprint_UC", "CommCommand = 'CEND'"))

        ' Packets for a destination that is no controller (10.0.9.9, and 0.0.0.0 of the reset) are removed.
        CommunicationFunctionsFingerprintUC.InsertUploadDataToDevice_FingerprintUC("1", Host, "10.0.9.9", "REG", "P1", "", "", "", "", "", "SW")
        CommunicationFunctionsFingerprintUC.CleanGarbagePacket_FingerprintUC()
        ' Only the REG packet for controller 2 stays.
        Assert.Equal(1L, Count("Comm_Send_Packet_Fingerprint_UC"))
        Assert.Equal(1L, Count("Comm_Send_Packet_Fingerprint_UC", "DestIPAddress = '10.0.0.2'"))

        CommunicationFunctionsFingerprintUC.DeleteCommDeviceStatus_FingerprintUC()
        ' Both fingerprint tables must end empty.
        Assert.Equal(0L, Count("Comm_Control_Fingerprint_UC") + Count("Comm_Send_Packet_Fingerprint_UC"))
    End Sub

    <Fact>
    Public Sub FingerprintServerRunsOnlyForAnEnabledReaderOfTheModel()
        TestDatabase.Open(upgrade:=True)
        AddFingerprintReader("1", 0, "F1")
        AddFingerprintReader("2", 1, "F2")
        Try
            ' The only F1 reader is disabled, so no server starts.
            CommunicationFunctionsFingerprintUC.CheckAndLoadFingerprintCommServerUC("F1")
            Assert.Equal(0, Running("ZENMELINFingerprintSVR_UC", 0))
            CommunicationFunctionsFingerprintUC.CheckAndLoadFingerprintCommServerUC("F2")
            ' A second call for the same model must still leave one server, not two.
            CommunicationFunctionsFingerprintUC.CheckAndLoadFingerprintCommServerUC("F2")
            Assert.Equal(1, Running("ZENMELINFingerprintSVR_UC", 1))
            ' A model with no enabled reader stops the server.
            CommunicationFunctionsFingerprintUC.CheckAndLoadFingerprintCommServerUC("F1")
            Assert.Equal(0, Running("ZENMELINFingerprintSVR_UC", 0))
        Finally
            ' Kills the server in case an assertion failed before the last call stopped it.
            CommunicationFunctionsFingerprintUC.KillCommModule_FingerprintUC()
        End Try
    End Sub

End Class
