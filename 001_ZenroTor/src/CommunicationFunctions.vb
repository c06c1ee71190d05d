' Builds SQL text for the shared database and runs each statement through DatabaseHelper, so every
' public routine here performs writes and returns nothing. Work for the devices is queued as rows
' in Comm_Send_Packet, per-sender and per-device commands are kept in Comm_Control, and each event
' is written twice, to Log_Device_Normal and to Log_Device_Normal_View. GetDeviceInformation
' inserts one Comm_Device_Status row per System_Device row and starts a hidden communication
' process for each, without checking for existing rows, so DeleteCommDeviceStatus is what clears
' earlier rows. GetBioMetricsDeviceInformation starts the biometrics processes, and the two Kill
' routines stop both kinds of process by name. Several routines return without doing anything when
' gDatabaseConnection is closed.
Imports OleDb
Imports System.Windows.Forms

''' <summary>
''' Shared helpers that queue controller packets, write event logs, fill the device status table and
''' start or stop the ZENMELINComm and ZENMELINCommBioMetrics processes. Every statement goes through
''' DatabaseHelper on the shared connection.
''' </summary>
Public Module CommunicationFunctions

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside an N'...' literal, so O'Neil becomes
    ''' O''Neil. Every caller-supplied string built into SQL in this module passes through here;
    ''' only fixed constants and the formatted clock digits do not.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function

#Region "Insert Control Packet"
    ''' <summary>
    ''' Queues one packet by adding a row to Comm_Send_Packet; nothing is sent from here. The
    ''' parameter order differs from the column order: the sender IP is the third parameter but the
    ''' first column, and the device IP becomes DestIPAddress. Twelve values fill the twelve listed
    ''' columns.
    ''' </summary>
    Sub InsertUploadDataToDevice(ByVal strSystemWorkID As String, _
                               ByVal strDeviceID As String, _
                               ByVal strSenderIPAddress As String, _
                               ByVal strDeviceIPAddress As String, _
                               ByVal PacketCommand As String, _
                               ByVal PacketData1 As String, _
                               ByVal PacketData2 As String, _
                               ByVal PacketData3 As String, _
                               ByVal PacketData4 As String, _
                               ByVal PacketData5 As String, _
                               ByVal PacketData6 As String, _
                               ByVal PacketStatus As String)
        Dim strSQL As String = ""
        strSQL = "INSERT INTO Comm_Send_Packet"
        strSQL = strSQL & " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5, PacketStatus, PacketResult)"
        strSQL = strSQL & " VALUES("
        strSQL = strSQL & "N'" & SqlText(strSenderIPAddress) & "',"
        strSQL = strSQL & "N'" & SqlText(strDeviceIPAddress) & "',"
        strSQL = strSQL & "N'" & SqlText(strSystemWorkID) & "',"
        strSQL = strSQL & "N'" & SqlText(strDeviceID) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketCommand) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketData1) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketData2) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketData3) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketData4) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketData5) & "',"
        strSQL = strSQL & "N'" & SqlText(PacketStatus) & "',"
        ' PacketResult is written as an empty string rather than being left NULL.
        strSQL = strSQL & "N'')"
        DatabaseHelper.cmdExcuteNonQuery(strSQL)
    End Sub

#End Region

#Region "Connect to Communication Module"

    Sub ResetCommunication()
        Dim strSQL As String = ""
        strSQL = "INSERT INTO Comm_Send_Packet"
        strSQL = strSQL & "(SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand)"
        strSQL = strSQL & " VALUES ("
        strSQL = strSQL & "N'0.0.0.0',"
        strSQL = strSQL & "N'0.0.0.0',"
        strSQL = strSQL & "N'0',"
        strSQL = strSQL & "N'0',"
        strSQL = strSQL & "N'RST0')"
        DatabaseHelper.cmdExcuteNonQuery(strSQL)
    End Sub

    ''' <summary>
    ''' Sets CommCommand in Comm_Control for a sender and device, and creates the row when the
    ''' filter matches none. The text "ALL" in paSenderIPAddress widens the filter to every sender.
    ''' "ALL" in either paSystemWorkID or paDeviceID drops both ID conditions, because they are only
    ''' added as a pair. paDestIPAddress is written only on insert, so an existing row keeps its
    ''' destination.
    ''' </summary>
    Sub CommunicationModuleControl(ByVal paSenderIPAddress As String, ByVal paDestIPAddress As String, ByVal paControlType As String, ByVal paSystemWorkID As String, ByVal paDeviceID As String)
        Dim strSQL As String = ""
        Dim rsData As OleDbDataReader
        Dim CountCommControl As Integer = 0
        ' Counts rows with the same filter that the UPDATE below uses, so the choice between
        ' insert and update agrees with the rows that get updated. For example, sender S, work ID
        ' 1 and device ALL counts every row for sender S.
        strSQL = "SELECT COUNT(*) AS RCOUNT FROM Comm_Control"
        strSQL = strSQL & " WHERE 1=1"
        If paSenderIPAddress <> "ALL" Then
            strSQL = strSQL & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
        End If
        If paSystemWorkID <> "ALL" And paDeviceID <> "ALL" Then
            strSQL = strSQL & " AND SystemWorkID = N'" & SqlText(paSystemWorkID) & "' AND DeviceID = N'" & SqlText(paDeviceID) & "'"
        End If
        rsData = DatabaseHelper.cmdExcuteReader(strSQL)
        ' COUNT(*) returns exactly one row, so the loop keeps that single value. CountCommControl
        ' stays 0 only if no row is read.
        While rsData.Read
            CountCommControl = rsData("RCOUNT")
        End While
        rsData.Close()

        If CountCommControl = 0 Then
            ' An INSERT is built only when the sender, work ID and device ID are all concrete
            ' values, because a new row needs real keys.
            If paSenderIPAddress <> "ALL" And paSystemWorkID <> "ALL" And paDeviceID <> "ALL" Then
                strSQL = "INSERT INTO Comm_Control"
                strSQL = strSQL & " (SenderIPAddress, DestIPAddress, CommCommand, SystemWorkID, DeviceID)"
                strSQL = strSQL & " VALUES(N'" & SqlText(paSenderIPAddress) & "', N'" & SqlText(paDestIPAddress) & "', N'" & SqlText(paControlType) & "', N'" & SqlText(paSystemWorkID) & "', N'" & SqlText(paDeviceID) & "')"
            End If

        Else
            ' Updates every row the count matched. With "ALL" as the sender, one call changes the
            ' command for that device on every sender at once.
            strSQL = "UPDATE Comm_Control"
            strSQL = strSQL & " SET CommCommand = N'" & SqlText(paControlType) & "'"
            strSQL = strSQL & " WHERE 1=1"

            If paSenderIPAddress <> "ALL" Then
                strSQL = strSQL & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
            End If

            If paSystemWorkID <> "ALL" And paDeviceID <> "ALL" Then
                strSQL = strSQL & " AND SystemWorkID = N'" & SqlText(paSystemWorkID) & "' AND DeviceID = N'" & SqlText(paDeviceID) & "'"
            End If

        End If
        DatabaseHelper.cmdExcuteNonQuery(strSQL)
    End Sub

    ''' <summary>
    ''' Prunes Comm_Send_Packet in three passes: first rows whose destination matches neither
    ''' System_Device.DeviceIP nor a fingerprint reader's FingerprintIP, then rows with no sender,
    ''' then rows with no destination. Iris reader IPs are not joined, so a packet addressed only to
    ''' an iris reader's IP is removed by the first pass.
    ''' </summary>
    Sub CleanGarbagePacket()
        Dim strSQL As String = ""
        ' Deletes the packets queued for a destination that is no controller or fingerprint reader.
        strSQL = "DELETE FROM Comm_Send_Packet WHERE DestIPAddress IN (SELECT DISTINCT Comm_Send_Packet.DestIPAddress"
        ' The two LEFT OUTER JOINs keep every queued destination, and the WHERE keeps only those
        ' for which both joins found no match.
        strSQL = strSQL & " FROM Comm_Send_Packet LEFT OUTER JOIN"
        strSQL = strSQL & "     System_Device_Reader_Fingerprint AS F ON Comm_Send_Packet.DestIPAddress = F.FingerprintIP LEFT OUTER JOIN"
        strSQL = strSQL & "     System_Device AS C ON Comm_Send_Packet.DestIPAddress = C.DeviceIP"
        strSQL = strSQL & " WHERE (C.DeviceIP IS NULL) AND (F.FingerprintIP IS NULL))"
        DatabaseHelper.cmdExcuteNonQuery(strSQL)

        strSQL = "DELETE FROM Comm_Send_Packet"
        strSQL = strSQL & " WHERE SenderIPAddress Is NULL"
        DatabaseHelper.cmdExcuteNonQuery(strSQL)

        ' A NULL DestIPAddress never satisfies the IN test of the first pass, so those rows
        ' survive it and are removed here instead.
        strSQL = "DELETE FROM Comm_Send_Packet"
        strSQL = strSQL & " WHERE DestIPAddress Is NULL"
        DatabaseHelper.cmdExcuteNonQuery(strSQL)
    End Sub

    ''' <summary>
    ''' Writes one event to Log_Device_Normal and the same values to Log_Device_Normal_View.
    ''' strSystemWorkID is stored as LogSystemWorkID.
    ''' </summary>
    Sub InsertUserControlEvent(ByVal strSystemWorkID As String, _
                          ByVal paDeviceID As String, _
                          ByVal paLogType As String, _
                          ByVal paLogStatus As String, _
                          ByVal paLogStatusName As String, _
                          ByVal paLogRFID As String, _
                          ByVal paLogPIN As String, _
                          ByVal paLogIDType As String, _
                          ByVal paLogIDCredit As String, _
                          ByVal paLogAuthType As String, _
                          ByVal paLogDeviceID As String, _
                          ByVal paLogDeviceIP As String, _
                          ByVal paLogDeviceName As String, _
                          ByVal paLogReaderID As String, _
                          ByVal paLogReaderName As String, _
                          ByVal paLogDoorID As String, _
                          ByVal paLogDoorName As String, _
                          ByVal paLogInputMode As String, _
                          ByVal paLogInputID As String, _
                          ByVal paLogInputType As String, _
                          ByVal paLogInputName As String, _
                          ByVal paLogLocationArea As String, _
                          ByVal paLogLocationFloor As String, _
                          ByVal paLogPersonID As String, _
                          ByVal paLogPersonLastName As String, _
                          ByVal paLogPersonFirstName As String, _
                          ByVal paLogCompanyID As String, _
                          ByVal paLogCompanyName As String, _
                          ByVal paLogDepartmentID As String, _
                          ByVal paLogDepartmentName As String, _
                          ByVal paLogTitleID As String, _
                          ByVal paLogTitleName As String)

        Dim strSQL As String = ""
        Dim paLogDate, paLogTime As String
        Dim paLogEventDescription As String = ""
        ' Now is read once and reused for every time field. Separate readings could give the two
        ' tables, or the date and the time, different seconds, for example across midnight.
        Dim dtNow As Date = Now
        strSQL = ""
        paLogDate = ""
        paLogTime = ""
        paLogEventDescription = ""

        ' This stores only digits of one clock reading, with the time as HHmmss (2:05:09 PM becomes
        ' "140509"). That is why these two values skip SqlText.
        paLogDate = Format(dtNow, "yyyyMMdd")
        paLogTime = Format(dtNow, "HHmmss")

        paLogEventDescription = ""

        ' The 33 columns listed match the 33 values below, in order. Adding a column means
        ' changing both the column list and the values, in both INSERT statements.
        strSQL = "INSERT INTO Log_Device_Normal"
        strSQL = strSQL & "(LogDate, LogTime,LogType,LogStatus,LogStatusName, LogRFID,LogPIN,LogIDType,LogIDCredit,LogAuthType,"
        strSQL = strSQL & "LogDeviceID,LogDeviceName,LogReaderID,LogReaderName,LogDoorID,LogDoorName,LogInputMode,LogInputID,LogInputType,"
        strSQL = strSQL & "LogInputName,LogLocationArea,LogLocationFloor,LogPersonID,LogPersonLastName,LogPersonFirstName,"
        strSQL = strSQL & "LogCompanyID,LogCompanyName,LogDepartmentID,LogDepartmentName,LogTitleID,LogTitleName, LastUpdateDateTime, LogSystemWorkID)"
        strSQL = strSQL & " VALUES("
        strSQL = strSQL & "N'" & paLogDate & "',"
        strSQL = strSQL & "N'" & paLogTime & "',"
        strSQL = strSQL & "N'" & SqlText(paLogType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogStatus) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogStatusName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogRFID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPIN) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogIDType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogIDCredit) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogAuthType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDeviceID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDeviceName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogReaderID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogReaderName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDoorID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDoorName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputMode) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogLocationArea) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogLocationFloor) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPersonID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPersonLastName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPersonFirstName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogCompanyID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogCompanyName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDepartmentID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDepartmentName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogTitleID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogTitleName) & "',"
        ' The same clock reading as LogDate/LogTime, in 14 digits, such as 140509 appended to the
        ' day.
        strSQL = strSQL & "N'" & Format(dtNow, "yyyyMMdd") & Format(dtNow, "HHmmss") & "',"
        strSQL = strSQL & "N'" & SqlText(strSystemWorkID) & "')"

        ' The connection is checked after the text is built and before either insert, so a closed
        ' connection skips both tables and they stay in step. The check is not repeated before the
        ' second insert.
        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return
        End If
        DatabaseHelper.cmdExcuteNonQuery(strSQL)

        ' Writes the same row to the second table with identical values, including the shared
        ' dtNow stamp.
        strSQL = "INSERT INTO Log_Device_Normal_View"
        strSQL = strSQL & "(LogDate, LogTime,LogType,LogStatus,LogStatusName, LogRFID,LogPIN,LogIDType,LogIDCredit,LogAuthType,"
        strSQL = strSQL & "LogDeviceID,LogDeviceName,LogReaderID,LogReaderName,LogDoorID,LogDoorName,LogInputMode,LogInputID,LogInputType,"
        strSQL = strSQL & "LogInputName,LogLocationArea,LogLocationFloor,LogPersonID,LogPersonLastName,LogPersonFirstName,"
        strSQL = strSQL & "LogCompanyID,LogCompanyName,LogDepartmentID,LogDepartmentName,LogTitleID,LogTitleName, LastUpdateDateTime, LogSystemWorkID)"
        strSQL = strSQL & " VALUES("
        strSQL = strSQL & "N'" & paLogDate & "',"
        strSQL = strSQL & "N'" & paLogTime & "',"
        strSQL = strSQL & "N'" & SqlText(paLogType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogStatus) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogStatusName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogRFID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPIN) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogIDType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogIDCredit) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogAuthType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDeviceID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDeviceName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogReaderID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogReaderName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDoorID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDoorName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputMode) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputType) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogInputName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogLocationArea) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogLocationFloor) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPersonID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPersonLastName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogPersonFirstName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogCompanyID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogCompanyName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDepartmentID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogDepartmentName) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogTitleID) & "',"
        strSQL = strSQL & "N'" & SqlText(paLogTitleName) & "',"
        strSQL = strSQL & "N'" & Format(dtNow, "yyyyMMdd") & Format(dtNow, "HHmmss") & "',"
        strSQL = strSQL & "N'" & SqlText(strSystemWorkID) & "')"
        DatabaseHelper.cmdExcuteNonQuery(strSQL)
    End Sub

    ''' <summary>
    ''' Looks up a status label in the language XML file named by gLanguage in the startup folder.
    ''' Only rows of the CommonItem table are read. The column name is a prefix chosen by eventCode
    ''' followed by statusCode: eventCode "1" with statusCode "05" reads column itmie05. Any other
    ''' eventCode leaves the result empty, and with several CommonItem rows the last row read wins.
    ''' </summary>
    Private Function GetEventStatusName(ByVal eventCode As String, ByVal statusCode As String) As String
        Dim XmlPath As String = Application.StartupPath & "/" & gLanguage
        Dim dsData As DataSet = New DataSet
        Dim dtData As DataTable = New DataTable
        Dim statusName As String = ""

        dsData = ReadXMLFile(XmlPath)

        For Each dtData In dsData.Tables
            For Each drData As DataRow In dtData.Rows
                If dtData.TableName = "CommonItem" Then
                    If eventCode = "0" Then
                        ' A missing column makes the DataRow indexer throw instead of returning an
                        ' empty label.
                        statusName = drData("itmre" & statusCode).ToString.Trim
                    ElseIf eventCode = "1" Then
                        statusName = drData("itmie" & statusCode).ToString.Trim
                    ElseIf eventCode = "3" Then
                        statusName = drData("itmse" & statusCode).ToString.Trim
                    ElseIf eventCode = "u" Then
                        statusName = drData("itmuc" & statusCode).ToString.Trim
                    End If
                End If
            Next
        Next

        Return statusName

    End Function

    ''' <summary>
    ''' Adds a follow-up FLW0 packet for each distinct combination of work ID, device and
    ''' destination that already has a packet from paLocalIPAddress with command paProtocolType. For
    ''' example, three queued packets for two devices produce two FLW0 rows.
    ''' </summary>
    Sub InsertFLWDataToDevice(ByVal paLocalIPAddress As String, ByVal paProtocolType As String)
        Dim strSQL As String = ""
        Dim rsData As OleDbDataReader
        strSQL = "SELECT DISTINCT SystemWorkID, DeviceID, DestIPAddress FROM Comm_Send_Packet"
        strSQL = strSQL & " WHERE SenderIPAddress = N'" & SqlText(paLocalIPAddress) & "' AND PacketCommand = N'" & SqlText(paProtocolType) & "'"
        strSQL = strSQL & " ORDER BY SystemWorkID, DeviceID"

        rsData = DatabaseHelper.cmdExcuteReader(strSQL)
        ' The Nothing check makes the routine do nothing when DatabaseHelper returns no reader.
        If Not (rsData Is Nothing) Then
            While rsData.Read
                ' The original command goes into PacketData1, the remaining data fields are empty,
                ' and the status is SW. The sender is paLocalIPAddress, which the query filter
                ' already guarantees matches the source rows.
                Call InsertUploadDataToDevice(rsData("SystemWorkID").ToString, _
                                              rsData("DeviceID").ToString, _
                                              paLocalIPAddress, _
                                              rsData("DestIPAddress").ToString, _
                                              "FLW0", _
                                              paProtocolType, _
                                              "", "", "", "", "", "SW")
            End While
            rsData.Close()
        End If
    End Sub

    ''' <summary>
    ''' Stops every process with this name on the machine, whoever started it. A failure to kill one
    ''' is ignored so the loop goes on, and Close releases the handle in either case.
    ''' </summary>
    Sub KillCommModule()
        Dim processList As Process()
        Dim runningProcess As Process

        processList = Process.GetProcessesByName("ZENMELINComm")

        For Each runningProcess In processList
            Try
                runningProcess.Kill()
            Catch
            End Try
            runningProcess.Close()
        Next
    End Sub
#End Region

#Region "Get Information"
    ''' <summary>
    ''' Empties Comm_Control, Comm_Device_Status and Comm_Send_Packet, which discards queued packets
    ''' and commands along with the status rows. Nothing is deleted when the connection is closed.
    ''' </summary>
    Sub DeleteCommDeviceStatus()

        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return
        End If

        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Control")
        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Device_Status")
        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Send_Packet")
    End Sub

    'Get device in database and insert them into Comm_Device_Status
    Sub GetDeviceInformation()

        Dim rsData As OleDbDataReader
        ' Returns before reading when the connection is closed, so no status row is added and no
        ' process is started.
        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return
        End If

        ' Each System_Device row gets one status row and one ZENMELINComm process, in DeviceID
        ' order.
        rsData = DatabaseHelper.cmdExcuteReader("SELECT * FROM System_Device ORDER BY DeviceID")
        While rsData.Read
            SetCommDeviceStatus(rsData("SystemWorkID").ToString, rsData("DeviceID").ToString, rsData("DeviceName").ToString, rsData("DeviceIP").ToString, rsData("DevicePort").ToString, rsData("DeviceType").ToString, rsData("DevicePassword").ToString)
        End While
        rsData.Close()
    End Sub

    ''' <summary>
    ''' Inserts the status row with ConnectionStatus, CommunicationStatus and CommActivated set to
    ''' '0' and with both timestamps set to the fixed 1900 value. It then starts the communication
    ''' process for that device. A closed connection skips both the insert and the start.
    ''' </summary>
    Private Sub SetCommDeviceStatus(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strDeviceName As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strDeviceType As String, ByVal strDevicePassword As String)
        Dim strSQL As String = ""
        strSQL = "INSERT INTO Comm_Device_Status"
        strSQL = strSQL & " (SystemWorkID, DeviceID,DeviceName,DeviceIP, DevicePort, DeviceType, DevicePassword, ConnectionStatus, CommunicationStatus, CommActivated, CommActivatedTime, CommAliveTime)"
        strSQL = strSQL & " VALUES("
        strSQL = strSQL & "N'" & SqlText(strSystemWorkID) & "',"
        strSQL = strSQL & "N'" & SqlText(strDeviceID) & "',"
        strSQL = strSQL & "N'" & SqlText(strDeviceName) & "',"
        strSQL = strSQL & "N'" & SqlText(strDeviceIP) & "',"
        strSQL = strSQL & "N'" & SqlText(strDevicePort) & "',"
        strSQL = strSQL & "N'" & SqlText(strDeviceType) & "',"
        strSQL = strSQL & "N'" & SqlText(strDevicePassword) & "',"
        strSQL = strSQL & "N'" & "0" & "',"
        strSQL = strSQL & "N'" & "0" & "',"
        strSQL = strSQL & "N'" & "0" & "',"
        ' CDate followed by Format turns the constant into the text 1900-01-01 00:00:00, which is
        ' written as a plain literal without the N prefix.
        strSQL = strSQL & "'" & Format(CDate("1900-01-01 00:00:00"), "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(CDate("1900-01-01 00:00:00"), "yyyy-MM-dd HH:mm:ss") & "')"

        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return
        End If
        DatabaseHelper.cmdExcuteNonQuery(strSQL)
        ' The process is started after the insert, so its status row already exists when it
        ' begins.
        CallCommModule(strDeviceType, strDeviceIP, strDevicePort, strSystemWorkID, strDeviceID)
    End Sub

    ''' <summary>
    ''' Starts one hidden communication process with four space-separated arguments in the order IP,
    ''' port, work ID, device ID; for example, port 4001, work ID 1 and device ID 3 give "IP 4001 1
    ''' 3". The values are not quoted, so a value containing a space would shift the later
    ''' arguments.
    ''' </summary>
    Sub CallCommModule(ByVal strDeviceType As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strSystemWorkID As String, ByVal strDeviceID As String)
        Dim p As New ProcessStartInfo(Application.StartupPath & "\ZENMELINComm.exe")
        p.WindowStyle = ProcessWindowStyle.Hidden
        p.Arguments = strDeviceIP & " " & strDevicePort & " " & strSystemWorkID & " " & strDeviceID
        Dim started As Process = Process.Start(p)
        ' Process.Start can return Nothing, hence the check. Dispose releases only this program's
        ' handle; the child process keeps running.
        If started IsNot Nothing Then started.Dispose()
    End Sub

    ''' <summary>
    ''' Starts one biometrics process for each enabled fingerprint reader whose model differs from a
    ''' default model name, then one for each iris reader. The default name comes from the itm2021
    ''' column of the SetupFormItem table in the language XML. When no such row exists, the built-in
    ''' value is kept; with several rows, the last one wins. Iris readers are not filtered by any
    ''' enable flag.
    ''' </summary>
    Sub GetBioMetricsDeviceInformation()

        If gDatabaseConnection.State = ConnectionState.Closed Then
            Return
        End If
        Dim rsData As OleDbDataReader
        Dim DefaultFingerprint As String = "AC4000/5000"
        Dim XmlPath As String = ""
        Dim dsData As DataSet = New DataSet
        Dim dtData As DataTable = New DataTable
        Dim strSQL As String = ""

        XmlPath = Application.StartupPath & "/" & gLanguage
        dsData = ReadXMLFile(XmlPath)

        For Each dtData In dsData.Tables
            For Each drData As DataRow In dtData.Rows
                If dtData.TableName = "SetupFormItem" Then
                    DefaultFingerprint = drData("itm2021").ToString.Trim
                End If
            Next
        Next

        'Communicate with Fingerprint device
        strSQL = "SELECT * FROM System_Device_Reader_Fingerprint "
        ' ReaderEnable must be the text '1', so any other value skips the reader. Readers of the
        ' default model get no process from this routine.
        strSQL = strSQL & " WHERE ReaderEnable = N'1' AND FingerprintModel <> N'" & SqlText(DefaultFingerprint) & "'"
        strSQL = strSQL & " ORDER BY SystemWorkID, DeviceID, ReaderID"
        rsData = DatabaseHelper.cmdExcuteReader(strSQL)
        While rsData.Read
            CallCommBioMetricsModule(rsData("FingerprintModel").ToString, rsData("FingerprintDeviceID").ToString, rsData("FingerprintIP").ToString, rsData("FingerprintPort").ToString)
        End While

        rsData.Close()

        'Communicate with Iris Device
        If gDatabaseConnection.State = ConnectionState.Closed Then
            ' The connection is checked again between the two passes, so if it closed after the
            ' fingerprint pass, no iris process is started.
            Return
        End If

        rsData = DatabaseHelper.cmdExcuteReader("SELECT * FROM System_Device_Reader_Iris ORDER BY IrisIP")
        While rsData.Read
            ' Iris rows supply only a model and an IP, so the device ID and the port are both
            ' passed as "0".
            CallCommBioMetricsModule(rsData("IrisModel").ToString, "0", rsData("IrisIP").ToString, "0")
        End While
        rsData.Close()
    End Sub

    Private Sub SetCommBioMetricsDeviceStatus(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strDeviceName As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strDeviceType As String, ByVal strDevicePassword As String)

    End Sub

    ''' <summary>
    ''' Works like KillCommModule but targets the biometrics process name.
    ''' </summary>
    Sub KillCommBioMetricsModule()
        Dim processList As Process()
        Dim runningProcess As Process

        ' Every ZENMELINCommBioMetrics instance is stopped, and a failure on one instance is
        ' ignored so the rest are still stopped.
        processList = Process.GetProcessesByName("ZENMELINCommBioMetrics")

        For Each runningProcess In processList
            Try
                runningProcess.Kill()
            Catch
            End Try
            runningProcess.Close()
        Next
    End Sub

    ''' <summary>
    ''' Starts one hidden biometrics process with the arguments model, device ID, IP and port,
    ''' joined by single spaces. One specific model name loses its " Series" suffix so that it
    ''' passes as a single argument. Other model names that contain spaces are passed unchanged and
    ''' would split into several arguments.
    ''' </summary>
    Sub CallCommBioMetricsModule(ByVal paDeviceType As String, ByVal paDeviceID As String, ByVal paDeviceIP As String, ByVal paDevicePort As String)
        Dim p As New ProcessStartInfo(Application.StartupPath & "\ZENMELINCommBioMetrics.exe")
        If paDeviceType = "iCAM7000 Series" Then paDeviceType = "iCAM7000"
        p.WindowStyle = ProcessWindowStyle.Hidden
        p.Arguments = paDeviceType & " " & paDeviceID & " " & paDeviceIP & " " & paDevicePort
        Dim started As Process = Process.Start(p)
        If started IsNot Nothing Then started.Dispose()
    End Sub
#End Region

End Module
