''' <summary>
''' The card-holder packets queued in Comm_Send_Packet_Cardholder, on a new upgraded database
''' with enabled controllers 2 and 3 and a disabled controller 4.
''' </summary>
Public Class CardHolderTests

    ''' <summary>
    ''' Builds the controller set every test here needs. Controllers 2 and 3 are enabled and 4 is
    ''' disabled, each at IP 10.0.0.&lt;id&gt; with firmware '02100', a set that
    ''' CheckAccessGroupFuncEnable accepts in the last test.
    ''' </summary>
    Private Shared Sub Open()
        TestDatabase.Open(upgrade:=True)
        ' Each entry is "DeviceID DeviceEnable", split on the space below.
        For Each device As String In {"2 1", "3 1", "4 0"}
            Dim parts() As String = device.Split(" "c)
            TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceIP, DeviceType, DeviceEnable, FirmwareVersion) VALUES ('1', ?, ?, 'VC4', ?, '02100')", parts(0), "10.0.0." & parts(0), parts(1))
        Next
    End Sub

    ''' <summary>
    ''' Each holder gets one card at IDIndex '1', with its group right in the first of three right
    ''' slots. Passing individual = "1" makes the card use its rows in
    ''' Data_Person_Cardholder_Indi_AccessRight instead.
    ''' </summary>
    Private Shared Sub AddHolder(ByVal person As String, ByVal card As String, ByVal use As String, ByVal right As String, Optional ByVal individual As String = "0")
        TestDatabase.Execute("INSERT INTO Data_Person_Cardholder (PersonID, IDIndex, IDRF, IDRFUSE, IDAccessRightID1, IDAccessRightID2, IDAccessRightID3, IndiAccessRightUse) VALUES (?, '1', ?, ?, ?, '', '', ?)", person, card, use, right, individual)
    End Sub

    ''' <summary>
    ''' Adds one reader of a right, always on door 1. The schedule ID lands in that reader's
    ''' three-digit place of the packet.
    ''' </summary>
    Private Shared Sub AddRight(ByVal right As String, ByVal device As String, ByVal reader As String, ByVal schedule As String)
        TestDatabase.Execute("INSERT INTO Data_AccessRight_Detail (AccessRightID, SystemWorkID, DeviceID, DoorID, ReaderID, TimescheduleID) VALUES (?, '1', ?, '1', ?, ?)", right, device, reader, schedule)
    End Sub

    ' The packets of a card, one "device command flags flags schedules" line per device.
    Private Shared Function Packets(ByVal card As String) As String
        Dim lines As New List(Of String)
        For Each device As String In {"2", "3", "4"}
            Dim fields As New List(Of String)
            For Each column As String In {"PacketCommand", "PacketData3", "PacketData4", "PacketData5"}
                ' Value reads one row per device, so a second packet for the same device and card
                ' would go unseen here; the count check below catches it. A device with no packet
                ' yields "" and is skipped.
                fields.Add(Convert.ToString(TestDatabase.Value("SELECT " & column & " FROM Comm_Send_Packet_Cardholder WHERE DeviceID = ? AND PacketData2 = ?", device, card)))
            Next
            ' TrimEnd drops the trailing spaces of a delete packet, whose data fields are empty,
            ' leaving e.g. "2 IDD0".
            If fields(0) <> "" Then lines.Add((device & " " & String.Join(" ", fields)).TrimEnd())
        Next
        ' Fails when the card has more rows than the devices listed, e.g. a duplicate left by
        ' registering P1 twice.
        Assert.Equal(CLng(lines.Count), TestDatabase.Value("SELECT COUNT(*) FROM Comm_Send_Packet_Cardholder WHERE PacketData2 = ?", card))
        Return String.Join(", ", lines)
    End Function

    <Fact>
    Public Sub RegisterQueuesEachCardsPacketsByItsRights()
        Open()
        ' Right 010 grants readers 1 and 3 of controller 2 with schedules 005 and 002. C1
        ' therefore expects flags 1010 and the schedule field 005 000 002 000, one three-digit
        ' place per reader.
        AddRight("010", "2", "1", "005")
        AddRight("010", "2", "3", "002")
        AddHolder("P1", "C1", "1", "010")
        AddHolder("P2", "C2", "1", "000")
        AddHolder("P3", "C3", "1", "", individual:="1")
        TestDatabase.Execute("INSERT INTO Data_Person_Cardholder_Indi_AccessRight (PersonID, IDIndex, SystemWorkID, DeviceID, DoorID, ReaderID, TimescheduleID) VALUES ('P3', '1', '1', '3', '1', '2', '007')")
        AddHolder("P4", "C4", "0", "010")

        ' P1 comes twice, so a repeated registration must still leave one packet per controller.
        For Each person As String In {"P1", "P2", "P3", "P4", "P1"}
            CardHolderCommonFunctions.MakeRegisterCardHolderData(person, "", "")
        Next

        ' Group rights: the granted readers and schedules, and every other controller cleared.
        Assert.Equal("2 IDR0 1010 1010 005000002000, 3 IDR0 1111 0000 000000000000, 4 IDR0 1111 0000 000000000000", Packets("C1"))
        ' "000": all readers of every enabled controller.
        Assert.Equal("2 IDR0 1111 1111 000000000000, 3 IDR0 1111 1111 000000000000", Packets("C2"))
        ' Individual rights.
        Assert.Equal("2 IDR0 1111 0000 000000000000, 3 IDR0 0100 0100 000007000000, 4 IDR0 1111 0000 000000000000", Packets("C3"))
        ' An unused card is removed from every enabled controller.
        Assert.Equal("2 IDD0, 3 IDD0", Packets("C4"))
    End Sub

    <Fact>
    Public Sub ChangedRightIsQueuedForEveryHolder()
        Open()
        AddRight("010", "3", "4", "005")
        AddHolder("P1", "C1", "1", "010")
        AddHolder("P2", "C2", "1", "010")
        AddHolder("P3", "C3", "1", "020")

        CardHolderCommonFunctions.MakeCardHolderPacketOfModiedAccessRight("010")

        ' Reader 4 of controller 3 with schedule 005 gives flags 0001 and 005 in the fourth place.
        ' The controllers without the right get clearing packets.
        Assert.Equal("2 IDR0 1111 0000 000000000000, 3 IDR0 0001 0001 000000000005, 4 IDR0 1111 0000 000000000000", Packets("C1"))
        Assert.Equal(Packets("C1"), Packets("C2"))
        ' P3 only holds right 020, so a change to 010 queues nothing for C3.
        Assert.Equal("", Packets("C3"))
    End Sub

    <Fact>
    Public Sub AccessGroupsNeedNewFirmwareAndCardNumbersConvert()
        Open()
        Assert.True(CardHolderCommonFunctions.CheckAccessGroupFuncEnable())
        TestDatabase.Execute("INSERT INTO System_Device (SystemWorkID, DeviceID, DeviceType, FirmwareVersion) VALUES ('1', '5', 'VC2', '02098')")
        ' One VC2 controller with firmware '02098' is enough to turn the check False.
        Assert.False(CardHolderCommonFunctions.CheckAccessGroupFuncEnable())

        ' 0xE25 = 3621, padded to ten digits. With mode "1" a 16-digit hex number splits into two
        ' eight-digit halves: 00418937 becomes 4294967, and each half gets ten decimal digits.
        Assert.Equal("0000003621", CardHolderCommonFunctions.ConvertCardNoHexToDecimal("00000E25", "0"))
        Assert.Equal("00000036210004294967", CardHolderCommonFunctions.ConvertCardNoHexToDecimal("00000E2500418937", "1"))
        ' Reverses the conversion: "8" gives eight hex digits, and "16" turns two ten-digit
        ' decimal halves back into 16 hex digits.
        Assert.Equal("00000E25", CardHolderCommonFunctions.ConvertCardNoDecimalToHex("3621", "8"))
        Assert.Equal("00000E2500418937", CardHolderCommonFunctions.ConvertCardNoDecimalToHex("00000036210004294967", "16"))
    End Sub

End Class
