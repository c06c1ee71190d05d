Imports OleDb

Partial Public Module DeviceInformationManagementFunctions
   ''' <summary>
   ''' Deletes the global link rows of one input whose target output has the given name. The output
   ''' is looked up by OutputName alone, with no system filter, so each output row with that name
   ''' yields its own DELETE against paSystemWorkID; two outputs with the same name on two devices
   ''' mean two deletes, each keyed on its own DeviceID and OutputID.
   ''' </summary>
   Public Sub RemoveEventGlobalLinkOutput(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paOutputID As String, ByVal paOutputName As String, ByVal paInputStatusType As String, ByVal paInputID As String)
      '=======================================
      'REMOVE DEVICE EVENT GLOBAL LINK OUTPUT
      '=======================================
      Dim strSQL As String

      Dim drOutputReader As OleDbDataReader
      Dim strRetSystemWorkID As String = "" 'SYSTEM TEMP ID
      Dim strRetGlobalDeviceID As String = ""
      Dim strRetGlobalOutputID As String = "" 'OUTPUT ID

      strRetGlobalDeviceID = ""
      strRetGlobalOutputID = ""


      ' The name is bound as a parameter, not joined into the SQL text. When the helper returns
      ' Nothing, the method ends without deleting anything.
      drOutputReader = DatabaseHelper.cmdExcuteReader("SELECT * FROM System_Device_Output WHERE OutputName = ?", paOutputName)
      If Not drOutputReader Is Nothing Then

         While drOutputReader.Read = True
            strRetSystemWorkID = Trim(drOutputReader.Item("SystemWorkID").ToString)
            ' The round trip through CInt turns the stored text into plain number form, so " 007"
            ' becomes "7" and matches rows keyed on "7". An empty or non-numeric value makes CInt
            ' throw, which stops the loop partway and leaves the earlier deletes done.
            strRetGlobalDeviceID = CStr(CInt(Trim(drOutputReader.Item("DeviceID").ToString)))
            strRetGlobalOutputID = CStr(CInt(Trim(drOutputReader.Item("OutputID").ToString)))

            ' Six keys narrow the delete to one source input and one target output. The caller's
            ' device and input identify the source, and the IDs read from the output row identify
            ' the target.
            strSQL = "DELETE FROM System_Device_Event_Input_Global_Link_Output_Time"
            strSQL &= " WHERE SystemWorkID = ?"
            strSQL &= " AND DeviceID =?"
            strSQL &= " AND InputStatusType =?"
            strSQL &= " AND InputID =?"
            strSQL &= " AND GlobalDeviceID =?" 'Global Device ID
            strSQL &= " AND GlobalOutputID =?" 'Global Output ID

            ' Each question mark is filled by position, so the arguments must follow the order of
            ' the WHERE clause, with the looked-up global device and output IDs last.
            DatabaseHelper.cmdExcuteNonQuery(strSQL, paSystemWorkID, paDeviceID, paInputStatusType, paInputID, strRetGlobalDeviceID, strRetGlobalOutputID)

         End While

         drOutputReader.Close()

      End If

   End Sub
   ''' <summary>
   ''' Adds one local output timing row for one event of one device. Mode, times and count are
   ''' stored as the given text with no range check. This method only inserts;
   ''' UpdateEventLocalOutput changes an existing row.
   ''' </summary>
   Public Sub InsertEventLocalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Local_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventType, EventID, EventNo, LocalOutputID, LocalOutputMode, LocalOutputONTime, LocalOutputOFFTime, LocalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      ' The update time is written into the SQL text as a literal from the local clock, so it is
      ' not a parameter and takes no argument slot. The source IP is also a fixed literal, not a
      ' caller value.
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "?,"
      strSQL &= "N'127.0.0.1')"

      ' Eleven arguments fill the question marks in column order. gLoginID comes last and lands in
      ' LastUpdateLoginID, because the timestamp between it and the operation count is a literal.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strSystemWorkID, strDeviceID, strEventType, strEventID, strEventNo, strEventOutputID, strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount, gLoginID)
   End Sub
   ''' <summary>
   ''' Rewrites the mode, times and count of the row matching system, device, event type, event ID,
   ''' event number and output. If no row has these six keys, the statement changes nothing and no
   ''' row is added.
   ''' </summary>
   Public Sub UpdateEventLocalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Local_Output_Time"
      strSQL &= " SET LocalOutputMode = ?,"
      strSQL &= " LocalOutputONTime = ?,"
      strSQL &= " LocalOutputOFFTime = ?,"
      strSQL &= " LocalOutputOperationCount = ?,"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = ?,"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      ' The six WHERE keys are the first six columns InsertEventLocalOutput writes, so the same
      ' key arguments find the row it added.
      strSQL &= " WHERE SystemWorkID = ?"
      strSQL &= " AND DeviceID =?"
      strSQL &= " AND EventType =?"
      strSQL &= " AND EventID =?"
      strSQL &= " AND EventNo =?"
      strSQL &= " AND LocalOutputID =?"

      ' The argument order differs from the signature order. The four SET values and gLoginID come
      ' first, then the six keys, because that is the order of the question marks in the
      ' statement; swapping them would compare timing values against key columns and write keys
      ' into timing columns.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount, gLoginID, strSystemWorkID, strDeviceID, strEventType, strEventID, strEventNo, strEventOutputID)
   End Sub

   ''' <summary>
   ''' Adds timing for a main-board local output, keyed by board, board type and index, event type,
   ''' point, point number and event number. The first fourteen question marks take the signature in
   ''' order, and gLoginID fills the one after the timestamp.
   ''' </summary>
   Public Sub InsertEventLocalMainOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Output_Local_Main_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventBD, EventBDType, EventBDIndex, EventType, EventPT, EventPTNum, EventNum, LocalOutputID, LocalOutputMode, LocalOutputONTime, LocalOutputOFFTime, LocalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "?,"
      strSQL &= "N'127.0.0.1')"

      ' Fifteen arguments: fourteen before the timestamp literal and gLoginID after it.
      Call DatabaseHelper.cmdExcuteNonQuery(strSQL, paSystemWorkID, paDeviceID, paEventBD, paEventBDType, paEventBDIndex, paEventType, paEventPT, paEventPTNum, paEventNum, paEventOutputID, paOutputMode, paOutputONTime, paOutputOFFTime, paOutputOPCount, gLoginID)
   End Sub
   ''' <summary>
   ''' Updates only the row whose ten keys, SystemWorkID through LocalOutputID, all equal the
   ''' arguments. A row that differs in any one key is left unchanged.
   ''' </summary>
   Public Sub UpdateEventLocalMainOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Output_Local_Main_Output_Time"
      strSQL &= " SET LocalOutputMode = ?,"
      strSQL &= " LocalOutputONTime = ?,"
      strSQL &= " LocalOutputOFFTime = ?,"
      strSQL &= " LocalOutputOperationCount = ?,"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = ?,"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"
      strSQL &= " WHERE SystemWorkID = ?"
      strSQL &= " AND DeviceID =?"
      strSQL &= " AND EventBD =?"
      strSQL &= " AND EventBDType =?"
      strSQL &= " AND EventBDIndex =?"
      strSQL &= " AND EventType =?"
      strSQL &= " AND EventPT =?"
      strSQL &= " AND EventPTNum =?"
      strSQL &= " AND EventNum =?"
      strSQL &= " AND LocalOutputID =?"

      ' The SET values and gLoginID come first, then the ten keys in WHERE order, fifteen in all.
      ' This differs from the signature, where the keys come first.
      Call DatabaseHelper.cmdExcuteNonQuery(strSQL, paOutputMode, paOutputONTime, paOutputOFFTime, paOutputOPCount, gLoginID, paSystemWorkID, paDeviceID, paEventBD, paEventBDType, paEventBDIndex, paEventType, paEventPT, paEventPTNum, paEventNum, paEventOutputID)
   End Sub
   ''' <summary>
   ''' Adds timing for an output on an expansion board. The row has the main-output keys plus an
   ''' expansion board index, and the timing columns carry the ExpBD prefix.
   ''' </summary>
   Public Sub InsertEventLocalExpOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventExpIndex As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Output_Local_Exp_Output_Time"
      ' paEventExpIndex is stored in ExpBDIndex and paEventOutputID in ExpBDOutputID, while mode,
      ' times and count go to the ExpBDOutput columns. Parameter names and column names therefore
      ' do not match one to one.
      strSQL &= " (SystemWorkID, DeviceID, EventBD, EventBDType, EventBDIndex, EventType, EventPT, EventPTNum, EventNum, ExpBDIndex, ExpBDOutputID, ExpBDOutputMode, ExpBDOutputONTime, ExpBDOutputOFFTime, ExpBDOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "?,"
      strSQL &= "N'127.0.0.1')"

      ' Sixteen arguments: fifteen question marks before the timestamp literal and gLoginID after
      ' it.
      Call DatabaseHelper.cmdExcuteNonQuery(strSQL, paSystemWorkID, paDeviceID, paEventBD, paEventBDType, paEventBDIndex, paEventType, paEventPT, paEventPTNum, paEventNum, paEventExpIndex, paEventOutputID, paOutputMode, paOutputONTime, paOutputOFFTime, paOutputOPCount, gLoginID)
   End Sub
   ''' <summary>
   ''' Uses the same eleven keys as InsertEventLocalExpOutputTime, ending with the expansion board
   ''' index and output ID, and rewrites only the four ExpBD timing columns and the audit fields.
   ''' </summary>
   Public Sub UpdateEventLocalExpOutputTime(ByVal paSystemWorkID As String, ByVal paDeviceID As String, ByVal paEventBD As String, ByVal paEventBDType As String, ByVal paEventBDIndex As String, ByVal paEventType As String, ByVal paEventPT As String, ByVal paEventPTNum As String, ByVal paEventNum As String, ByVal paEventExpIndex As String, ByVal paEventOutputID As String, ByVal paOutputMode As String, ByVal paOutputONTime As String, ByVal paOutputOFFTime As String, ByVal paOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Output_Local_Exp_Output_Time"
      strSQL &= " SET ExpBDOutputMode = ?,"
      strSQL &= " ExpBDOutputONTime = ?,"
      strSQL &= " ExpBDOutputOFFTime = ?,"
      strSQL &= " ExpBDOutputOperationCount = ?,"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = ?,"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"
      strSQL &= " WHERE SystemWorkID = ?"
      strSQL &= " AND DeviceID =?"
      strSQL &= " AND EventBD =?"
      strSQL &= " AND EventBDType =?"
      strSQL &= " AND EventBDIndex =?"
      strSQL &= " AND EventType =?"
      strSQL &= " AND EventPT =?"
      strSQL &= " AND EventPTNum =?"
      strSQL &= " AND EventNum =?"
      strSQL &= " AND ExpBDIndex =?"
      strSQL &= " AND ExpBDOutputID =?"

      ' The four SET values and gLoginID fill the first five question marks, and the eleven keys
      ' follow in WHERE order, sixteen in all.
      Call DatabaseHelper.cmdExcuteNonQuery(strSQL, paOutputMode, paOutputONTime, paOutputOFFTime, paOutputOPCount, gLoginID, paSystemWorkID, paDeviceID, paEventBD, paEventBDType, paEventBDIndex, paEventType, paEventPT, paEventPTNum, paEventNum, paEventExpIndex, paEventOutputID)
   End Sub

   ''' <summary>
   ''' Adds timing for an output on another device that an event switches. The row pairs the source
   ''' event keys with the target GlobalDeviceID and GlobalOutputID.
   ''' </summary>
   Public Sub InsertEventGlobalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Global_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, EventType, EventID, EventNo, GlobalDeviceID, GlobalOutputID, GlobalOutputMode, GlobalOutputONTime, GlobalOutputOFFTime, GlobalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "?,"
      strSQL &= "N'127.0.0.1')"

      ' Twelve arguments: eleven column values in signature order, then gLoginID for the slot
      ' after the timestamp.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strSystemWorkID, strDeviceID, strEventType, strEventID, strEventNo, strGlobalDeviceID, strGlobalOutputID, strGlobalOutputMode, strGlobalOutputONTime, strGlobalOutputOFFTime, strGlobalOutputOPCount, gLoginID)
   End Sub
   ''' <summary>
   ''' Finds the row by seven keys, the source event's five plus the target device and output, and
   ''' rewrites its mode, times and count. With no match, nothing changes and no row is added.
   ''' </summary>
   Public Sub UpdateEventGlobalOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strEventType As String, ByVal strEventID As String, ByVal strEventNo As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Global_Output_Time"
      strSQL &= " SET GlobalOutputMode  = ?,"
      strSQL &= " GlobalOutputONTime = ?,"
      strSQL &= " GlobalOutputOFFTime = ?,"
      strSQL &= " GlobalOutputOperationCount = ?,"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = ?,"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = ?"
      strSQL &= " AND DeviceID =?"
      strSQL &= " AND EventType =?"
      strSQL &= " AND EventID =?"
      strSQL &= " AND EventNo =?"

      strSQL &= " AND GlobalDeviceID =?"
      strSQL &= " AND GlobalOutputID =?"

      ' The SET values and gLoginID come first, then the seven keys, twelve in all, so the call
      ' order differs from the signature order.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strGlobalOutputMode, strGlobalOutputONTime, strGlobalOutputOFFTime, strGlobalOutputOPCount, gLoginID, strSystemWorkID, strDeviceID, strEventType, strEventID, strEventNo, strGlobalDeviceID, strGlobalOutputID)
   End Sub

   ''' <summary>
   ''' Adds timing for a same-device output linked to an input state. The key is input status type,
   ''' input ID and local output ID, with no event type or number.
   ''' </summary>
   Public Sub InsertEventLocalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Input_Local_Link_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, InputStatusType, InputID, LocalOutputID, LocalOutputMode, LocalOutputONTime, LocalOutputOFFTime, LocalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "?,"
      strSQL &= "N'127.0.0.1')"

      ' Ten arguments: nine in signature order, then gLoginID.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strSystemWorkID, strDeviceID, strInputStatusType, strInputID, strEventOutputID, strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount, gLoginID)
   End Sub
   ''' <summary>
   ''' Matches on five keys: system, device, input status type, input ID and local output ID.
   ''' </summary>
   Public Sub UpdateEventLocalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strEventOutputID As String, ByVal strOutputMode As String, ByVal strOutputONTime As String, ByVal strOutputOFFTime As String, ByVal strOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Input_Local_Link_Output_Time"
      strSQL &= " SET LocalOutputMode = ?,"
      strSQL &= " LocalOutputONTime = ?,"
      strSQL &= " LocalOutputOFFTime = ?,"
      strSQL &= " LocalOutputOperationCount = ?,"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = ?,"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = ?"
      strSQL &= " AND DeviceID =?"
      strSQL &= " AND InputStatusType =?"
      strSQL &= " AND InputID =?"
      strSQL &= " AND LocalOutputID =?"

      ' The four SET values and gLoginID come first, then the five keys, ten in all.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strOutputMode, strOutputONTime, strOutputOFFTime, strOutputOPCount, gLoginID, strSystemWorkID, strDeviceID, strInputStatusType, strInputID, strEventOutputID)
   End Sub
   ''' <summary>
   ''' Adds an input-to-other-device link row with the same six keys that
   ''' RemoveEventGlobalLinkOutput deletes by: system, device, input status type, input ID, and the
   ''' target global device and output.
   ''' </summary>
   Public Sub InsertEventGlobalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "INSERT INTO System_Device_Event_Input_Global_Link_Output_Time"
      strSQL &= " (SystemWorkID, DeviceID, InputStatusType, InputID, GlobalDeviceID, GlobalOutputID, GlobalOutputMode, GlobalOutputOnTime, GlobalOutputOFFTime, GlobalOutputOperationCount, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
      strSQL &= " VALUES("

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"

      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "?,"
      strSQL &= "N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= "?,"
      strSQL &= "N'127.0.0.1')"

      ' Eleven arguments: ten in signature order, then gLoginID after the timestamp literal.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strSystemWorkID, strDeviceID, strInputStatusType, strInputID, strGlobalDeviceID, strGlobalOutputID, strGlobalOutputMode, strGlobalOutputONTime, strGlobalOutputOFFTime, strGlobalOutputOPCount, gLoginID)
   End Sub
   ''' <summary>
   ''' Finds the row by the six link keys and rewrites only its timing and audit columns. A link
   ''' whose target changes must be removed and inserted again, because the target IDs are keys
   ''' here, not SET values.
   ''' </summary>
   Public Sub UpdateEventGlobalLinkOutput(ByVal strSystemWorkID As String, ByVal strDeviceID As String, ByVal strInputStatusType As String, ByVal strInputID As String, ByVal strGlobalDeviceID As String, ByVal strGlobalOutputID As String, ByVal strGlobalOutputMode As String, ByVal strGlobalOutputONTime As String, ByVal strGlobalOutputOFFTime As String, ByVal strGlobalOutputOPCount As String)
      Dim strSQL As String

      strSQL = "UPDATE System_Device_Event_Input_Global_Link_Output_Time"
      strSQL &= " SET GlobalOutputMode  = ?,"
      strSQL &= " GlobalOutputOnTime = ?,"
      strSQL &= " GlobalOutputOFFTime = ?,"
      strSQL &= " GlobalOutputOperationCount = ?,"
      strSQL &= " LastUpdateDateTime = N'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
      strSQL &= " LastUpdateLoginID = ?,"
      strSQL &= " LastUpdateIP = N'192.0.0.1'"

      strSQL &= " WHERE SystemWorkID = ?"
      strSQL &= " AND DeviceID =?"
      strSQL &= " AND InputStatusType =?"
      strSQL &= " AND InputID =?"

      strSQL &= " AND GlobalDeviceID =?"
      strSQL &= " AND GlobalOutputID =?"

      ' The SET values and gLoginID come first, then the six keys in WHERE order, eleven in all.
      DatabaseHelper.cmdExcuteNonQuery(strSQL, strGlobalOutputMode, strGlobalOutputONTime, strGlobalOutputOFFTime, strGlobalOutputOPCount, gLoginID, strSystemWorkID, strDeviceID, strInputStatusType, strInputID, strGlobalDeviceID, strGlobalOutputID)
   End Sub
End Module
