' Queues work for an external communication process through database tables and controls that
' process's lifetime. Outgoing device commands are rows appended to Comm_Send_Packet, and control
' commands live in Comm_Control, where matching rows are updated and otherwise a new row is
' inserted. Comm_Device_Status holds one row per registered device. GetDeviceInformation reads
' System_Device and, through SetCommDeviceStatus, writes a status row and then launches a
' ZENMELINComm.exe instance for that device. KillCommModule ends those processes, and
' DeleteCommDeviceStatus empties all three tables. Methods that touch the database open the shared
' DatabaseHelper connection themselves and disconnect on their normal path; caller-supplied
' strings pass through SqlText.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Module CommunictionFunctions
    ''' <summary>
    ''' Appends one outgoing packet row from the sender to the device. Each value is written as an
    ''' N'...' Unicode literal after SqlText doubles its quotes, so a value such as O'Brien is
    ''' stored unchanged.
    ''' </summary>
    Public Sub InsertUploadDataToDevice(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strSenderIPAddress As String, ByVal strDeviceIPAddress As String, _
                                        ByVal PacketCommand As String, ByVal PacketData1 As String, ByVal PacketData2 As String, _
                                        ByVal PacketData3 As String, ByVal PacketData4 As String, ByVal PacketData5 As String, _
                                        ByVal PacketData6 As String, ByVal PacketStatus As String)

        Dim strSql As String = ""
        Call DatabaseHelper.ConnectDatabase()

        strSql = "INSERT INTO Comm_Send_Packet"
        strSql = strSql & " (SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5, PacketStatus, PacketResult)"
        strSql = strSql & " VALUES("
        strSql = strSql & "N'" & SqlText(strSenderIPAddress) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceIPAddress) & "',"
        strSql = strSql & "N'" & SqlText(strSystemWorkID) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceID) & "',"
        strSql = strSql & "N'" & SqlText(PacketCommand) & "',"
        strSql = strSql & "N'" & SqlText(PacketData1) & "',"
        strSql = strSql & "N'" & SqlText(PacketData2) & "',"
        strSql = strSql & "N'" & SqlText(PacketData3) & "',"
        strSql = strSql & "N'" & SqlText(PacketData4) & "',"
        strSql = strSql & "N'" & SqlText(PacketData5) & "',"
        strSql = strSql & "N'" & SqlText(PacketStatus) & "',"
        ' PacketResult starts as an empty string, so a new row carries no result.
        strSql = strSql & "N'')"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)
        Call DatabaseHelper.DisconnectDatabase()
    End Sub

    Public Sub ResetCommunication()
 
        Dim strSql As String = ""
 
        Call DatabaseHelper.ConnectDatabase()

        strSql = "INSERT INTO Comm_Send_Packet"
        strSql = strSql & "(SenderIPAddress, DestIPAddress, SystemWorkID, DeviceID, PacketCommand)"
        strSql = strSql & " VALUES ("
        strSql = strSql & "N'0.0.0.0',"
        strSql = strSql & "N'0.0.0.0',"
        strSql = strSql & "N'0',"
        strSql = strSql & "N'0',"
        strSql = strSql & "N'RST0')"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        Call DatabaseHelper.DisconnectDatabase()
    End Sub
    ''' <summary>
    ''' Sets CommCommand on the matching Comm_Control rows, or inserts a row when none match. "ALL"
    ''' works as a wildcard for the sender, and for the two IDs together. A new row is inserted only
    ''' when the sender and both IDs are specific, so a wildcard call can update rows but can never
    ''' create one.
    ''' </summary>
    Public Sub CommunicationModuleControl(ByVal paSenderIPAddress As String, ByVal paDestIPAddress As String, ByVal paControlType As String, ByVal paSystemWorkID As String, ByVal paDeviceID As String)

        Dim dataReader As OleDb.OleDbDataReader
        Dim rowCount As Integer = 0
        Dim strSql As String = ""
        Call DatabaseHelper.ConnectDatabase()

        strSql = "SELECT COUNT(*) AS RCOUNT FROM Comm_Control"
        strSql = strSql & " WHERE 1=1"
        If paSenderIPAddress <> "ALL" Then
            strSql = strSql & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
        End If
        ' The ID filter needs both IDs to be specific. If either one is "ALL", rows for every
        ' device are counted.
        If paSystemWorkID <> "ALL" And paDeviceID <> "ALL" Then
            strSql = strSql & " AND SystemWorkID = N'" & SqlText(paSystemWorkID) & "' AND DeviceID = N'" & SqlText(paDeviceID) & "'"
        End If
        dataReader = DatabaseHelper.cmdExcuteReader(strSql)
        ' COUNT(*) returns a single row; the loop copies its value into rowCount.
        While dataReader.Read = True
            rowCount = CInt(dataReader("RCOUNT"))
        End While
        dataReader.Close()

        ' For example, sender X with work 1 and device 3 and no existing row gives an INSERT. The
        ' same call made later finds one row and takes the UPDATE branch, which changes only that
        ' row's CommCommand.
        If rowCount = 0 Then
            If paSenderIPAddress <> "ALL" And paSystemWorkID <> "ALL" And paDeviceID <> "ALL" Then
                strSql = "INSERT INTO Comm_Control"
                strSql = strSql & " (SenderIPAddress, DestIPAddress, CommCommand, SystemWorkID, DeviceID)"
                strSql = strSql & " VALUES(N'" & SqlText(paSenderIPAddress) & "', N'" & SqlText(paDestIPAddress) & "', N'" & SqlText(paControlType) & "', N'" & SqlText(paSystemWorkID) & "', N'" & SqlText(paDeviceID) & "')"
            End If
        Else
            ' The WHERE clause repeats the one used for the count, so exactly the counted rows are
            ' changed.
            strSql = "UPDATE Comm_Control"
            strSql = strSql & " SET CommCommand = N'" & SqlText(paControlType) & "'"
            strSql = strSql & " WHERE 1=1"
            If paSenderIPAddress <> "ALL" Then
                strSql = strSql & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
            End If
            If paSystemWorkID <> "ALL" And paDeviceID <> "ALL" Then
                strSql = strSql & " AND SystemWorkID = N'" & SqlText(paSystemWorkID) & "' AND DeviceID = N'" & SqlText(paDeviceID) & "'"
            End If
        End If

        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        Call DatabaseHelper.DisconnectDatabase()
    End Sub

    ''' <summary>
    ''' Deletes queued packets in three passes. The first removes packets whose DestIPAddress has no
    ''' matching System_Device.DeviceIP, because the LEFT OUTER JOIN leaves DeviceIP null for those
    ''' rows. A null DestIPAddress never satisfies IN, which is why the third pass deletes those
    ''' rows separately.
    ''' </summary>
    Public Sub CleanGarbagePacket()
        Dim strSql As String = ""

        Call DatabaseHelper.ConnectDatabase()

        strSql = "DELETE FROM Comm_Send_Packet"
        strSql = strSql & " WHERE DestIPAddress IN(SELECT DISTINCT DestIPAddress FROM Comm_Send_Packet LEFT OUTER JOIN System_Device AS C ON DestIPAddress = DeviceIP WHERE DeviceIP Is NULL)"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        strSql = "DELETE FROM Comm_Send_Packet"
        strSql = strSql & " WHERE SenderIPAddress Is NULL"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        strSql = "DELETE FROM Comm_Send_Packet"
        strSql = strSql & " WHERE DestIPAddress Is NULL"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)
        Call DatabaseHelper.DisconnectDatabase()

    End Sub
    ''' <summary>
    ''' Writes one access event to Log_Device_Normal. LogDate, LogTime and LastUpdateDateTime are
    ''' filled here, and the other logged columns come from the parameters.
    ''' </summary>
    Public Sub InsertUserControlEvent(ByVal strSystemWorkID As String, ByVal paDeviceID As String, ByVal paLogType As String, ByVal paLogStatus As String, ByVal paLogStatusName As String, ByVal paLogRFID As String, ByVal paLogPIN As String, ByVal paLogIDType As String, ByVal paLogIDCredit As String, ByVal paLogAuthType As String, ByVal paLogDeviceID As String, ByVal paLogDeviceIP As String, ByVal paLogDeviceName As String, ByVal paLogReaderID As String, ByVal paLogReaderName As String, ByVal paLogDoorID As String, ByVal paLogDoorName As String, ByVal paLogInputMode As String, ByVal paLogInputID As String, ByVal paLogInputType As String, ByVal paLogInputName As String, ByVal paLogLocationArea As String, ByVal paLogLocationFloor As String, ByVal paLogPersonID As String, ByVal paLogPersonLastName As String, ByVal paLogPersonFirstName As String, ByVal paLogCompanyID As String, ByVal paLogCompanyName As String, ByVal paLogDepartmentID As String, ByVal paLogDepartmentName As String, ByVal paLogTitleID As String, ByVal paLogTitleName As String)

        Dim strSql As String = ""
        Dim paLogDate As String = ""
        Dim paLogTime As String = ""
        Dim strPersonPicFileNames As String = ""
        ' The clock is read once, so the date, the time and LastUpdateDateTime agree even when the
        ' call crosses midnight.
        Dim dtNow As Date = Now
        strSql = ""

        ' Date and time are stored as digit strings of one clock reading, e.g. 14:05:09 becomes
        ' "140509". They hold no quotes, so they bypass SqlText.
        paLogDate = Format(dtNow, "yyyyMMdd")
        paLogTime = Format(dtNow, "HHmmss")

        strPersonPicFileNames = ""
        strSql = "INSERT INTO Log_Device_Normal"
        strSql = strSql & "(LogDate, LogTime,LogType,LogStatus,LogStatusName, LogRFID,LogPIN,LogIDType,LogIDCredit,LogAuthType,"
        strSql = strSql & "LogDeviceID,LogDeviceName,LogReaderID,LogReaderName,LogDoorID,LogDoorName,LogInputMode,LogInputID,LogInputType,"
        strSql = strSql & "LogInputName,LogLocationArea,LogLocationFloor,LogPersonID,LogPersonLastName,LogPersonFirstName,"
        strSql = strSql & "LogCompanyID,LogCompanyName,LogDepartmentID,LogDepartmentName,LogTitleID,LogTitleName, LastUpdateDateTime, LogSystemWorkID)"
        strSql = strSql & " VALUES("
        strSql = strSql & "N'" & paLogDate & "',"
        strSql = strSql & "N'" & paLogTime & "',"
        strSql = strSql & "N'" & SqlText(paLogType) & "',"
        strSql = strSql & "N'" & SqlText(paLogStatus) & "',"
        strSql = strSql & "N'" & SqlText(paLogStatusName) & "',"
        strSql = strSql & "N'" & SqlText(paLogRFID) & "',"
        strSql = strSql & "N'" & SqlText(paLogPIN) & "',"
        strSql = strSql & "N'" & SqlText(paLogIDType) & "',"
        strSql = strSql & "N'" & SqlText(paLogIDCredit) & "',"
        strSql = strSql & "N'" & SqlText(paLogAuthType) & "',"
        strSql = strSql & "N'" & SqlText(paLogDeviceID) & "',"
        strSql = strSql & "N'" & SqlText(paLogDeviceName) & "',"
        strSql = strSql & "N'" & SqlText(paLogReaderID) & "',"
        strSql = strSql & "N'" & SqlText(paLogReaderName) & "',"
        strSql = strSql & "N'" & SqlText(paLogDoorID) & "',"
        strSql = strSql & "N'" & SqlText(paLogDoorName) & "',"
        strSql = strSql & "N'" & SqlText(paLogInputMode) & "',"
        strSql = strSql & "N'" & SqlText(paLogInputID) & "',"
        strSql = strSql & "N'" & SqlText(paLogInputType) & "',"
        strSql = strSql & "N'" & SqlText(paLogInputName) & "',"
        strSql = strSql & "N'" & SqlText(paLogLocationArea) & "',"
        strSql = strSql & "N'" & SqlText(paLogLocationFloor) & "',"
        strSql = strSql & "N'" & SqlText(paLogPersonID) & "',"
        strSql = strSql & "N'" & SqlText(paLogPersonLastName) & "',"
        strSql = strSql & "N'" & SqlText(paLogPersonFirstName) & "',"
        strSql = strSql & "N'" & SqlText(paLogCompanyID) & "',"
        strSql = strSql & "N'" & SqlText(paLogCompanyName) & "',"
        strSql = strSql & "N'" & SqlText(paLogDepartmentID) & "',"
        strSql = strSql & "N'" & SqlText(paLogDepartmentName) & "',"
        strSql = strSql & "N'" & SqlText(paLogTitleID) & "',"
        strSql = strSql & "N'" & SqlText(paLogTitleName) & "',"
        ' LastUpdateDateTime is the 8-digit date followed by the 6-digit time, 14 digits in all.
        strSql = strSql & "N'" & Format(dtNow, "yyyyMMdd") & Format(dtNow, "HHmmss") & "',"
        strSql = strSql & "N'" & SqlText(strSystemWorkID) & "')"

        ' The SQL is built before connecting. If the connection is still closed, the method
        ' returns without writing the event and without disconnecting.
        Call DatabaseHelper.ConnectDatabaseNoMsg()
        If DatabaseHelper.gDatabaseConnection.State = ConnectionState.Closed Then
            Exit Sub
        Else
            Call DatabaseHelper.cmdExcuteNonQuery(strSql)
            Call DatabaseHelper.DisconnectDatabase()
        End If
    End Sub


    ''' <summary>
    ''' Loads the XML file named by Common.gLanguage from the startup folder and reads a label from
    ''' its CommonItem table. The column name is a prefix chosen by eventCode plus statusCode; for
    ''' example, eventCode "1" with statusCode "05" reads column itmie05. If the table has several
    ''' rows, the last row's value wins. An unrecognised eventCode returns an empty string, and a
    ''' statusCode that names no column makes the DataRow indexer throw.
    ''' </summary>
    Private Function GetEventStatusName(ByVal eventCode As String, ByVal statusCode As String) As String

        Dim xmlPath As String = Application.StartupPath & "/" & Common.gLanguage
        Dim ds As New DataSet
        Dim dt As New DataTable
        Dim ret As String = ""

        ds = XmlHelper.ReadXMLFile(xmlPath)
        For Each dt In ds.Tables
            For Each dr As DataRow In dt.Rows
                If dt.TableName = "CommonItem" Then
                    If eventCode = "0" Then
                        ret = dr("itmre" & statusCode).ToString.Trim
                    ElseIf eventCode = "1" Then
                        ret = dr("itmie" & statusCode).ToString.Trim
                    ElseIf eventCode = "3" Then
                        ret = dr("itmse" & statusCode).ToString.Trim
                    ElseIf eventCode = "u" Then
                        ret = dr("itmuc" & statusCode).ToString.Trim
                    End If
                End If
            Next
        Next
        GetEventStatusName = ret
    End Function
    ''' <summary>
    ''' For each distinct SystemWorkID, DeviceID and destination that already has packets of
    ''' paProtocolType from this sender, queues one FLW0 packet. That packet carries the protocol
    ''' type in PacketData1 and has status "SW". ORDER BY makes the follow-up packets queue in work
    ''' and device order.
    ''' </summary>
    Public Sub InsertFLWDataToDevice(ByVal paLocalIPAddress As String, ByVal paProtocolType As String)
        Dim strSql As String = "SELECT DISTINCT SystemWorkID, DeviceID, DestIPAddress FROM Comm_Send_Packet"
        Dim dataReader As OleDb.OleDbDataReader = Nothing
        strSql = strSql & " WHERE SenderIPAddress = N'" & SqlText(paLocalIPAddress) & "' AND PacketCommand = N'" & SqlText(paProtocolType) & "'"
        strSql = strSql & " ORDER BY SystemWorkID, DeviceID"
        Call DatabaseHelper.ConnectDatabase()
        dataReader = DatabaseHelper.cmdExcuteReader(strSql)
        If dataReader IsNot Nothing Then
            While dataReader.Read
                Call InsertUploadDataToDevice(dataReader("SystemWorkID").ToString, dataReader("DeviceID").ToString, paLocalIPAddress, dataReader("DestIPAddress").ToString, "FLW0", paProtocolType, "", "", "", "", "", "SW")
            End While
            dataReader.Close()
        End If
        Call DatabaseHelper.DisconnectDatabase()
    End Sub
    ''' <summary>
    ''' Ends every running process named ZENMELINComm. Kill exceptions, such as one raised for a
    ''' process that has already exited, are ignored. Close still releases the handle for each
    ''' process.
    ''' </summary>
    Public Sub KillCommModule()
        Dim proc As Process() = Process.GetProcessesByName("ZENMELINComm")

        For Each pr As Process In proc
            Try
                pr.Kill()
            Catch ex As Exception
            End Try
            pr.Close()
        Next
    End Sub
    ''' <summary>
    ''' Returns without changes if no connection can be opened. Otherwise it empties Comm_Control,
    ''' Comm_Device_Status and Comm_Send_Packet, in that order.
    ''' </summary>
    Public Sub DeleteCommDeviceStatus()
        Call DatabaseHelper.ConnectDatabase()
        If DatabaseHelper.gDatabaseConnection.State = ConnectionState.Closed Then
            Exit Sub
        End If

        Call DatabaseHelper.ConnectDatabase()
        Call DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Control")
        Call DatabaseHelper.ConnectDatabase()
        Call DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Device_Status")
        Call DatabaseHelper.ConnectDatabase()
        Call DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Send_Packet")
        Call DatabaseHelper.DisconnectDatabase()
    End Sub
    ''' <summary>
    ''' Registers every System_Device row in DeviceID order. Each row becomes one status row and one
    ''' started communication process. SetCommDeviceStatus only inserts, so DeleteCommDeviceStatus
    ''' has to clear the status table first, or each device gets a second insert.
    ''' </summary>
    Public Sub GetDeviceInformation()
        Call DatabaseHelper.ConnectDatabase()
        If DatabaseHelper.gDatabaseConnection.State = ConnectionState.Closed Then
            Exit Sub
        End If

        Dim dataReader As OleDb.OleDbDataReader
        dataReader = DatabaseHelper.cmdExcuteReader("SELECT * FROM System_Device ORDER BY DeviceID")
        While dataReader.Read = True
            Call SetCommDeviceStatus(dataReader("SystemWorkID").ToString, _
                                     dataReader("DeviceID").ToString, _
                                     dataReader("DeviceName").ToString, _
                                     dataReader("DeviceIP").ToString, _
                                     dataReader("DevicePort").ToString, _
                                     dataReader("DeviceType").ToString, _
                                     dataReader("DevicePassword").ToString)
        End While
        dataReader.Close()
        Call DatabaseHelper.DisconnectDatabase()
    End Sub

    ''' <summary>
    ''' Inserts the device's status row with ConnectionStatus, CommunicationStatus and CommActivated
    ''' set to '0'. Both time columns get the same fixed base time, formatted yyyy-MM-dd HH:mm:ss.
    ''' If the connection cannot be opened, no row is written and no process is started.
    ''' </summary>
    Private Sub SetCommDeviceStatus(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strDeviceName As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strDeviceType As String, ByVal strDevicePassword As String)
        Dim strSql As String = ""

        strSql = "INSERT INTO Comm_Device_Status"
        strSql = strSql & " (SystemWorkID, DeviceID,DeviceName,DeviceIP, DevicePort, DeviceType, DevicePassword, ConnectionStatus, CommunicationStatus, CommActivated, CommActivatedTime, CommAliveTime)"
        strSql = strSql & " VALUES("
        strSql = strSql & "N'" & SqlText(strSystemWorkID) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceID) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceName) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceIP) & "',"
        strSql = strSql & "N'" & SqlText(strDevicePort) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceType) & "',"
        strSql = strSql & "N'" & SqlText(strDevicePassword) & "',"
        strSql = strSql & "N'0',"
        strSql = strSql & "N'0',"
        strSql = strSql & "N'0',"
        strSql = strSql & "'" & Format(CDate("1900-01-01 00:00:00"), "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & Format(CDate("1900-01-01 00:00:00"), "yyyy-MM-dd HH:mm:ss") & "')"

        Call DatabaseHelper.ConnectDatabase()
        If DatabaseHelper.gDatabaseConnection.State = ConnectionState.Closed Then
            Exit Sub
        End If

        Call DatabaseHelper.cmdExcuteNonQuery(strSql)
        Call DatabaseHelper.DisconnectDatabase()

        ' The process is launched only after its status row exists.
        Call CallCommModule(strDeviceType, strDeviceIP, strDevicePort, strSystemWorkID, strDeviceID)
    End Sub
    ''' <summary>
    ''' Starts ZENMELINComm.exe from the application folder in a hidden window. Its arguments are
    ''' IP, port, SystemWorkID and DeviceID, separated by spaces, so a value that contains a space
    ''' becomes two arguments.
    ''' </summary>
    Public Sub CallCommModule(ByVal strDeviceType As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strSystemWorkID As String, ByVal strDeviceID As String)
        Dim processInfo = New ProcessStartInfo(Application.StartupPath & "\ZENMELINComm.exe")
        processInfo.WindowStyle = ProcessWindowStyle.Hidden
        processInfo.Arguments = strDeviceIP & " " & strDevicePort & " " & strSystemWorkID & " " & strDeviceID
        Dim started As Process = Process.Start(processInfo)
        ' Process.Start can return Nothing, hence the check. Dispose releases only this handle;
        ' the started process keeps running.
        If started IsNot Nothing Then started.Dispose()
    End Sub

    ''' <summary>
    ''' Doubles each single quote, so O'Neil becomes O''Neil and the value stays inside its N'...'
    ''' literal.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
End Module
