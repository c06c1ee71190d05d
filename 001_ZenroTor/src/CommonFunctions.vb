Imports System.Net
Imports System.Net.Sockets
Imports DevExpress.XtraEditors
Imports OleDb
Imports ZenroTor.Common
Imports ZenroTor.modLicense

''' <summary>
''' Holds shared lookup and login helpers for an access-control database, with message texts loaded
''' from language XML files. CheckLogin is the entry point: it reads Setup.xml, loads the language
''' file into the module's message fields, fills the database globals, runs the license and client
''' checks, and then compares the password. Most lookups send one scalar query, built as text with
''' values escaped by QuoteText. They pick the table by a string key and return an empty string when
''' nothing usable comes back. Other callers read the public gMsg fields after a language load has
''' run.
''' </summary>
Public Module CommonFunctions
    ''' <summary>
    ''' Message texts taken from the LoginFormMessage table of the language file; CheckLogin shows
    ''' them for an unknown user, a wrong password and a failed client-connection check.
    ''' </summary>
    Dim msg0006, msg0007, msg0024 As String
    ''' <summary>
    ''' Message texts from the commonMessage and CardHolderFormMessage tables; they stay Nothing
    ''' until LoadLanguageXml has run.
    ''' </summary>
    Public gMsg0901, gMsg0902, gMsg0903, gMsg0904, gMsg0905, gMsg0906, gMsg9701 As String
    ''' <summary>
    ''' Walks every table and row of the language file and copies trimmed column values into the
    ''' message fields by table name. If a table has several rows, the last row wins. A row without
    ''' one of the expected columns makes DataRow.Item throw, and the exception passes to the
    ''' caller.
    ''' </summary>
    Private Sub LoadLanguageXml(ByVal strLanguageFile As String)
        Dim StrPathFile As String = ""
        Dim m_dsfile As New DataSet
        Dim m_dtTable As New DataTable
        Dim dsTblName As String

        ' The file name is joined to the executable's folder, so strLanguageFile must be a bare
        ' file name relative to that folder.
        StrPathFile = Application.StartupPath + "/" + strLanguageFile
        m_dsfile = ReadXMLFile(StrPathFile)
        For Each m_dtTable In m_dsfile.Tables
            For Each r As DataRow In m_dtTable.Rows
                dsTblName = m_dtTable.TableName
                If dsTblName = "common" Then
                    strLanguageFile = Replace(strLanguageFile, "Lang_", "")
                ElseIf dsTblName = "commonMessage" Then
                    gMsg0901 = r.Item("msg0901").ToString.Trim
                    gMsg0902 = r.Item("msg0902").ToString.Trim
                    gMsg0903 = r.Item("msg0903").ToString.Trim
                    gMsg0904 = r.Item("msg0904").ToString.Trim
                    gMsg0905 = r.Item("msg0905").ToString.Trim
                    gMsg0906 = r.Item("msg0906").ToString.Trim
                ElseIf dsTblName = "LoginFormMessage" Then
                    msg0006 = r.Item("msg0006").ToString.Trim
                    msg0007 = r.Item("msg0007").ToString.Trim
                    msg0024 = r.Item("msg0024").ToString.Trim
                ElseIf dsTblName = "CardHolderFormMessage" Then
                    gMsg9701 = r.Item("msg9701").ToString.Trim
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside an N'...' SQL literal, e.g. O'Neil
    ''' becomes O''Neil.
    ''' </summary>
    Private Function QuoteText(ByVal paValue As String) As String
        Return Replace(paValue, "'", "''")
    End Function
    ''' <summary>
    ''' Resolves the machine's own host name and returns the first IPv4 address in list order. IPv6
    ''' entries are skipped, and "" is returned when the host has no IPv4 address.
    ''' </summary>
    Public Function getLocalIPAddress() As String
        Dim i As Integer
        Dim localIP As String = ""
        Dim host As IPHostEntry = Dns.GetHostEntry(Dns.GetHostName())
        For i = 0 To host.AddressList.Length - 1
            If host.AddressList(i).AddressFamily = AddressFamily.InterNetwork Then
                localIP = host.AddressList(i).ToString()
                Exit For
            End If
        Next
        Return localIP
    End Function
#Region "GetID"
    ''' <summary>
    ''' Turns a display name into its ID, choosing the table and column by the paTable key.
    ''' paDeviceID only narrows the keys whose rows belong to a device (Door, Reader, Input, Output,
    ''' DoorID, ReaderInOut); the other keys match on the name alone. An unknown key sends no query
    ''' and yields "".
    ''' </summary>
    Public Function getID(ByVal paDeviceID As String, ByVal paName As String, ByVal paTable As String) As String
        Dim tmpObject As Object = Nothing
        If paTable = "Device" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device WHERE DeviceName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Door" Then
            tmpObject = cmdExcuteScalar("SELECT DoorID FROM System_Device_Door WHERE DeviceID = N'" & QuoteText(paDeviceID) & "' AND DoorName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Reader" Then
            tmpObject = cmdExcuteScalar("SELECT ReaderID FROM System_Device_Reader WHERE DeviceID = N'" & QuoteText(paDeviceID) & "' AND ReaderName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Input" Then
            tmpObject = cmdExcuteScalar("SELECT InputID FROM System_Device_Input WHERE DeviceID = N'" & QuoteText(paDeviceID) & "' AND InputName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Output" Then
            tmpObject = cmdExcuteScalar("SELECT OutputID FROM System_Device_Output WHERE DeviceID = N'" & QuoteText(paDeviceID) & "' AND OutputName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Timeschedule" Then
            tmpObject = cmdExcuteScalar("SELECT TimescheduleID FROM System_Timeschedule_Master WHERE TimescheduleName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Company" Then
            tmpObject = cmdExcuteScalar("SELECT CompanyID FROM Data_Company WHERE CompanyName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Department" Then
            tmpObject = cmdExcuteScalar("SELECT DepartmentID FROM Data_Department WHERE DepartmentName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Title" Then
            tmpObject = cmdExcuteScalar("SELECT TitleID FROM Data_Title WHERE TitleName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "AccessRight" Then
            tmpObject = cmdExcuteScalar("SELECT AccessRightID FROM Data_AccessRight_Master WHERE AccessRightName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "EntryReader" Then
            ' EntryReader and ExitReader look up a door by name alone, across all devices, and
            ' return its reader column rather than an ID.
            tmpObject = cmdExcuteScalar("SELECT DoorEntryReader from System_Device_Door where DoorName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "ExitReader" Then
            tmpObject = cmdExcuteScalar("SELECT DoorExitReader from System_Device_Door where DoorName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Holiday" Then
            tmpObject = cmdExcuteScalar("SELECT HolidayID from System_Holiday_Master where HolidayName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "DoorID" Then
            ' For the DoorID key, paName holds a reader value that is matched against either the
            ' entry or the exit reader column of the device's doors.
            tmpObject = cmdExcuteScalar("SELECT DoorID FROM System_Device_Door WHERE DeviceID = N'" & QuoteText(paDeviceID) & "' AND (DoorEntryReader = N'" & QuoteText(paName) & "' OR DoorExitReader = N'" & QuoteText(paName) & "')")
        ElseIf paTable = "ReaderInOut" Then
            ' For ReaderInOut, paName carries a ReaderID, not a name.
            tmpObject = cmdExcuteScalar("SELECT ReaderInOut FROM System_Device_Reader WHERE DeviceID = N'" & QuoteText(paDeviceID) & "' AND ReaderID = N'" & QuoteText(paName) & "'")
        End If
        Try
            ' A missing time schedule gives "0" instead of "", so callers get a numeric default
            ' for that key only. Because = against Nothing is late-bound here, an empty-string
            ' result also counts as no match.
            If tmpObject = Nothing And paTable = "Timeschedule" Then Return "0"
            If tmpObject = Nothing Then
                Return ""
            Else
                Return tmpObject.ToString
            End If
        Catch
            Return ""
        End Try
    End Function
#End Region
#Region "GetName"
    ''' <summary>
    ''' Reverse of getID: turns an ID into its name with the same key scheme. The Device key uses
    ''' paDeviceID and ignores paID. Area and Floor return a door's location columns instead of a
    ''' name. An unknown key or no match yields "".
    ''' </summary>
    Public Function getName(ByVal paDeviceID As String, ByVal paID As String, ByVal paTable As String) As String
        Dim tmpObject As Object = Nothing
        If paTable = "Device" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceName FROM System_Device WHERE DeviceID = N'" & QuoteText(paDeviceID) & "'")
        ElseIf paTable = "Door" Then
            tmpObject = cmdExcuteScalar("SELECT DoorName FROM System_Device_Door WHERE DeviceID =N'" & QuoteText(paDeviceID) & "' AND DoorID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Reader" Then
            tmpObject = cmdExcuteScalar("SELECT ReaderName FROM System_Device_Reader WHERE DeviceID =N'" & QuoteText(paDeviceID) & "' AND ReaderID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Input" Then
            tmpObject = cmdExcuteScalar("SELECT InputName FROM System_Device_Input WHERE DeviceID =N'" & QuoteText(paDeviceID) & "' AND InputID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Output" Then
            tmpObject = cmdExcuteScalar("SELECT OutputName FROM System_Device_Output WHERE DeviceID =N'" & QuoteText(paDeviceID) & "' AND OutputID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Timeschedule" Then
            tmpObject = cmdExcuteScalar("SELECT TimescheduleName FROM System_Timeschedule_Master WHERE TimescheduleID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Company" Then
            tmpObject = cmdExcuteScalar("SELECT CompanyName FROM Data_Company WHERE CompanyID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Department" Then
            tmpObject = cmdExcuteScalar("SELECT DepartmentName  FROM Data_Department WHERE DepartmentID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Title" Then
            tmpObject = cmdExcuteScalar("SELECT TitleName  FROM Data_Title WHERE  TitleID= N'" & QuoteText(paID) & "'")
        ElseIf paTable = "AccessRight" Then
            tmpObject = cmdExcuteScalar("SELECT AccessRightName  FROM Data_AccessRight_Master WHERE AccessRightID  = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Holiday" Then
            tmpObject = cmdExcuteScalar("SELECT HolidayName FROM System_Holiday_Master where HolidayID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Area" Then
            tmpObject = cmdExcuteScalar("SELECT DoorLocationArea FROM System_Device_Door where DeviceID = N'" & QuoteText(paDeviceID) & "' AND DoorID = N'" & QuoteText(paID) & "'")
        ElseIf paTable = "Floor" Then
            tmpObject = cmdExcuteScalar("SELECT DoorLocationFloor FROM System_Device_Door where DeviceID = N'" & QuoteText(paDeviceID) & "' AND DoorID = N'" & QuoteText(paID) & "'")
        End If
        Try
            If tmpObject = Nothing Then
                Return ""
            Else
                Return tmpObject.ToString
            End If
        Catch
            Return ""
        End Try
    End Function
#End Region
#Region "GetDeviceID"
    ''' <summary>
    ''' Finds the owning device of a component by its name, or of a device by its address when the
    ''' key is DeviceIP, in which case paName holds the IP text. Names are matched without device
    ''' scope, so a name shared by several devices gives whatever single value the scalar query
    ''' returns.
    ''' </summary>
    Public Function getDeviceID(ByVal paName As String, ByVal paTable As String) As String
        Dim tmpObject As Object = Nothing
        If paTable = "Device" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device WHERE DeviceName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Door" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device_Door WHERE DoorName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Reader" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device_Reader WHERE ReaderName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Input" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device_Input WHERE InputName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "Output" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device_Output WHERE OutputName = N'" & QuoteText(paName) & "'")
        ElseIf paTable = "DeviceIP" Then
            tmpObject = cmdExcuteScalar("SELECT DeviceID FROM System_Device WHERE DeviceIP = N'" & QuoteText(paName) & "'")
        End If
        Try
            If tmpObject = Nothing Then
                Return ""
            Else
                Return tmpObject.ToString
            End If
        Catch
            Return ""
        End Try
    End Function
#End Region
#Region "GetSystemWorkID"
    ''' <summary>
    ''' Only the DeviceIP key is handled; any other key sends no query and returns "".
    ''' </summary>
    Public Function getSystemWorkID(ByVal paName As String, ByVal paTable As String) As String
        Dim tmpObject As Object = Nothing
        If paTable = "DeviceIP" Then
            tmpObject = cmdExcuteScalar("SELECT SystemWorkID FROM System_Device WHERE DeviceIP = N'" & QuoteText(paName) & "'")
        End If
        Try
            If tmpObject = Nothing Then
                Return ""
            Else
                Return tmpObject.ToString
            End If
        Catch
            Return ""
        End Try
    End Function
#End Region
#Region "GetFieldValue"
    ''' <summary>
    ''' Builds "SELECT field FROM table WHERE column = N'value'". Only the condition value is
    ''' escaped; field, table and column go in verbatim and must be valid identifiers. Example:
    ''' ("DoorName", "System_Device_Door", "DoorID", "3") gives SELECT DoorName FROM
    ''' System_Device_Door WHERE DoorID = N'3'.
    ''' </summary>
    Public Function getFieldValue(ByVal paFIELD As String, ByVal paTABLE As String, ByVal paWHERE As String, ByVal paCONDITION As String) As String
        Dim tmpObject As Object = Nothing
        Dim sqlStr As String
        sqlStr = "SELECT " + paFIELD + " FROM " + paTABLE + " WHERE " + paWHERE + " = N'" + QuoteText(paCONDITION) + "'"
        tmpObject = cmdExcuteScalar(sqlStr)
        Try
            If tmpObject = Nothing Then
                Return ""
            Else
                Return tmpObject.ToString
            End If
        Catch
            Return ""
        End Try
    End Function
#End Region
#Region "Get FieldValue Where paSentense"
    ''' <summary>
    ''' Appends the caller's WHERE text unchanged, so any quoting of values inside it is the
    ''' caller's job.
    ''' </summary>
    Public Function getFieldValueWhere(ByVal paFIELD As String, ByVal paTABLE As String, ByVal paWHERESentence As String) As String
        Dim tmpObject As Object = Nothing
        Dim sqlStr As String
        sqlStr = "SELECT " + paFIELD + " FROM " + paTABLE + " WHERE " + paWHERESentence
        tmpObject = cmdExcuteScalar(sqlStr)
        Try
            If tmpObject = Nothing Then
                Return ""
            Else
                Return tmpObject.ToString
            End If
        Catch
            Return ""
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Reads every fingerprint row of the person and keeps the FingerprintUse1 value of the last
    ''' row read. It starts at "0", so a person with no rows counts as True. Only the text "False",
    ''' which is how a false bit value prints, gives False; a null value prints as "" and also gives
    ''' True.
    ''' </summary>
    Public Function GetFingerUseOrNotBS(ByVal pPID As String) As Boolean
        Dim mrdFP As OleDbDataReader
        Dim mFingerUse As String = "0"
        Dim mComm As String

        mComm = "select PersonID, FingerprintUse1 from Data_Person_Fingerprint_BS where PersonID = N'" & QuoteText(pPID) & "'"
        mrdFP = cmdExcuteReader(mComm)

        If mrdFP.HasRows = True Then
            While mrdFP.Read = True
                mFingerUse = mrdFP.Item("FingerprintUse1").ToString
            End While
        End If
        ' The reader is closed before the result is decided, so the connection is released on both
        ' return paths.
        mrdFP.Close()

        If mFingerUse = "False" Then
            Return False
        Else
            Return True
        End If

    End Function
#Region "CheckAccountPermission"
    ''' <summary>
    ''' Grants permission when at least one detail row exists for this user and application pair;
    ''' only the first column of the first row is checked against Nothing.
    ''' </summary>
    Public Function CheckUserAccountPermissioin(ByVal paUserID As String, ByVal paApplicationNo As String) As Boolean
        Dim tmpObject As Object = Nothing
        Dim strCommand As String
        strCommand = "SELECT * FROM Security_User_Detail WHERE UserID = N'" & QuoteText(paUserID) & "' AND UserApplication = N'" & QuoteText(paApplicationNo) & "'"
        tmpObject = cmdExcuteScalar(strCommand)
        If tmpObject = Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region
#Region "CheckUserAdministrator"
    ''' <summary>
    ''' The admin flag is matched as the literal 'True', so a user counts as admin only when that
    ''' column holds a true value.
    ''' </summary>
    Public Function CheckUserAdministrator(ByVal paUserID As String) As Boolean
        Dim tmpObject As Object = Nothing
        Dim strCommand As String
        strCommand = "SELECT * FROM Security_User_Master WHERE UserID = N'" & QuoteText(paUserID) & "' AND UserAdmin = 'True'"
        tmpObject = cmdExcuteScalar(strCommand)
        If tmpObject = Nothing Then
            Return False
        Else
            Return True
        End If
    End Function
#End Region
#Region "CheckLogin"
    ''' <summary>
    ''' Reads Setup.xml and takes the language and the database settings from it. The database
    ''' values are taken by column position (server, database name, login, password), so the column
    ''' order in the file matters. These globals are filled before any query below is sent.
    ''' </summary>
    Public Function CheckLogin(ByVal paLoginID As String, ByVal paLoginPassword As String) As Boolean
        Dim objectReadLogin As Object
        Dim StrPathFile As String = ""
        Dim m_dsfile As New DataSet
        Dim m_dtTable As New DataTable
        Dim dsTblName As String

        ' False is the default result, so every path that does not reach a password match returns
        ' False.
        CheckLogin = False

        StrPathFile = Application.StartupPath + "/Setup.xml"
        m_dsfile = ReadXMLFile(StrPathFile)

        For Each m_dtTable In m_dsfile.Tables
            For Each r As DataRow In m_dtTable.Rows
                dsTblName = m_dtTable.TableName
                If dsTblName = "language" Then
                    ' Each language row loads its file at once; the load after the loop repeats
                    ' this with the final gLanguage, so the last language row decides the message
                    ' texts.
                    LoadLanguageXml(r.Item(0).ToString)
                    gLanguage = r.Item(0).ToString
                ElseIf dsTblName = "database" Then
                    gDatabaseServer = r.Item(0).ToString.Trim
                    gDatabaseName = r.Item(1).ToString.Trim
                    gDatabaseLoginID = r.Item(2).ToString.Trim
                    gDatabaseLoginPassword = r.Item(3).ToString.Trim
                End If
            Next
        Next

        ' If Setup.xml has no language row, this loads whatever gLanguage already holds.
        LoadLanguageXml(gLanguage)

        ' Server and client installs each pass their own code to CheckLicense. On failure, End
        ' stops the whole process at once, so the caller never gets a result.
        If gSWMain_Server = True Then
            If CheckLicense("000") = False Then
                CheckLogin = False
                End
            End If
        ElseIf gSWMain_Client = True Then
            If CheckLicense("001") = False Then
                CheckLogin = False
                End
            End If
        End If

        ' In the free mode, a True result from CheckClientConnection shows the msg0024 text and
        ' then ends the process.
        If gSWMain_Free = True Then
            If CheckClientConnection() = True Then
                MsgBox(msg0024, MsgBoxStyle.Information, "VantagePoint")
                CheckLogin = False
                End
            End If
        End If

        Dim strPassword As String = ""


        ' Escapes the login ID inline in the same way QuoteText does.
        objectReadLogin = cmdExcuteScalar("SELECT UserPassword FROM Security_User_Master WHERE UserID = N'" & Replace(paLoginID, "'", "''") & "'")
        ' No matching user (Nothing) and a null password (DBNull) both leave strPassword as "", so
        ' an unknown user and a user with no stored password get the same msg0006 message.
        If objectReadLogin Is Nothing Then
            strPassword = ""
        Else
            If IsDBNull(objectReadLogin) Then
                strPassword = ""
            Else
                strPassword = objectReadLogin.ToString
            End If
        End If
        If strPassword = "" Then
            MsgBox(msg0006, MsgBoxStyle.Information, "VantagePoint")
        Else
            ' The typed password is compared directly with the stored value. A match is the only
            ' path that sets gLoginID and returns True.
            If paLoginPassword = strPassword Then
                gLoginID = paLoginID
                CheckLogin = True
            Else
                MsgBox(msg0007, MsgBoxStyle.Information, "VantagePoint")
            End If
        End If
    End Function
#End Region
End Module
