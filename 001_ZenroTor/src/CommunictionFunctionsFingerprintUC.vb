' Applies the same queue-table pattern to a single fingerprint server process. Packets go to
' Comm_Send_Packet_Fingerprint_UC, and control commands to Comm_Control_Fingerprint_UC, which is
' keyed only by sender. ZENMELINFingerprintSVR_UC.exe is started without arguments.
' CheckAndLoadFingerprintCommServerUC restarts the server: it kills any running instance, then
' starts a new one only when an enabled reader of the requested model exists. Methods that touch
' the database open and close the shared DatabaseHelper connection themselves and quote strings
' through this module's SqlText.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Module CommunictionFunctionsFingerprintUC

    ''' <summary>
    ''' Appends one packet row for a fingerprint terminal. Values are written as N'...' literals
    ''' after quote doubling, and PacketResult starts empty.
    ''' </summary>
    Public Sub InsertUploadDataToDevice_FingerprintUC(ByVal strTerminalID As String, ByVal strSenderIPAddress As String, ByVal strDeviceIPAddress As String, _
                                        ByVal PacketCommand As String, ByVal PacketData1 As String, ByVal PacketData2 As String, _
                                        ByVal PacketData3 As String, ByVal PacketData4 As String, ByVal PacketData5 As String, _
                                        ByVal PacketData6 As String, ByVal PacketStatus As String)

        Dim strSql As String = ""
        Call DatabaseHelper.ConnectDatabase()

        strSql = "INSERT INTO Comm_Send_Packet_Fingerprint_UC"
        strSql = strSql & " (SenderIPAddress, DestIPAddress, TerminalID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5, PacketStatus, PacketResult)"
        strSql = strSql & " VALUES("
        strSql = strSql & "N'" & SqlText(strSenderIPAddress) & "',"
        strSql = strSql & "N'" & SqlText(strDeviceIPAddress) & "',"
        strSql = strSql & "N'" & SqlText(strTerminalID) & "',"
        strSql = strSql & "N'" & SqlText(PacketCommand) & "',"
        strSql = strSql & "N'" & SqlText(PacketData1) & "',"
        strSql = strSql & "N'" & SqlText(PacketData2) & "',"
        strSql = strSql & "N'" & SqlText(PacketData3) & "',"
        strSql = strSql & "N'" & SqlText(PacketData4) & "',"
        strSql = strSql & "N'" & SqlText(PacketData5) & "',"
        strSql = strSql & "N'" & SqlText(PacketStatus) & "',"
        strSql = strSql & "N'')"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)
        Call DatabaseHelper.DisconnectDatabase()
    End Sub

    Public Sub ResetCommunication_FingerprintUC()

        Dim strSql As String = ""

        Call DatabaseHelper.ConnectDatabase()

        strSql = "INSERT INTO Comm_Send_Packet_Fingerprint_UC"
        ' The table names the terminal by TerminalID; it has no SystemWorkID or DeviceID.
        strSql = strSql & "(SenderIPAddress, DestIPAddress, TerminalID, PacketCommand)"
        strSql = strSql & " VALUES ("
        strSql = strSql & "N'0.0.0.0',"
        strSql = strSql & "N'0.0.0.0',"
        strSql = strSql & "N'0',"
        strSql = strSql & "N'RST0')"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        Call DatabaseHelper.DisconnectDatabase()
    End Sub
    ''' <summary>
    ''' Sets CommCommand for one sender, or for every sender when paSenderIPAddress is "ALL". A row
    ''' is inserted only for a specific sender with no existing row. For example, the first call for
    ''' sender X inserts a row, and a later call updates that row.
    ''' </summary>
    Public Sub CommunicationModuleControl_FingerprintUC(ByVal paSenderIPAddress As String, ByVal paControlType As String)

        Dim dataReader As OleDb.OleDbDataReader
        Dim rowCount As Integer = 0
        Dim strSql As String = ""
        Call DatabaseHelper.ConnectDatabase()

        strSql = "SELECT COUNT(*) AS RCOUNT FROM Comm_Control_Fingerprint_UC"
        strSql = strSql & " WHERE 1=1"
        If paSenderIPAddress <> "ALL" Then
            strSql = strSql & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
        End If
        dataReader = DatabaseHelper.cmdExcuteReader(strSql)
        ' COUNT(*) yields a single row; its value becomes rowCount.
        While dataReader.Read = True
            rowCount = CInt(dataReader("RCOUNT"))
        End While
        dataReader.Close()

        If rowCount = 0 Then
            If paSenderIPAddress <> "ALL" Then
                strSql = "INSERT INTO Comm_Control_Fingerprint_UC"
                strSql = strSql & " (SenderIPAddress, CommCommand)"
                strSql = strSql & " VALUES(N'" & SqlText(paSenderIPAddress) & "', N'" & SqlText(paControlType) & "')"
            End If
        Else
            strSql = "UPDATE Comm_Control_Fingerprint_UC"
            strSql = strSql & " SET CommCommand = N'" & SqlText(paControlType) & "'"
            strSql = strSql & " WHERE 1=1"
            If paSenderIPAddress <> "ALL" Then
                strSql = strSql & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
            End If
        End If

        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        Call DatabaseHelper.DisconnectDatabase()
    End Sub

    ''' <summary>
    ''' Deletes in three passes. A null DestIPAddress never matches the IN list of the first pass,
    ''' so rows with a null sender or a null destination are removed by the two later statements.
    ''' </summary>
    Public Sub CleanGarbagePacket_FingerprintUC()
        Dim strSql As String = ""

        Call DatabaseHelper.ConnectDatabase()

        strSql = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        ' Removes queued packets whose destination has no matching System_Device.DeviceIP.
        strSql = strSql & " WHERE DestIPAddress IN(SELECT DISTINCT DestIPAddress FROM Comm_Send_Packet_Fingerprint_UC LEFT OUTER JOIN System_Device AS C ON DestIPAddress = DeviceIP WHERE DeviceIP Is NULL)"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        strSql = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        strSql = strSql & " WHERE SenderIPAddress Is NULL"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)

        strSql = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        strSql = strSql & " WHERE DestIPAddress Is NULL"
        Call DatabaseHelper.cmdExcuteNonQuery(strSql)
        Call DatabaseHelper.DisconnectDatabase()

    End Sub
    ''' <summary>
    ''' Ends every process named ZENMELINFingerprintSVR_UC. Kill failures are ignored, and each
    ''' handle is closed either way.
    ''' </summary>
    Public Sub KillCommModule_FingerprintUC()
        Dim proc As Process() = Process.GetProcessesByName("ZENMELINFingerprintSVR_UC")

        For Each pr As Process In proc
            Try
                pr.Kill()
            Catch ex As Exception
            End Try
            pr.Close()
        Next
    End Sub

    ''' <summary>
    ''' Starts the fingerprint server hidden from the application folder. Dispose frees only the
    ''' handle, not the process.
    ''' </summary>
    Public Sub CallCommModule_FingerprintUC()
        Dim processInfo = New ProcessStartInfo(Application.StartupPath & "\ZENMELINFingerprintSVR_UC.exe")
        processInfo.WindowStyle = ProcessWindowStyle.Hidden
        Dim started As Process = Process.Start(processInfo)
        If started IsNot Nothing Then started.Dispose()

    End Sub
    ''' <summary>
    ''' Does nothing if no connection opens. Otherwise it empties the control, status and packet
    ''' tables for the fingerprint server.
    ''' </summary>
    Public Sub DeleteCommDeviceStatus_FingerprintUC()
        Call DatabaseHelper.ConnectDatabase()
        If DatabaseHelper.gDatabaseConnection.State = ConnectionState.Closed Then
            Exit Sub
        End If

        Call DatabaseHelper.ConnectDatabase()
        Call DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Control_Fingerprint_UC")
        Call DatabaseHelper.ConnectDatabase()
        Call DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Device_Status_Fingerprint_UC")
        Call DatabaseHelper.ConnectDatabase()
        Call DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Send_Packet_Fingerprint_UC")
        Call DatabaseHelper.DisconnectDatabase()
    End Sub
    Public Sub GetDeviceInformation_FingerprintUC()

    End Sub

    Private Sub SetCommDeviceStatus_FingerprintUC(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strDeviceName As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strDeviceType As String, ByVal strDevicePassword As String)

    End Sub
    ''' <summary>
    ''' Killing first means that, among processes with this name, only the instance started here
    ''' keeps running. The reader loop only records whether any enabled reader of the model exists.
    ''' No match leaves the server stopped.
    ''' </summary>
    Public Sub CheckAndLoadFingerprintCommServerUC(ByVal paFingerprintModelName As String)

        Dim strSql As String = ""
        Dim isExistFingerprint As Boolean = False
        Dim dataReader As OleDb.OleDbDataReader
        Dim strReaderName As String
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Call KillCommModule_FingerprintUC()

        Call DatabaseHelper.ConnectDatabase()
        strSql = "SELECT * FROM System_Device_Reader_Fingerprint"
        strSql = strSql & " WHERE ReaderEnable = N'1' AND FingerprintModel = N'" & SqlText(paFingerprintModelName) & "'"
        strSql = strSql & " ORDER BY FingerprintDeviceID ASC"
        dataReader = DatabaseHelper.cmdExcuteReader(strSql)
        While dataReader.Read = True
            strReaderName = dataReader("ReaderName").ToString
            isExistFingerprint = True
        End While
        dataReader.Close()
        Call DatabaseHelper.DisconnectDatabase()

        If isExistFingerprint = True Then
            Call CallCommModule_FingerprintUC()
        Else
            Call KillCommModule_FingerprintUC()
        End If
    End Sub

    ''' <summary>
    ''' Doubles single quotes so the value stays inside its N'...' literal; for example, O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(value, "'", "''")
    End Function
End Module
