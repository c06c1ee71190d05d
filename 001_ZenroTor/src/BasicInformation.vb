' Maintains five lookup lists (company, department, title, area and floor) in a database over
' OleDb, using DevExpress editors and a grid. The type combo's SelectedIndex is matched against
' the TYPE_ constants in every Select Case, and this picks the table for listing, duplicate
' checks, the max-ID lookup, insert, update and delete. Clicking a grid row copies that row's ID
' and name into shared fields and puts Save into update mode; the New button puts it back into
' insert mode. Renames and deletions also rewrite copies of the name that person, device and map
' tables store as text, matching rows on the old name. Load must read the language file before it
' selects the type, because the combo items and the grid caption come from that file.
Imports System.Data
Imports OleDb
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.UserSkins

Imports ZenroTor.Common
Imports ZenroTor.DatabaseHelper

''' <summary>
''' The form's editing state lives in fields shared between handlers. The grid click writes
''' intGInfoID and strGInfoName, the buttons read them, and bInfoNew decides whether SaveInfoData
''' inserts or updates. intGInfoType must be set before the form loads, to a value from 0 to 4 that
''' matches the TYPE_ constants, because Load copies it into the combo's SelectedIndex.
''' </summary>
Public Class BasicInformation

    ' Define the public variables.
    '   Declare the public variables of the setting form.
    Public intGInfoType As Integer
    ''' <summary>
    ''' True makes Save insert a new row. False makes Save update the row identified by intGInfoID,
    ''' and only a grid click that reads a row sets it False. Load and New set it True. Save and
    ''' Delete leave it as it is.
    ''' </summary>
    Dim bInfoNew As Boolean
    ''' <summary>
    ''' ID of the grid row clicked last, read from the hidden column 0 and used as the WHERE key of
    ''' every update. SaveInfoData also overwrites it with CheckMaxID + 1 before an insert.
    ''' </summary>
    Dim intGInfoID As Long
    ''' <summary>
    ''' Name of the loaded row as it stands in the database. Renames and deletes match dependent
    ''' tables on this old name, so it must not come from the text box. SaveInfoData moves it to the
    ''' new name after writing, and DeleteInfoData clears it.
    ''' </summary>
    Dim strGInfoName As String

    Private SearchedDataSource As ArrayList
    ''' <summary>
    ''' These values equal the combo indices. LoadLanguageXml adds list001 to list005 in this order,
    ''' so index 0 maps to the Data_Company branch of every Select Case. A new type needs a new
    ''' combo item, a new constant, and a branch in ShowInformationList, SaveInfoData,
    ''' DeleteInfoData, CheckInfoNameDuplicate and CheckMaxID.
    ''' </summary>
    Private Const TYPE_Company = 0
    Private Const TYPE_Department = 1
    Private Const TYPE_Title = 2
    Private Const TYPE_Area = 3
    Private Const TYPE_Floor = 4

    ' Define the multi-language variables.
    '   1. Column Name
    Private colName As String

    '   2. List Items
    Private list001 As String
    ''' <summary>
    ''' Captions of the five combo items, taken from the BasicInformationItem table of the language
    ''' file.
    ''' </summary>
    Private list002 As String
    Private list003 As String
    Private list004 As String
    Private list005 As String

    '   3. Message Strings
    Private msg0001 As String
    ''' <summary>
    ''' Message texts from the BasicInformationFormMessage table. msg0002 is shown for a duplicate
    ''' name, msg0004 is the delete question, and msg0006 and msg0007 are the field errors set by
    ''' ValidCheckInput.
    ''' </summary>
    Private msg0002 As String
    Private msg0003 As String
    Private msg0004 As String
    Private msg0005 As String
    Private msg0006 As String
    Private msg0007 As String
    Private msg0008 As String

    '   4. Items String
    Private itm1003 As String


    ''' <summary>
    ''' Reads the language XML next to the executable into a DataSet and copies its texts into
    ''' captions and fields, choosing by table name; tables with other names are skipped. Combo
    ''' items are appended, not replaced. Load calls this once, and each further call would add the
    ''' five items again.
    ''' </summary>
    Private Sub LoadLanguageXml(ByVal strLanguageFile As String)
        ' LoadLanguageXml Procedure Start
        Dim strLanguageFilePath As String = ""
        Dim myDS As New DataSet
        Dim myDT As New DataTable

        ' The path is joined with "/", so strLanguageFile is a file name relative to the startup
        ' folder, such as the gLanguage value passed by Load.
        strLanguageFilePath = Application.StartupPath & "/" & strLanguageFile

        myDS = XmlHelper.ReadXMLFile(strLanguageFilePath)

        Cursor.Current = Cursors.WaitCursor

        ' Bracketing the caption changes with BeginUpdate and EndUpdate lets the layout
        ' recalculate once, not after each control.
        LayoutControlGroup.BeginUpdate()

        For Each myDT In myDS.Tables
            ' Each table must carry the column names read below. A missing column makes Item
            ' throw, and nothing here catches it, so the exception leaves Load.
            For Each myRow As DataRow In myDT.Rows
                If myDT.TableName = "BasicInformationForm" Then
                    lbSetupTitle.Text = myRow.Item("lbSetupTitle").ToString.Trim
                    lkExit.Text = myRow.Item("lkExit").ToString.Trim
                    btInfoNew.Text = myRow.Item("btInfoNew").ToString.Trim
                    btInfoSave.Text = myRow.Item("btInfoSave").ToString.Trim
                    btInfoDelete.Text = myRow.Item("btInfoDelete").ToString.Trim
                    ' colName becomes the caption of the name column in ShowInformationList, so it
                    ' has to be set before the first list is shown.
                    colName = myRow.Item("colName").ToString.Trim
                ElseIf myDT.TableName = "BasicInformationFormMessage" Then
                    msg0001 = myRow.Item("msg0001").ToString.Trim
                    msg0002 = myRow.Item("msg0002").ToString.Trim
                    msg0003 = myRow.Item("msg0003").ToString.Trim
                    msg0004 = myRow.Item("msg0004").ToString.Trim
                    msg0005 = myRow.Item("msg0005").ToString.Trim
                    msg0006 = myRow.Item("msg0006").ToString.Trim
                    msg0007 = myRow.Item("msg0007").ToString.Trim
                    msg0008 = myRow.Item("msg0008").ToString.Trim
                ElseIf myDT.TableName = "BasicInformationItem" Then
                    list001 = myRow.Item("list001").ToString.Trim
                    list002 = myRow.Item("list002").ToString.Trim
                    list003 = myRow.Item("list003").ToString.Trim
                    list004 = myRow.Item("list004").ToString.Trim
                    list005 = myRow.Item("list005").ToString.Trim

                    ' Added in TYPE_ order so that each item's index equals its type code. Every
                    ' row of this table adds another five items.
                    cbInfoType.Properties.Items.Add(list001)
                    cbInfoType.Properties.Items.Add(list002)
                    cbInfoType.Properties.Items.Add(list003)
                    cbInfoType.Properties.Items.Add(list004)
                    cbInfoType.Properties.Items.Add(list005)

                    ' Sets the visible text to the first type. Load then sets SelectedIndex from
                    ' intGInfoType.
                    cbInfoType.Text = list001
                ElseIf myDT.TableName = "SetupFormItem" Then
                    ' itm1003 is the text that DeleteInfoData writes into the location columns of
                    ' device and map tables when it removes the area or floor they named.
                    itm1003 = myRow.Item("itm1003").ToString.Trim
                End If
            Next
        Next

        LayoutControlGroup.EndUpdate()

        Cursor.Current = Cursors.Default
        ' LoadLanguageXml Procedure End
    End Sub


    ''' <summary>
    ''' Enables and clears the name box only. It leaves bInfoNew, the buttons and the validation
    ''' mode as they are.
    ''' </summary>
    Private Sub NewInfoData()
        ' NewInfoData Procedure Start
        teInfoName.Enabled = True
        teInfoName.Text = ""

        ' NewInfoData Procedure End
    End Sub

    ''' <summary>
    ''' Enables editing and both buttons, and sets validation to Manual so that rules run only when
    ''' Validate is called, as btInfoNew_Click and teInfoName_EditValueChanged do.
    ''' </summary>
    Private Sub AllInputEnable()
        ' AllInputEnable Procedure Start
        teInfoName.Enabled = True

        btInfoSave.Enabled = True
        btInfoDelete.Enabled = True

        DxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Manual
        ' AllInputEnable Procedure End
    End Sub

    ''' <summary>
    ''' Returns the form to its idle state, with no row loaded and nothing editable.
    ''' </summary>
    Private Sub AllInputDisable()
        ' AllInputDisable Procedure Start
        teInfoName.Text = ""
        teInfoName.Enabled = False

        btInfoSave.Enabled = False
        btInfoDelete.Enabled = False

        ' This must come after the text is cleared. Clearing fires teInfoName_EditValueChanged,
        ' which switches validation to Manual and validates the empty box. This line then turns
        ' checking off for the disabled box.
        DxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.None
        ' AllInputDisable Procedure End
    End Sub


    ''' <summary>
    ''' Order matters here. The language file must fill the combo before SelectedIndex is set,
    ''' because a change of index fires cbInfoType_SelectedIndexChanged, which loads the grid with
    ''' the colName caption and disables the inputs. AllInputDisable runs again at the end, so the
    ''' form starts idle even if no change event fired.
    ''' </summary>
    Private Sub BasicInformation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' BasicInformation_Load Procedure Start
        BonusSkins.Register()

        ' The window title is fixed here and is not taken from the language file.
        Me.Text = "Basic Information Setup :: VantagePoint"

        ' Load the specified language XML file.
        LoadLanguageXml(gLanguage)

        ' Set the information as new.
        bInfoNew = True

        ' Initialize validation rule for the control
        InitValidationRules()

        ' Show the specific type for user.
        cbInfoType.SelectedIndex = intGInfoType

        ' Input Disable.
        AllInputDisable()
        ' BasicInformation_Load Procedure End
    End Sub

    Private Sub BasicInformation_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' BasicInformation_FormClosed Procedure Start
        Me.Close()
        ' BasicInformation_FormClosed Procedure End
    End Sub

    ''' <summary>
    ''' Sets two DevExpress rules: the name must not be blank, and the type combo must not read
    ''' "(select)". The second rule is shown as an information mark rather than an error. They run
    ''' only while the provider's mode allows it. The check that actually blocks Save and Delete is
    ''' ValidCheckInput.
    ''' </summary>
    Private Sub InitValidationRules()
        ' InitValidationRules Procedure Start
        Dim cr1 As New DevExpress.XtraEditors.DXErrorProvider.ConditionValidationRule
        cr1.ConditionOperator = DevExpress.XtraEditors.DXErrorProvider.ConditionOperator.IsNotBlank
        cr1.ErrorText = "Please enter a value"

        Dim cr2 As New DevExpress.XtraEditors.DXErrorProvider.ConditionValidationRule
        cr2.ConditionOperator = DevExpress.XtraEditors.DXErrorProvider.ConditionOperator.NotEquals
        cr2.Value1 = "(select)"
        cr2.ErrorText = "Please choose a value"
        cr2.ErrorType = DevExpress.XtraEditors.DXErrorProvider.ErrorType.Information

        DxValidationProvider.SetValidationRule(teInfoName, cr1)
        DxValidationProvider.SetValidationRule(cbInfoType, cr2)
        ' InitValidationRules Procedure End
    End Sub

    ''' <summary>
    ''' Switches the form into insert mode. Any row loaded earlier stays in intGInfoID and
    ''' strGInfoName but is not used by an insert.
    ''' </summary>
    Private Sub btInfoNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInfoNew.Click
        ' btInfoNew_Click Procedure Start
        bInfoNew = True

        ' Enable All Inputs.
        AllInputEnable()

        ' Clearing the box fires teInfoName_EditValueChanged, which validates the blank text
        ' before focus moves in.
        teInfoName.Text = ""
        teInfoName.Focus()

        DxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Manual

        ' Runs the rules at once, so the empty name box shows the not-blank error until the user
        ' types.
        DxValidationProvider.Validate()
        ' btInfoNew_Click Procedure End
    End Sub

    ''' <summary>
    ''' Saves only after ValidCheckInput passes. SaveInfoData then checks for duplicates itself and
    ''' picks insert or update from bInfoNew.
    ''' </summary>
    Private Sub btInfoSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInfoSave.Click
        ' btInfoSave_Click Procedure Start
        ' Begin: Check User Input Validation
        If Not ValidCheckInput() Then Exit Sub

        SaveInfoData()

        ' btInfoSave_Click Procedure End
    End Sub

    ''' <summary>
    ''' ValidCheckInput runs before the question is asked, so a blank type or name box stops the
    ''' delete without any prompt.
    ''' </summary>
    Private Sub btInfoDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btInfoDelete.Click
        ' btInfoDelete_Click Procedure Start

        ' Begin: Check User Input Validation
        If Not ValidCheckInput() Then Exit Sub

        ' Delete the specific information.
        Dim msgBoxResult As MsgBoxResult = MsgBox(msg0004, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "VantagePoint")
        ' Only an explicit No cancels; Yes goes on to DeleteInfoData.
        If msgBoxResult = vbNo Then Exit Sub

        DeleteInfoData()

        ' btInfoDelete_Click Procedure End
    End Sub

    Private Sub lkExit_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lkExit.Click
        ' lkExit_Click_1 Procedure Start
        Me.Close()

        ' lkExit_Click_1 Procedure End
    End Sub

    ''' <summary>
    ''' Each type change reloads the grid from the new table and returns the form to idle, dropping
    ''' any half-typed name. bInfoNew keeps its value, but Save stays disabled until New or a grid
    ''' click enables it.
    ''' </summary>
    Private Sub cbInfoType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbInfoType.SelectedIndexChanged
        ' cbInfoType_SelectedIndexChanged Procedure Start

        ' Show the information list.
        ShowInformationList(cbInfoType.SelectedIndex)

        ' Input Disable
        AllInputDisable()

        ' cbInfoType_SelectedIndexChanged Procedure End
    End Sub

    Private Sub grdInfoList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grdInfoList.Click
        ' grdInfoList_Click Procedure Start

        Try
            ' Columns 0 and 1 are the ID and the name, in the order of the SELECT in
            ' ShowInformationList. A click that hits no row throws here and the Catch ignores it,
            ' so bInfoNew keeps its value.
            intGInfoID = gvInfoList.GetRowCellValue(gvInfoList.FocusedRowHandle, gvInfoList.Columns(0)).ToString()
            strGInfoName = gvInfoList.GetRowCellValue(gvInfoList.FocusedRowHandle, gvInfoList.Columns(1)).ToString()
            bInfoNew = False
            ' Setting the text fires teInfoName_EditValueChanged, which validates the now-filled
            ' box.
            teInfoName.Text = gvInfoList.GetRowCellValue(gvInfoList.FocusedRowHandle, gvInfoList.Columns(1)).ToString()
            teInfoName.ForeColor = Color.OrangeRed

            ' Save and Delete are enabled only after the row's ID and name have been read. A click
            ' that throws earlier skips this line, so the buttons keep their previous state.
            AllInputEnable()
        Catch ex As Exception
        End Try

        ' grdInfoList_Click Procedure End
    End Sub

    ''' <summary>
    ''' Enter in the name box calls SaveInfoData directly, so this path does not run the
    ''' ValidCheckInput check that the Save button runs first.
    ''' </summary>
    Private Sub teInfoName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' teInfoName_KeyPress Procedure Start
        If e.KeyChar = vbCr Then
            SaveInfoData()
        End If
        ' teInfoName_KeyPress Procedure End
    End Sub

    ''' <summary>
    ''' Re-runs the rules on every edit, so the blank-name error appears and clears as the user
    ''' types. It also overrides the None mode set by AllInputDisable whenever the text changes.
    ''' </summary>
    Private Sub teInfoName_EditValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles teInfoName.EditValueChanged
        ' teInfoName_EditValueChanged Procedure Start
        DxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Manual
        DxValidationProvider.Validate()
        ' teInfoName_EditValueChanged Procedure End
    End Sub

    Private Sub teInfoName_EditValueChanging(ByVal sender As System.Object, ByVal e As DevExpress.XtraEditors.Controls.ChangingEventArgs) Handles teInfoName.EditValueChanging
        ' teInfoName_EditValueChanging Procedure Start
        ' teInfoName_EditValueChanging Procedure End
    End Sub

    ' Double the single quotes of a text value used inside a SQL literal.
    Private Function SqlText(ByVal strValue As String) As String
        ' Doubles each single quote so the value stays inside the N'...' literal. For example,
        ' O'Neil becomes O''Neil, which the database reads back as O'Neil.
        SqlText = Replace(strValue, "'", "''")
    End Function

    Private Sub SaveInfoData()
        ' SaveInfoData Procedure Start
        Dim strPopulate As String = ""
        Dim strInfoTypeCode As String
        Dim strInfoName As String

        ' The index is stored as a String. Select Case converts it back to compare with the
        ' integer constants, so "2" matches TYPE_Title, and ShowInformationList receives it
        ' converted to Integer.
        strInfoTypeCode = cbInfoType.SelectedIndex
        strInfoName = teInfoName.Text
        ' A new name is always checked. An edit is checked only when the name differs from
        ' strGInfoName, so a row saved under its own name does not find itself. For example,
        ' loaded "Sales" saved as "Sales" runs no query, while "Sales" changed to an existing "HR"
        ' shows msg0002 and writes nothing.
        If bInfoNew = True Then
            ' Insert the information data
            If CheckInfoNameDuplicate(strInfoTypeCode, strInfoName) = True Then
                MsgBox(msg0002, MsgBoxStyle.Information, "VantagePoint")
                Exit Sub
            End If
        Else
            If strGInfoName <> strInfoName Then
                If CheckInfoNameDuplicate(strInfoTypeCode, strInfoName) = True Then
                    MsgBox(msg0002, MsgBoxStyle.Information, "VantagePoint")
                    Exit Sub
                End If
            End If
        End If

        ' bInfoNew is not reset after an insert. A second Save of the same text takes this path
        ' again and is stopped by the duplicate check, while changed text inserts another row.
        If bInfoNew = True Then
            ' Insert the information data
            intGInfoID = CheckMaxID(strInfoTypeCode) + 1
            Select Case strInfoTypeCode
                Case TYPE_Company
                    strPopulate = "INSERT INTO Data_Company"
                    strPopulate = strPopulate & " (CompanyName, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                    strPopulate = strPopulate & " VALUES("
                    strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "',"
                    ' The timestamp is written as text in yyyy-MM-dd HH:mm:ss form, in local time
                    ' from Now. LastUpdateIP is a fixed literal and is not read from the machine.
                    strPopulate = strPopulate & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & "N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & "N'127.0.0.1')"
                Case TYPE_Department
                    strPopulate = "INSERT INTO Data_Department"
                    strPopulate = strPopulate & " (DepartmentName, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                    strPopulate = strPopulate & " VALUES("
                    strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & "N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & "N'127.0.0.1')"
                Case TYPE_Title
                    strPopulate = "INSERT INTO Data_Title"
                    strPopulate = strPopulate & " (TitleName, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                    strPopulate = strPopulate & " VALUES("
                    strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & "N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & "N'127.0.0.1')"
                Case TYPE_Area
                    strPopulate = "INSERT INTO Data_Area"
                    strPopulate = strPopulate & " (AreaName, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                    strPopulate = strPopulate & " VALUES("
                    strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & "N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & "N'127.0.0.1')"
                Case TYPE_Floor
                    strPopulate = "INSERT INTO Data_AreaFloor"
                    strPopulate = strPopulate & " (Floor, LastUpdateDateTime, LastUpdateLoginID, LastUpdateIP)"
                    strPopulate = strPopulate & " VALUES("
                    strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & "N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & "N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & "N'127.0.0.1')"
            End Select
            cmdExcuteNonQuery(strPopulate)
        Else
            ' Update the information data
            Select Case strInfoTypeCode
                ' The master row is updated first, by ID. Dependent rows are then matched on the
                ' old name, because Data_Person keeps the company as text. Without the second
                ' statement, those person rows would keep the old name.
                Case TYPE_Company
                    strPopulate = "UPDATE Data_Company SET"
                    strPopulate = strPopulate & " CompanyName = N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & " LastUpdateDateTime = N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & " LastUpdateLoginID = N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & " LastUpdateIP = N'192.0.0.1'"
                    strPopulate = strPopulate & " WHERE CompanyID ="
                    strPopulate = strPopulate & "N'" & intGInfoID & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE Data_Person SET"
                    strPopulate = strPopulate & " CompanyName = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE CompanyName ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)
                Case TYPE_Department
                    ' For example, renaming "Sales" to "Sales East" updates the Data_Department
                    ' row by DepartmentID, then every Data_Person row whose DepartmentName is
                    ' exactly "Sales".
                    strPopulate = "UPDATE Data_Department SET"
                    strPopulate = strPopulate & " DepartmentName = N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & " LastUpdateDateTime = N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & " LastUpdateLoginID = N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & " LastUpdateIP = N'192.0.0.1'"
                    strPopulate = strPopulate & " WHERE DepartmentID ="
                    strPopulate = strPopulate & "N'" & intGInfoID & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE Data_Person SET"
                    strPopulate = strPopulate & " DepartmentName = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE DepartmentName ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)
                Case TYPE_Title
                    strPopulate = "UPDATE Data_Title SET"
                    strPopulate = strPopulate & " TitleName = N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & " LastUpdateDateTime = N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & " LastUpdateLoginID = N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & " LastUpdateIP = N'192.0.0.1'"
                    strPopulate = strPopulate & " WHERE TitleID ="
                    strPopulate = strPopulate & "N'" & intGInfoID & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE Data_Person SET"
                    strPopulate = strPopulate & " TitleName = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE TitleName ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)
                ' An area rename also rewrites five location columns, matched on the old name
                ' text: the door, input and output device tables, and both map tables.
                Case TYPE_Area
                    strPopulate = "UPDATE Data_Area SET"
                    strPopulate = strPopulate & " AreaName = N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & " LastUpdateDateTime = N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & " LastUpdateLoginID = N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & " LastUpdateIP = N'192.0.0.1'"
                    strPopulate = strPopulate & " WHERE AreaID ="
                    strPopulate = strPopulate & "N'" & intGInfoID & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Device_Door SET"
                    strPopulate = strPopulate & " DoorLocationArea = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE DoorLocationArea ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Device_Input SET"
                    strPopulate = strPopulate & " InputLocationArea = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE InputLocationArea ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Device_Output SET"
                    strPopulate = strPopulate & " OutputLocationArea = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE OutputLocationArea ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Map_Master SET"
                    strPopulate = strPopulate & " MapLocationArea = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE MapLocationArea ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Map_Detail SET"
                    strPopulate = strPopulate & " MapLocationArea = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE MapLocationArea ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)
                Case TYPE_Floor
                    ' The floor branch repeats the area pattern, using the location-floor columns
                    ' of the same five device and map tables.
                    strPopulate = "UPDATE Data_AreaFloor SET"
                    strPopulate = strPopulate & " Floor = N'" & SqlText(strInfoName) & "',"
                    strPopulate = strPopulate & " LastUpdateDateTime = N'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
                    strPopulate = strPopulate & " LastUpdateLoginID = N'" & SqlText(gLoginID) & "',"
                    strPopulate = strPopulate & " LastUpdateIP = N'192.0.0.1'"
                    strPopulate = strPopulate & " WHERE FloorID ="
                    strPopulate = strPopulate & "N'" & intGInfoID & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Device_Door SET"
                    strPopulate = strPopulate & " DoorLocationFloor = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE DoorLocationFloor ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Device_Input SET"
                    strPopulate = strPopulate & " InputLocationFloor = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE InputLocationFloor ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Device_Output SET"
                    strPopulate = strPopulate & " OutputLocationFloor = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE OutputLocationFloor ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Map_Master SET"
                    strPopulate = strPopulate & " MapLocationFloor = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE MapLocationFloor ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)

                    strPopulate = "UPDATE System_Map_Detail SET"
                    strPopulate = strPopulate & " MapLocationFloor = N'" & SqlText(strInfoName) & "'"
                    strPopulate = strPopulate & " WHERE MapLocationFloor ="
                    strPopulate = strPopulate & "N'" & SqlText(strGInfoName) & "'"
                    cmdExcuteNonQuery(strPopulate)
            End Select
        End If

        ' Re-Select the Name
        strGInfoName = strInfoName

        ' Show the information list.
        ShowInformationList(strInfoTypeCode)

        ' Set the invalid action.
        DxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Auto
        ' SaveInfoData Procedure End
    End Sub

    ''' <summary>
    ''' Deletes the loaded entry from its table, then repairs rows that stored its name as text.
    ''' Afterwards it clears strGInfoName, reloads the grid and returns the form to idle.
    ''' </summary>
    Private Sub DeleteInfoData()
        ' DeleteInfoData Procedure Start
        Dim strPopulate As String = ""
        Dim strInfoTypeCode As String
        Dim strInfoName As String

        strInfoTypeCode = cbInfoType.SelectedIndex
        strInfoName = strGInfoName

        ' Deletion matches on the name of the row loaded by the grid click, not on the text box, so
        ' a name typed after the click does not change what gets deleted.
        Select Case strInfoTypeCode
            Case TYPE_Company
                ' Deleting by name removes every row carrying that name. The duplicate checks in
                ' SaveInfoData stop this form from creating a second row with the same name.
                strPopulate = "DELETE FROM Data_Company"
                strPopulate = strPopulate & " WHERE CompanyName = N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                ' For company, department and title, person rows that named the deleted entry get
                ' an empty string, so they no longer refer to it.
                strPopulate = "UPDATE Data_Person SET"
                strPopulate = strPopulate & " CompanyName = N''"
                strPopulate = strPopulate & " WHERE CompanyName ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)
            Case TYPE_Department
                strPopulate = "DELETE FROM Data_Department"
                strPopulate = strPopulate & " WHERE DepartmentName = N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE Data_Person SET"
                strPopulate = strPopulate & " DepartmentName = N''"
                strPopulate = strPopulate & " WHERE DepartmentName ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)
            Case TYPE_Title
                strPopulate = "DELETE FROM Data_Title"
                strPopulate = strPopulate & " WHERE TitleName = N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE Data_Person SET"
                strPopulate = strPopulate & " TitleName = N''"
                strPopulate = strPopulate & " WHERE TitleName ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)
            Case TYPE_Area
                strPopulate = "DELETE FROM Data_Area"
                strPopulate = strPopulate & " WHERE AreaName = N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                ' For area and floor, location columns are replaced with the itm1003 text rather
                ' than emptied. For example, deleting area "Lobby" sets every DoorLocationArea
                ' equal to "Lobby" to that text.
                strPopulate = "UPDATE System_Device_Door SET"
                strPopulate = strPopulate & " DoorLocationArea = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE DoorLocationArea ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Device_Input SET"
                strPopulate = strPopulate & " InputLocationArea = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE InputLocationArea ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Device_Output SET"
                strPopulate = strPopulate & " OutputLocationArea = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE OutputLocationArea ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Map_Master SET"
                strPopulate = strPopulate & " MapLocationArea = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE MapLocationArea ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Map_Detail SET"
                strPopulate = strPopulate & " MapLocationArea = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE MapLocationArea ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)
            Case TYPE_Floor
                strPopulate = "DELETE FROM Data_AreaFloor"
                strPopulate = strPopulate & " WHERE Floor = N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Device_Door SET"
                strPopulate = strPopulate & " DoorLocationFloor = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE DoorLocationFloor ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Device_Input SET"
                strPopulate = strPopulate & " InputLocationFloor = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE InputLocationFloor ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Device_Output SET"
                strPopulate = strPopulate & " OutputLocationFloor = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE OutputLocationFloor ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Map_Master SET"
                strPopulate = strPopulate & " MapLocationFloor = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE MapLocationFloor ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)

                strPopulate = "UPDATE System_Map_Detail SET"
                strPopulate = strPopulate & " MapLocationFloor = N'" & SqlText(itm1003) & "'"
                strPopulate = strPopulate & " WHERE MapLocationFloor ="
                strPopulate = strPopulate & "N'" & SqlText(strInfoName) & "'"
                cmdExcuteNonQuery(strPopulate)
        End Select

        ' Re-Select the Name
        strGInfoName = ""

        ' Show the information list.
        ShowInformationList(strInfoTypeCode)

        ' Input Disable
        AllInputDisable()

        ' Set the invalid action.
        DxValidationProvider.ValidationMode = DevExpress.XtraEditors.DXErrorProvider.ValidationMode.Auto
        ' DeleteInfoData Procedure End
    End Sub

    ''' <summary>
    ''' Loads ID and name pairs for one type, sorted by name, into the grid. SaveInfoData,
    ''' DeleteInfoData and the type change all call it after their work.
    ''' </summary>
    Private Sub ShowInformationList(ByVal strInfoType As Integer)
        ' ShowInformationList Procedure Start
        Dim strPopulate As String = ""

        ' Change the cursor type to wait cursor.
        Cursor.Current = Cursors.WaitCursor
        ' Clearing the columns lets the grid build them from the new table, so Columns(0) and
        ' Columns(1) below are the ID and name fields of the query in that order.
        gvInfoList.Columns.Clear()
        Select Case strInfoType
            Case TYPE_Company
                strPopulate = "SELECT CompanyID, CompanyName FROM Data_Company ORDER BY CompanyName"
            Case TYPE_Department
                strPopulate = "SELECT DepartmentID, DepartmentName FROM Data_Department ORDER BY DepartmentName"
            Case TYPE_Title
                strPopulate = "SELECT TitleID, TitleName FROM Data_Title ORDER BY TitleName"
            Case TYPE_Area
                strPopulate = "SELECT AreaID, AreaName FROM Data_Area ORDER BY AreaName"
            Case TYPE_Floor
                strPopulate = "SELECT FloorID, Floor FROM Data_AreaFloor ORDER BY Floor"
        End Select

        ' The Catch ignores every failure, such as a failed connection or the empty query left by
        ' a type outside 0 to 4, so callers get no signal and the grid keeps whatever state these
        ' steps reached.
        Try
            Dim adoData As OleDbDataAdapter = New OleDbDataAdapter(strPopulate, gDatabaseConnection)
            Dim myDataSet As DataSet = New DataSet()
            ' The query runs through the shared gDatabaseConnection. Tables(0) is the single
            ' result table the SELECT produces.
            adoData.Fill(myDataSet)
            grdInfoList.DataSource = myDataSet.Tables(0)

            ' Widths are set before column 0 is hidden, so only the 220-wide name column shows.
            gvInfoList.Columns(0).Width = 120
            gvInfoList.Columns(1).Width = 220

            ' Set ID Column Invisible and Change the Column Name
            gvInfoList.Columns(0).Visible = False
            gvInfoList.Columns(0).Caption = "ID"

            gvInfoList.Columns(1).Caption = colName

        Catch ex As Exception
        End Try

        ' Change the cursor type to default cursor.
        Cursor.Current = Cursors.Default
        ' ShowInformationList Procedure End
    End Sub

    ''' <summary>
    ''' Stops at the first blank field, checking the type before the name. It marks that field red,
    ''' focuses it and attaches the message to the WinForms ErrorProvider. Clear at the start
    ''' removes the mark left by an earlier failure.
    ''' </summary>
    Private Function ValidCheckInput() As Boolean
        ' ValidCheckInput Procedure Start
        ErrorProvider.Clear()

        If Trim(cbInfoType.Text) = "" Then
            ValidCheckInput = False
            cbInfoType.ForeColor = Color.Red
            cbInfoType.Focus()
            ErrorProvider.SetError(cbInfoType, msg0006)
            Exit Function
        ElseIf Trim(teInfoName.Text) = "" Then
            ValidCheckInput = False
            teInfoName.ForeColor = Color.Red
            teInfoName.Focus()
            ErrorProvider.SetError(teInfoName, msg0007)
            Exit Function
        End If

        ValidCheckInput = True
        ' ValidCheckInput Procedure End
    End Function

    ''' <summary>
    ''' Builds an exact-match SELECT for the chosen table with the name escaped by SqlText. A result
    ''' equal to Nothing from cmdExcuteScalar counts as free, and anything else counts as taken.
    ''' strType arrives as the String form of the index, and Select Case converts it to compare with
    ''' the integer constants.
    ''' </summary>
    Private Function CheckInfoNameDuplicate(ByVal strType As String, ByVal strName As String) As Boolean
        ' CheckInfoNameDuplicate Procedure Start
        Dim objChk As Object
        Dim strPopulate As String = ""

        Select Case strType
            Case TYPE_Company
                strPopulate = "SELECT * FROM Data_Company WHERE CompanyName = N'" & SqlText(strName) & "'"
            Case TYPE_Department
                strPopulate = "SELECT * FROM Data_Department WHERE DepartmentName = N'" & SqlText(strName) & "'"
            Case TYPE_Title
                strPopulate = "SELECT * FROM Data_Title WHERE TitleName = N'" & SqlText(strName) & "'"
            Case TYPE_Area
                strPopulate = "SELECT * FROM Data_Area WHERE AreaName = N'" & SqlText(strName) & "'"
            Case TYPE_Floor
                strPopulate = "SELECT * FROM Data_AreaFloor WHERE Floor = N'" & SqlText(strName) & "'"
        End Select

        objChk = cmdExcuteScalar(strPopulate)
        If objChk = Nothing Then
            CheckInfoNameDuplicate = False
        Else
            CheckInfoNameDuplicate = True
        End If
        ' CheckInfoNameDuplicate Procedure End
    End Function

    ''' <summary>
    ''' MAX over an empty table gives NULL. The code treats a DBNull result as 0; any other result
    ''' is parsed through its string form, so a maximum of 12 returns 12 and SaveInfoData adds 1.
    ''' </summary>
    Private Function CheckMaxID(ByVal strType As Integer) As Long
        ' CheckMaxID Procedure Start
        Dim strPopulate As String = ""
        Dim objMaxID As Object

        Select Case strType
            Case TYPE_Company
                strPopulate = "SELECT MAX(CompanyID) FROM Data_Company"
            Case TYPE_Department
                strPopulate = "SELECT MAX(DepartmentID) FROM Data_Department"
            Case TYPE_Title
                strPopulate = "SELECT MAX(TitleID) FROM Data_Title"
            Case TYPE_Area
                strPopulate = "SELECT MAX(AreaID) FROM Data_Area"
            Case TYPE_Floor
                strPopulate = "SELECT MAX(FloorID) FROM Data_AreaFloor"
        End Select

        objMaxID = cmdExcuteScalar(strPopulate)
        If IsDBNull(objMaxID) Then
            CheckMaxID = 0
        Else
            CheckMaxID = CLng(objMaxID.ToString())
        End If
        ' CheckMaxID Procedure End
    End Function

End Class
