' Writes audit rows to two database log tables: one for login and logout events, one for
' cardholder management actions. Each sub builds an INSERT statement as text, doubles the single
' quotes in each caller-supplied value, prefixes each value with N for a Unicode literal, and runs
' it through cmdExcuteNonQuery. The user name is looked up from Security_User_Master by user ID,
' and the local IP address comes from CommonFunctions. SaveConnectionLog also reads the language
' file named by gLanguage to get the localized Login or Logout caption, so gLanguage must already
' be set, as LoadSetupXml does.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports DevExpress.XtraGrid.Views.Grid
Public Module LogManagement

#Region "Log Function"


    ''' <summary>
    ''' Save Login Information to App_Connect_Log Table in Database
    ''' </summary>
    ''' <param name="paUserID">User Id (LoginID) </param>
    ''' <remarks></remarks> 
    Public Sub SaveConnectionLog(ByVal paUserID As String, ByVal paOperationType As String, ByVal paConType As String, ByVal paConRemark As String)
        ' These are fallbacks for when the language file has no LoginForm or WizardForm table; the
        ' loop below replaces them with the localized captions.
        Dim strConLoginText As String = "Login"
        Dim strConLogoutText As String = "Logout"
        Dim strFileName As String = ""
        Dim data As New DataSet()
        Dim table As New DataTable()
        Dim strSQL As String


        strFileName = System.Windows.Forms.Application.StartupPath + "/" & gLanguage

        data = XmlHelper.ReadXMLFile(strFileName)
        ' Every table and row is scanned, so if a table has several rows the last row's value
        ' wins.
        For Each table In data.Tables
            For Each rowData As DataRow In table.Rows
                If table.TableName = "LoginForm" Then
                    strConLoginText = rowData("tabLogin").ToString.Trim
                ElseIf table.TableName = "WizardForm" Then
                    strConLogoutText = rowData("lkLogout").ToString.Trim
                End If
            Next
        Next


        strSQL = "INSERT INTO App_Connect_Log"
        strSQL = strSQL & " (ConLog_IPAddress, ConLog_ID, ConLog_ID_Name,ConLog_Operation,ConLog_ConType,ConLog_ConDateTime,ConLog_Remark,ConLog_UpdateDateTime)"
        strSQL = strSQL & " VALUES("


        strSQL = strSQL & "N'" & CommonFunctions.getLocalIPAddress + "',"
        strSQL = strSQL & "N'" & Replace(paUserID, "'", "''") & "',"
        ' The user name comes from a separate lookup keyed on the raw user ID, and its quotes are
        ' doubled like the other values.
        strSQL = strSQL & "N'" & Replace(CommonFunctions.getFieldValue("UserName", "Security_User_Master", "UserID", paUserID), "'", "''") & "',"

        strSQL = strSQL & "N'" & Replace(paOperationType, "'", "''") & "',"
        ' Only the exact string "Login" selects the login caption; any other paConType, including
        ' an empty one, stores the logout caption.
        strSQL = strSQL & "N'" & Replace(IIf(paConType = "Login", strConLoginText, strConLogoutText), "'", "''") & "'" & ","



        ' Now is turned into text by the current culture's date format, so the stored text depends
        ' on the machine's regional settings.
        strSQL = strSQL & "N'" & Now & "',"
        strSQL = strSQL & "N'" & Replace(paConRemark, "'", "''") & "',"
        ' The update column holds only the date, as year, month and day digits with no separators
        ' and no time.
        strSQL = strSQL & "N'" & Format(Now.Date, "yyyyMMdd") & "')"

        cmdExcuteNonQuery(strSQL)
    End Sub

    ''' <summary>
    ''' Save User management Log to App_Cardholder_Mngt_Log Table in System Database
    ''' </summary>
    ''' <param name="paUserID">User Id (LoginID)</param>
    ''' <param name="paMngtCardholderID">[Management Log(User)] Cardholder id</param>
    ''' <param name="paMngtType">[Management Log(User)] Management type(EnmAppHandlingLog: ADD, MOD, DEL)</param>
    ''' <param name="paMngtTypeName">[Management Log(User)] Management type name(EnmAppHandlingLog: ADD, MOD, DEL)</param>
    ''' <param name="paMngtContents">[Management Log(User)] Management contents</param>
    ''' <param name="paMngtRemark">[Management Log(User)] Management remarks</param>
    ''' <remarks></remarks> 
    Public Sub SaveUserManagementLog(ByVal paUserID As String, ByVal paMngtCardholderID As String, ByVal paMngtType As String, ByVal paMngtTypeName As String, ByVal paMngtContents As String, ByVal paMngtRemark As String)
        Dim strSQL As String

        strSQL = "INSERT INTO App_Cardholder_Mngt_Log"
        strSQL = strSQL & " (Cardholder_Mngt_UserID, Cardholder_Mngt_UserName, Cardholder_Mngt_IPAddress,Cardholder_Mngt_DateTime,Cardholder_Mngt_CardholderID,Cardholder_Mngt_Type,Cardholder_Mngt_Type_Name,Cardholder_Mngt_Contents,Cardholder_Mngt_Remark, Cardholder_Mngt_UpdateDateTime)"
        strSQL = strSQL & " VALUES("


        ' The value order must match the column list above: user ID, user name, IP, date and time,
        ' cardholder, type, type name, contents, remark, update date.
        strSQL = strSQL & "N'" & Replace(paUserID, "'", "''") & "',"
        strSQL = strSQL & "N'" & Replace(CommonFunctions.getFieldValue("UserName", "Security_User_Master", "UserID", paUserID), "'", "''") & "',"
        strSQL = strSQL & "N'" & CommonFunctions.getLocalIPAddress + "',"
        strSQL = strSQL & "N'" & Now & "',"
        strSQL = strSQL & "N'" & Replace(paMngtCardholderID, "'", "''") & "',"
        strSQL = strSQL & "N'" & Replace(paMngtType, "'", "''") & "',"
        strSQL = strSQL & "N'" & Replace(paMngtTypeName, "'", "''") & "',"
        strSQL = strSQL & "N'" & Replace(paMngtContents, "'", "''") & "',"
        strSQL = strSQL & "N'" & Replace(paMngtRemark, "'", "''") & "',"
        strSQL = strSQL & "N'" & Format(Now.Date, "yyyyMMdd") & "')"

        cmdExcuteNonQuery(strSQL)
    End Sub

#End Region


End Module
