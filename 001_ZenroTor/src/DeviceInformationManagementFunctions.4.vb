Imports OleDb

Partial Public Module DeviceInformationManagementFunctions
   Public Sub RemoveEventGlobalLinkOutput(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paOutputID As String, ByVal paOutputName As String, ByVal paInputStatusType As String, ByVal paInputID As String)
      '=======================================
      'REMOVE DEVICE EVENT GLOBAL LINK OUTPUT
      '=======================================
      Dim strSQL As String

      Dim daOutputReader As OleDbDataReader
      Dim intRetVal As Integer
      Dim strRetSystemWorkID As String = "" 'SYSTEM TEMP ID
      Dim strRetGlobalDeviceID As String = ""
      Dim strRetGlobalOutputID As String = "" 'OUTPUT ID

      strRetGlobalDeviceID = ""
      strRetGlobalOutputID = ""

      intRetVal = 0

      daOutputReader = DatabaseHelper.cmdExcuteReader("SELECT * FROM System_Device_Output WHERE OutputName = N'" & paOutputName & "'")
      If Not daOutputReader Is Nothing Then

         While daOutputReader.Read = True
            strRetSystemWorkID = Trim(daOutputReader.Item("SystemWorkID").ToString)
            strRetGlobalDeviceID = CStr(CInt(Trim(daOutputReader.Item("DeviceID").ToString)))
            strRetGlobalOutputID = CStr(CInt(Trim(daOutputReader.Item("OutputID").ToString)))

            strSQL = "DELETE FROM System_Device_Event_Input_Global_Link_Output_Time"
            strSQL &= " WHERE SystemWorkID = N'" & paSystemWorkID & "'"
            strSQL &= " AND DeviceID =N'" & paDeviceID & "'"
            strSQL &= " AND InputStatusType =N'" & paInputStatusType & "'"
            strSQL &= " AND InputID =N'" & paInputID & "'"
            strSQL &= " AND GlobalDeviceID =N'" & strRetGlobalDeviceID & "'" 'Global Device ID
            strSQL &= " AND GlobalOutputID =N'" & strRetGlobalOutputID & "'" 'Global Output ID

            DatabaseHelper.cmdExcuteNonQuery(strSQL)

         End While

         daOutputReader.Close()

      End If

   End Sub
   Public Sub InsertEventLocalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Local_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventType, EventID, EventNo, LocalOutputID, LocalOutputMode, LocalOutputONTime, LocalOutputOFFTime, LocalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "N'" & strSystemWorkID & "',"
      strSQL &= "N'" & strDeviceID & "',"
      strSQL &= "N'" & strEventType & "',"
      strSQL &= "N'" & strEventID & "',"
      strSQL &= "N'" & strEventNo & "',"
      strSQL &= "N'" & strEventOutputID & "',"
      strSQL &= "N'" & strOutputMode & "',"
      strSQL &= "N'" & strOutputONTime & "',"
      strSQL &= "N'" & strOutputOFFTime & "',"
      strSQL &= "N'" & strOutputOPCount & "',"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "N'" & gLoginID & "',"
      strSQL &= "N'127.0.0.1')"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub UpdateEventLocalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Local_Output_Time"
      strSQL &= " SET LocalOutputMode = N'" & strOutputMode & "',"
      strSQL &= " LocalOutputONTime = N'" & strOutputONTime & "',"
      strSQL &= " LocalOutputOFFTime = N'" & strOutputOFFTime & "',"
      strSQL &= " LocalOutputOperationCount = N'" & strOutputOPCount & "',"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = N'" & gLoginID & "',"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = N'" & strSystemWorkID & "'"
      strSQL &= " AND DeviceID =N'" & strDeviceID & "'"
      strSQL &= " AND EventType =N'" & strEventType & "'"
      strSQL &= " AND EventID =N'" & strEventID & "'"
      strSQL &= " AND EventNo =N'" & strEventNo & "'"
      strSQL &= " AND LocalOutputID =N'" & strEventOutputID & "'"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub

   Public Sub InsertEventLocalMainOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Output_Local_Main_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventBD, EventBDType, EventBDIndex, EventType, EventPT, EventPTNum, EventNum, LocalOutputID, LocalOutputMode, LocalOutputONTime, LocalOutputOFFTime, LocalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "N'" & paSystemWorkID & "',"
      strSQL &= "N'" & paDeviceID & "',"
      strSQL &= "N'" & paEventBD & "',"
      strSQL &= "N'" & paEventBDType & "',"
      strSQL &= "N'" & paEventBDIndex & "',"
      strSQL &= "N'" & paEventType & "',"
      strSQL &= "N'" & paEventPT & "',"
      strSQL &= "N'" & paEventPTNum & "',"
      strSQL &= "N'" & paEventNum & "',"
      strSQL &= "N'" & paEventOutputID & "',"
      strSQL &= "N'" & paOutputMode & "',"
      strSQL &= "N'" & paOutputONTime & "',"
      strSQL &= "N'" & paOutputOFFTime & "',"
      strSQL &= "N'" & paOutputOPCount & "',"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "N'" & gLoginID & "',"
      strSQL &= "N'127.0.0.1')"

      Call DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub UpdateEventLocalMainOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Output_Local_Main_Output_Time"
      strSQL &= " SET LocalOutputMode = N'" & paOutputMode & "',"
      strSQL &= " LocalOutputONTime = N'" & paOutputONTime & "',"
      strSQL &= " LocalOutputOFFTime = N'" & paOutputOFFTime & "',"
      strSQL &= " LocalOutputOperationCount = N'" & paOutputOPCount & "',"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = N'" & gLoginID & "',"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"
      strSQL &= " WHERE SystemWorkID = N'" & paSystemWorkID & "'"
      strSQL &= " AND DeviceID =N'" & paDeviceID & "'"
      strSQL &= " AND EventBD =N'" & paEventBD & "'"
      strSQL &= " AND EventBDType =N'" & paEventBDType & "'"
      strSQL &= " AND EventBDIndex =N'" & paEventBDIndex & "'"
      strSQL &= " AND EventType =N'" & paEventType & "'"
      strSQL &= " AND EventPT =N'" & paEventPT & "'"
      strSQL &= " AND EventPTNum =N'" & paEventPTNum & "'"
      strSQL &= " AND EventNum =N'" & paEventNum & "'"
      strSQL &= " AND LocalOutputID =N'" & paEventOutputID & "'"

      Call DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub InsertEventLocalExpOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventExpIndex As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Output_Local_Exp_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventBD, EventBDType, EventBDIndex, EventType, EventPT, EventPTNum, EventNum, ExpBDIndex, ExpBDOutputID, ExpBDOutputMode, ExpBDOutputONTime, ExpBDOutputOFFTime, ExpBDOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "N'" & paSystemWorkID & "',"
      strSQL &= "N'" & paDeviceID & "',"
      strSQL &= "N'" & paEventBD & "',"
      strSQL &= "N'" & paEventBDType & "',"
      strSQL &= "N'" & paEventBDIndex & "',"
      strSQL &= "N'" & paEventType & "',"
      strSQL &= "N'" & paEventPT & "',"
      strSQL &= "N'" & paEventPTNum & "',"
      strSQL &= "N'" & paEventNum & "',"
      strSQL &= "N'" & paEventExpIndex & "',"
      strSQL &= "N'" & paEventOutputID & "',"
      strSQL &= "N'" & paOutputMode & "',"
      strSQL &= "N'" & paOutputONTime & "',"
      strSQL &= "N'" & paOutputOFFTime & "',"
      strSQL &= "N'" & paOutputOPCount & "',"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "N'" & gLoginID & "',"
      strSQL &= "N'127.0.0.1')"

      Call DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub UpdateEventLocalExpOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventExpIndex As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Output_Local_Exp_Output_Time"
      strSQL &= " SET ExpBDOutputMode = N'" & paOutputMode & "',"
      strSQL &= " ExpBDOutputONTime = N'" & paOutputONTime & "',"
      strSQL &= " ExpBDOutputOFFTime = N'" & paOutputOFFTime & "',"
      strSQL &= " ExpBDOutputOperationCount = N'" & paOutputOPCount & "',"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = N'" & gLoginID & "',"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"
      strSQL &= " WHERE SystemWorkID = N'" & paSystemWorkID & "'"
      strSQL &= " AND DeviceID =N'" & paDeviceID & "'"
      strSQL &= " AND EventBD =N'" & paEventBD & "'"
      strSQL &= " AND EventBDType =N'" & paEventBDType & "'"
      strSQL &= " AND EventBDIndex =N'" & paEventBDIndex & "'"
      strSQL &= " AND EventType =N'" & paEventType & "'"
      strSQL &= " AND EventPT =N'" & paEventPT & "'"
      strSQL &= " AND EventPTNum =N'" & paEventPTNum & "'"
      strSQL &= " AND EventNum =N'" & paEventNum & "'"
      strSQL &= " AND ExpBDIndex =N'" & paEventExpIndex & "'"
      strSQL &= " AND ExpBDOutputID =N'" & paEventOutputID & "'"

      Call DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub

   Public Sub InsertEventGlobalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Global_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventType, EventID, EventNo, GlobalDeviceID, GlobalOutputID, GlobalOutputMode, GlobalOutputONTime, GlobalOutputOFFTime, GlobalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "N'" & strSystemWorkID & "',"
      strSQL &= "N'" & strDeviceID & "',"
      strSQL &= "N'" & strEventType & "',"
      strSQL &= "N'" & strEventID & "',"
      strSQL &= "N'" & strEventNo & "',"
      strSQL &= "N'" & strGlobalDeviceID & "',"
      strSQL &= "N'" & strGlobalOutputID & "',"
      strSQL &= "N'" & strGlobalOutputMode & "',"
      strSQL &= "N'" & strGlobalOutputONTime & "',"
      strSQL &= "N'" & strGlobalOutputOFFTime & "',"
      strSQL &= "N'" & strGlobalOutputOPCount & "',"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "N'" & gLoginID & "',"
      strSQL &= "N'127.0.0.1')"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub UpdateEventGlobalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Global_Output_Time"
      strSQL &= " SET GlobalOutputMode  = N'" & strGlobalOutputMode & "',"
      strSQL &= " GlobalOutputONTime = N'" & strGlobalOutputONTime & "',"
      strSQL &= " GlobalOutputOFFTime = N'" & strGlobalOutputOFFTime & "',"
      strSQL &= " GlobalOutputOperationCount = N'" & strGlobalOutputOPCount & "',"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = N'" & gLoginID & "',"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = N'" & strSystemWorkID & "'"
      strSQL &= " AND DeviceID =N'" & strDeviceID & "'"
      strSQL &= " AND EventType =N'" & strEventType & "'"
      strSQL &= " AND EventID =N'" & strEventID & "'"
      strSQL &= " AND EventNo =N'" & strEventNo & "'"

      strSQL &= " AND GlobalDeviceID =N'" & strGlobalDeviceID & "'"
      strSQL &= " AND GlobalOutputID =N'" & strGlobalOutputID & "'"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub

   Public Sub InsertEventLocalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Input_Local_Link_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, InputStatusType, InputID, LocalOutputID, LocalOutputMode, LocalOutputONTime, LocalOutputOFFTime, LocalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "N'" & strSystemWorkID & "',"
      strSQL &= "N'" & strDeviceID & "',"
      strSQL &= "N'" & strInputStatusType & "',"
      strSQL &= "N'" & strInputID & "',"

      strSQL &= "N'" & strEventOutputID & "',"
      strSQL &= "N'" & strOutputMode & "',"
      strSQL &= "N'" & strOutputONTime & "',"
      strSQL &= "N'" & strOutputOFFTime & "',"
      strSQL &= "N'" & strOutputOPCount & "',"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "N'" & gLoginID & "',"
      strSQL &= "N'127.0.0.1')"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub UpdateEventLocalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Input_Local_Link_Output_Time"
      strSQL &= " SET LocalOutputMode = N'" & strOutputMode & "',"
      strSQL &= " LocalOutputONTime = N'" & strOutputONTime & "',"
      strSQL &= " LocalOutputOFFTime = N'" & strOutputOFFTime & "',"
      strSQL &= " LocalOutputOperationCount = N'" & strOutputOPCount & "',"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = N'" & gLoginID & "',"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = N'" & strSystemWorkID & "'"
      strSQL &= " AND DeviceID =N'" & strDeviceID & "'"
      strSQL &= " AND InputStatusType =N'" & strInputStatusType & "'"
      strSQL &= " AND InputID =N'" & strInputID & "'"
      strSQL &= " AND LocalOutputID =N'" & strEventOutputID & "'"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub InsertEventGlobalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Input_Global_Link_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, InputStatusType, InputID, GlobalDeviceID, GlobalOutputID, GlobalOutputMode, GlobalOutputOnTime, GlobalOutputOFFTime, GlobalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "N'" & strSystemWorkID & "',"
      strSQL &= "N'" & strDeviceID & "',"
      strSQL &= "N'" & strInputStatusType & "',"
      strSQL &= "N'" & strInputID & "',"

      strSQL &= "N'" & strGlobalDeviceID & "',"
      strSQL &= "N'" & strGlobalOutputID & "',"
      strSQL &= "N'" & strGlobalOutputMode & "',"
      strSQL &= "N'" & strGlobalOutputONTime & "',"
      strSQL &= "N'" & strGlobalOutputOFFTime & "',"
      strSQL &= "N'" & strGlobalOutputOPCount & "',"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "N'" & gLoginID & "',"
      strSQL &= "N'127.0.0.1')"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
   Public Sub UpdateEventGlobalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Input_Global_Link_Output_Time"
      strSQL &= " SET GlobalOutputMode  = N'" & strGlobalOutputMode & "',"
      strSQL &= " GlobalOutputOnTime = N'" & strGlobalOutputONTime & "',"
      strSQL &= " GlobalOutputOFFTime = N'" & strGlobalOutputOFFTime & "',"
      strSQL &= " GlobalOutputOperationCount = N'" & strGlobalOutputOPCount & "',"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = N'" & gLoginID & "',"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = N'" & strSystemWorkID & "'"
      strSQL &= " AND DeviceID =N'" & strDeviceID & "'"
      strSQL &= " AND InputStatusType =N'" & strInputStatusType & "'"
      strSQL &= " AND InputID =N'" & strInputID & "'"

      strSQL &= " AND GlobalDeviceID =N'" & strGlobalDeviceID & "'"
      strSQL &= " AND GlobalOutputID =N'" & strGlobalOutputID & "'"

      DatabaseHelper.cmdExcuteNonQuery(strSQL)
   End Sub
End Module
