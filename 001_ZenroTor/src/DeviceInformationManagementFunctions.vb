' Decides, from the devices stored in the System_Device table, whether the installation can run
' with new-version device handling, and loads localized labels and messages from a language XML
' file into module-level strings. LoadLanguageXml fills the text fields by matching each XML table
' name to a group of fields. CheckNewVersionDevice runs two independent queries, one setting a
' flag for VC8/VC2M devices and one for VC4/VC2 firmware, and then maps the two flags onto a
' status code string.
Imports DevExpress.XtraEditors
Imports System.Net.Sockets

Partial Public Module DeviceInformationManagementFunctions
    ''' <summary>
    ''' Text fields filled by LoadLanguageXml; since every row of a matching table is assigned in
    ''' turn, the last row of that table decides the final values.
    ''' </summary>
    Private cit0000 As String
    Private cit0001 As String
    Private cit0011 As String
    Private cit0012 As String
    Private cit0013 As String
    Private cit0014 As String
    Private cit0015 As String
    Private cit0016 As String
    Private cit0017 As String
    Private cit0018 As String
    Private cit0019 As String
    Private cit0020 As String

    Private itm0001 As String
    Private itm0002 As String
    Private itm0011 As String
    Private itm0012 As String
    Private itm0021 As String
    Private itm0022 As String
    Private itm0023 As String
    Private itm0031 As String
    Private itm0032 As String
    Private itm0033 As String
    Private itm0034 As String
    Private itm0035 As String
    Private itm0036 As String
    Private itm0037 As String
    Private itm0038 As String

    Private itmse00 As String
    Private itmse01 As String
    Private itmse02 As String
    Private itmse50 As String
    Private itmse51 As String
    Private itmse52 As String
    Private itmse53 As String
    Private itmse54 As String
    Private itmse55 As String
    Private itmse56 As String
    Private itmse70 As String
    Private itm0051 As String
    Private itm0052 As String
    Private itm0053 As String

    Private itm0061 As String
    Private itm0062 As String
    Private itm0063 As String
    Private itm0064 As String
    Private itm0065 As String
    Private itm0066 As String
    Private itm0067 As String
    Private itm0068 As String
    Private itm0069 As String
    Private itm0070 As String

    Private itm0701 As String
    Private itm0702 As String

    Private itm1001 As String
    Private itm1002 As String
    Private itm1003 As String

    Private msg0201 As String
    Private msg0202 As String
    Private msg0401 As String

    Private Sub LoadLanguageXml(ByVal strLanguageFile As String)
        Dim strLanguage As String = ""
        Dim dt As New DataSet
        Dim tbl As New DataTable

        ' The file is looked up beside the running executable, joined with "/" to the given name.
        strLanguage = Application.StartupPath & "/" & strLanguageFile
        dt = XmlHelper.ReadXMLFile(strLanguage)
        For Each tbl In dt.Tables
            For Each row As DataRow In tbl.Rows()
                ' The table name picks which group of fields the row fills; rows in tables with
                ' any other name are ignored.
                If tbl.TableName = "SetupFormItem" Then
                    itm1003 = row("itm1003").ToString.Trim
                    itm0031 = row("itm0031").ToString.Trim
                    itm0032 = row("itm0032").ToString.Trim
                    itm0033 = row("itm0033").ToString.Trim
                    itm0034 = row("itm0034").ToString.Trim
                    itm0035 = row("itm0035").ToString.Trim
                    itm0036 = row("itm0036").ToString.Trim
                    itm0037 = row("itm0037").ToString.Trim
                    itm0038 = row("itm0038").ToString.Trim
                    itm0051 = row("itm0051").ToString.Trim
                    itm0052 = row("itm0052").ToString.Trim
                    itm0053 = row("itm0053").ToString.Trim
                ElseIf tbl.TableName = "SetupFormMessage" Then
                    msg0201 = row("msg0201").ToString.Trim
                    msg0202 = row("msg0202").ToString.Trim
                    msg0401 = row("msg0401").ToString.Trim
                ElseIf tbl.TableName = "CommonItem" Then
                    ' In this table the columns are read by descriptive names, while the fields
                    ' keep their numbered names.
                    cit0011 = row("Controller").ToString.Trim
                    cit0012 = row("Door").ToString.Trim
                    cit0013 = row("Reader").ToString.Trim
                    cit0014 = row("Input").ToString.Trim
                    cit0015 = row("Output").ToString.Trim
                    cit0016 = row("ExitButton").ToString.Trim
                    cit0017 = row("DoorContact").ToString.Trim
                    cit0018 = row("DoorLock").ToString.Trim
                    cit0019 = row("AlarmDevice").ToString.Trim
                    cit0020 = row("ExpBoard").ToString.Trim
                End If
            Next
        Next
    End Sub

    Public Function CheckNewVersionDevice() As String
        Dim strReturn As String
        ' vc8 starts False and turns True on any VC8 or VC2M row; vc4 starts True, so having no
        ' VC4 or VC2 rows counts as up to date.
        Dim vc8 As Boolean = False
        Dim vc4 As Boolean = True
        Dim cmd As String
        Dim rd As OleDb.OleDbDataReader
        Dim devType As String

        cmd = "SELECT * FROM System_Device"
        cmd += "  WHERE DeviceType = N'VC8' OR DeviceType = N'VC2M'"
        ' When the reader comes back Nothing, the loop is skipped and the flag keeps its starting
        ' value.
        rd = DatabaseHelper.cmdExcuteReader(cmd)
        If Not rd Is Nothing Then
            Do While rd.Read
                devType = rd("DeviceType").ToString
                If devType = "VC8" Or devType = "VC2M" Then vc8 = True
            Loop
            rd.Close()
        End If

        cmd = "SELECT * FROM System_Device"
        cmd += "  WHERE DeviceType = N'VC4' OR DeviceType = N'VC2'"
        rd = DatabaseHelper.cmdExcuteReader(cmd)
        If Not rd Is Nothing Then
            Do While rd.Read
                ' Versions are compared as strings, character by character: "02050" is less than
                ' "02099" and clears vc4, while "02100" is not. The loop stops at the first older
                ' firmware found.
                If rd("FirmwareVersion").ToString < "02099" Then vc4 = False : Exit Do
            Loop
            rd.Close()
        End If


        ' A True vc4 returns "NewDevices" whatever vc8 is. With vc4 False, vc8 True gives
        ' "D4XFWUPGRD" and vc8 False gives "D4XOLDFW".
        If vc8 And vc4 Then
            strReturn = "NewDevices"
        ElseIf vc8 And Not vc4 Then
            strReturn = "D4XFWUPGRD"    '需升級4xx的韌體
        ElseIf vc4 Then
            strReturn = "NewDevices"
        Else
            strReturn = "D4XOLDFW"      '有4xx 舊韌體,須用舊程式
        End If

        Return strReturn

    End Function


End Module
