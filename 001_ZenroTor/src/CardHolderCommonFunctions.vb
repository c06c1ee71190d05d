' Queues card holder command packets for the access control devices by writing rows into
' Comm_Send_Packet_Cardholder, and also converts card numbers between hex and decimal and checks
' whether VC4/VC2 firmware supports access groups. MakeCardHolderPacketOfModiedAccessRight finds
' the card holders that use one access right code and calls MakeRegisterCardHolderData for each
' person. MakeRegisterCardHolderData first deletes the card's queued packets, then picks AGAll,
' AGAllUnregister or MakeCardHolderRegisterPacket; each builds an INSERT ... SELECT that produces
' one packet per device. No state is held between calls; the queue table is the shared result, and
' every quoted value goes through ToSqlText.
Imports OleDb
Imports System.Windows.Forms
Imports DevExpress.Utils

Public Module CardHolderCommonFunctions

#Region "Common function for cardholder"
    ''' <summary>
    ''' Check enable access group function for card reader VC_4 or VC_2.
    ''' </summary>
    ''' <returns>true : Enable, false : Disable</returns>
    Public Function CheckAccessGroupFuncEnable() As Boolean
        ' Starts as enabled, so it stays True when no VC4/VC2 device exists or when the reader
        ' comes back as Nothing.
        Dim tReturn As Boolean = True
        Dim tDataReader As OleDbDataReader
        Dim tSQL As String = ""

        tSQL = "SELECT * FROM System_Device"
        ' Only VC4 and VC2 rows are checked; other device types never affect the result.
        tSQL &= "  WHERE DeviceType = N'VC4' OR DeviceType = N'VC2'"

        tDataReader = DatabaseHelper.cmdExcuteReader(tSQL)
        If tDataReader IsNot Nothing Then
            While tDataReader.Read
                ' Compares strings, not numbers, so zero-padded five-character versions order
                ' correctly: "02050" < "02099" disables the function, while "02100" does not. A
                ' single old device is enough to return False, and the loop keeps reading so the
                ' reader can be closed afterwards.
                If tDataReader("FirmwareVersion").ToString < "02099" Then
                    'Disable access group function.
                    tReturn = False
                End If
            End While
            tDataReader.Close()
        End If

        Return tReturn
    End Function

    ''' <summary>
    ''' Convert card No(Hex) to decimal number.
    ''' </summary>
    ''' <param name="paHexValue">Hex value of card No.</param>
    ''' <param name="paType">
    ''' Format type. 0 : 10 digit number, 1 : 20 digit number
    ''' </param>
    ''' <returns>Converted decimal number of param.</returns>
    ''' <remarks>
    ''' When paType = "0"  10 digit Card No.
    ''' When paType = "1"  10 digit Card No. of the first 8 hex digits, followed by 10 digit Card No. of the last 8 hex digits
    ''' </remarks>
    Public Function ConvertCardNoHexToDecimal(ByVal paHexValue As String, ByVal paType As String) As String
        ' Stays empty for any paType other than "0" or "1".
        Dim tReturn As String = ""

        Select Case paType
            Case "0"
                'EX: Card No(Hex) : 00000E25 => Card No(decimal) : 0000003621
                tReturn = Microsoft.VisualBasic.Right("0000000000" & CDec("&H" & paHexValue), 10)
            Case "1"
                ' Each half holds at most 8 hex digits (FFFFFFFF = 4294967295), so it always fits
                ' in ten decimal digits. For example, "0000000100000E25" gives "0000000001"
                ' followed by "0000003621", which is 20 digits.
                tReturn = Microsoft.VisualBasic.Right("0000000000" & CDec("&H" & Microsoft.VisualBasic.Left(paHexValue, 8)), 10) & _
                          Microsoft.VisualBasic.Right("0000000000" & CDec("&H" & Microsoft.VisualBasic.Right(paHexValue, 8)), 10)
        End Select

        Return tReturn
    End Function

    ''' <summary>
    ''' Convert decimal number of card No. to hex value.
    ''' </summary>
    ''' <param name="paDecValue">Decimal value of card No. </param>
    ''' <param name="paLength">
    ''' Length of hex card No. (8 : 8 digit card, 16 : 16 digit card, otherwise : given number of digits)
    ''' </param>
    ''' <returns>Converted hex number of <paramref name="paDecValue"  /></returns>
    Public Function ConvertCardNoDecimalToHex(ByVal paDecValue As String, ByVal paLength As String) As String
        Dim tReturn As String = ""

        ' paLength is a String but is compared with numbers, so "8" and "16" select these branches
        ' through implicit conversion.
        If paLength = 8 Then
            'EX: Card No(decimal) : 3621 => Card No(Hex) : 00000E25
            tReturn = Microsoft.VisualBasic.Right("00000000" & Hex(paDecValue), 8)
        ElseIf paLength = 16 Then
            ' This reverses the 20-digit form of ConvertCardNoHexToDecimal. The first ten and the
            ' last ten decimal digits each become 8 hex digits, so "00000000010000003621" gives
            ' "00000001" followed by "00000E25".
            tReturn = Microsoft.VisualBasic.Right("00000000" & Hex(Microsoft.VisualBasic.Left(paDecValue, 10)), 8) & _
                      Microsoft.VisualBasic.Right("00000000" & Hex(Microsoft.VisualBasic.Right(paDecValue, 10)), 8)
        Else
            ' At most eight zeros of padding are added before cutting to paLength characters. For
            ' example, paLength 6 with 3621 gives "000E25".
            tReturn = Microsoft.VisualBasic.Right("00000000" & Hex(paDecValue), paLength)
        End If

        Return tReturn
    End Function

    ''' <summary>
    ''' Queues the register or unregister packets for every card of one person (paAccessRightCode
    ''' empty) or for every card that uses the access right code in any of its three slots.
    ''' paintProgressPer is only appended to the wait dialog caption.
    ''' </summary>
    Public Sub MakeRegisterCardHolderData _
        (ByVal paPersonID As String _
        , ByVal paAccessRightCode As String _
        , ByVal paintProgressPer As String)
        Cursor.Current = Cursors.WaitCursor

        ' Access Right or Precard Access Right code has changed, so progress must be made.
        Dim tDataReader As OleDbDataReader
        Dim tDefinedAG As Boolean

        Dim tTitle As String = CommonFunctions.gMsg0906
        Dim tDescription As String = CommonFunctions.gMsg0901
        Dim tSize As New Drawing.Size(1200, 80)
        ' The Using block closes the dialog even when a query throws. The cursor is reset only
        ' after it.
        Using tWaitDialogForm As New WaitDialogForm(tTitle, tDescription, tSize)
            Dim tSQL As String = ""

            tSQL = ""
            Dim tSelectQuery As String
            ' Both queries require IDRF <> '', so rows without a card number never produce
            ' packets.
            If paAccessRightCode <> "" Then
                tSelectQuery = "SELECT * FROM Data_Person_Cardholder WHERE IDRF <> N'' AND (IDAccessRightID1 = N'" + ToSqlText(paAccessRightCode) + "' OR IDAccessRightID2 = N'" + ToSqlText(paAccessRightCode) + "' OR IDAccessRightID3 = N'" + ToSqlText(paAccessRightCode) + "')"
            Else
                tSelectQuery = "SELECT * FROM Data_Person_Cardholder WHERE IDRF <> N'' AND Data_Person_Cardholder.PersonID = N'" + ToSqlText(paPersonID) + "'"
            End If
            ' Turns the row query into its count query. This works because the only "*" in either
            ' query is the one after SELECT.
            Dim tSelectCountQuery = tSelectQuery.Replace("*", "COUNT(*) AS tCount")

            Dim tCount, tProccessCount As Integer
            tCount = 0

            ' Holds the three access group slots of the current row. The array is reused across
            ' rows, and each path overwrites the slots it reads.
            Dim AGID(2) As String
            Dim tPersonID As String = ""
            Dim tIDIndex As String = ""
            Dim tProccessCardNo As String = ""
            Dim tIndiAccessRightUse As String = ""

            Dim tDataReaderCount As OleDbDataReader
            tDataReaderCount = DatabaseHelper.cmdExcuteReader(tSelectCountQuery)
            While tDataReaderCount.Read
                tCount = CInt(tDataReaderCount("tCount").ToString)
            End While
            tDataReaderCount.Close()

            tDataReader = DatabaseHelper.cmdExcuteReader(tSelectQuery)

            If tDataReader.HasRows Then
                While tDataReader.Read
                    tDefinedAG = False
                    tProccessCount += 1
                    ' The count comes from the separate query before this one, so the "(n/total)"
                    ' caption can be off if rows change between the two reads.
                    tWaitDialogForm.Caption = CommonFunctions.gMsg9701 + " (" + CStr(tProccessCount) + "/" + CStr(tCount) + ")" + If(paintProgressPer <> "", " Total: " + paintProgressPer, "")

                    'Delete all tdareader_cardholder_packet
                    tSQL = ""
                    ' Removes the packets already queued for this person and card before new ones
                    ' are added, so the queue keeps only the latest state of the card.
                    tSQL &= " DELETE FROM Comm_Send_Packet_Cardholder"
                    tSQL &= " WHERE PacketData1 = N'" & ToSqlText(tDataReader("PersonID").ToString) & "'" &
                            " AND PacketData2 = N'" & ToSqlText(tDataReader("IDRF").ToString) & "'"
                    DatabaseHelper.cmdExcuteNonQuery(tSQL)

                    tIndiAccessRightUse = tDataReader("IndiAccessRightUse").ToString
                    tPersonID = tDataReader("PersonID").ToString
                    tIDIndex = tDataReader("IDIndex").ToString
                    tProccessCardNo = tDataReader("IDRF").ToString

                    ' Only IDRFUSE "1" registers the card. Any other value, including empty, sends
                    ' the unregister command to all enabled devices.
                    If tDataReader("IDRFUSE").ToString = "1" Then
                        ' "0" or empty means the card follows its access groups. Any other value
                        ' means it uses its own per-reader rights.
                        If tIndiAccessRightUse = "0" Or tIndiAccessRightUse = "" Then
                            AGID(0) = tDataReader("IDAccessRightID1").ToString
                            AGID(1) = tDataReader("IDAccessRightID2").ToString
                            AGID(2) = tDataReader("IDAccessRightID3").ToString

                            For AGIndex As Integer = 0 To 2
                                ' Group code "000" in any slot grants all doors. AGAll is queued
                                ' once and the remaining slots are ignored, so no group-based
                                ' packets are added for this card.
                                If AGID(AGIndex) = "000" Then
                                    'Card holder have to free all doors.
                                    AGAll(tPersonID, tProccessCardNo)
                                    tDefinedAG = True

                                    Exit For
                                End If
                            Next

                            If tDefinedAG = False Then
                                MakeCardHolderRegisterPacket _
                                (tPersonID, tIDIndex, tProccessCardNo, AGID, True)
                            End If
                        Else
                            ' Individual mode reads its rights by PersonID and IDIndex. Only slot
                            ' 0 is cleared; the other slots are left from the previous row and are
                            ' not used on this path.
                            AGID(0) = ""
                            MakeCardHolderRegisterPacket _
                            (tPersonID, tIDIndex, tProccessCardNo, AGID, False)
                        End If
                    Else
                        ' If this Card holder is unregistered by AG or is disabled, all doors of this card is freed.
                        AGAllUnregister(tPersonID, tProccessCardNo)
                    End If
                End While
            End If

            ' The reader is closed only after the loop, so each delete and insert above runs while
            ' it is still open.
            tDataReader.Close()
        End Using ' Using tWaitDialogForm As New WaitDialogForm() Statement.
        Cursor.Current = Cursors.Default
    End Sub

    ' Card holder have to free all doors.
    Private Sub AGAll(ByVal pID As String, ByVal pCard As String)

        ' Queues an IDR0 to every enabled device with all four readers flagged ("1111") and
        ' schedule "000" for each reader (twelve zeros, three per reader), which is the same
        ' layout MakeCardHolderRegisterPacket uses.
        Dim tSQLQuery As String = ""
        Dim tLocalIPAddress As String

        tLocalIPAddress = CommonFunctions.getLocalIPAddress()

        tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
        tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
        tSQLQuery &= " SELECT"
        tSQLQuery &= "     N'" & tLocalIPAddress & "',"
        tSQLQuery &= "     DeviceIP, SystemWorkID, DeviceID, N'IDR0',"
        tSQLQuery &= "     N'" & ToSqlText(pID) & "',"
        tSQLQuery &= "     N'" & ToSqlText(pCard) & "',"
        tSQLQuery &= "     N'1111', N'1111', N'000000000000'"
        ' The device filter plays the role of the outer loop: one row is inserted per device with
        ' DeviceEnable '1'. Its SystemWorkID is taken from the device row, whereas the register
        ' packets use the constant '1'.
        tSQLQuery &= " FROM System_Device WHERE DeviceEnable = N'1'"

        DatabaseHelper.cmdExcuteNonQuery(tSQLQuery)
    End Sub

    ''' <summary>
    ''' Queues the IDD0 command, which carries only the person and the card, for every enabled
    ''' device. PacketData3 to PacketData5 are left empty.
    ''' </summary>
    Private Sub AGAllUnregister(ByVal pID As String, ByVal pCard As String)
        Dim tSQLQuery As String = ""
        Dim tLocalIPAddress As String

        tLocalIPAddress = CommonFunctions.getLocalIPAddress()

        tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
        tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
        tSQLQuery &= " SELECT"
        tSQLQuery &= "   N'" & tLocalIPAddress & "',"
        tSQLQuery &= "   DeviceIP, SystemWorkID, DeviceID, N'IDD0',"
        tSQLQuery &= "   N'" & ToSqlText(pID) & "',"
        tSQLQuery &= "   N'" & ToSqlText(pCard) & "',"
        tSQLQuery &= "   N'', N'', N''"
        tSQLQuery &= " FROM System_Device WHERE DeviceEnable = N'1'"

        DatabaseHelper.cmdExcuteNonQuery(tSQLQuery)
    End Sub

    ' Make card holder register packet.
    Private Sub MakeCardHolderRegisterPacket _
                (ByVal pID As String _
                , ByVal pCardIndex As String _
                , ByVal pCard As String _
                , ByVal pAGID() As String _
                , ByVal pDefinedAG As Boolean)
        ' Runs two inserts. The first sends one IDR0 per device that has rights for this card. The
        ' second sends one IDR0 with no readers enabled to every other device, so each matching
        ' device receives one packet.
        Dim tSQLQuery As String = ""
        Dim tLocalIPAddress As String
        tLocalIPAddress = CommonFunctions.getLocalIPAddress()
        ' Also shared by the second loop below.
        Dim tIndex As Integer

        ' pDefinedAG True takes the rights from the access group details; False takes them from
        ' the card's individual rights.
        If pDefinedAG Then
            tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
            tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
            tSQLQuery &= " SELECT"
            tSQLQuery &= "     N'" & tLocalIPAddress & "',"
            tSQLQuery &= "     DeviceIP,"
            tSQLQuery &= "     N'1',"
            tSQLQuery &= "     m.Deviceid,"
            tSQLQuery &= "     N'IDR0',"
            tSQLQuery &= "     N'" & ToSqlText(pID) & "',"
            tSQLQuery &= "     N'" & ToSqlText(pCard) & "',"
            ' PIVOT gives one row per DeviceID with columns [1] to [4] holding each reader's
            ' schedule. Packet3 and Packet4 are the same four-character mask with '1' for each
            ' reader that has a schedule, and Packet5 joins the schedules with '000' for readers
            ' without one. For example, readers 1 and 3 with schedules 002 and 005 give "1010",
            ' "1010" and "002000005000".
            tSQLQuery &= "     CASE WHEN ISNULL([1], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([2], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([3], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([4], 'N') = 'N' THEN '0' ELSE '1' END AS Packet3,"
            tSQLQuery &= "     CASE WHEN ISNULL([1], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([2], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([3], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([4], 'N') = 'N' THEN '0' ELSE '1' END AS Pakcet4,"
            tSQLQuery &= "     CASE WHEN ISNULL([1], '0') = '0' THEN '000' ELSE [1] END + CASE WHEN ISNULL([2], '0') = '0' THEN '000' ELSE [2] END + CASE WHEN ISNULL([3], '0') = '0' THEN '000' ELSE [3] END + CASE WHEN ISNULL([4], '0') = '0' THEN '000' ELSE [4] END AS Packet5"
            tSQLQuery &= " FROM"
            tSQLQuery &= " ("
            tSQLQuery &= "     SELECT * FROM ("
            ' Slot 0 is always included, even when empty; later slots are added only when they are
            ' not empty.
            tSQLQuery &= "         SELECT DeviceID, ReaderID, TimescheduleID FROM Data_AccessRight_Detail WHERE AccessRightID = N'" + ToSqlText(pAGID(0)) + "'"
            For tIndex = 1 To pAGID.Length - 1
                If pAGID(tIndex) <> "" Then
                    ' UNION removes duplicate detail rows shared by several groups.
                    ' Min(TimescheduleID) then picks the lowest schedule when two groups grant the
                    ' same reader.
                    tSQLQuery &= " UNION"
                    tSQLQuery &= " SELECT DeviceID, ReaderID, TimescheduleID FROM Data_AccessRight_Detail WHERE AccessRightID = N'" + ToSqlText(pAGID(tIndex)) + "'"
                End If
            Next
            tSQLQuery &= "     ) x"
            tSQLQuery &= "     PIVOT"
            tSQLQuery &= "     ("
            ' Only ReaderID values 1 to 4 become columns, so rights for any other reader number
            ' are dropped from the packet.
            tSQLQuery &= "         Min (TimescheduleID) For ReaderID IN([1],[2],[3],[4])"
            tSQLQuery &= "     ) p"
            ' The inner join supplies DeviceIP and drops detail rows for devices missing from
            ' System_Device. Unlike AGAll, DeviceEnable is not checked here.
            tSQLQuery &= " ) m INNER JOIN System_Device ON m.DeviceID = System_Device.DeviceID"
        Else

            tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
            tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
            tSQLQuery &= " SELECT"
            tSQLQuery &= "     N'" & tLocalIPAddress & "',"
            tSQLQuery &= "     DeviceIP,"
            tSQLQuery &= "     N'1',"
            tSQLQuery &= "     m.Deviceid,"
            tSQLQuery &= "     N'IDR0',"
            tSQLQuery &= "     N'" & ToSqlText(pID) & "',"
            tSQLQuery &= "     N'" & ToSqlText(pCard) & "',"
            tSQLQuery &= "     CASE WHEN ISNULL([1], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([2], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([3], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([4], 'N') = 'N' THEN '0' ELSE '1' END AS Packet3,"
            tSQLQuery &= "     CASE WHEN ISNULL([1], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([2], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([3], 'N') = 'N' THEN '0' ELSE '1' END + CASE WHEN ISNULL([4], 'N') = 'N' THEN '0' ELSE '1' END AS Pakcet4,"
            tSQLQuery &= "     CASE WHEN ISNULL([1], '0') = '0' THEN '000' ELSE [1] END + CASE WHEN ISNULL([2], '0') = '0' THEN '000' ELSE [2] END + CASE WHEN ISNULL([3], '0') = '0' THEN '000' ELSE [3] END + CASE WHEN ISNULL([4], '0') = '0' THEN '000' ELSE [4] END AS Packet5"
            tSQLQuery &= " FROM"
            tSQLQuery &= " ("
            tSQLQuery &= "     SELECT *  FROM ("
            ' The individual rights are keyed by both person and card index, so each card of a
            ' person keeps its own set.
            tSQLQuery &= "         SELECT DeviceID, ReaderID, TimescheduleID FROM Data_Person_Cardholder_Indi_AccessRight WHERE PersonID = N'" & ToSqlText(pID) & "' AND IDIndex= N'" & ToSqlText(pCardIndex) & "' "
            tSQLQuery &= "     ) x"
            tSQLQuery &= "     PIVOT"
            tSQLQuery &= "     ("
            tSQLQuery &= "         Min (TimescheduleID) For ReaderID IN([1],[2],[3],[4])"
            tSQLQuery &= "     ) p"
            tSQLQuery &= " ) m INNER JOIN System_Device ON m.DeviceID = System_Device.DeviceID"
        End If
        DatabaseHelper.cmdExcuteNonQuery(tSQLQuery)

        ' The LEFT JOIN ... IS NULL pattern selects the devices that have no detail row for these
        ' groups (or for this card's individual rights). Each of them gets "1111"/"0000"/zero
        ' schedules, which clears any rights the card held there before.
        If pDefinedAG Then
            ' Additional packet to change remain AG to not used AG.
            tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
            tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
            tSQLQuery &= " SELECT"
            tSQLQuery &= "     N'" & tLocalIPAddress & "',"
            tSQLQuery &= "     m.DeviceIP,"
            tSQLQuery &= "     N'1',"
            tSQLQuery &= "     m.DeviceID,"
            tSQLQuery &= "     N'IDR0',"
            tSQLQuery &= "     N'" & ToSqlText(pID) & "',"
            tSQLQuery &= "     N'" & ToSqlText(pCard) & "',"
            tSQLQuery &= "     N'1111' AS Packet3,"
            tSQLQuery &= "     N'0000' AS Pakcet4,"
            tSQLQuery &= "     N'000000000000' AS Packet5"
            tSQLQuery &= " FROM"
            tSQLQuery &= " ("
            tSQLQuery &= " SELECT System_Device.DeviceID, System_Device.DeviceIP FROM System_Device LEFT OUTER JOIN"
            tSQLQuery &= "     Data_AccessRight_Detail ON System_Device.DeviceID = Data_AccessRight_Detail.DeviceID AND "
            tSQLQuery &= "     ("
            ' This uses the same slot rules as the first insert, so the two device sets do not
            ' overlap and together they cover every device in System_Device.
            tSQLQuery &= "         Data_AccessRight_Detail.AccessRightID = N'" + ToSqlText(pAGID(0)) + "'"
            For tIndex = 1 To pAGID.Length - 1
                If pAGID(tIndex) <> "" Then
                    tSQLQuery &= " OR"
                    tSQLQuery &= " Data_AccessRight_Detail.AccessRightID = N'" + ToSqlText(pAGID(tIndex)) + "'"
                End If
            Next
            tSQLQuery &= "     )"
            tSQLQuery &= " WHERE Data_AccessRight_Detail.DeviceID Is NULL"
            tSQLQuery &= " ) m"
        Else
            ' Additional packet to change remain AG to not used AG.
            tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
            tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
            tSQLQuery &= " SELECT"
            tSQLQuery &= "     N'" & tLocalIPAddress & "',"
            tSQLQuery &= "     m.DeviceIP,"
            tSQLQuery &= "     N'1',"
            tSQLQuery &= "     m.DeviceID,"
            tSQLQuery &= "     N'IDR0',"
            tSQLQuery &= "     N'" & ToSqlText(pID) & "',"
            tSQLQuery &= "     N'" & ToSqlText(pCard) & "',"
            tSQLQuery &= "     N'1111' AS Packet3,"
            tSQLQuery &= "     N'0000' AS Pakcet4,"
            tSQLQuery &= "     N'000000000000' AS Packet5"
            tSQLQuery &= " FROM"
            tSQLQuery &= " ("
            tSQLQuery &= "     SELECT System_Device.DeviceID, System_Device.DeviceIP FROM System_Device LEFT OUTER JOIN"
            ' The person and index conditions sit in the ON clause rather than WHERE. That way,
            ' devices with rights for other cards still count as unmatched for this card.
            tSQLQuery &= "         Data_Person_Cardholder_Indi_AccessRight ON System_Device.DeviceID = Data_Person_Cardholder_Indi_AccessRight.DeviceID AND Data_Person_Cardholder_Indi_AccessRight.PersonID = N'" & ToSqlText(pID) & "' AND " & " Data_Person_Cardholder_Indi_AccessRight.IDIndex = N'" & ToSqlText(pCardIndex) & "'"
            tSQLQuery &= "     WHERE Data_Person_Cardholder_Indi_AccessRight.DeviceID Is NULL"
            tSQLQuery &= " ) m"
        End If

        DatabaseHelper.cmdExcuteNonQuery(tSQLQuery)
    End Sub

    ''' <summary>
    ''' Insert cardholder packet data.
    ''' </summary>
    ''' <param name="strSystemWorkID">System work ID.</param>
    ''' <param name="strDeviceID">Device ID.</param>
    ''' <param name="strSenderIPAddress">Local IP address.</param>
    ''' <param name="strDeviceIPAddress">Device IP address.</param>
    Public Sub InsertCardholderPacketData(ByVal strSystemWorkID As String,
                                          ByVal strDeviceID As String,
                                          ByVal strSenderIPAddress As String,
                                          ByVal strDeviceIPAddress As String,
                                          ByVal PacketCommand As String,
                                          ByVal PacketData1 As String,
                                          ByVal PacketData2 As String,
                                          ByVal PacketData3 As String,
                                          ByVal PacketData4 As String,
                                          ByVal PacketData5 As String)
        ' Inserts exactly one packet with the given values, all quoted through ToSqlText. Unlike
        ' the INSERT ... SELECT builders above, it sends nothing to other devices.
        Dim tSQLQuery As String = ""

        tSQLQuery = "INSERT INTO Comm_Send_Packet_Cardholder"
        tSQLQuery &= " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5)"
        tSQLQuery &= " VALUES("
        tSQLQuery &= "N'" & ToSqlText(strSenderIPAddress) & "',"
        tSQLQuery &= "N'" & ToSqlText(strDeviceIPAddress) & "',"
        tSQLQuery &= "N'" & ToSqlText(strSystemWorkID) & "',"
        tSQLQuery &= "N'" & ToSqlText(strDeviceID) & "',"
        tSQLQuery &= "N'" & ToSqlText(PacketCommand) & "',"
        tSQLQuery &= "N'" & ToSqlText(PacketData1) & "',"
        tSQLQuery &= "N'" & ToSqlText(PacketData2) & "',"
        tSQLQuery &= "N'" & ToSqlText(PacketData3) & "',"
        tSQLQuery &= "N'" & ToSqlText(PacketData4) & "',"
        tSQLQuery &= "N'" & ToSqlText(PacketData5) & "')"

        DatabaseHelper.cmdExcuteNonQuery(tSQLQuery)
    End Sub

    ''' <summary>
    ''' This function make cardholder data modified access right.
    ''' </summary>
    ''' <param name="paAccessRightCode">
    ''' Access right code.
    ''' </param>
    Public Sub MakeCardHolderPacketOfModiedAccessRight _
        (ByVal paAccessRightCode As String)
        ' Counts the matching card holders first so the loop can show a percentage, then calls
        ' MakeRegisterCardHolderData for each PersonID found.
        Dim tDataReader As OleDbDataReader
        Dim tSQL As String = ""
        Dim tCardholderCount As Integer = 0
        Dim tProcessCardholderCount As Integer

        ' Get cardholder count.
        tSQL = "SELECT Count(*) AS CardholderCount FROM Data_Person_Cardholder"
        tSQL &= " WHERE IDAccessRightID1 = N'" + ToSqlText(paAccessRightCode) + _
                "' OR IDAccessRightID2 = N'" + ToSqlText(paAccessRightCode) + _
                "' OR IDAccessRightID3 = N'" + ToSqlText(paAccessRightCode) + "'"
        tDataReader = DatabaseHelper.cmdExcuteReader(tSQL)
        ' The empty Catch swallows a failed read or close, which leaves the count at 0 so no
        ' packets are made.
        Try
            While tDataReader.Read
                tCardholderCount = CInt(tDataReader("CardholderCount").ToString)
            End While
            tDataReader.Close()
        Catch
        End Try

        ' Make packet data.
        If tCardholderCount > 0 Then
            tProcessCardholderCount = 0
            tSQL = "SELECT * FROM Data_Person_Cardholder"
            tSQL &= " WHERE IDAccessRightID1 = N'" + ToSqlText(paAccessRightCode) + _
                    "' OR IDAccessRightID2 = N'" + ToSqlText(paAccessRightCode) + _
                    "' OR IDAccessRightID3 = N'" + ToSqlText(paAccessRightCode) + "'"
            ' Ordering by PersonID fixes the order in which packets are queued.
            tSQL &= " ORDER BY PERSONID"

            tDataReader = DatabaseHelper.cmdExcuteReader(tSQL)

            Try
                Using tWaitDialogForm As New WaitDialogForm _
                        ("Register Access Rights", "Wait Please...", New Drawing.Size(1200, 80))
                    While tDataReader.Read
                        ' The fraction is taken before the increment below, so it counts the
                        ' current row. The 3rd of 8 rows shows 37.50%.
                        tWaitDialogForm.Caption = "Register Access Rightss (" + _
                        FormatPercent(CDbl(tProcessCardholderCount + 1) / CDbl(tCardholderCount)) + ")"
                        Dim tPersonID As String = ""

                        tPersonID = tDataReader("PersonID").ToString

                        If tPersonID <> "" Then
                            ' Passing an empty access right code makes the callee select by
                            ' person, so every card of that person is rebuilt, not only the cards
                            ' that use paAccessRightCode. The callee opens its own wait dialog and
                            ' readers inside this one.
                            MakeRegisterCardHolderData _
                            (tPersonID, "", "")
                        End If

                        tProcessCardholderCount += 1
                    End While
                End Using
            Catch
            End Try

            ' Runs after the Try, so the reader is closed even when the loop above fails and the
            ' error is swallowed.
            tDataReader.Close()
        End If
    End Sub

    ' Doubles the single quotes of a value written into an SQL text literal.
    Private Function ToSqlText(ByVal paValue As String) As String
        ' Nothing becomes an empty string, so the caller writes N'' rather than failing on
        ' Replace.
        If paValue Is Nothing Then
            Return ""
        End If

        ' For example, O'Neil becomes O''Neil, which SQL reads back as a single quote inside the
        ' literal.
        Return paValue.Replace("'", "''")
    End Function
#End Region

End Module
