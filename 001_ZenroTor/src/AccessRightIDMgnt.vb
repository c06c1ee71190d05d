' Makes sure a catch-all access right with ID 000 exists in Data_AccessRight_Master, and records
' door and reader combinations under that right in Data_AccessRight_Detail. The right's name comes
' from the "All" column of the CommonItem table in the language XML file. Each routine first runs
' a scalar SELECT to see whether a row exists, then builds and runs INSERT or UPDATE text by
' string concatenation. Every caller-supplied value passes through SqlText so quotes cannot end
' the literal early. Rows are stamped with the current time and Common.gLoginID.
Imports System.Data.SqlClient
Imports System.Management
Imports System.Security.Cryptography
Module AccessRightIDMgnt
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Sub CheckAccessRightMaster_ID_ALL()
		Dim strAccessRightName As String
		Dim ds As DataSet
		Dim dtb As DataTable
		Dim drw As DataRow
		Dim obj As Object
		Dim Xmlpath As String = ""
		Dim insertCmmd As String

		ds = New DataSet
		dtb = New DataTable
		' "ALL" remains the name if the language file has no CommonItem table; if that table has
		' several rows, the last row's value wins.
		strAccessRightName = "ALL"

		Xmlpath = Application.StartupPath & "/" & Common.gLanguage
		ds = XmlHelper.ReadXMLFile(Xmlpath)
		Cursor.Current = Cursors.WaitCursor
		For Each dtb In ds.Tables
			For Each drw In dtb.Rows
				If (dtb.TableName = "CommonItem") Then
					strAccessRightName = drw("All").ToString.Trim
				End If
			Next
		Next

		' Kiem tra dã cở trong co so du lieu chua ???

		obj = Nothing
		' Only the presence of a returned value matters here; the value itself is never used.
		obj = DatabaseHelper.cmdExcuteScalar("SELECT * FROM Data_AccessRight_Master WHERE AccessRightID = N'000'")

		If (obj = Nothing) Then
			' Chua ton tai
			insertCmmd = "INSERT INTO Data_AccessRight_Master"
			insertCmmd += " (AccessRightID, AccessRightName, AccessRightMemo, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
			insertCmmd += " VALUES("
			insertCmmd += "N'" + "000" + "',"							' 00. AccessRightID
			insertCmmd += "N'" + SqlText(strAccessRightName) + "',"				' 01. AccessRightName
			insertCmmd += "N'" + "" + "',"								' 02. AccessRightMemo
			' The time is written as text in 24-hour form, so 9:05:03 PM becomes 21:05:03.
			insertCmmd += "N'" + Format(Now, "yyyy-MM-dd HH:mm:ss") + "',"	' 03. LastUpdateDateTime
			insertCmmd += "N'" + SqlText(Common.gLoginID) + "',"							' 04. LastUpdateLoginID
			' The master row gets the fixed loopback address, while detail rows record
			' Common.gLocalIP.
			insertCmmd += "N'" + "127.0.0.1" + "')"							' 05. LastUpdateIP

			Call DatabaseHelper.cmdExcuteNonQuery(insertCmmd)

		Else
			' Da ton tai

		End If
	End Sub

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Sub AddDoorToAccessRightDetail_ID_ALL(ByVal paSystemWorkID As String, _
												 ByVal paDeviceID As String, _
												 ByVal paDoorID As String, _
												 ByVal paReaderID As String, _
												 ByVal paTimescheduleID As String)
		Dim sql As String
		Dim obj As Object

		' A row is matched on right 000 plus the system, device, door and reader IDs;
		' TimescheduleID plays no part in the match.
		sql = "SELECT * FROM Data_AccessRight_Detail"
		sql += " WHERE AccessRightID = N'000' AND "
		sql += "                 SystemWorkID = N'" + SqlText(paSystemWorkID) + "'"
		sql += " AND DeviceID = N'" + SqlText(paDeviceID) + "'"
		sql += " AND DoorID = N'" + SqlText(paDoorID) + "'"
		sql += " AND ReaderID = N'" + SqlText(paReaderID) + "'"


		obj = Nothing
		obj = DatabaseHelper.cmdExcuteScalar(sql)

		If (obj = Nothing) Then
			' Chua ton tai
			' Insert
			sql = "INSERT INTO Data_AccessRight_Detail"
			sql += " (AccessRightID, SystemWorkID, DeviceID, DoorID, ReaderID, TimescheduleID, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"

			sql += " VALUES("
			sql += "N'" + "000" + "',"										' 00. AccessRightID
			sql += "N'" + SqlText(paSystemWorkID) + "',"									' 01. SystemWorkID
			sql += "N'" + SqlText(paDeviceID) + "',"										' 02. DeviceID
			sql += "N'" + SqlText(paDoorID) + "',"											' 03. DoorID
			sql += "N'" + SqlText(paReaderID) + "',"										' 04. ReaderID
			' Inserted rows always get schedule "0" rather than the value passed in
			' paTimescheduleID.
			sql += "N'" + "0" + "',"										' 05. TimescheduleID
			sql += "N'" + Format(Now, "yyyy-MM-dd HH:mm:ss") + "',"	' 06. LastUpdateDateTime
			sql += "N'" + SqlText(Common.gLoginID) + "',"										' 07. LastUpdateLoginID
			sql += "N'" + SqlText(Common.gLocalIP) + "')"											' 08. LastUpdateIP

		Else
			' Da ton tai
			sql = "UPDATE Data_AccessRight_Detail"
			sql += " SET AccessRightID = N'" + "000" + "',"					' 00. AccessRightID
			sql += "         SystemWorkID = N'" + SqlText(paSystemWorkID) + "',"				' 01. SystemWorkID
			sql += "         DeviceID = N'" + SqlText(paDeviceID) + "',"						' 02. DeviceID
			sql += "         DoorID = N'" + SqlText(paDoorID) + "',"							' 03. DoorID
			sql += "         ReaderID = N'" + SqlText(paReaderID) + "',"							' 04. ReaderID
			sql += "         TimescheduleID = N'" + "0" + "'"						' 05. TimescheduleID

			sql += " WHERE AccessRightID = N'" + "000" + "'"			' 00. AccessRightID
			sql += "      AND SystemWorkID = N'" + SqlText(paSystemWorkID) + "'"		' 01. SystemWorkID
			sql += "      AND DeviceID = N'" + SqlText(paDeviceID) + "'"					' 02. DeviceID
			sql += "      AND DoorID = N'" + SqlText(paDoorID) + "'"					' 03. DoorID
			sql += "      AND ReaderID = N'" + SqlText(paReaderID) + "'"					' 04. ReaderID

		End If

		' Both branches end here, so exactly one INSERT or UPDATE statement runs per call.
		Call DatabaseHelper.cmdExcuteNonQuery(sql)
	End Sub

	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	' Doubles single quotes so a value stays inside its SQL string literal
	Private Function SqlText(ByVal value As String) As String
		' A Nothing value becomes an empty string, so callers get an empty literal N'' instead of
		' an error.
		If value Is Nothing Then
			Return ""
		End If
		' For example, O'Brien becomes O''Brien, which SQL Server reads back as O'Brien.
		Return value.Replace("'", "''")
	End Function
End Module
