' Drives a separate fingerprint communication server through shared database tables and by
' starting or stopping its process. Outgoing packets are queued as rows in
' Comm_Send_Packet_Fingerprint_UC, and control commands are kept per sender address in
' Comm_Control_Fingerprint_UC. The cleanup routines delete orphaned or incomplete rows.
' CheckAndLoadFingerprintCommServerUC stops any running server first, then starts it again only
' when an enabled reader of the requested model exists. Every statement is assembled as text, with
' quotes doubled by SqlText, and run through DatabaseHelper.
Imports OleDb

Public Module CommunicationFunctionsFingerprintUC
    '==============================================================================
    ' PostData ==> Send Packet to Communication Table:
    '==============================================================================
    Public Sub InsertUploadDataToDevice_FingerprintUC(ByVal strTerminalID As String, ByVal strSenderIPAddress As String, ByVal strDeviceIPAddress As String, ByVal PacketCommand As String, ByVal PacketData1 As String, ByVal PacketData2 As String, ByVal PacketData3 As String, ByVal PacketData4 As String, ByVal PacketData5 As String, ByVal PacketData6 As String, ByVal PacketStatus As String)
        Dim strDML As String = ""
        'Insert:
        strDML = "INSERT INTO Comm_Send_Packet_Fingerprint_UC"
        strDML = strDML & " (SenderIPAddress, DestIPAddress, TerminalID, PacketCommand, PacketData1, PacketData2, PacketData3, PacketData4, PacketData5, PacketStatus, PacketResult)"
        strDML = strDML & " VALUES("
        ' Each value goes in as an N'' Unicode literal with its quotes doubled, so O'Neil is
        ' stored as O''Neil; a Nothing value concatenates as an empty string and is stored as N''.
        strDML = strDML & "N'" & SqlText(strSenderIPAddress) & "',"
        strDML = strDML & "N'" & SqlText(strDeviceIPAddress) & "',"
        strDML = strDML & "N'" & SqlText(strTerminalID) & "',"
        strDML = strDML & "N'" & SqlText(PacketCommand) & "',"
        strDML = strDML & "N'" & SqlText(PacketData1) & "',"
        strDML = strDML & "N'" & SqlText(PacketData2) & "',"
        strDML = strDML & "N'" & SqlText(PacketData3) & "',"
        strDML = strDML & "N'" & SqlText(PacketData4) & "',"
        strDML = strDML & "N'" & SqlText(PacketData5) & "',"
        strDML = strDML & "N'" & SqlText(PacketStatus) & "',"
        ' PacketResult is always inserted as an empty string, so a newly queued packet carries no
        ' result.
        strDML = strDML & "N'')"
        DatabaseHelper.cmdExcuteNonQuery(strDML)
    End Sub
    Public Sub ResetCommunication_FingerprintUC()
        Dim strDML As String = ""

        'Insert
        strDML = "INSERT INTO Comm_Send_Packet_Fingerprint_UC"
        ' The table names the terminal by TerminalID; it has no SystemWorkID or DeviceID.
        strDML = strDML & "(SenderIPAddress, DestIPAddress, TerminalID, PacketCommand)"
        strDML = strDML & " VALUES ("
        ' The reset row uses fixed placeholder addresses, TerminalID 0 and command RST0 rather
        ' than a real device.
        strDML = strDML & "N'0.0.0.0',"
        strDML = strDML & "N'0.0.0.0',"
        strDML = strDML & "N'0',"
        strDML = strDML & "N'RST0')"
        DatabaseHelper.cmdExcuteNonQuery(strDML)
    End Sub
    '==============================================================================
    ' Communication - Comm_Control ==> Control Communication
    '==============================================================================
    Public Sub CommunicationModuleControl_FingerprintUC(ByVal paSenderIPAddress As String, ByVal paControlType As String)
        Dim dr As OleDbDataReader
        Dim rCount As Integer = 0
        Dim strDML As String = ""
        ' COUNT(*) returns exactly one row, so the read loop leaves rCount holding that single
        ' count.
        strDML = "SELECT COUNT(*) AS RCOUNT FROM Comm_Control_Fingerprint_UC"
        strDML = strDML & " WHERE 1=1"
        ' The sender value "ALL" drops the address filter, so the count covers the whole table.
        If paSenderIPAddress <> "ALL" Then
            strDML = strDML & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
        End If
        dr = DatabaseHelper.cmdExcuteReader(strDML)
        While dr.Read
            rCount = dr("RCOUNT")
        End While
        dr.Close()

        ' With no existing row, an INSERT is built only for a specific sender; with "ALL", no row
        ' is inserted and strDML still holds the count query.
        If rCount = 0 Then
            If paSenderIPAddress <> "ALL" Then
                strDML = "INSERT INTO Comm_Control_Fingerprint_UC"
                strDML = strDML & " (SenderIPAddress, CommCommand)"
                strDML = strDML & " VALUES(N'" & SqlText(paSenderIPAddress) & "', N'" & SqlText(paControlType) & "')"
            End If
        Else
            ' When rows exist, the command is overwritten in place; with "ALL" every row in the
            ' table receives the new command.
            strDML = "UPDATE Comm_Control_Fingerprint_UC"
            strDML = strDML & " SET CommCommand = N'" & SqlText(paControlType) & "'"
            strDML = strDML & " WHERE 1=1"
            If paSenderIPAddress <> "ALL" Then
                strDML = strDML & " AND SenderIPAddress = N'" & SqlText(paSenderIPAddress) & "'"
            End If
        End If
        DatabaseHelper.cmdExcuteNonQuery(strDML)
    End Sub
    Public Sub CleanGarbagePacket_FingerprintUC()
        Dim strDML As String = ""
        strDML = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        ' Removes packets whose DestIPAddress has no matching DeviceIP in System_Device.
        strDML = strDML & " WHERE DestIPAddress IN(SELECT DISTINCT DestIPAddress FROM Comm_Send_Packet_Fingerprint_UC LEFT OUTER JOIN System_Device AS C ON DestIPAddress = DeviceIP WHERE DeviceIP Is NULL)"
        DatabaseHelper.cmdExcuteNonQuery(strDML)
        ' A NULL DestIPAddress never matches the IN list above, so rows with a NULL sender or
        ' destination need their own deletes.
        strDML = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        strDML = strDML & " WHERE SenderIPAddress Is NULL"
        DatabaseHelper.cmdExcuteNonQuery(strDML)
        strDML = "DELETE FROM Comm_Send_Packet_Fingerprint_UC"
        strDML = strDML & " WHERE DestIPAddress Is NULL"
        DatabaseHelper.cmdExcuteNonQuery(strDML)
    End Sub
    '==============================================================================
    ' Kill And Call Comunication
    '==============================================================================
    Public Sub KillCommModule_FingerprintUC()
        ' The name is matched without the .exe extension, and every running instance with that
        ' name is stopped.
        Dim processList As System.Diagnostics.Process() = Process.GetProcessesByName("ZENMELINFingerprintSVR_UC")
        Dim singleProcess As System.Diagnostics.Process
        For Each singleProcess In processList
            Try
                singleProcess.Kill()
            Catch
            End Try
            singleProcess.Close()
        Next
    End Sub
    Public Sub CallCommModule_FingerprintUC()
        ' The server executable is expected in the same folder as this application.
        Dim CommStartInfo As New System.Diagnostics.ProcessStartInfo(Application.StartupPath + "\ZENMELINFingerprintSVR_UC.exe")
        CommStartInfo.WindowStyle = ProcessWindowStyle.Hidden
        Dim started As System.Diagnostics.Process = System.Diagnostics.Process.Start(CommStartInfo)
        ' Process.Start can return Nothing; Dispose frees only the local handle and leaves the
        ' started server running.
        If started IsNot Nothing Then started.Dispose()
    End Sub
    '==============================================================================
    ' DeviceStatus
    '==============================================================================
    Public Sub DeleteCommDeviceStatus_FingerprintUC()
        ' When the connection is closed, the method returns without clearing any of the three
        ' tables.
        If DatabaseHelper.gDatabaseConnection.State = ConnectionState.Closed Then Return
        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Control_Fingerprint_UC")
        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Device_Status_Fingerprint_UC")
        DatabaseHelper.cmdExcuteNonQuery("DELETE FROM Comm_Send_Packet_Fingerprint_UC")
    End Sub
    Public Sub GetDeviceInformation_FingerprintUC()
    End Sub
    Private Sub SetCommDeviceStatus_FingerprintUC(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strDeviceName As String, ByVal strDeviceIP As String, ByVal strDevicePort As String, ByVal strDeviceType As String, ByVal strDevicePassword As String)
    End Sub
    '==============================================================================
    ' CheckAndLoadFingerprintCommServerUC
    '==============================================================================
    Public Sub CheckAndLoadFingerprintCommServerUC(ByVal paFingerprintModelName As String)
        Dim dr As OleDbDataReader
        Dim strDML As String = ""
        Dim strReaderName As String
        Dim isExistFingerprint As Boolean = False
        Cursor.Current = Cursors.WaitCursor

        ' Any running server is stopped first, so at most a freshly started instance remains
        ' afterward.
        KillCommModule_FingerprintUC()

        strDML = "SELECT * FROM System_Device_Reader_Fingerprint"
        strDML = strDML & " WHERE ReaderEnable = N'1' AND FingerprintModel = N'" & SqlText(paFingerprintModelName) & "'"
        strDML = strDML & " ORDER BY FingerprintDeviceID ASC"
        dr = DatabaseHelper.cmdExcuteReader(strDML)
        ' Only the existence of at least one matching row matters; strReaderName is overwritten on
        ' each row and keeps the last reader name.
        While dr.Read()
            strReaderName = dr("ReaderName").ToString
            isExistFingerprint = True
        End While
        dr.Close()

        ' For example, two enabled readers of the model set the flag and start the server, while
        ' zero readers leave it stopped.
        If (isExistFingerprint = True) Then
            CallCommModule_FingerprintUC()
        Else
            KillCommModule_FingerprintUC()
        End If
    End Sub
    Private Function SqlText(ByVal value As String) As String
        ' Nothing is passed back unchanged; any other string has each single quote doubled.
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function
End Module
