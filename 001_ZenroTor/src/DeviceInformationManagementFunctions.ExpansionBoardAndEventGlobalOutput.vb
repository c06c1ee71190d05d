' Creates default expansion-board rows for a device and manages links from device events and
' inputs to outputs found by name. All of it is done by building SQL text and running it through
' cmdExcuteReader and cmdExcuteNonQuery. InsertExpansionBoardDefaultData walks a string of
' per-slot enable flags. For each slot it either creates a board with its input, system-input and
' output rows, or only copies the flag onto the rows that already exist. The Apply methods turn an
' output name into device and output IDs, then update an existing link, insert a new one, or
' refuse with msg0401 when ten links are reached. SqlText escapes quotes in the caller-supplied
' and localized text placed inside the N'...' literals.
Imports System.Data.SqlClient
Imports OleDb
Imports System.Management
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views

Partial Public Module DeviceInformationManagementFunctions

#Region "Declarations for Language"

#End Region

    ''' <summary>
    ''' Takes one character of pExpansionBoardUse per board slot, and that character becomes the
    ''' enable value. Example: "1100" gives slots 0 to 3, with slots 0 and 1 enabled. A slot whose
    ''' board row is missing is rebuilt from scratch. A slot whose board row exists keeps its ports
    ''' and names, and only its enable columns change. An empty string runs no iterations and
    ''' touches nothing.
    ''' </summary>
    Public Sub InsertExpansionBoardDefaultData(ByVal pSystemWorkID As String, ByVal pDeviceID As String, ByVal pDeviceType As String, ByVal pDeviceName As String, ByVal pExpansionBoardUse As String, ByVal pDeviceNew As Boolean)

        Dim mSQLstatement As String = ""
        Dim mExpBoardIndex, mExpBoardType As String
        Dim mInputPortAllowedNum, mSystemInputAllowedNum, mOutputPortAllowedNum As Integer
        Dim mArrExpansionBoardUse As Array
        Dim mExpBoardCount, mInputCount, mOutputCount As Integer
        Dim ExpBoardExist As Boolean
        Dim drTemp As OleDbDataReader
        Dim pResult As Integer
        Dim mExpBoardAddress, mExpBoardNAME As String
        Dim mSystemInputType, mSystemInputName As String
        Dim mLoopCount As Integer


        ' Runs before the loop because the board, port, area and floor names built below come from
        ' the cit and itm values.
        LoadLanguageXml(gLanguage)

        '****************************************
        '     Get the Expansion Board Using 
        '****************************************
        mArrExpansionBoardUse = pExpansionBoardUse.ToArray
        ' String.ToArray gives a Char array, so the bound is the character count, and each element
        ' is one slot's enable value.
        For mExpBoardCount = 0 To mArrExpansionBoardUse.Length - 1
            ' Fixes the board layout by slot. Slots 0 and 1 are type 0 with index 0 and 1, 16
            ' inputs and no outputs. Slots 2 and 3 are type 1 with index 0 and 1, no inputs and 16
            ' outputs. Every slot gets 4 system inputs. Example: slot 3 gives type 1, index 3 - 2
            ' = 1, address 8.
            Select Case mExpBoardCount
                ' mExpBoardType and mExpBoardAddress are Strings, so these numbers are stored as
                ' text such as "0" and "1" and then quoted into the SQL.
                Case 0
                    mExpBoardType = 0
                    mExpBoardIndex = mExpBoardCount
                    mExpBoardAddress = 1
                    mExpBoardNAME = pDeviceName & "." & cit0020 & "(" & cit0014 & ")." & mExpBoardIndex
                    mInputPortAllowedNum = 16
                    mSystemInputAllowedNum = 4
                    mOutputPortAllowedNum = 0
                Case 1
                    mExpBoardType = 0
                    mExpBoardIndex = mExpBoardCount
                    mExpBoardAddress = 2
                    mExpBoardNAME = pDeviceName & "." & cit0020 & "(" & cit0014 & ")." & mExpBoardIndex
                    mInputPortAllowedNum = 16
                    mSystemInputAllowedNum = 4
                    mOutputPortAllowedNum = 0
                ' Type 1 boards restart their index at 0, so slots 2 and 3 map to indexes 0 and 1.
                ' That lets both board types share the same index values under different
                ' ExpBoardType keys.
                Case 2
                    mExpBoardType = 1
                    mExpBoardIndex = mExpBoardCount - 2
                    mExpBoardAddress = 4
                    mExpBoardNAME = pDeviceName & "." & cit0020 & "(" & cit0015 & ")." & mExpBoardIndex
                    mInputPortAllowedNum = 0
                    mSystemInputAllowedNum = 4
                    mOutputPortAllowedNum = 16
                Case 3
                    mExpBoardType = 1
                    mExpBoardIndex = mExpBoardCount - 2
                    mExpBoardAddress = 8
                    mExpBoardNAME = pDeviceName & "." & cit0020 & "(" & cit0015 & ")." & mExpBoardIndex
                    mInputPortAllowedNum = 0
                    mSystemInputAllowedNum = 4
                    mOutputPortAllowedNum = 16
                ' Any slot from 4 up is type 0 with index equal to the slot number, address 1, and
                ' 16 outputs instead of inputs. Example: slot 4 gives type 0, index 4.
                Case Else
                    mExpBoardType = 0
                    mExpBoardIndex = mExpBoardCount
                    mExpBoardAddress = 1
                    mExpBoardNAME = pDeviceName & "." & cit0020 & "(" & cit0014 & ")." & mExpBoardIndex
                    mInputPortAllowedNum = 0
                    mSystemInputAllowedNum = 4
                    mOutputPortAllowedNum = 16
            End Select

            '****************************************
            '            Edit Expansion Board
            '****************************************
            mSQLstatement = "SELECT * FROM System_Device_ExpBoard"
            ' A board is keyed by SystemWorkID, DeviceID, ExpBoardType and ExpBoardIndex.
            mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
            mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
            mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
            mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"

            ' Only HasRows is used from the reader. It is closed straight after so the next
            ' commands run with no reader left open.
            drTemp = cmdExcuteReader(mSQLstatement)

            If drTemp.HasRows = True Then
                ExpBoardExist = True
            Else
                ExpBoardExist = False
            End If

            drTemp.Close()

            ' A missing board row is the only trigger for a rebuild. The input and output rows for
            ' that key are never checked on their own here.
            If ExpBoardExist = False Then
                ' Clears any rows left under this board key in all three tables before inserting.
                ' Without this, leftover port rows from an earlier board would sit beside the
                ' freshly inserted ones with the same IDs.
                mSQLstatement = "DELETE FROM System_Device_ExpBoard"
                mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
                mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"
                pResult = cmdExcuteNonQuery(mSQLstatement)

                '----- Delete Expansion Board Input -----
                mSQLstatement = "DELETE FROM System_Device_Input_Exp"
                mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
                mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"
                pResult = cmdExcuteNonQuery(mSQLstatement)

                '----- Delete Expansion Board Output -----
                mSQLstatement = "DELETE FROM System_Device_Output_Exp"
                mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
                mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"
                pResult = cmdExcuteNonQuery(mSQLstatement)

                '----- Insert Expansion Board -----
                mSQLstatement = "INSERT INTO System_Device_ExpBoard(SystemWorkID,DeviceID,ExpBoardType,ExpBoardIndex,ExpBoardAddress,ExpBoardBaudRate,ExpBoardName,ExpBoardEnable,ExpBoardLocationArea,ExpBoardLocationFloor,ExpBoardMemo,ExpBoardHWVer,ExpBoardFWVer,LastUpdateDateTime,LastUpdateLoginID,LastUpdateIP)"
                mSQLstatement = mSQLstatement & "VALUES ("
                mSQLstatement = mSQLstatement & "N'" & SqlText(pSystemWorkID) & "',"
                mSQLstatement = mSQLstatement & "N'" & SqlText(pDeviceID) & "',"
                mSQLstatement = mSQLstatement & "N'" & mExpBoardType & "',"
                mSQLstatement = mSQLstatement & "N'" & mExpBoardIndex & "',"
                ' The address is stored as given by the slot table above. The baud rate is always
                ' written as 57600.
                mSQLstatement = mSQLstatement & "N'" & mExpBoardAddress & "',"
                mSQLstatement = mSQLstatement & "N'" & "57600" & "',"
                mSQLstatement = mSQLstatement & "N'" & SqlText(mExpBoardNAME) & "',"
                ' The board's enable column receives this slot's character from
                ' pExpansionBoardUse. The port rows inserted below get InputEnable and
                ' OutputEnable "0" instead, until the update branch runs on a later call.
                mSQLstatement = mSQLstatement & "N'" & SqlText(mArrExpansionBoardUse(mExpBoardCount)) & "',"
                mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                mSQLstatement = mSQLstatement & "N'" & "" & "',"
                mSQLstatement = mSQLstatement & "N'" & "00.00.0" & "',"
                mSQLstatement = mSQLstatement & "N'" & "00.00.0" & "',"
                ' The timestamp is local time in a sortable text form, for example 2-digit month
                ' and 24-hour clock. The login comes from gLoginID. LastUpdateIP is always the
                ' loopback text written below.
                mSQLstatement = mSQLstatement & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                mSQLstatement = mSQLstatement & "N'" & SqlText(gLoginID) & "',"
                mSQLstatement = mSQLstatement & "N'127.0.0.1')"
                pResult = cmdExcuteNonQuery(mSQLstatement)

                '----- Insert Expansion Board Input -----
                If mInputPortAllowedNum <> 0 Then
                    ' Input IDs run from 1 to mInputPortAllowedNum. The counter is separate from
                    ' the zero-based loop variable so that IDs start at 1.
                    mInputCount = 1
                    For mLoopCount = 0 To mInputPortAllowedNum - 1
                        mSQLstatement = "INSERT INTO System_Device_Input_Exp"
                        mSQLstatement = mSQLstatement & " (SystemWorkID, DeviceID,ExpBoardType, ExpBoardIndex, InputID, InputStatusType, InputOPType, InputName, InputLocationArea, InputLocationFloor, InputType, InputNONC, InputTimeschedule, InputDoorContactAlarmEnable, InputDoorContactOutput, InputDoorOpenAlarmEnable, InputDoorOpenAlarmDelayTime, InputDoorForcedOpenAlarmEnable, InputDoorForcedOpenAlarmDelayTime, InputMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP, InputEnable, InputNotification)"
                        mSQLstatement = mSQLstatement & " VALUES("
                        mSQLstatement = mSQLstatement & "N'" & SqlText(pSystemWorkID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(pDeviceID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & mExpBoardType & "',"
                        mSQLstatement = mSQLstatement & "N'" & mExpBoardIndex & "',"
                        ' Ordinary inputs and the system inputs below both use InputID values
                        ' starting at 1 in the same table. The two groups are told apart by their
                        ' InputStatusType constants, INPUT4_EXP here and INPUT2_EXP there.
                        mSQLstatement = mSQLstatement & "N'" & mInputCount & "',"
                        mSQLstatement = mSQLstatement & "N'" & INPUT4_EXP & "',"
                        mSQLstatement = mSQLstatement & "N'" & 1 & "',"
                        ' Right("00" & n, 2) pads the port number to two digits, so input 1 is
                        ' named with ".01" and input 16 with ".16".
                        mSQLstatement = mSQLstatement & "N'" & SqlText(mExpBoardNAME & "-" & itm0031 & "." & Right("00" & mInputCount.ToString(), 2)) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & INPUT_TYPE_NO & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & DISABLE & "',"
                        mSQLstatement = mSQLstatement & "N'" & 0 & "',"
                        mSQLstatement = mSQLstatement & "N'" & DISABLE & "',"
                        mSQLstatement = mSQLstatement & "N'" & 0 & "',"
                        mSQLstatement = mSQLstatement & "N'" & DISABLE & "',"
                        mSQLstatement = mSQLstatement & "N'" & 0 & "',"
                        mSQLstatement = mSQLstatement & "N'" & "" & "',"
                        mSQLstatement = mSQLstatement & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(gLoginID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & "127.0.0.1" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "')"
                        pResult = cmdExcuteNonQuery(mSQLstatement)
                        mInputCount = mInputCount + 1
                    Next
                End If
                '----- Insert Expansion Board System Input -----
                If mSystemInputAllowedNum <> 0 Then
                    ' mSystemInputAllowedNum is 4 in every slot, so this loop always runs for IDs
                    ' 1 to 4.
                    mInputCount = 1
                    For mLoopCount = 0 To mSystemInputAllowedNum - 1
                        mSQLstatement = "INSERT INTO System_Device_Input_Exp"
                        mSQLstatement = mSQLstatement & " (SystemWorkID, DeviceID,ExpBoardType, ExpBoardIndex, InputID, InputStatusType, InputOPType, InputName, InputLocationArea, InputLocationFloor, InputType, InputNONC, InputTimeschedule, InputDoorContactAlarmEnable, InputDoorContactOutput, InputDoorOpenAlarmEnable, InputDoorOpenAlarmDelayTime, InputDoorForcedOpenAlarmEnable, InputDoorForcedOpenAlarmDelayTime, InputMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP, InputEnable, InputNotification)"
                        mSQLstatement = mSQLstatement & " VALUES("
                        mSQLstatement = mSQLstatement & "N'" & SqlText(pSystemWorkID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(pDeviceID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & mExpBoardType & "',"
                        mSQLstatement = mSQLstatement & "N'" & mExpBoardIndex & "',"
                        mSQLstatement = mSQLstatement & "N'" & mInputCount & "',"
                        mSQLstatement = mSQLstatement & "N'" & INPUT2_EXP & "',"
                        mSQLstatement = mSQLstatement & "N'" & 1 & "',"
                        ' Maps the loop position to a fixed system-input kind: 0 to
                        ' INPUT2_AC_FAILED, 1 to INPUT2_LOW_BATTERY, 2 to INPUT2_TAMPER and 3 to
                        ' INPUT2_FIRE. Any other position falls back to the first kind.
                        Select Case mLoopCount
                            Case 0
                                mSystemInputType = INPUT2_AC_FAILED
                                mSystemInputName = itm0034
                            Case 1
                                mSystemInputType = INPUT2_LOW_BATTERY
                                mSystemInputName = itm0035
                            Case 2
                                mSystemInputType = INPUT2_TAMPER
                                mSystemInputName = itm0036
                            Case 3
                                mSystemInputType = INPUT2_FIRE
                                mSystemInputName = itm0037
                            Case Else
                                mSystemInputType = INPUT2_AC_FAILED
                                mSystemInputName = itm0034
                        End Select
                        ' Builds a name such as board name, then "-System ", then cit0014 and the
                        ' two-digit number, then the kind's label in parentheses.
                        mSQLstatement = mSQLstatement & "N'" & SqlText(mExpBoardNAME & "-System " & cit0014 & "." & Right("00" & mInputCount.ToString(), 2) & " (" & mSystemInputName & ")") & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                        ' Here InputType carries the system-input kind. Ordinary inputs above
                        ' write "0" in this column.
                        mSQLstatement = mSQLstatement & "N'" & mSystemInputType & "',"
                        mSQLstatement = mSQLstatement & "N'" & INPUT_TYPE_NO & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & DISABLE & "',"
                        mSQLstatement = mSQLstatement & "N'" & 0 & "',"
                        mSQLstatement = mSQLstatement & "N'" & DISABLE & "',"
                        mSQLstatement = mSQLstatement & "N'" & 0 & "',"
                        mSQLstatement = mSQLstatement & "N'" & DISABLE & "',"
                        mSQLstatement = mSQLstatement & "N'" & 0 & "',"
                        mSQLstatement = mSQLstatement & "N'" & "" & "',"
                        mSQLstatement = mSQLstatement & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(gLoginID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & "127.0.0.1" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "')"
                        pResult = cmdExcuteNonQuery(mSQLstatement)
                        mInputCount = mInputCount + 1
                    Next
                End If
                '----- Insert Expansion Board Output -----
                If mOutputPortAllowedNum <> 0 Then
                    mOutputCount = 1
                    ' This loop is one-based, unlike the input loops. Output IDs still come from
                    ' mOutputCount, starting at 1, so they run from 1 to 16.
                    For mLoopCount = 1 To mOutputPortAllowedNum
                        mSQLstatement = "INSERT INTO System_Device_Output_Exp"
                        mSQLstatement = mSQLstatement & " (SystemWorkID, DeviceID, ExpBoardType, ExpBoardIndex, OutputID, OutputName, OutputLocationArea, OutputLocationFloor, OutputType, OutputTimeschedule, OutputMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP, OutputTimescheduleOption, OutputEnable)"
                        mSQLstatement = mSQLstatement & " VALUES("
                        mSQLstatement = mSQLstatement & "N'" & SqlText(pSystemWorkID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(pDeviceID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & mExpBoardType & "',"
                        mSQLstatement = mSQLstatement & "N'" & mExpBoardIndex & "',"
                        mSQLstatement = mSQLstatement & "N'" & mOutputCount & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(mExpBoardNAME & "-" & cit0015 & "." & Right("00" & mOutputCount.ToString(), 2)) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(itm1003) & "',"
                        mSQLstatement = mSQLstatement & "N'" & OUTPUT_NORMAL & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "" & "',"
                        mSQLstatement = mSQLstatement & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                        mSQLstatement = mSQLstatement & "N'" & SqlText(gLoginID) & "',"
                        mSQLstatement = mSQLstatement & "N'" & "127.0.0.1" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "',"
                        mSQLstatement = mSQLstatement & "N'" & "0" & "')"
                        pResult = cmdExcuteNonQuery(mSQLstatement)
                        mOutputCount = mOutputCount + 1
                    Next
                End If
            Else

                '----- Update Expansion Board -----
                mSQLstatement = "UPDATE System_Device_ExpBoard"
                ' The existing-board path changes only the enable columns. Names, addresses and
                ' port counts stay as first inserted, even if the slot table above changes.
                mSQLstatement = mSQLstatement & " SET ExpBoardEnable = N'" & SqlText(mArrExpansionBoardUse(mExpBoardCount)) & "'"
                mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
                mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"
                pResult = cmdExcuteNonQuery(mSQLstatement)

                '----- Update Expansion Board Input -----
                mSQLstatement = "UPDATE System_Device_Input_Exp"
                ' Sets every input row of this board, ordinary and system alike, to the slot's
                ' enable character.
                mSQLstatement = mSQLstatement & " SET InputEnable = N'" & SqlText(mArrExpansionBoardUse(mExpBoardCount)) & "'"
                mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
                mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"
                pResult = cmdExcuteNonQuery(mSQLstatement)

                '----- Update Expansion Board Output -----
                mSQLstatement = "UPDATE System_Device_Output_Exp"
                mSQLstatement = mSQLstatement & " SET OutputEnable = N'" & SqlText(mArrExpansionBoardUse(mExpBoardCount)) & "'"
                mSQLstatement = mSQLstatement & " WHERE SystemWorkID = N'" & SqlText(pSystemWorkID) & "'"
                mSQLstatement = mSQLstatement & " AND DeviceID = N'" & SqlText(pDeviceID) & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardType = N'" & mExpBoardType & "'"
                mSQLstatement = mSQLstatement & " AND ExpBoardIndex = N'" & mExpBoardIndex & "'"
                pResult = cmdExcuteNonQuery(mSQLstatement)
            End If
        Next 'mExpBoardCount

    End Sub

    ''' <summary>
    ''' Links an event (keyed by work ID, device, event type, event ID and event number) to the
    ''' output whose OutputName matches paOutputName. It updates the link if that pair already
    ''' exists. Otherwise it inserts a new link, unless the event already has 10 or more links, in
    ''' which case msg0401 is shown and nothing is written.
    ''' </summary>
    Public Sub ApplyEventGlobalOutput(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paOutputID As String, ByVal paOutputName As String, ByVal paEventType As String, ByVal paEventID As String, ByVal paEventNo As String, ByVal paOPMode As String, ByVal paOPTimeON As String, ByVal paOPTimeOFF As String, ByVal paOPCount As String)

        Dim drTmp As OleDbDataReader
        Dim mGlobalSystemWorkID As String = ""
        Dim mGlobalDeviceID As String = ""
        Dim mGlobalOutputID As String = ""
        Dim mGlobalOutputCount As Integer = 0

        ' The output is looked up by name alone, across every work ID and device. If several rows
        ' match, the last one read wins. If none match, the IDs stay empty and no link is written.
        drTmp = cmdExcuteReader("SELECT * FROM System_Device_Output WHERE OutputName = N'" & SqlText(paOutputName) & "'")

        If drTmp IsNot Nothing Then
            While drTmp.Read
                mGlobalSystemWorkID = Trim(drTmp.Item("SystemWorkID").ToString)
                ' CInt is applied before storing back into a String. A DeviceID or OutputID that
                ' is not numeric therefore throws here, and a value like "007" is stored as "7".
                mGlobalDeviceID = CInt(Trim(drTmp.Item("DeviceID").ToString))
                mGlobalOutputID = CInt(Trim(drTmp.Item("OutputID").ToString))
            End While

            Dim mSqlstr As String = ""

            ' First count: is this exact event already linked to this device and output pair? A
            ' non-zero result sends the call to the update path.
            mSqlstr = "SELECT COUNT(*) AS GlobalOutputCount FROM System_Device_Event_Global_Output_Time"
            mSqlstr = mSqlstr & " WHERE SystemWorkID = N'" & SqlText(paSystemWorkID) & "'"
            mSqlstr = mSqlstr & " AND DeviceID =N'" & SqlText(paDeviceID) & "'"
            mSqlstr = mSqlstr & " AND EventType =N'" & SqlText(paEventType) & "'"
            mSqlstr = mSqlstr & " AND EventID =N'" & SqlText(paEventID) & "'"
            mSqlstr = mSqlstr & " AND EventNo =N'" & SqlText(paEventNo) & "'"
            mSqlstr = mSqlstr & " AND GlobalDeviceID =N'" & mGlobalDeviceID & "'"
            mSqlstr = mSqlstr & " AND GlobalOutputID =N'" & mGlobalOutputID & "'"
            Dim drTemp As OleDbDataReader = cmdExcuteReader(mSqlstr)
            ' The empty-ID test skips all writes when no output carried the name. The reader is
            ' still closed below.
            If drTemp IsNot Nothing AndAlso mGlobalDeviceID <> "" Then
                While drTemp.Read
                    mGlobalOutputCount = Trim(drTemp.Item("GlobalOutputCount").ToString)
                End While
                drTemp.Close()

                ' Second count covers every link of the event regardless of output. It is only
                ' needed when a new link would be added.
                If mGlobalOutputCount = 0 Then
                    mSqlstr = "SELECT COUNT(*) AS GlobalOutputCount FROM System_Device_Event_Global_Output_Time"
                    mSqlstr = mSqlstr & " WHERE SystemWorkID = N'" & SqlText(paSystemWorkID) & "'"
                    mSqlstr = mSqlstr & " AND DeviceID =N'" & SqlText(paDeviceID) & "'"
                    mSqlstr = mSqlstr & " AND EventType =N'" & SqlText(paEventType) & "'"
                    mSqlstr = mSqlstr & " AND EventID =N'" & SqlText(paEventID) & "'"
                    mSqlstr = mSqlstr & " AND EventNo =N'" & SqlText(paEventNo) & "'"
                    Dim drTemp2 As OleDbDataReader = cmdExcuteReader(mSqlstr)
                    If drTemp2 IsNot Nothing Then
                        While drTemp2.Read
                            mGlobalOutputCount = Trim(drTemp2.Item("GlobalOutputCount").ToString)
                        End While
                    End If
                    drTemp2.Close()

                    ' Example: an event with 10 links refuses an eleventh, but can still update
                    ' any of its existing 10, because that path never reaches this check.
                    If mGlobalOutputCount >= 10 Then
                        LoadLanguageXml(gLanguage)
                        MsgBox(msg0401, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "VantagePoint")
                    Else
                        InsertEventGlobalOutput(paSystemWorkID, paDeviceID, paEventType, paEventID, paEventNo, mGlobalDeviceID, mGlobalOutputID, paOPMode, paOPTimeON, paOPTimeOFF, paOPCount)
                    End If
                Else
                    ' Passes the resolved IDs, not paOutputID. The stored link always reflects the
                    ' row found by name.
                    UpdateEventGlobalOutput(paSystemWorkID, paDeviceID, paEventType, paEventID, paEventNo, mGlobalDeviceID, mGlobalOutputID, paOPMode, paOPTimeON, paOPTimeOFF, paOPCount)
                End If
            End If
            drTemp.Close()
        End If
        drTmp.Close()

    End Sub
    ''' <summary>
    ''' Removes the event's link to each output row named paOutputName. Unlike the Apply methods,
    ''' which keep only the last matching row, this deletes the links for every row sharing that
    ''' name. When no row matches, nothing is deleted.
    ''' </summary>
    Public Sub RemoveEventGlobalOutput(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paOutputID As String, ByVal paOutputName As String, ByVal paEventType As String, ByVal paEventID As String, ByVal paEventNo As String)

        Dim drTmp As OleDbDataReader
        Dim mGlobalSystemWorkID As String = ""
        Dim mGlobalDeviceID As String = ""
        Dim mGlobalOutputID As String = ""
        Dim mGlobalOutputCount As Integer = 0

        drTmp = cmdExcuteReader("SELECT * FROM System_Device_Output WHERE OutputName = N'" & SqlText(paOutputName) & "'")

        If drTmp IsNot Nothing Then
            ' The deletes are issued while this reader is still open, one per matching output row.
            While drTmp.Read
                mGlobalSystemWorkID = Trim(drTmp.Item("SystemWorkID").ToString)
                mGlobalDeviceID = CInt(Trim(drTmp.Item("DeviceID").ToString))
                mGlobalOutputID = CInt(Trim(drTmp.Item("OutputID").ToString))

                Dim mSqlstr As String = ""

                mSqlstr = "DELETE FROM System_Device_Event_Global_Output_Time"
                mSqlstr = mSqlstr & " WHERE SystemWorkID = N'" & SqlText(paSystemWorkID) & "'"
                mSqlstr = mSqlstr & " AND DeviceID =N'" & SqlText(paDeviceID) & "'"
                mSqlstr = mSqlstr & " AND EventType =N'" & SqlText(paEventType) & "'"
                mSqlstr = mSqlstr & " AND EventID =N'" & SqlText(paEventID) & "'"
                mSqlstr = mSqlstr & " AND EventNo =N'" & SqlText(paEventNo) & "'"
                mSqlstr = mSqlstr & " AND GlobalDeviceID =N'" & mGlobalDeviceID & "'"
                mSqlstr = mSqlstr & " AND GlobalOutputID =N'" & mGlobalOutputID & "'"
                ' The number of affected rows is ignored. Deleting a link that does not exist is
                ' not reported.
                cmdExcuteNonQuery(mSqlstr)
            End While
        End If
        drTmp.Close()

    End Sub

    ''' <summary>
    ''' Same flow as ApplyEventGlobalOutput, but the links belong to an input, keyed by
    ''' InputStatusType and InputID, and are stored in
    ''' System_Device_Event_Input_Global_Link_Output_Time.
    ''' </summary>
    Public Sub ApplyEventGlobalLinkOutput(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paOutputID As String, ByVal paOutputName As String, ByVal paInputStatusType As String, ByVal paInputID As String, ByVal paOPMode As String, ByVal paOPTimeON As String, ByVal paOPTimeOFF As String, ByVal paOPCount As String)

        Dim drTmp As OleDbDataReader
        Dim mGlobalSystemWorkID As String = ""
        Dim mGlobalDeviceID As String = ""
        Dim mGlobalOutputID As String = ""
        Dim mGlobalOutputCount As Integer = 0

        drTmp = cmdExcuteReader("SELECT * FROM System_Device_Output WHERE OutputName = N'" & SqlText(paOutputName) & "'")

        If drTmp IsNot Nothing Then
            While drTmp.Read
                mGlobalSystemWorkID = Trim(drTmp.Item("SystemWorkID").ToString)
                mGlobalDeviceID = CInt(Trim(drTmp.Item("DeviceID").ToString))
                mGlobalOutputID = CInt(Trim(drTmp.Item("OutputID").ToString))
            End While

            Dim mSqlstr As String = ""

            ' Checks whether this input is already linked to the resolved device and output pair.
            ' A match leads to an update instead of an insert.
            mSqlstr = "SELECT COUNT(*) AS GlobalOutputCount FROM System_Device_Event_Input_Global_Link_Output_Time"
            mSqlstr = mSqlstr & " WHERE SystemWorkID = N'" & SqlText(paSystemWorkID) & "'"
            mSqlstr = mSqlstr & " AND DeviceID =N'" & SqlText(paDeviceID) & "'"
            mSqlstr = mSqlstr & " AND InputStatusType =N'" & SqlText(paInputStatusType) & "'"
            mSqlstr = mSqlstr & " AND InputID =N'" & SqlText(paInputID) & "'"
            mSqlstr = mSqlstr & " AND GlobalDeviceID =N'" & mGlobalDeviceID & "'"
            mSqlstr = mSqlstr & " AND GlobalOutputID =N'" & mGlobalOutputID & "'"
            Dim drTemp As OleDbDataReader = cmdExcuteReader(mSqlstr)
            ' As in ApplyEventGlobalOutput, an empty device ID means no output matched the name,
            ' and no link is written.
            If drTemp IsNot Nothing AndAlso mGlobalDeviceID <> "" Then
                While drTemp.Read
                    mGlobalOutputCount = Trim(drTemp.Item("GlobalOutputCount").ToString)
                End While
                drTemp.Close()

                If mGlobalOutputCount = 0 Then
                    mSqlstr = "SELECT COUNT(*) AS GlobalOutputCount FROM System_Device_Event_Input_Global_Link_Output_Time"
                    mSqlstr = mSqlstr & " WHERE SystemWorkID = N'" & SqlText(paSystemWorkID) & "'"
                    mSqlstr = mSqlstr & " AND DeviceID =N'" & SqlText(paDeviceID) & "'"
                    mSqlstr = mSqlstr & " AND InputStatusType =N'" & SqlText(paInputStatusType) & "'"
                    mSqlstr = mSqlstr & " AND InputID =N'" & SqlText(paInputID) & "'"
                    Dim drTemp2 As OleDbDataReader = cmdExcuteReader(mSqlstr)
                    If drTemp2 IsNot Nothing Then
                        While drTemp2.Read
                            mGlobalOutputCount = Trim(drTemp2.Item("GlobalOutputCount").ToString)
                        End While
                    End If
                    drTemp2.Close()

                    ' Only an exact count of 10 shows msg0401 here. Example: with 9 existing links
                    ' a new one is inserted, making 10. At 10 the next attempt is refused.
                    If mGlobalOutputCount = 10 Then
                        LoadLanguageXml(gLanguage)
                        MsgBox(msg0401, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "VantagePoint")
                    Else
                        InsertEventGlobalLinkOutput(paSystemWorkID, paDeviceID, paInputStatusType, paInputID, mGlobalDeviceID, mGlobalOutputID, paOPMode, paOPTimeON, paOPTimeOFF, paOPCount)
                    End If
                Else
                    ' An existing link is updated with the new operating mode, on and off times
                    ' and count, whatever the input's total link count is.
                    UpdateEventGlobalLinkOutput(paSystemWorkID, paDeviceID, paInputStatusType, paInputID, mGlobalDeviceID, mGlobalOutputID, paOPMode, paOPTimeON, paOPTimeOFF, paOPCount)
                End If
            End If
            drTemp.Close()
        End If
        drTmp.Close()

    End Sub

    ''' <summary>
    ''' Turns any value into text and doubles each single quote, so the value stays inside the
    ''' N'...' literal it is placed in. Example: Door 'A' becomes Door ''A''.
    ''' </summary>
    Private Function SqlText(ByVal pValue As Object) As String
        ' Convert.ToString returns an empty string for Nothing, so a missing value becomes N'' in
        ' the SQL.
        Return Convert.ToString(pValue).Replace("'", "''")
    End Function

End Module
