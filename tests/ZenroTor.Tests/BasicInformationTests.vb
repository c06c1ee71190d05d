Imports System.Reflection

''' <summary>
''' The Basic Information screen, used through its own type list, buttons and grid on a new
''' upgraded database: New/Save adds, a clicked row renamed and saved carries the new name into the
''' rows that use it, Delete (answered Yes) clears or replaces it there, and bad names are refused.
''' </summary>
Public Class BasicInformationTests

    ' The five types in the order of the type list: table, name column.
    Private Shared ReadOnly Types(,) As String = {{"Data_Company", "CompanyName"}, {"Data_Department", "DepartmentName"},
        {"Data_Title", "TitleName"}, {"Data_Area", "AreaName"}, {"Data_AreaFloor", "Floor"}}

    ' A new database where each type holds "Old" plus a person, a door, an input, an output and
    ' both map rows that use the old names; then the screen, opened on the first type.
    Private Shared Function OpenScreen() As BasicInformation
        TestDatabase.Open(upgrade:=True)
        For i = 0 To 4
            TestDatabase.Execute("INSERT INTO " & Types(i, 0) & " (" & Types(i, 1) & ") VALUES (?)", "Old" & i)
        Next
        TestDatabase.Execute("INSERT INTO Data_Person (PersonID, CompanyName, DepartmentName, TitleName) VALUES ('P1', 'Old0', 'Old1', 'Old2')")
        TestDatabase.Execute("INSERT INTO System_Device_Door (SystemWorkID, DeviceID, DoorID, DoorLocationArea, DoorLocationFloor) VALUES ('1', '1', '1', 'Old3', 'Old4')")
        TestDatabase.Execute("INSERT INTO System_Device_Input (SystemWorkID, DeviceID, InputID, InputStatusType, InputLocationArea, InputLocationFloor) VALUES ('1', '1', '1', '1', 'Old3', 'Old4')")
        TestDatabase.Execute("INSERT INTO System_Device_Output (SystemWorkID, DeviceID, OutputID, OutputLocationArea, OutputLocationFloor) VALUES ('1', '1', '1', 'Old3', 'Old4')")
        TestDatabase.Execute("INSERT INTO System_Map_Master (MapLocationArea, MapLocationFloor) VALUES ('Old3', 'Old4')")
        TestDatabase.Execute("INSERT INTO System_Map_Detail (IDX, MapLocationArea, MapLocationFloor) VALUES (1, 'Old3', 'Old4')")
        Dim form As New BasicInformation()
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Private Shared Function Listed(ByVal form As BasicInformation) As String
        Dim names As New List(Of String)
        For i = 0 To form.gvInfoList.RowCount - 1
            names.Add(form.gvInfoList.GetRowCellValue(i, form.gvInfoList.Columns(1)).ToString())
        Next
        Return String.Join(",", names)
    End Function

    ' A user's click on the grid row that shows the name.
    Private Shared Sub ClickRow(ByVal form As BasicInformation, ByVal name As String)
        For i = 0 To form.gvInfoList.RowCount - 1
            If form.gvInfoList.GetRowCellValue(i, form.gvInfoList.Columns(1)).ToString() = name Then form.gvInfoList.FocusedRowHandle = i
        Next
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form.grdInfoList, {EventArgs.Empty})
    End Sub

    ' Where the name of type i is used, as "table.column".
    Private Shared Function Uses(ByVal i As Integer) As String()
        Dim place As String = If(i = 3, "Area", "Floor")
        If i < 3 Then Return {"Data_Person." & Types(i, 1)}
        Return {"System_Device_Door.DoorLocation" & place, "System_Device_Input.InputLocation" & place,
                "System_Device_Output.OutputLocation" & place, "System_Map_Master.MapLocation" & place, "System_Map_Detail.MapLocation" & place}
    End Function

    Private Shared Function Used(ByVal use As String) As String
        Dim parts() As String = use.Split("."c)
        Return CStr(TestDatabase.Value("SELECT " & parts(1) & " FROM " & parts(0)))
    End Function

    <Fact>
    Public Sub EachTypeIsListedAndNewSaveAddsToIt()
        Using form As BasicInformation = OpenScreen()
            Assert.Equal({"Company", "Department", "Title", "Area", "Floor"}, form.cbInfoType.Properties.Items.Cast(Of String)())
            For i = 0 To 4
                form.cbInfoType.SelectedIndex = i
                Assert.Equal("Old" & i, Listed(form))
                form.btInfoNew.PerformClick()
                form.teInfoName.Text = "New" & i
                form.btInfoSave.PerformClick()
                Assert.Equal("New" & i & ",Old" & i, Listed(form))
                Assert.Equal(1L, CLng(TestDatabase.Value("SELECT COUNT(*) FROM " & Types(i, 0) & " WHERE " & Types(i, 1) & " = ?", "New" & i)))
            Next

            ' After a row was clicked: New, a name, then a click where no row is; Save still adds.
            ClickRow(form, "Old4")
            form.btInfoNew.PerformClick()
            form.teInfoName.Text = "Fresh"
            form.gvInfoList.FocusedRowHandle = -1
            ClickRow(form, "")
            form.btInfoSave.PerformClick()
            Assert.Equal("Fresh,New4,Old4", Listed(form))
        End Using
    End Sub

    <Fact>
    Public Sub RenameCarriesIntoPersonsDevicesAndMaps()
        Using form As BasicInformation = OpenScreen()
            For i = 0 To 4
                form.cbInfoType.SelectedIndex = i
                ClickRow(form, "Old" & i)
                Assert.Equal("Old" & i, form.teInfoName.Text)
                form.teInfoName.Text = "Renamed" & i
                form.btInfoSave.PerformClick()
                Assert.Equal("Renamed" & i, Listed(form))
                For Each use In Uses(i)
                    Assert.Equal(use & "=Renamed" & i, use & "=" & Used(use))
                Next
            Next
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAnsweredYesClearsPersonsAndUnassignsDevicesAndMaps()
        Using form As BasicInformation = OpenScreen(), watcher As New ModalWatcher()
            For i = 0 To 4
                form.cbInfoType.SelectedIndex = i
                ClickRow(form, "Old" & i)
                form.btInfoDelete.PerformClick()
                Assert.Equal("", Listed(form))
                For Each use In Uses(i)
                    Assert.Equal(use & "=" & If(i < 3, "", "Unassigned"), use & "=" & Used(use))
                Next
            Next
            Assert.Equal(5, watcher.Messages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyAndDuplicateNamesAreRefused()
        Using form As BasicInformation = OpenScreen(), watcher As New ModalWatcher()
            form.btInfoNew.PerformClick()
            form.btInfoSave.PerformClick()
            Assert.Equal("Please enter the name.", form.ErrorProvider.GetError(form.teInfoName))

            form.teInfoName.Text = "Old0"
            form.btInfoSave.PerformClick()
            Assert.Equal({"The name is already registered."}, watcher.Messages)
            Assert.Equal("Old0", Listed(form))

            form.teInfoName.Text = "OLD0"
            form.btInfoSave.PerformClick()
            Assert.Equal({"The name is already registered.", "The name is already registered."}, watcher.Messages)
            Assert.Equal("Old0", Listed(form))
        End Using
    End Sub

End Class
