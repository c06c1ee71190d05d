Option Strict Off
Option Explicit On

Imports DevExpress.XtraEditors.Popup
Imports System.Management
Imports System.Data.Odbc
Imports System.Drawing

Partial Public Module DeviceInformationManagementFunctions

#Region "Insert Default Data"
    ''' <summary>
    ''' Creates the default records for one newly added controller, in this order: event output
    ''' timings, readers, reader functions, reader output timings, doors, physical inputs and their
    ''' timings, system inputs and their timings, outputs, and access-right details. strDeviceType
    ''' picks the counts and strDoorControlType the door layout. An unrecognised device type, or VC2
    ''' with a value other than "0" or "1", leaves every count at zero, so no per-object rows are
    ''' written. The access-right master check and the final card-holder step still run in that
    ''' case. Each row is sent as its own statement through cmdExcuteNonQuery.
    ''' </summary>
    Public Sub InsertReaderDoorInputOutputDefaultData(ByVal strSystemWorkID As String, ByVal strDeviceID As String, _
                                                      ByVal strDeviceType As String, ByVal strDeviceName As String, ByVal strGlobalDeviceID As String, _
                                                      ByVal strDoorControlType As String)

        ' Each Integer local starts at zero in VB. A device type or layout that the Select Case
        ' below does not match leaves these counts at zero, so every For loop bounded by them runs
        ' from 1 to 0 and writes nothing.
        Dim giTotalDoorCount As Integer
        Dim giTotalAlarmCount As Integer
        ' giTotalSystemInputCount is 4 in every branch below. It bounds both the system input rows
        ' and their timing and link rows.
        Dim giTotalSystemInputCount As Integer
        ' giTotalInputCount bounds the physical input rows and their timing and link rows. It is 4
        ' for VC2M, 8 for VC4 and VC2, and 16 for VC8. The input ID rule and the door wiring below
        ' are written for exactly these counts.
        Dim giTotalInputCount As Integer
        ' giTotalOutputCount is the inner bound of every timing loop and every link-output loop,
        ' so it multiplies nearly every row count in this method. It is 2 for VC2M and 8 for the
        ' other models.
        Dim giTotalOutputCount As Integer
        ' giTotalReaderCount bounds the reader, reader-function and reader-timing rows. The door
        ' and access-right blocks must use up exactly this many readers through iReaderIndexOP, or
        ' readers are skipped or numbers run past the last reader.
        Dim giTotalReaderCount As Integer
        Dim iIndex As Integer
        ' iDoorContactIndex, iDoorExitIndex and iDoorRelayIndex hold the next input or output
        ' number to hand to a door. The door block sets their starting values for each model and
        ' steps them after each door.
        Dim iDoorContactIndex As Integer
        Dim iDoorIndexOP As Integer
        Dim iDoorExitIndex As Integer
        ' iInputIndexOP numbers the physical input rows. It is then reused as the loop variable of
        ' both input timing phases, and it is reset to 1 before the system input rows are
        ' numbered.
        Dim iInputIndexOP As Integer
        ' iLastEventNo is the upper event number of whichever timing phase is running. The phases
        ' assign it in turn as 7, then 42 and 48, then 7, then 4, each before its own loop.
        Dim iLastEventNo As Integer
        Dim iOutputIndexOP As Integer
        ' iReaderIndexOP has three jobs in turn: loop variable of the reader timing phase, next
        ' reader to assign in the door block, and next reader to grant in the access-right block.
        ' Each later job sets it back to 1 before using it.
        Dim iReaderIndexOP As Integer
        Dim iDoorRelayIndex As Integer
        ' strInputDoor holds the value written to InputDoorContactOutput for the current physical
        ' input row.
        Dim strInputDoor As String
        Dim strInputEnable As String
        Dim strInputID As String
        Dim strInputType As String
        Dim strInputDesc As String
        ' In every timing pass, strOutputMode and the next three strings are filled either from
        ' the first matching default record or from the fallback values. So no value carries over
        ' from one row to the next.
        Dim strOutputMode As String
        Dim strOutputOFFTime As String
        Dim strOutputONTime As String
        Dim strOutputOPCount As String
        ' Each row starts strSQL again with its INSERT INTO text, so a statement never keeps
        ' pieces of the previous row.
        Dim strSQL As String = ""
        ' Single quotes are doubled because these values are pasted inside N'...' literals.
        ' strDeviceType and strDoorControlType are only compared, never pasted into SQL.
        Dim strSqlSystemWorkID As String = Replace(strSystemWorkID, "'", "''")
        Dim strSqlDeviceID As String = Replace(strDeviceID, "'", "''")
        Dim strSqlDeviceName As String = Replace(strDeviceName, "'", "''")
        Dim strSqlGlobalDeviceID As String = Replace(strGlobalDeviceID, "'", "''")
        ' Runs before any record text below is composed from cit0012 to cit0018 and itm1003.
        Call LoadLanguageXml(gLanguage)

        ' Readers are split between single-reader doors and paired doors, which take an entry and
        ' an exit reader. So readers = single doors + 2 × paired doors. Example: VC8 with "2"
        ' gives 6 doors, 4 single and 2 paired: 4 + 2×2 = 8 readers. The reader-in-out, door,
        ' input, output and access-right blocks below repeat this split and must change together
        ' with these numbers.
        Select Case strDeviceType
            ' VC2M: "0" gives two single-reader doors; any other value gives one paired door.
            Case "VC2M"
                If strDoorControlType = "0" Then
                    '1 Door 2 Reader
                    giTotalReaderCount = 2
                    ' Two single-reader doors give 2 + 2×0 = 2 readers. Each door has its own
                    ' contact and exit input, which is why all four inputs are used.
                    giTotalDoorCount = 2
                    ' Four input positions, which the input block stores as input IDs 1, 2, 9 and
                    ' 10.
                    giTotalInputCount = 4
                    ' Four system input rows are written for every model and layout that reaches a
                    ' branch of this Select Case.
                    giTotalSystemInputCount = 4
                    ' With two outputs, each VC2M timing phase writes two rows per event number.
                    ' Example: device-level timings give 8 × 2 = 16 rows.
                    giTotalOutputCount = 2
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "1" Then
                    '2 Door 2 Reader
                    giTotalReaderCount = 2
                    ' One paired door gives 0 + 2×1 = 2 readers. Only the door count differs from
                    ' the "0" layout; the input and output counts stay the same.
                    giTotalDoorCount = 1
                    giTotalInputCount = 4
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 2
                    giTotalAlarmCount = 10
                Else
                    '2 Door 2 Reader
                    giTotalReaderCount = 2
                    ' Same counts as the "1" layout.
                    giTotalDoorCount = 1
                    giTotalInputCount = 4
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 2
                    giTotalAlarmCount = 10
                End If

            ' VC4: "0" gives four single doors, "2" gives three doors (two single, one paired),
            ' and "1" or any other value gives two paired doors.
            Case "VC4"
                If strDoorControlType = "0" Then
                    '1 Door 4 Reader
                    giTotalReaderCount = 4
                    ' Four single-reader doors give 4 + 2×0 = 4 readers. All eight inputs are
                    ' used, as four exit/contact pairs.
                    giTotalDoorCount = 4
                    giTotalInputCount = 8
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "2" Then
                    '2 Door 4 Reader
                    giTotalReaderCount = 4
                    ' Three doors, two single and one paired, give 2 + 2×1 = 4 readers.
                    giTotalDoorCount = 3
                    giTotalInputCount = 8
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "1" Then
                    '4 Door 4 Reader
                    giTotalReaderCount = 4
                    ' Two paired doors give 0 + 2×2 = 4 readers. Only two inputs act as contacts,
                    ' and no exit inputs are used.
                    giTotalDoorCount = 2
                    giTotalInputCount = 8
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                Else
                    '4 Door 4 Reader
                    giTotalReaderCount = 4
                    ' Same counts as the "1" layout. The output and access-right blocks also give
                    ' any other VC4 value the two-paired-door treatment.
                    giTotalDoorCount = 2
                    giTotalInputCount = 8
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                End If

            ' VC8: each step from "0" to "4" turns two single doors into one paired door, removing
            ' one door. "0" is eight single doors and "4" is four paired doors; any other value
            ' matches "4".
            Case "VC8"
                If strDoorControlType = "0" Then
                    '1 Door 8 Reader
                    giTotalReaderCount = 8
                    ' Eight single doors use 8 readers, 8 contacts, 8 exit inputs and 8 lock
                    ' outputs, so all 16 inputs are in use.
                    giTotalDoorCount = 8
                    giTotalInputCount = 16
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "1" Then
                    '2 Door 8 Reader
                    giTotalReaderCount = 8
                    ' Seven doors, six single and one paired, give 6 + 2×1 = 8 readers.
                    giTotalDoorCount = 7
                    giTotalInputCount = 16
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "2" Then
                    '3 Door 8 Reader
                    giTotalReaderCount = 8
                    ' Six doors, four single and two paired, give 4 + 2×2 = 8 readers.
                    giTotalDoorCount = 6
                    giTotalInputCount = 16
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "3" Then
                    '4 Door 8 Reader
                    giTotalReaderCount = 8
                    ' Five doors, two single and three paired, give 2 + 2×3 = 8 readers.
                    giTotalDoorCount = 5
                    giTotalInputCount = 16
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "4" Then
                    '8 Door 8 Reader
                    giTotalReaderCount = 8
                    ' Four paired doors give 0 + 2×4 = 8 readers. No exit inputs are needed.
                    giTotalDoorCount = 4
                    giTotalInputCount = 16
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                Else
                    '8 Door 8 Reader Setting
                    giTotalReaderCount = 8
                    ' Same counts as the "4" layout.
                    giTotalDoorCount = 4
                    giTotalInputCount = 16
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                End If

            ' VC2 has no Else branch, so any value other than "0" or "1" keeps every count at
            ' zero.
            Case "VC2"
                If strDoorControlType = "0" Then
                    '1 Door 2 Reader
                    giTotalReaderCount = 2
                    ' Two single doors with 2 readers, as in VC2M "0", but with eight inputs and
                    ' eight outputs. The input and output blocks use only positions 1 to 4 of
                    ' them.
                    giTotalDoorCount = 2
                    giTotalInputCount = 8
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                ElseIf strDoorControlType = "1" Then
                    '2 Door 2 Reader
                    giTotalReaderCount = 2
                    ' One paired door gives 0 + 2×1 = 2 readers.
                    giTotalDoorCount = 1
                    giTotalInputCount = 8
                    giTotalSystemInputCount = 4
                    giTotalOutputCount = 8
                    giTotalAlarmCount = 10
                End If
        End Select


        ' Only the first match of each lookup below is used, so later duplicates in this list have
        ' no effect.
        Dim lstDvcEvtLcOupTimeDef As New List(Of DvcEvtLcOupTimeDef)
        ' The New list on the line above is replaced by the list this call returns. The call
        ' receives both the device type and the door layout, and every timing phase below searches
        ' this one list.
        lstDvcEvtLcOupTimeDef = SetSystemDeviceEventLocalOutputTimeDefault(strDeviceType, strDoorControlType)

#Region "Insert System_Device_Event_Local_Output_Time default data"
        ' Each phase opens its own wait dialog, captioned with the device and table name. Using
        ' closes it when the phase ends, even if an insert throws.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Event_Local_Output_Time", msg0201, New Size(1200, 80))
            ' Device-level timings cover event numbers 0 to 7. Each timing phase sets iLastEventNo
            ' itself, because the phase before it leaves its own value there.
            iLastEventNo = 7
            ' Event numbers 0 to 7 inclusive give 8 × giTotalOutputCount rows, e.g. 64 for VC8.
            For iEventNo As Integer = 0 To iLastEventNo
                ' When giTotalOutputCount is zero this inner loop is skipped, so the event loop
                ' writes nothing.
                For iLocalOutputID As Integer = 1 To giTotalOutputCount
                    Dim strEvtNo As String = iEventNo.ToString
                    Dim strLcOupID As String = iLocalOutputID.ToString
                    ' This lookup compares DvcType with strDoorControlType and does not compare
                    ' EvtID. The later lookups compare DvcType with strDeviceType and also match
                    ' EvtID.
                    Dim lstFound As List(Of DvcEvtLcOupTimeDef) = lstDvcEvtLcOupTimeDef.FindAll(Function(item As DvcEvtLcOupTimeDef) item.DvcType = strDoorControlType AndAlso item.EvtNo = strEvtNo AndAlso item.LcOupID = strLcOupID)
                    ' FindAll scans the whole default list and returns a new list on each pass.
                    ' This phase therefore runs the predicate list length × 8 × giTotalOutputCount
                    ' times.
                    If lstFound.Count > 0 Then
                        strOutputMode = lstFound(0).LcOupMode
                        strOutputONTime = lstFound(0).LcOupOnTime
                        strOutputOFFTime = lstFound(0).LcOupOffTime
                        strOutputOPCount = lstFound(0).LcOupOpCount
                    Else
                        ' With no matching default, strOutputMode is "3" and the three remaining
                        ' values are "0". Every lookup below repeats this fallback.
                        strOutputMode = CStr(OUTPUT_OP_STAY)
                        strOutputONTime = "0"
                        strOutputOFFTime = "0"
                        strOutputOPCount = "0"
                    End If

                    ' Event type "3" with event ID "1" marks this device-level set; readers use
                    ' "0", physical inputs "1" and system inputs "2". After the local output ID
                    ' come strOutputMode, strOutputONTime, strOutputOFFTime and strOutputOPCount,
                    ' taken from LcOupMode, LcOupOnTime, LcOupOffTime and LcOupOpCount.
                    Call InsertEventLocalOutput(strSystemWorkID, strDeviceID, CStr(EVENT_TYPE_SYSTEM), _
                                                "1", CStr(iEventNo), _
                                                CStr(iLocalOutputID), strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount)
                Next
            Next

        End Using
#End Region

#Region "Insert System_Device_Reader default data"
        ' One System_Device_Reader row per reader. All reader rows are written before any reader
        ' function row. Example: VC8 writes 8 of them.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Reader", msg0201, New Size(1200, 80))
            ' Reader IDs run 1 to giTotalReaderCount and are reused as ReaderGlobalReaderID.
            For iIndex = 1 To giTotalReaderCount
                strSQL = "INSERT INTO System_Device_Reader"
                strSQL = strSQL & " (SystemWorkID, DeviceID,ReaderID, ReaderName, ReaderEnable, ReaderInOut, ReaderGlobalControllerID, ReaderGlobalReaderID, ReaderMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                ' Values are appended in the order of the twelve columns named above. Every path
                ' below must add exactly one value per column.
                strSQL = strSQL & " VALUES("

                ' The escaped copies are used only in SQL text built in this method.
                ' InsertEventLocalOutput, InsertEventLocalLinkOutput and
                ' AddDoorToAccessRightDetail_ID_ALL receive the original strSystemWorkID and
                ' strDeviceID.
                strSQL = strSQL & "N'" & strSqlSystemWorkID & "',"
                strSQL = strSQL & "N'" & strSqlDeviceID & "',"

                ' ReaderID is the text of the loop counter, so this method numbers a device's
                ' readers from 1 upward without gaps.
                strSQL = strSQL & "N'" & CStr(iIndex) & "',"
                ' Right("00" & n, 2) pads to two digits, e.g. reader 7 becomes ".07". No count
                ' here exceeds 16, so nothing is cut off.
                strSQL = strSQL & "N'" & strSqlDeviceName & "_" & cit0013 & "." & Right("00" & iIndex.ToString, 2) & "',"
                ' Every default reader is written enabled, whatever the layout.
                strSQL = strSQL & "N'" & CStr(ENABLE) & "',"

                ' ReaderInOut is "1" only for the second reader of a paired door, which the door
                ' block stores as DoorExitReader; every other reader gets "0". Example: VC8 "3"
                ' pairs readers 3-4, 5-6 and 7-8, so readers 4, 6 and 8 get "1". Each path must
                ' append exactly one value, or the VALUES list no longer lines up with the column
                ' list.
                If strDeviceType = "VC2M" Then
                    ' VC2M "0": each reader is the entry reader of its own door.
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader
                        strSQL = strSQL & "N'0',"
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader
                        If iIndex Mod 2 = 0 Then
                            ' VC2M "1": reader 2 is the exit reader of the single paired door.
                            strSQL = strSQL & "N'1',"
                        Else
                            strSQL = strSQL & "N'0',"
                        End If
                    End If

                ElseIf strDeviceType = "VC4" Then
                    ' VC4 "0": four single doors, so every reader is an entry reader.
                    If strDoorControlType = "0" Then
                        '1 Door 4 Reader 
                        strSQL = strSQL & "N'0',"
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 4 Reader
                        If iIndex Mod 2 = 0 Then
                            ' VC4 "1": readers 2 and 4 are the exit readers of the two paired
                            ' doors.
                            strSQL = strSQL & "N'1',"
                        Else
                            strSQL = strSQL & "N'0',"
                        End If
                    ElseIf strDoorControlType = "2" Then
                        '4 Door 4 Reader
                        Select Case iIndex
                            ' VC4 "2": readers 1 and 2 serve the single doors and reader 3 is the
                            ' entry reader of the paired door, so only reader 4 gets "1".
                            Case 1, 2, 3
                                strSQL = strSQL & "N'0',"
                            Case 4
                                strSQL = strSQL & "N'1',"
                        End Select
                    End If

                ElseIf strDeviceType = "VC8" Then
                    ' VC8 "0": eight single doors, so every reader gets "0".
                    If strDoorControlType = "0" Then
                        '1 Door 8 Reader
                        strSQL = strSQL & "N'0',"
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 8 Reader
                        If iIndex <= 7 Then
                            ' VC8 "1": doors 1 to 6 take readers 1 to 6 and door 7 pairs readers 7
                            ' and 8, so only reader 8 is an exit reader.
                            strSQL = strSQL & "N'0',"
                        ElseIf iIndex = 8 Then
                            strSQL = strSQL & "N'1',"
                        End If
                    ElseIf strDoorControlType = "2" Then
                        '3 Door 8 Reader
                        If iIndex <= 5 Then
                            ' VC8 "2": readers 1 to 4 serve single doors and reader 5 is the entry
                            ' reader of door 5. After that, the even readers 6 and 8 are exits and
                            ' reader 7 is the entry reader of door 6.
                            strSQL = strSQL & "N'0',"
                        ElseIf iIndex Mod 2 = 0 Then
                            strSQL = strSQL & "N'1',"
                        Else
                            strSQL = strSQL & "N'0',"
                        End If
                    ElseIf strDoorControlType = "3" Then
                        '4 Door 8 Reader
                        If iIndex <= 3 Then
                            strSQL = strSQL & "N'0',"
                        ElseIf iIndex Mod 2 = 0 Then
                            strSQL = strSQL & "N'1',"
                        Else
                            strSQL = strSQL & "N'0',"
                        End If
                    ElseIf strDoorControlType = "4" Then
                        '8 Door 8 Reader
                        If iIndex Mod 2 = 0 Then
                            ' VC8 "4": four paired doors, so readers 2, 4, 6 and 8 get "1".
                            strSQL = strSQL & "N'1',"
                        Else
                            strSQL = strSQL & "N'0',"
                        End If
                    End If

                ElseIf strDeviceType = "VC2" Then
                    ' VC2 "0": two single doors, so both readers get "0".
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader
                        strSQL = strSQL & "N'0',"
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader
                        Select Case iIndex
                            Case 1
                                ' VC2 "1": reader 1 is the entry reader and reader 2 the exit
                                ' reader of the one paired door.
                                strSQL = strSQL & "N'0',"
                            Case 2
                                strSQL = strSQL & "N'1',"
                        End Select
                    End If

                Else
                    ' Any other device type gets "0"; with zero counts this loop does not run for
                    ' such a type.
                    strSQL = strSQL & "N'0',"
                End If

                ' ReaderGlobalControllerID gets the escaped strGlobalDeviceID. This column is the
                ' only place in the method where that argument is written.
                strSQL = strSQL & "N'" & strSqlGlobalDeviceID & "',"
                ' The Integer is joined directly, and & turns it into the same digits as ReaderID.
                strSQL = strSQL & "N'" & iIndex & "',"

                ' ReaderMemo starts empty.
                strSQL = strSQL & "N'',"
                ' The timestamp is local time written as text in yyyy-MM-dd HH:mm:ss form, e.g.
                ' "14:05:09" for 2:05:09 p.m.
                strSQL = strSQL & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                ' gLoginID is escaped at each use, with the same doubling of single quotes as the
                ' arguments.
                strSQL = strSQL & "N'" & Replace(gLoginID, "'", "''") & "',"
                strSQL = strSQL & "N'127.0.0.1')"

                ' The statement is executed as soon as it is complete. Any return value of
                ' cmdExcuteNonQuery is not read here.
                cmdExcuteNonQuery(strSQL)
            Next
        End Using
#End Region

#Region "Insert System_Device_Reader_Function default data"
        ' One System_Device_Reader_Function row per reader, with the same settings for each. Apart
        ' from the timestamp, only ReaderID differs between rows.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Reader_Function", msg0201, New Size(1200, 80))
            For iIndex = 1 To giTotalReaderCount
                strSQL = "INSERT INTO System_Device_Reader_Function"
                strSQL = strSQL & " (SystemWorkID, DeviceID, ReaderID, ReaderAccessEnable, ReaderAccessLevel, ReaderModeLevel, ReaderAntipassbackLevel, ReaderAntipassbackModeLevel, ReaderPINLevel, ReaderVisitorLevel, ReaderArmDisarmLevel,"
                strSQL = strSQL & " ReaderTimeschedule, ReaderMode, ReaderModeTimeschedule, ReaderAntipassbackEnable, ReaderAntipassbackType, ReaderAntipassbackTimedDelayEnable, ReaderAntipassbackTimedDelay, ReaderArmDisarmDelayTimeEnable, ReaderArmDisarmDelayTime, "
                strSQL = strSQL & " ReaderSupervisedEnable, ReaderSupervisedData, ReaderDuressEnable,  ReaderDuressCode, ReaderCountEnable, ReaderCountType, ReaderCount, ReaderTryOutAlarmEnable, "
                strSQL = strSQL & " ReaderTryOutAlarmCount, ReaderTryOutAlarmResetTime, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP, ReaderWiegandType)"
                strSQL = strSQL & " VALUES("

                strSQL = strSQL & "N'" & strSqlSystemWorkID & "',"
                strSQL = strSQL & "N'" & strSqlDeviceID & "',"

                ' Again the loop counter, so each function row carries the same ReaderID as the
                ' reader row written for the same iIndex.
                strSQL = strSQL & "N'" & CStr(iIndex) & "',"
                ' Values follow the column list by position. This one is ReaderAccessEnable. Next
                ' come ReaderAccessLevel "0", then ReaderModeLevel, ReaderAntipassbackLevel and
                ' ReaderAntipassbackModeLevel, all "3". Every column from ReaderPINLevel through
                ' ReaderTryOutAlarmResetTime is "0".
                strSQL = strSQL & "N'" & CStr(ENABLE) & "',"
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'3',"
                strSQL = strSQL & "N'3',"
                strSQL = strSQL & "N'3',"
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'0',"
                ' ReaderTimeschedule; ReaderMode and ReaderModeTimeschedule follow.
                strSQL = strSQL & "N'0',"
                ' ReaderMode. The Integer 0 joined with & becomes "0", the same text as the
                ' literals around it.
                strSQL = strSQL & "N'" & 0 & "',"
                strSQL = strSQL & "N'0',"
                ' From here each enable flag takes DISABLE and is followed by the value it
                ' governs: antipassback enable then type, then the timed-delay enable and its
                ' delay.
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                ' Arm/disarm delay enable and delay, then supervised enable and data.
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                ' Duress enable and code, then count enable, count type and count.
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                ' Try-out alarm enable, then its count and its reset time. These are the last
                ' reader settings before the update columns.
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                strSQL = strSQL & "N'" & 0 & "',"
                ' Now is read again for each row, so rows of one device can carry different
                ' seconds.
                strSQL = strSQL & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                strSQL = strSQL & "N'" & Replace(gLoginID, "'", "''") & "',"
                ' Here a comma follows LastUpdateIP, unlike in the other tables, because
                ' ReaderWiegandType is still to come.
                strSQL = strSQL & "N'127.0.0.1',"

                ' ReaderWiegandType comes last in the column list, after LastUpdateIP, and is
                ' stored as the text "0: Auto".
                strSQL = strSQL & "N'0: Auto')"

                cmdExcuteNonQuery(strSQL)
            Next
        End Using
#End Region

#Region "Insert System_Device_Reader_OutputTime default data"
        ' Reader-level timings: each reader gets every local output under event numbers in two
        ' ranges. Example: VC2M gives 2 readers × 45 × 2 = 180 rows.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Reader_OutputTime", msg0201, New Size(1200, 80))
            ' iReaderIndexOP is borrowed as the loop counter here. The door block resets it before
            ' using it as a reader number.
            For iReaderIndexOP = 1 To giTotalReaderCount
                ' Set inside the reader loop because the second range below moves it to 48.
                ' Without this reset, the next reader would start its first range at 48.
                iLastEventNo = 42

                ' Covers event numbers 0 to 42, then 48 and 49; 43 to 47 get no rows. That is 45
                ' × giTotalOutputCount rows per reader, e.g. 8 readers × 45 × 8 = 2880 for VC8.
                For iEventNo As Integer = 0 To iLastEventNo
                    For iLocalOutputID As Integer = 1 To giTotalOutputCount
                        Dim strEvtID As String = iReaderIndexOP.ToString
                        Dim strEvtNo As String = iEventNo.ToString
                        Dim strLcOupID As String = iLocalOutputID.ToString
                        ' EvtID is the reader number, so defaults can differ from reader to
                        ' reader.
                        Dim lstFound As List(Of DvcEvtLcOupTimeDef) = lstDvcEvtLcOupTimeDef.FindAll(Function(item As DvcEvtLcOupTimeDef) item.DvcType = strDeviceType AndAlso item.EvtID = strEvtID AndAlso item.EvtNo = strEvtNo AndAlso item.LcOupID = strLcOupID)
                        If lstFound.Count > 0 Then
                            strOutputMode = lstFound(0).LcOupMode
                            strOutputONTime = lstFound(0).LcOupOnTime
                            strOutputOFFTime = lstFound(0).LcOupOffTime
                            strOutputOPCount = lstFound(0).LcOupOpCount
                        Else
                            strOutputMode = CStr(OUTPUT_OP_STAY)
                            strOutputONTime = "0"
                            strOutputOFFTime = "0"
                            strOutputOPCount = "0"
                        End If

                        ' The EvtID passed on is the reader number, the same value the lookup
                        ' compared.
                        Call InsertEventLocalOutput(strSystemWorkID, strDeviceID, CStr(EVENT_TYPE_READER), _
                                                    CStr(iReaderIndexOP), CStr(iEventNo), _
                                                    CStr(iLocalOutputID), strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount)
                    Next
                Next

                iLastEventNo = 48

                For iEventNo As Integer = iLastEventNo To iLastEventNo + 1
                    For iLocalOutputID As Integer = 1 To giTotalOutputCount
                        Dim strEvtID As String = iReaderIndexOP.ToString
                        Dim strEvtNo As String = iEventNo.ToString
                        Dim strLcOupID As String = iLocalOutputID.ToString
                        ' Same lookup and fallback as in the first range; the two copies must
                        ' change together or the two ranges will take defaults differently.
                        Dim lstFound As List(Of DvcEvtLcOupTimeDef) = lstDvcEvtLcOupTimeDef.FindAll(Function(item As DvcEvtLcOupTimeDef) item.DvcType = strDeviceType AndAlso item.EvtID = strEvtID AndAlso item.EvtNo = strEvtNo AndAlso item.LcOupID = strLcOupID)
                        If lstFound.Count > 0 Then
                            strOutputMode = lstFound(0).LcOupMode
                            strOutputONTime = lstFound(0).LcOupOnTime
                            strOutputOFFTime = lstFound(0).LcOupOffTime
                            strOutputOPCount = lstFound(0).LcOupOpCount
                        Else
                            strOutputMode = CStr(OUTPUT_OP_STAY)
                            strOutputONTime = "0"
                            strOutputOFFTime = "0"
                            strOutputOPCount = "0"
                        End If

                        ' Same arguments as in the first range, so the rows of the two ranges
                        ' differ only in event number.
                        Call InsertEventLocalOutput(strSystemWorkID, strDeviceID, CStr(EVENT_TYPE_READER), _
                                                    CStr(iReaderIndexOP), CStr(iEventNo), _
                                                    CStr(iLocalOutputID), strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount)
                    Next
                Next

            Next

        End Using
#End Region

#Region "Insert System_Device_Door default data"
        ' giTotalDoorCount door rows, which use up readers, contacts, exits and relays through the
        ' counters set next.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Door", msg0201, New Size(1200, 80))

            ' VC4 and VC2 interleave their inputs: exit inputs start at 1 and contacts at 2, both
            ' stepping by 2 (exits 1,3,5,7; contacts 2,4,6,8). VC2M and VC8 number contacts from 1
            ' and exit inputs from 9.
            If strDeviceType = "VC4" Or strDeviceType = "VC2" Then
                iReaderIndexOP = 1
                iDoorIndexOP = 1
                iDoorExitIndex = 1
                iDoorContactIndex = 2
                iDoorRelayIndex = 1
            Else
                iReaderIndexOP = 1
                iDoorIndexOP = 1
                ' Starting exit inputs at 9 places them after the contacts. Example: VC8 "0" gives
                ' contacts 1 to 8 and exits 9 to 16, the positions the input block types as exits.
                iDoorExitIndex = 9
                iDoorContactIndex = 1
                iDoorRelayIndex = 1
            End If

            ' Each row writes DoorEntryReader, DoorExitReader, DoorExit, DoorContact and DoorRelay
            ' in that order. A single-reader door gets an exit input and a blank exit reader. A
            ' paired door gets the next reader as its exit reader and a blank exit input. The
            ' counters carry on from door to door, and iDoorIndexOP advances once per pass in
            ' every handled branch, so door IDs run 1 to giTotalDoorCount.
            For iIndex = 1 To giTotalDoorCount

                strSQL = "INSERT INTO System_Device_Door"
                strSQL = strSQL & " (SystemWorkID, DeviceID,DoorID, DoorName, DoorEnable, DoorLocationArea, DoorLocationFloor, DoorEntryReader, DoorExitReader, DoorExit, DoorContact, DoorRelay, DoorMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                strSQL = strSQL & " VALUES("

                strSQL = strSQL & "N'" & strSqlSystemWorkID & "',"
                strSQL = strSQL & "N'" & strSqlDeviceID & "',"

                strSQL = strSQL & "N'" & CStr(iDoorIndexOP) & "',"
                ' DoorName is built from the device name, cit0012 and the two-digit pass number;
                ' e.g. door 3 ends in cit0012 & ".03".
                strSQL = strSQL & "N'" & strSqlDeviceName & "_" & cit0012 & "." & Right("00" & iIndex.ToString, 2) & "',"
                strSQL = strSQL & "N'" & CStr(ENABLE) & "',"
                ' DoorLocationArea and DoorLocationFloor both take the itm1003 text.
                strSQL = strSQL & "N'" & itm1003 & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"

                ' VC2M "0" steps by 1. Door 1 = reader 1, exit 9, contact 1, relay 1; door 2 =
                ' reader 2, exit 10, contact 2, relay 2. IDs 9 and 10 are those the input block
                ' gives VC2M inputs 3 and 4.
                If strDeviceType = "VC2M" Then
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        ' On VC2M every counter steps by one for a single door, because contacts
                        ' are numbered from 1 and exits from 9 instead of alternating.
                        iReaderIndexOP = iReaderIndexOP + 1
                        iDoorIndexOP = iDoorIndexOP + 1
                        iDoorExitIndex = iDoorExitIndex + 1
                        iDoorContactIndex = iDoorContactIndex + 1
                        iDoorRelayIndex = iDoorRelayIndex + 1

                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        ' Addition binds tighter than &, so this writes the next reader number,
                        ' not text with "1" added. Example: iReaderIndexOP 1 writes "2", not "11".
                        strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        ' A paired door uses two readers, so the reader counter steps by 2. This
                        ' keeps the readers used equal to giTotalReaderCount.
                        iReaderIndexOP = iReaderIndexOP + 2
                        iDoorIndexOP = iDoorIndexOP + 1
                        iDoorExitIndex = iDoorExitIndex + 1
                        iDoorContactIndex = iDoorContactIndex + 1
                        ' This layout has only one door, so no later pass reads these steps.
                        iDoorRelayIndex = iDoorRelayIndex + 2

                    End If

                ElseIf strDeviceType = "VC4" Then
                    ' Example for VC4 "0": door 2 gets reader 2, exit input 3, contact 4 and relay
                    ' 3.
                    If strDoorControlType = "0" Then
                        '1 Door 4 Reader  
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        iReaderIndexOP = iReaderIndexOP + 1
                        iDoorIndexOP = iDoorIndexOP + 1
                        ' VC4 counters step by 2 because exits and contacts alternate on the
                        ' inputs and relays sit on odd outputs. Example: door 3 gets reader 3,
                        ' exit 5, contact 6 and relay 5.
                        iDoorExitIndex = iDoorExitIndex + 2
                        iDoorContactIndex = iDoorContactIndex + 2
                        iDoorRelayIndex = iDoorRelayIndex + 2

                    ElseIf strDoorControlType = "1" Then
                        '2 Door 4 Reader                 
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        ' VC4 "1": door 1 takes readers 1 and 2 with contact 2 and relay 1. Door 2
                        ' takes readers 3 and 4 with contact 4 and relay 3.
                        iReaderIndexOP = iReaderIndexOP + 2
                        iDoorIndexOP = iDoorIndexOP + 1
                        iDoorExitIndex = iDoorExitIndex + 2
                        iDoorContactIndex = iDoorContactIndex + 2
                        iDoorRelayIndex = iDoorRelayIndex + 2

                    ElseIf strDoorControlType = "2" Then
                        '4 Door 4 Reader
                        If iIndex = 3 Then
                            ' VC4 "2": only the third door is paired. It takes readers 3 and 4 and
                            ' the contact 6 and relay 5 left by the two single doors.
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 2
                            iDoorIndexOP = iDoorIndexOP + 1
                            ' The paired door has no exit input, so input 5 stays unused. The
                            ' input block writes position 5 disabled for this layout.
                            iDoorExitIndex = iDoorExitIndex + 2
                            iDoorContactIndex = iDoorContactIndex + 2
                            iDoorRelayIndex = iDoorRelayIndex + 2
                        Else
                            ' VC4 "2" doors 1 and 2: door 1 gets exit 1, contact 2 and relay 1;
                            ' door 2 gets exit 3, contact 4 and relay 3.
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 1
                            iDoorIndexOP = iDoorIndexOP + 1
                            iDoorExitIndex = iDoorExitIndex + 2
                            iDoorContactIndex = iDoorContactIndex + 2
                            iDoorRelayIndex = iDoorRelayIndex + 2
                        End If

                    End If

                ElseIf strDeviceType = "VC8" Then
                    If strDoorControlType = "0" Then
                        '1 Door 8 Reader
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        iReaderIndexOP = iReaderIndexOP + 1
                        iDoorIndexOP = iDoorIndexOP + 1
                        ' On VC8 every counter steps by one for a single door: contacts and relays
                        ' run upward from 1, exits upward from 9.
                        iDoorExitIndex = iDoorExitIndex + 1
                        iDoorContactIndex = iDoorContactIndex + 1
                        iDoorRelayIndex = iDoorRelayIndex + 1
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 8 Reader
                        If iIndex <= 6 Then
                            ' In every mixed VC8 layout the single doors come first, so their exit
                            ' inputs run from 9 without gaps. Example: "1" gives exits 9 to 14 for
                            ' doors 1 to 6.
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 1
                            iDoorIndexOP = iDoorIndexOP + 1
                            iDoorExitIndex = iDoorExitIndex + 1
                            iDoorContactIndex = iDoorContactIndex + 1
                            iDoorRelayIndex = iDoorRelayIndex + 1
                        Else
                            ' Door 7 pairs readers 7 and 8, with contact 7 and relay 7.
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 2
                            iDoorIndexOP = iDoorIndexOP + 1
                            ' Door 7 is the last door in this layout, so no later pass reads these
                            ' steps.
                            iDoorExitIndex = iDoorExitIndex + 2
                            iDoorContactIndex = iDoorContactIndex + 2
                            iDoorRelayIndex = iDoorRelayIndex + 2
                        End If
                    ElseIf strDoorControlType = "2" Then
                        '3 Door 8 Reader
                        If iIndex <= 4 Then
                            ' VC8 "2": doors 1 to 4 are single with exits 9 to 12. Doors 5 and 6
                            ' take readers 5-6 and 7-8.
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 1
                            iDoorIndexOP = iDoorIndexOP + 1
                            iDoorExitIndex = iDoorExitIndex + 1
                            iDoorContactIndex = iDoorContactIndex + 1
                            iDoorRelayIndex = iDoorRelayIndex + 1
                        Else
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            ' Contact and relay step by 2 after a paired door. So door 6 gets
                            ' contact 7 and relay 7, and contacts 6 and 8 are left unused.
                            iReaderIndexOP = iReaderIndexOP + 2
                            iDoorIndexOP = iDoorIndexOP + 1
                            iDoorExitIndex = iDoorExitIndex + 2
                            iDoorContactIndex = iDoorContactIndex + 2
                            iDoorRelayIndex = iDoorRelayIndex + 2
                        End If
                    ElseIf strDoorControlType = "3" Then
                        '4 Door 8 Reader
                        If iIndex <= 2 Then
                            ' VC8 "3": doors 1 and 2 are single with exits 9 and 10. Doors 3, 4
                            ' and 5 take contacts and relays 3, 5 and 7.
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 1
                            iDoorIndexOP = iDoorIndexOP + 1
                            iDoorExitIndex = iDoorExitIndex + 1
                            iDoorContactIndex = iDoorContactIndex + 1
                            iDoorRelayIndex = iDoorRelayIndex + 1
                        Else
                            strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                            strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                            strSQL = strSQL & "N'',"
                            strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                            strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                            iReaderIndexOP = iReaderIndexOP + 2
                            iDoorIndexOP = iDoorIndexOP + 1
                            iDoorExitIndex = iDoorExitIndex + 2
                            iDoorContactIndex = iDoorContactIndex + 2
                            iDoorRelayIndex = iDoorRelayIndex + 2
                        End If
                    ElseIf strDoorControlType = "4" Then
                        '8 Door 8 Reader
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        ' VC8 "4": doors 1 to 4 take reader pairs 1-2, 3-4, 5-6 and 7-8 with
                        ' contacts 1, 3, 5, 7 and relays 1, 3, 5, 7.
                        strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        iReaderIndexOP = iReaderIndexOP + 2
                        iDoorIndexOP = iDoorIndexOP + 1
                        iDoorExitIndex = iDoorExitIndex + 2
                        iDoorContactIndex = iDoorContactIndex + 2
                        iDoorRelayIndex = iDoorRelayIndex + 2
                    End If
                ElseIf strDeviceType = "VC2" Then
                    ' VC2 "0": door 1 gets reader 1, exit 1, contact 2 and relay 1. Door 2 gets
                    ' reader 2, exit 3, contact 4 and relay 3.
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader 
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorExitIndex & "',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        iReaderIndexOP = iReaderIndexOP + 1

                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader   
                        strSQL = strSQL & "N'" & iReaderIndexOP & "',"
                        ' VC2 "1": the one door takes readers 1 and 2, with contact 2 and relay 1.
                        strSQL = strSQL & "N'" & iReaderIndexOP + 1 & "',"
                        strSQL = strSQL & "N'',"
                        strSQL = strSQL & "N'" & iDoorContactIndex & "',"
                        strSQL = strSQL & "N'" & iDoorRelayIndex & "',"

                        iReaderIndexOP = iReaderIndexOP + 2

                    End If
                    ' These four steps apply to both VC2 layouts; only the reader step differs
                    ' between them.
                    iDoorIndexOP = iDoorIndexOP + 1
                    iDoorExitIndex = iDoorExitIndex + 2
                    iDoorContactIndex = iDoorContactIndex + 2
                    iDoorRelayIndex = iDoorRelayIndex + 2
                End If

                ' DoorMemo is empty; the same timestamp, login and address columns as in the other
                ' tables follow.
                strSQL = strSQL & "N'" & "" & "',"
                strSQL = strSQL & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                strSQL = strSQL & "N'" & Replace(gLoginID, "'", "''") & "',"
                strSQL = strSQL & "N'127.0.0.1')"

                cmdExcuteNonQuery(strSQL)
            Next
        End Using
#End Region

#Region "Insert System_Device_Input default data"
        ' Physical input rows, one per position up to giTotalInputCount. Each model branch picks
        ' the enable flag, type and name suffix for the current position.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Input", msg0201, New Size(1200, 80))
            iInputIndexOP = 1
            strInputEnable = CStr(DISABLE)
            strInputType = CStr(INPUT4_NORMAL)
            strInputDesc = ""

            For iIndex = 1 To giTotalInputCount

                If strDeviceType = "VC2M" Then
                    If strDoorControlType = "0" Then
                        strInputEnable = ENABLE
                        ' VC2M "0": positions 1 and 2 (IDs 1 and 2) are contacts with type 1;
                        ' positions 3 and 4 (IDs 9 and 10) are exits with type 2.
                        strInputType = IIf(iIndex <= 2, INPUT4_DOOR_CONTACT, INPUT4_EXIT)
                        ' IIf evaluates both value arguments and returns Object, which Option
                        ' Strict Off turns into String on assignment. This holds for every IIf in
                        ' this method.
                        strInputDesc = IIf(iIndex <= 2, "_" & cit0017, "_" & cit0016)

                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader   
                        If iIndex = 1 Then
                            ' VC2M "1": input 1 is the contact of the one paired door, and inputs
                            ' 2, 9 and 10 are written disabled.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_DOOR_CONTACT
                            strInputDesc = "_" & cit0017
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    End If

                ElseIf strDeviceType = "VC4" Then
                    If strDoorControlType = "0" Then
                        '1 Door 4 Reader
                        strInputEnable = ENABLE
                        ' VC4 "0": odd positions are exits and even positions contacts. Example:
                        ' position 3 is door 2's exit and position 4 its contact.
                        strInputType = IIf(iIndex Mod 2 = 0, INPUT4_DOOR_CONTACT, INPUT4_EXIT)
                        strInputDesc = IIf(iIndex Mod 2 = 0, "_" & cit0017, "_" & cit0016)

                    ElseIf strDoorControlType = "2" Then
                        '2 Door 4 Reader
                        If iIndex <= 4 Then
                            ' VC4 "2" positions 1 to 4 are the exit and contact of doors 1 and 2.
                            strInputEnable = ENABLE
                            strInputType = IIf(iIndex Mod 2 = 0, INPUT4_DOOR_CONTACT, INPUT4_EXIT)
                            strInputDesc = IIf(iIndex Mod 2 = 0, "_" & cit0017, "_" & cit0016)
                        ElseIf iIndex <= 6 Then
                            ' Of positions 5 and 6, only 6 is enabled: it is the contact of paired
                            ' door 3, which has no exit input.
                            strInputEnable = IIf(iIndex Mod 2 = 0, ENABLE, DISABLE)
                            strInputType = IIf(iIndex Mod 2 = 0, INPUT4_DOOR_CONTACT, INPUT4_NORMAL)
                            strInputDesc = IIf(iIndex Mod 2 = 0, "_" & cit0017, "")
                        Else
                            ' No door uses positions 7 and 8 in this layout.
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    ElseIf strDoorControlType = "1" Then
                        '4 Door 4 Reader
                        If iIndex <= 4 Then
                            ' VC4 "1": positions 2 and 4 are the contacts of the two paired doors,
                            ' and every other position is disabled.
                            strInputEnable = IIf(iIndex Mod 2 = 0, ENABLE, DISABLE)
                            strInputType = IIf(iIndex Mod 2 = 0, INPUT4_DOOR_CONTACT, INPUT4_NORMAL)
                            strInputDesc = IIf(iIndex Mod 2 = 0, "_" & cit0017, "")
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    End If

                ElseIf strDeviceType = "VC8" Then
                    If strDoorControlType = "0" Then
                        '1 Door 8 Reader 
                        strInputEnable = ENABLE
                        ' VC8 "0": inputs 1-8 are contacts with type 1, and inputs 9-16 are exits
                        ' with type 2.
                        strInputType = IIf(iIndex <= 8, INPUT4_DOOR_CONTACT, INPUT4_EXIT)
                        strInputDesc = IIf(iIndex <= 8, "_" & cit0017, "_" & cit0016)

                    ElseIf strDoorControlType = "1" Then
                        '2 Door 8 Reader
                        If iIndex <= 7 Then
                            ' VC8 "1": contacts 1 to 7 for the seven doors.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_DOOR_CONTACT
                            strInputDesc = "_" & cit0017
                        ElseIf (iIndex >= 9) And (iIndex <= 14) Then
                            ' Exits 9 to 14 for the six single doors. Positions 8, 15 and 16 fall
                            ' to the Else and are written disabled.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_EXIT
                            strInputDesc = "_" & cit0016
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    ElseIf strDoorControlType = "2" Then
                        '3 Door 8 Reader
                        If iIndex <= 5 Or iIndex = 7 Then
                            ' VC8 "2": contacts 1 to 4 for the single doors, plus 5 and 7 for the
                            ' paired doors. Positions 6 and 8 are skipped.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_DOOR_CONTACT
                            strInputDesc = "_" & cit0017
                        ElseIf (iIndex >= 9) And (iIndex <= 12) Then
                            ' Exits 9 to 12 for the four single doors.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_EXIT
                            strInputDesc = "_" & cit0016
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    ElseIf strDoorControlType = "3" Then
                        '4 Door 8 Reader
                        If iIndex <= 3 Or iIndex = 5 Or iIndex = 7 Then
                            ' VC8 "3": contacts 1 to 3, 5 and 7 for the five doors.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_DOOR_CONTACT
                            strInputDesc = "_" & cit0017
                        ElseIf (iIndex >= 9) And (iIndex <= 10) Then
                            ' Exits 9 and 10 for the two single doors.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_EXIT
                            strInputDesc = "_" & cit0016
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    ElseIf strDoorControlType = "4" Then
                        '8 Door 8 Reader
                        If iIndex = 1 Or iIndex = 3 Or iIndex = 5 Or iIndex = 7 Then
                            ' VC8 "4": contacts 1, 3, 5 and 7 only. With no exit inputs, positions
                            ' 9 to 16 are all written disabled.
                            strInputEnable = ENABLE
                            strInputType = INPUT4_DOOR_CONTACT
                            strInputDesc = "_" & cit0017
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    End If

                ElseIf strDeviceType = "VC2" Then
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader
                        If iIndex <= 4 Then
                            ' VC2 "0": positions 1 to 4 give exit 1, contact 2, exit 3 and contact
                            ' 4 for the two doors. Positions 5 to 8 are disabled.
                            strInputEnable = ENABLE
                            strInputType = IIf(iIndex Mod 2 = 0, INPUT4_DOOR_CONTACT, INPUT4_EXIT)
                            strInputDesc = IIf(iIndex Mod 2 = 0, "_" & cit0017, "_" & cit0016)
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader
                        If iIndex <= 4 Then
                            ' VC2 "1": positions 2 and 4 are both enabled as contacts. The door
                            ' block names only position 2, so position 4 gets
                            ' InputDoorContactOutput "0" below.
                            strInputEnable = IIf(iIndex Mod 2 = 0, ENABLE, DISABLE)
                            strInputType = IIf(iIndex Mod 2 = 0, INPUT4_DOOR_CONTACT, INPUT4_NORMAL)
                            strInputDesc = IIf(iIndex Mod 2 = 0, "_" & cit0017, "")
                        Else
                            strInputEnable = DISABLE
                            strInputType = INPUT4_NORMAL
                            strInputDesc = ""
                        End If

                    End If
                Else
                    ' Unknown device types would disable every position, but their zero count
                    ' keeps this loop from running.
                    strInputEnable = DISABLE
                    strInputType = INPUT4_NORMAL
                    strInputDesc = ""
                End If

                ' Overwritten below for VC2M.
                strInputID = CStr(iInputIndexOP)

                strSQL = "INSERT INTO System_Device_Input"
                strSQL = strSQL & " (SystemWorkID, DeviceID,InputID, InputStatusType, InputOPType, InputName, InputEnable, InputLocationArea, InputLocationFloor, InputType, InputNONC, InputTimeschedule, InputDoorContactAlarmEnable, InputDoorContactOutput, InputDoorOpenAlarmEnable, InputDoorOpenAlarmDelayTime, InputDoorForcedOpenAlarmEnable, InputDoorForcedOpenAlarmDelayTime, InputMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                strSQL = strSQL & " VALUES("

                strSQL = strSQL & "N'" & strSqlSystemWorkID & "',"
                strSQL = strSQL & "N'" & strSqlDeviceID & "',"

                ' VC2M inputs are not numbered 1 to 4. Positions 1 and 2 keep IDs 1 and 2, and
                ' positions 3 and 4 become 9 and 10 (3 + 6 = 9), matching the exit inputs the door
                ' block assigned. The name still uses the position, so input ID 9 is named ".03".
                If strDeviceType = "VC2M" Then
                    If iIndex <= 2 Then
                        strInputID = CStr(iInputIndexOP)
                    Else
                        strInputID = CStr(iInputIndexOP + 6)
                    End If
                Else
                    strInputID = CStr(iInputIndexOP)
                End If

                strSQL = strSQL & "N'" & strInputID & "',"
                strSQL = strSQL & "N'" & INPUT4 & "',"
                ' InputOPType is "1" here and for the system inputs.
                strSQL = strSQL & "N'1',"

                ' The suffix chosen above follows the padded position. Example: VC4 position 3
                ' ends in ".03_" & cit0016.
                strSQL = strSQL & "N'" & strSqlDeviceName & "_" & cit0014 & "." & Right("00" & iIndex.ToString, 2) & strInputDesc & "',"
                strSQL = strSQL & "N'" & strInputEnable & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"
                ' strInputType fills InputType; InputTimeschedule receives the "0" appended two
                ' values later. Values used here: 1 for inputs that a door names as DoorContact
                ' (named with cit0017), 2 for the door exit inputs (named with cit0016), 0 for
                ' unused inputs.
                strSQL = strSQL & "N'" & strInputType & "',"

                ' Under Option Strict Off the text is converted to a number for this comparison,
                ' so "1" equals 1. InputNONC is 1 only for InputType 1 inputs.
                If strInputType = INPUT4_DOOR_CONTACT Then
                    strSQL = strSQL & "N'" & INPUT_TYPE_NC & "',"
                Else
                    strSQL = strSQL & "N'" & INPUT_TYPE_NO & "',"
                End If

                strSQL = strSQL & "N'0',"
                ' InputDoorContactAlarmEnable is written disabled for every physical input.
                strSQL = strSQL & "N'" & CStr(DISABLE) & "',"

                ' Reset for each input, so any position not matched below stays unlinked.
                strInputDoor = "0"

                ' For each input that a door uses as DoorContact, the value here equals that
                ' door's DoorRelay. Example: on VC4 "0", input 4 is door 2's contact and gets 3,
                ' which is door 2's relay. These branches must stay in step with the door block's
                ' counters.
                If strDeviceType = "VC2M" Then
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader
                        If iIndex <= 2 Then
                            ' VC2M "0": positions 1 and 2 are the contacts of doors 1 and 2, whose
                            ' relays are 1 and 2.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader
                        If iIndex = 1 Then
                            ' VC2M "1": input 1 links to relay 1 of the one paired door.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    End If

                ElseIf strDeviceType = "VC4" Then
                    ' For VC4 "0", the IIf yields an Integer that becomes text. Example: position
                    ' 6 gives 5 and any odd position gives 0.
                    If strDoorControlType = "0" Then
                        '1 Door 4 Reader 
                        strInputDoor = IIf(iIndex Mod 2 = 0, iIndex - 1, 0)
                    ElseIf strDoorControlType = "2" Then
                        ' VC4 "2": both ranges apply the same rule. Positions 2, 4 and 6 give 1, 3
                        ' and 5, the relays of doors 1, 2 and 3.
                        If iIndex <= 2 Then
                            strInputDoor = IIf(iIndex Mod 2 = 0, iIndex - 1, 0)
                        ElseIf iIndex <= 6 Then
                            strInputDoor = IIf(iIndex Mod 2 = 0, iIndex - 1, 0)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "1" Then
                        If iIndex <= 4 Then
                            ' VC4 "1": positions 2 and 4 give relays 1 and 3.
                            strInputDoor = IIf(iIndex Mod 2 = 0, iIndex - 1, 0)
                        Else
                            strInputDoor = "0"
                        End If
                    End If

                ElseIf strDeviceType = "VC8" Then
                    If strDoorControlType = "0" Then
                        '1 Door 8 Reader
                        If iIndex <= 8 Then
                            ' VC8 numbers contacts and relays alike, so the value is the position
                            ' itself. Example: input 5 gives relay 5.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 8 Reader 
                        If iIndex <= 7 Then
                            ' VC8 "1": contacts 1 to 7 link to relays 1 to 7.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "2" Then
                        '3 Door 8 Reader
                        If iIndex <= 5 Or iIndex = 7 Then
                            ' VC8 "2": positions 1 to 5 and 7 link to the relays of the same
                            ' number.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "3" Then
                        '4 Door 8 Reader
                        If iIndex <= 3 Or iIndex = 5 Or iIndex = 7 Then
                            ' VC8 "3": positions 1, 2, 3, 5 and 7 link to the relays of the same
                            ' number.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "4" Then
                        '8 Door 8 Reader
                        If iIndex = 1 Or iIndex = 3 Or iIndex = 5 Or iIndex = 7 Then
                            ' VC8 "4": the four contacts 1, 3, 5 and 7 link to relays 1, 3, 5 and
                            ' 7.
                            strInputDoor = CStr(iIndex)
                        Else
                            strInputDoor = "0"
                        End If
                    End If
                ElseIf strDeviceType = "VC2" Then
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader 
                        If iIndex <= 4 Then
                            ' VC2 "0": positions 2 and 4 give relays 1 and 3.
                            strInputDoor = IIf(iIndex Mod 2 = 0, iIndex - 1, 0)
                        Else
                            strInputDoor = "0"
                        End If
                    ElseIf strDoorControlType = "1" Then
                        '2 Door 2 Reader 
                        If iIndex <= 2 Then
                            ' VC2 "1": position 2 gives relay 1. Position 4 is outside this range
                            ' and keeps "0".
                            strInputDoor = IIf(iIndex Mod 2 = 0, iIndex - 1, 0)
                        Else
                            strInputDoor = "0"
                        End If

                    End If
                Else
                    strInputDoor = "0"
                End If

                ' Column InputDoorContactOutput. The next values are InputDoorOpenAlarmEnable "0",
                ' its delay "60", InputDoorForcedOpenAlarmEnable "0" and its delay "2".
                strSQL = strSQL & "N'" & strInputDoor & "',"
                strSQL = strSQL & "N'" & CStr(DISABLE) & "',"
                strSQL = strSQL & "N'60',"
                strSQL = strSQL & "N'" & DISABLE & "',"
                strSQL = strSQL & "N'2',"
                ' InputMemo starts empty.
                strSQL = strSQL & "N'',"
                strSQL = strSQL & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                strSQL = strSQL & "N'" & Replace(gLoginID, "'", "''") & "',"
                strSQL = strSQL & "N'127.0.0.1')"

                ' Each input row is executed before the counter moves on to the next ID.
                cmdExcuteNonQuery(strSQL)
                ' Advances once per row, so for every model except VC2M the input ID equals the
                ' position.
                iInputIndexOP = iInputIndexOP + 1
            Next

        End Using
#End Region

#Region "Insert System_Device_Input_OutputTime default data"
        ' Timing and link rows for the physical inputs, keyed by the stored input ID. Example:
        ' VC2M gives 4 inputs × (8 × 2 timing + 2 link) = 72 rows.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Input_OutputTime", msg0201, New Size(1200, 80))

            ' Physical inputs use event numbers 0 to 7.
            iLastEventNo = 7

            ' iInputIndexOP is reused as the loop counter; the system input block resets it before
            ' numbering.
            For iInputIndexOP = 1 To giTotalInputCount

                ' Uses the same ID rule as the input rows, so VC2M timings attach to input IDs 9
                ' and 10, not 3 and 4. The EvtID compared in the lookup is this ID as well.
                If strDeviceType = "VC2M" Then
                    If iInputIndexOP <= 2 Then
                        strInputID = CStr(iInputIndexOP)
                    Else
                        strInputID = CStr(iInputIndexOP + 6)
                    End If
                Else
                    strInputID = CStr(iInputIndexOP)
                End If

                ' 8 event numbers × giTotalOutputCount rows per input, e.g. VC8: 16 inputs × 8 × 8 =
                ' 1024.
                For iEventNo As Integer = 0 To iLastEventNo
                    For iLocalOutputID As Integer = 1 To giTotalOutputCount
                        Dim strEvtID As String = strInputID
                        Dim strEvtNo As String = iEventNo.ToString
                        Dim strLcOupID As String = iLocalOutputID.ToString
                        Dim lstFound As List(Of DvcEvtLcOupTimeDef) = lstDvcEvtLcOupTimeDef.FindAll(Function(item As DvcEvtLcOupTimeDef) item.DvcType = strDeviceType AndAlso item.EvtID = strEvtID AndAlso item.EvtNo = strEvtNo AndAlso item.LcOupID = strLcOupID)
                        If lstFound.Count > 0 Then
                            strOutputMode = lstFound(0).LcOupMode
                            strOutputONTime = lstFound(0).LcOupOnTime
                            strOutputOFFTime = lstFound(0).LcOupOffTime
                            strOutputOPCount = lstFound(0).LcOupOpCount
                        Else
                            strOutputMode = CStr(OUTPUT_OP_STAY)
                            strOutputONTime = "0"
                            strOutputOFFTime = "0"
                            strOutputOPCount = "0"
                        End If
                        Call InsertEventLocalOutput(strSystemWorkID, strDeviceID, CStr(EVENT_TYPE_4_STATUS_INPUT), _
                                                    strInputID, CStr(iEventNo), _
                                                    CStr(iLocalOutputID), strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount)
                    Next
                Next

                ' One link row per local output, written directly with mode "3" and zeros and no
                ' lookup. "0" marks physical inputs here; the later block uses "1" for system
                ' inputs.
                For iLocalOutputID As Integer = 1 To giTotalOutputCount
                    InsertEventLocalLinkOutput(strSystemWorkID, strDeviceID, CStr(INPUT4), _
                                               strInputID, CStr(iLocalOutputID), CStr(OUTPUT_OP_STAY), "0", "0", "0")
                Next

            Next

        End Using
#End Region

#Region "Insert System_Device_Input default data"
        ' These rows also go into System_Device_Input, one per giTotalSystemInputCount, which is
        ' 4 for every model. Their IDs restart at 1 and repeat the physical input IDs. InputStatusType
        ' ("1" here, "0" above) and the "-System" name set them apart.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Input", msg0201, New Size(1200, 80))
            ' System inputs restart at 1. The counter was last a For loop variable, which VB
            ' leaves at giTotalInputCount + 1, so this reset is required.
            iInputIndexOP = 1
            ' One pass per system input type; four in every handled layout.
            For iIndex = 1 To giTotalSystemInputCount

                strSQL = "INSERT INTO System_Device_Input"
                strSQL = strSQL & " (SystemWorkID, DeviceID,InputID, InputStatusType, InputOPType, InputName, InputEnable, InputLocationArea, InputLocationFloor, InputType, InputNONC, InputTimeschedule, InputDoorContactAlarmEnable, InputDoorContactOutput, InputDoorOpenAlarmEnable, InputDoorOpenAlarmDelayTime, InputDoorForcedOpenAlarmEnable, InputDoorForcedOpenAlarmDelayTime, InputMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                strSQL = strSQL & " VALUES("

                strSQL = strSQL & "N'" & strSqlSystemWorkID & "',"
                strSQL = strSQL & "N'" & strSqlDeviceID & "',"

                strSQL = strSQL & "N'" & CStr(iInputIndexOP) & "',"
                ' InputStatusType, then InputOPType, both "1"; the physical input rows use "0" and
                ' "1".
                strSQL = strSQL & "N'" & CStr(INPUT2) & "',"
                strSQL = strSQL & "N'1',"

                ' No zero padding here: index 3 ends in ".3", not ".03".
                strSQL = strSQL & "N'" & strSqlDeviceName & "-System " & cit0014 & "." & iIndex.ToString & "',"
                ' System inputs are written disabled.
                strSQL = strSQL & "N'" & CStr(DISABLE) & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"

                ' Positions 1 to 4 give InputType 3 to 6, again by column position. A position
                ' past 4 would get 3, but the counts above never reach it.
                Select Case iIndex
                    Case 1
                        strInputType = CStr(INPUT2_AC_FAILED)
                    Case 2
                        strInputType = CStr(INPUT2_LOW_BATTERY)
                    Case 3
                        strInputType = CStr(INPUT2_TAMPER)
                    Case 4
                        strInputType = CStr(INPUT2_FIRE)
                    Case Else
                        strInputType = CStr(INPUT2_AC_FAILED)
                End Select

                strSQL = strSQL & "N'" & strInputType & "',"
                ' InputNONC, then InputTimeschedule, then six zeros for the contact-alarm,
                ' contact-output, open-alarm and forced-open fields.
                strSQL = strSQL & "N'" & CStr(INPUT_TYPE_NO) & "',"
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'" & CStr(DISABLE) & "',"
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'" & CStr(DISABLE) & "',"
                ' Both delays are 0 here, where the physical input rows write 60 and 2.
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'" & CStr(DISABLE) & "',"
                strSQL = strSQL & "N'0',"

                ' InputMemo is empty; the shared update columns follow.
                strSQL = strSQL & "N'" & "" & "',"
                strSQL = strSQL & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                strSQL = strSQL & "N'" & Replace(gLoginID, "'", "''") & "',"
                strSQL = strSQL & "N'127.0.0.1')"

                cmdExcuteNonQuery(strSQL)
                iInputIndexOP = iInputIndexOP + 1
            Next

        End Using
#End Region

#Region "Insert System_Device_Input_OutputTime default data"
        ' Timing and link rows for the system inputs. Example: VC8 gives 4 × (5 × 8 + 8) = 192
        ' rows.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Input_OutputTime", msg0201, New Size(1200, 80))

            ' Event numbers 0 to 4 here, so 5 × giTotalOutputCount rows per system input, under
            ' event type "2".
            iLastEventNo = 4
            ' The loop variable serves as both EvtID and input ID, 1 to 4, matching the system
            ' input rows just written.
            For iInputIndexOP = 1 To giTotalSystemInputCount

                For iEventNo As Integer = 0 To iLastEventNo
                    For iLocalOutputID As Integer = 1 To giTotalOutputCount
                        ' The lookup does not compare event type. A default record with EvtID "1"
                        ' is therefore found for system input 1, physical input 1 and reader 1
                        ' alike, whenever its event number and output also match.
                        Dim strEvtID As String = iInputIndexOP.ToString
                        Dim strEvtNo As String = iEventNo.ToString
                        Dim strLcOupID As String = iLocalOutputID.ToString
                        Dim lstFound As List(Of DvcEvtLcOupTimeDef) = lstDvcEvtLcOupTimeDef.FindAll(Function(item As DvcEvtLcOupTimeDef) item.DvcType = strDeviceType AndAlso item.EvtID = strEvtID AndAlso item.EvtNo = strEvtNo AndAlso item.LcOupID = strLcOupID)
                        If lstFound.Count > 0 Then
                            strOutputMode = lstFound(0).LcOupMode
                            strOutputONTime = lstFound(0).LcOupOnTime
                            strOutputOFFTime = lstFound(0).LcOupOffTime
                            strOutputOPCount = lstFound(0).LcOupOpCount
                        Else
                            strOutputMode = CStr(OUTPUT_OP_STAY)
                            strOutputONTime = "0"
                            strOutputOFFTime = "0"
                            strOutputOPCount = "0"
                        End If

                        Call InsertEventLocalOutput(strSystemWorkID, strDeviceID, CStr(EVENT_TYPE_2_STATUS_INPUT), _
                                                    CStr(iInputIndexOP), CStr(iEventNo), _
                                                    CStr(iLocalOutputID), strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount)
                    Next
                Next

                For iLocalOutputID As Integer = 1 To giTotalOutputCount
                    ' System input link rows use CStr(INPUT2), the same value written as their
                    ' InputStatusType.
                    InsertEventLocalLinkOutput(strSystemWorkID, strDeviceID, CStr(INPUT2), _
                                               CStr(iInputIndexOP), CStr(iLocalOutputID), CStr(OUTPUT_OP_STAY), "0", "0", "0")
                Next

            Next

        End Using
#End Region

#Region "Insert System_Device_Output default data"
        ' One output row per output ID. The branches pick which outputs are written as enabled
        ' lock outputs.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-System_Device_Output", msg0201, New Size(1200, 80))

            Dim strOutputEnable As String
            Dim strOutputType As String
            Dim strOutputDesc As String

            iOutputIndexOP = 1
            ' There are giTotalOutputCount output rows: 2 for VC2M, 8 for the other models. Output IDs are iIndex. The enabled outputs are exactly
            ' the DoorRelay numbers from the door block, e.g. VC8 "3" enables 1, 2, 3, 5 and 7.
            For iIndex = 1 To giTotalOutputCount
                ' These defaults are reset on every pass, so a position that no branch assigns is
                ' written disabled and normal.
                strOutputEnable = CStr(DISABLE)
                strOutputType = CStr(OUTPUT_NORMAL)
                strOutputDesc = ""

                If strDeviceType = "VC2M" Then
                    If strDoorControlType = "0" Then
                        ' VC2M "0": both outputs are enabled locks, but only output 1 gets the
                        ' cit0018 name suffix.
                        strOutputEnable = ENABLE
                        strOutputType = OUTPUT_LOCK
                        strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)

                    ElseIf iIndex <= 1 Then
                        ' Any other VC2M layout enables only output 1, the relay of the one paired
                        ' door.
                        strOutputEnable = ENABLE
                        strOutputType = OUTPUT_LOCK
                        strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)
                    Else
                        strOutputEnable = DISABLE
                        strOutputType = OUTPUT_NORMAL
                        strOutputDesc = ""
                    End If

                ElseIf strDeviceType = "VC4" Then
                    If strDoorControlType = "0" Then
                        '1 Door 4 Reader 
                        strOutputEnable = IIf(iIndex Mod 2 = 0, DISABLE, ENABLE)
                        strOutputType = IIf(iIndex Mod 2 = 0, OUTPUT_NORMAL, OUTPUT_LOCK)
                        strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)

                    ElseIf strDoorControlType = "2" Then
                        '2 Door 4 Reader
                        If iIndex <= 6 Then
                            ' VC4 "2": outputs 1, 3 and 5 serve doors 1, 2 and 3, and outputs 7
                            ' and 8 stay disabled.
                            strOutputEnable = IIf(iIndex Mod 2 = 0, DISABLE, ENABLE)
                            strOutputType = IIf(iIndex Mod 2 = 0, OUTPUT_NORMAL, OUTPUT_LOCK)
                            strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)
                        Else
                            strOutputEnable = DISABLE
                            strOutputType = OUTPUT_NORMAL
                            strOutputDesc = ""
                        End If
                    ElseIf iIndex <= 4 Then
                        ' Every other VC4 layout, including "1", enables outputs 1 and 3 for the
                        ' two paired doors.
                        strOutputEnable = ENABLE
                        strOutputEnable = IIf(iIndex Mod 2 = 0, DISABLE, ENABLE)
                        strOutputType = IIf(iIndex Mod 2 = 0, OUTPUT_NORMAL, OUTPUT_LOCK)
                        strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)
                    Else
                        strOutputEnable = DISABLE
                        strOutputType = OUTPUT_NORMAL
                        strOutputDesc = ""
                    End If


                ElseIf strDeviceType = "VC8" Then
                    If strDoorControlType = "0" Then
                        '1 Door 8 Reader
                        strOutputEnable = ENABLE
                        strOutputType = OUTPUT_LOCK
                        strOutputDesc = "_" & cit0018

                    ElseIf strDoorControlType = "1" Then
                        '2 Door 8 Reader
                        If iIndex <= 7 Then
                            ' VC8 "1": outputs 1 to 7 serve doors 1 to 7, and output 8 is
                            ' disabled.
                            strOutputEnable = ENABLE
                            strOutputType = OUTPUT_LOCK
                            strOutputDesc = "_" & cit0018
                        Else
                            strOutputEnable = DISABLE
                            strOutputType = OUTPUT_NORMAL
                            strOutputDesc = ""
                        End If
                    ElseIf strDoorControlType = "2" Then
                        '3 Door 8 Reader
                        If iIndex <= 4 Or iIndex = 5 Or iIndex = 7 Then
                            ' VC8 "2": outputs 1 to 5 and 7, the relays the door block assigned.
                            strOutputEnable = ENABLE
                            strOutputType = OUTPUT_LOCK
                            strOutputDesc = "_" & cit0018
                        Else
                            strOutputEnable = DISABLE
                            strOutputType = OUTPUT_NORMAL
                            strOutputDesc = ""
                        End If
                    ElseIf strDoorControlType = "3" Then
                        '4 Door 8 Reader
                        If iIndex <= 2 Or iIndex = 3 Or iIndex = 5 _
                            Or iIndex = 7 Then
                            strOutputEnable = ENABLE
                            strOutputType = OUTPUT_LOCK
                            strOutputDesc = "_" & cit0018
                        Else
                            strOutputEnable = DISABLE
                            strOutputType = OUTPUT_NORMAL
                            strOutputDesc = ""
                        End If
                    ElseIf strDoorControlType = "4" Then
                        '8 Door 8 Reader
                        If iIndex = 1 Or iIndex = 3 Or iIndex = 5 Or iIndex = 7 Then
                            ' VC8 "4": outputs 1, 3, 5 and 7.
                            strOutputEnable = ENABLE
                            strOutputType = OUTPUT_LOCK
                            strOutputDesc = "_" & cit0018
                        Else
                            strOutputEnable = DISABLE
                            strOutputType = OUTPUT_NORMAL
                            strOutputDesc = ""
                        End If
                    End If

                ElseIf strDeviceType = "VC2" Then
                    If strDoorControlType = "0" Then
                        '1 Door 2 Reader
                        If iIndex <= 4 Then
                            ' VC2 "0": outputs 1 and 3 serve the two doors; outputs 2 and 4 to 8
                            ' are disabled.
                            strOutputEnable = IIf(iIndex Mod 2 = 0, DISABLE, ENABLE)
                            strOutputType = IIf(iIndex Mod 2 = 0, OUTPUT_NORMAL, OUTPUT_LOCK)
                            strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)
                        Else
                            strOutputEnable = DISABLE
                            strOutputType = OUTPUT_NORMAL
                            strOutputDesc = ""
                        End If
                    ElseIf iIndex <= 1 Then
                        ' Any other VC2 layout enables output 1 only.
                        strOutputEnable = ENABLE
                        strOutputEnable = IIf(iIndex Mod 2 = 0, DISABLE, ENABLE)
                        strOutputType = IIf(iIndex Mod 2 = 0, OUTPUT_NORMAL, OUTPUT_LOCK)
                        strOutputDesc = IIf(iIndex Mod 2 = 0, "", "_" & cit0018)
                    Else
                        strOutputEnable = DISABLE
                        strOutputType = OUTPUT_NORMAL
                        strOutputDesc = ""
                    End If
                Else
                    strOutputEnable = DISABLE
                    strOutputType = OUTPUT_NORMAL
                    strOutputDesc = ""
                End If

                strSQL = "INSERT INTO System_Device_Output"
                strSQL = strSQL & " (SystemWorkID, DeviceID,OutputID, OutputName, OutputEnable, OutputLocationArea, OutputLocationFloor, OutputType,OutputTimeschedule, OutputTimescheduleOption, OutputMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                strSQL = strSQL & " VALUES("

                strSQL = strSQL & "N'" & strSqlSystemWorkID & "',"
                strSQL = strSQL & "N'" & strSqlDeviceID & "',"

                ' OutputID is the position, the same numbering the door block uses for DoorRelay.
                strSQL = strSQL & "N'" & CStr(iIndex) & "',"
                ' OutputName is the device name, cit0015, the two-digit number and the lock suffix
                ' if one was chosen.
                strSQL = strSQL & "N'" & strSqlDeviceName & "_" & cit0015 & "." & Right("00" & iIndex.ToString, 2) & strOutputDesc & "',"
                strSQL = strSQL & "N'" & strOutputEnable & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"
                strSQL = strSQL & "N'" & itm1003 & "',"
                ' strOutputType fills OutputType by position. OutputTimeschedule and
                ' OutputTimescheduleOption both receive the "0" values that follow.
                strSQL = strSQL & "N'" & strOutputType & "',"
                strSQL = strSQL & "N'0',"
                strSQL = strSQL & "N'0',"

                strSQL = strSQL & "N'" & "" & "',"
                strSQL = strSQL & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                strSQL = strSQL & "N'" & Replace(gLoginID, "'", "''") & "',"
                strSQL = strSQL & "N'127.0.0.1')"

                cmdExcuteNonQuery(strSQL)
                iOutputIndexOP = iOutputIndexOP + 1

            Next

        End Using
#End Region

#Region "Add Default AccessRightMaster"

        ' Access-right defaults: one master check, then one detail row per reader, then the
        ' card-holder step.
        Using waitDialog As New DevExpress.Utils.WaitDialogForm(strDeviceName & "-Data_AccessRight_Master", msg0201, New Size(1200, 80))

            ' Called once per device, before any detail row is added.
            CheckAccessRightMaster_ID_ALL()

            ' Both counters are reset because the door block left them advanced.
            iReaderIndexOP = 1
            iDoorIndexOP = 1

            ' Adds one detail row per reader, using the same single/paired split as the door
            ' block. A single-reader door gets one row and a paired door gets two, so the total
            ' equals giTotalReaderCount. Example: VC8 "2" gives 4 + 2×2 = 8 rows. iDoorIndexOP
            ' runs in step with the door IDs written above.
            For iIndex = 1 To giTotalDoorCount

                If strDeviceType = "VC2M" Then
                    If strDoorControlType = "0" Then
                        ' Each detail call passes the unescaped work and device IDs, the door
                        ' number, the reader number and the text "0".
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    Else
                        ' Any VC2M layout other than "0" gives door 1 both readers.
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    End If
                    ' The door counter advances once per door, whatever the number of readers
                    ' granted.
                    iDoorIndexOP = iDoorIndexOP + 1
                ElseIf strDeviceType = "VC4" Then
                    If strDoorControlType = "0" Then
                        ' VC4 "0": one reader per door.
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    ElseIf strDoorControlType = "2" Then
                        ' VC4 "2": doors 1 and 2 are single and door 3 takes readers 3 and 4, as
                        ' in the door block.
                        If iIndex <= 2 Then
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        Else
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        End If
                    Else
                        ' VC4 "1" and any other value not matched above: two readers per door.
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    End If
                    iDoorIndexOP = iDoorIndexOP + 1
                ElseIf strDeviceType = "VC8" Then
                    If strDoorControlType = "0" Then
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    ElseIf strDoorControlType = "1" Then
                        ' VC8 "1": doors 1 to 6 get one reader each, and door 7 gets readers 7 and
                        ' 8.
                        If iIndex <= 6 Then
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        Else
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        End If
                    ElseIf strDoorControlType = "2" Then
                        ' VC8 "2": doors 1 to 4 get one reader each, and doors 5 and 6 get two
                        ' each.
                        If iIndex <= 4 Then
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        Else
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        End If
                    ElseIf strDoorControlType = "3" Then
                        ' VC8 "3": doors 1 and 2 get one reader each, and doors 3 to 5 get two
                        ' each, ending at reader 8.
                        If iIndex <= 2 Then
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        Else
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                            AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                            iReaderIndexOP = iReaderIndexOP + 1
                        End If
                    ElseIf strDoorControlType = "4" Then
                        ' VC8 "4": two readers for each of the four doors.
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    End If
                    iDoorIndexOP = iDoorIndexOP + 1
                ElseIf strDeviceType = "VC2" Then
                    If strDoorControlType = "0" Then
                        ' VC2 "0" gives one reader per door; "1" gives door 1 both readers.
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    ElseIf strDoorControlType = "1" Then
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                        AddDoorToAccessRightDetail_ID_ALL(strSystemWorkID, strDeviceID, CStr(iDoorIndexOP), CStr(iReaderIndexOP), "0")
                        iReaderIndexOP = iReaderIndexOP + 1
                    End If
                    iDoorIndexOP = iDoorIndexOP + 1
                End If

            Next

            ' Runs once after all doors, and only when CheckAccessGroupFuncEnable() returns False.
            If CheckAccessGroupFuncEnable() = False Then
                ' Its arguments are fixed literals; none of this device's identifiers is passed.
                MakeRegisterCardHolderData("", "000", "")
            End If
        End Using

#End Region

    End Sub
#End Region

End Module
