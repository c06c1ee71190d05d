' Stand-in for the DevExpress grid: a GridControl shows its DataSource (a DataTable) in a read-only
' WinForms DataGridView through its GridView. Row handle i is row i of the table's default view.
' Columns follow the table's columns when the DataSource is set while the view has none. The
' appearance and option settings of the designer files are plain properties (look only).
Imports System.ComponentModel
Imports System.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize
        Friend ReadOnly Table As New DataGridView With {
            .Dock = DockStyle.Fill, .ReadOnly = True, .AutoGenerateColumns = False,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False,
            .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .BackgroundColor = SystemColors.Window}
        Private mMainView As BaseView
        Private mDataSource As Object

        Public Sub New()
            Controls.Add(Table)
            AddHandler Table.CellClick, AddressOf TableCellClick
        End Sub

        Public ReadOnly Property ViewCollection As New List(Of BaseView)

        Public Property MainView As BaseView
            Get
                Return mMainView
            End Get
            Set(ByVal value As BaseView)
                mMainView = value
                If value IsNot Nothing AndAlso value.GridControl IsNot Me Then value.GridControl = Me
            End Set
        End Property

        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(ByVal value As Object)
                mDataSource = value
                If mMainView IsNot Nothing Then mMainView.DataSourceChanged()
            End Set
        End Property

        ' A click on a row focuses it, then the grid raises its own Click.
        Private Sub TableCellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            If mMainView IsNot Nothing Then mMainView.RowClicked(e.RowIndex)
            OnClick(EventArgs.Empty)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Columns

    ''' <summary>One shown field of the table: caption, visibility and width.</summary>
    Public Class GridColumn
        Private mCaption As String
        Private mVisible As Boolean = True
        Private mWidth As Integer = 100
        Friend TableColumn As DataGridViewColumn

        Friend Sub New(ByVal fieldName As String)
            Me.FieldName = fieldName
            mCaption = fieldName
        End Sub

        Friend ReadOnly Property FieldName As String

        Public Property Caption As String
            Get
                Return mCaption
            End Get
            Set(ByVal value As String)
                mCaption = value
                If TableColumn IsNot Nothing Then TableColumn.HeaderText = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                If TableColumn IsNot Nothing Then TableColumn.Visible = value
            End Set
        End Property

        Public Property Width As Integer
            Get
                Return If(TableColumn IsNot Nothing, TableColumn.Width, mWidth)
            End Get
            Set(ByVal value As Integer)
                mWidth = value
                If TableColumn IsNot Nothing Then TableColumn.Width = value
            End Set
        End Property
    End Class

    Public Class GridColumnCollection
        Private ReadOnly mColumns As New List(Of GridColumn)
        Private ReadOnly mTable As DataGridView

        Friend Sub New(ByVal table As DataGridView)
            mTable = table
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As GridColumn
            Get
                Return mColumns(index)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return mColumns.Count
            End Get
        End Property

        Public Sub Clear()
            mColumns.Clear()
            If mTable IsNot Nothing Then mTable.Columns.Clear()
        End Sub

        Friend Sub Add(ByVal column As GridColumn)
            mColumns.Add(column)
        End Sub

        Friend Function FindByTableColumn(ByVal column As DataGridViewColumn) As GridColumn
            Return mColumns.Find(Function(c) c.TableColumn Is column)
        End Function

        Friend Function ToList() As List(Of GridColumn)
            Return New List(Of GridColumn)(mColumns)
        End Function
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Base

    Public MustInherit Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Private mGrid As GridControl

        Public Property Name As String

        Public Property GridControl As GridControl
            Get
                Return mGrid
            End Get
            Set(ByVal value As GridControl)
                If mGrid Is value Then Return
                mGrid = value
                Attach()
                If value IsNot Nothing AndAlso value.MainView IsNot Me Then value.MainView = Me
            End Set
        End Property

        Friend MustOverride Sub Attach()
        Friend MustOverride Sub DataSourceChanged()
        Friend MustOverride Sub RowClicked(ByVal rowHandle As Integer)

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    ''' <summary>Raised for each shown cell; a ForeColor set in Appearance colours the cell.</summary>
    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Friend Sub New(ByVal rowHandle As Integer, ByVal column As GridColumn)
            Me.RowHandle = rowHandle
            Me.Column = column
        End Sub
        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property Appearance As New AppearanceSettings()
    End Class

    Public Class GridView
        Inherits BaseView
        ''' <summary>
        ''' No focused row is -1 in this stub, whereas DevExpress uses GridControl.InvalidRowHandle
        ''' (Int32.MinValue) for that and gives negative handles such as -1 to group rows.
        ''' </summary>
        Private Const NoRow As Integer = -1
        Private mColumns As GridColumnCollection
        Private mFocused As Integer = NoRow
        Private mUpdating As Integer

        Public ReadOnly Property Appearance As New GridViewAppearances
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection
        Public ReadOnly Property OptionsView As New GridOptionsView

        Public Event RowCellStyle(ByVal sender As Object, ByVal e As RowCellStyleEventArgs)

        Private ReadOnly Property Table As DataGridView
            Get
                Return If(GridControl Is Nothing, Nothing, GridControl.Table)
            End Get
        End Property

        Public ReadOnly Property Columns As GridColumnCollection
            Get
                If mColumns Is Nothing Then mColumns = New GridColumnCollection(Table)
                Return mColumns
            End Get
        End Property

        Friend Overrides Sub Attach()
            mColumns = Nothing
            If Table Is Nothing Then Return
            AddHandler Table.CellFormatting, AddressOf TableCellFormatting
            AddHandler Table.CurrentCellChanged, AddressOf TableCurrentCellChanged
        End Sub

        ' The rows shown: the default view of the DataTable (or the DataView) set as DataSource.
        Private ReadOnly Property Rows As DataView
            Get
                If GridControl Is Nothing Then Return Nothing
                Dim source As Object = GridControl.DataSource
                If TypeOf source Is DataTable Then Return CType(source, DataTable).DefaultView
                ' Only a DataTable or a DataView gives rows in this stub, so any other DataSource,
                ' such as a BindingSource or a list, shows nothing here, while DevExpress binds
                ' those too.
                Return TryCast(source, DataView)
            End Get
        End Property

        Friend Overrides Sub DataSourceChanged()
            Dim view As DataView = Rows
            Table.DataSource = Nothing
            If view IsNot Nothing AndAlso Columns.Count = 0 Then
                For Each field As DataColumn In view.Table.Columns
                    Columns.Add(New GridColumn(field.ColumnName))
                Next
            End If
            Table.Columns.Clear()
            For Each col In Columns.ToList()
                ' Every column is made not sortable here, unlike DevExpress, where a click on a
                ' column header sorts the view by default.
                Dim shown As New DataGridViewTextBoxColumn With {
                    .DataPropertyName = col.FieldName, .Name = col.FieldName, .HeaderText = col.Caption,
                    .Visible = col.Visible, .Width = col.Width, .SortMode = DataGridViewColumnSortMode.NotSortable}
                Table.Columns.Add(shown)
                col.TableColumn = shown
            Next
            Table.DataSource = view
            FocusedRowHandle = If(RowCount > 0, 0, NoRow)
        End Sub

        Public ReadOnly Property RowCount As Integer
            Get
                Return If(Rows Is Nothing, 0, Rows.Count)
            End Get
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                Return If(mFocused < RowCount, mFocused, NoRow)
            End Get
            Set(ByVal value As Integer)
                If value >= RowCount Then value = RowCount - 1
                If value < 0 Then value = NoRow
                mFocused = value
                Try
                    If value >= 0 AndAlso value < Table.Rows.Count Then
                        For Each shown As DataGridViewColumn In Table.Columns
                            If shown.Visible Then
                                Table.CurrentCell = Table.Rows(value).Cells(shown.Index)
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As InvalidOperationException
                End Try
            End Set
        End Property

        Friend Overrides Sub RowClicked(ByVal rowHandle As Integer)
            mFocused = rowHandle
        End Sub

        Private Sub TableCurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs)
            If Table.CurrentCell IsNot Nothing Then mFocused = Table.CurrentCell.RowIndex
        End Sub

        ''' <summary>The value in the row of the column's field; Nothing for a row that is not there.</summary>
        Public Function GetRowCellValue(ByVal rowHandle As Integer, ByVal column As GridColumn) As Object
            If column Is Nothing Then Return Nothing
            Return GetRowCellValue(rowHandle, column.FieldName)
        End Function

        Public Function GetRowCellValue(ByVal rowHandle As Integer, ByVal fieldName As String) As Object
            If rowHandle < 0 OrElse rowHandle >= RowCount Then Return Nothing
            Return Rows(rowHandle).Row(fieldName)
        End Function

        Public Function GetRowCellDisplayText(ByVal rowHandle As Integer, ByVal column As GridColumn) As String
            Dim value As Object = GetRowCellValue(rowHandle, column)
            If value Is Nothing OrElse IsDBNull(value) Then Return ""
            Return value.ToString()
        End Function

        ''' <summary>Writes the value into the bound table's row (not into the database).</summary>
        Public Sub SetRowCellValue(ByVal rowHandle As Integer, ByVal fieldName As String, ByVal value As Object)
            If rowHandle < 0 OrElse rowHandle >= RowCount Then Return
            Rows(rowHandle).Row(fieldName) = value
        End Sub

        Public Sub BeginUpdate()
            mUpdating += 1
            If Table IsNot Nothing Then Table.SuspendLayout()
        End Sub

        Public Sub EndUpdate()
            If mUpdating = 0 Then Return
            mUpdating -= 1
            If Table IsNot Nothing Then
                Table.ResumeLayout()
                If mUpdating = 0 Then Table.Invalidate()
            End If
        End Sub

        Public Sub BestFitColumns()
            Try
                Table.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
            Catch ex As InvalidOperationException
            End Try
        End Sub

        Private Sub TableCellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim col As GridColumn = Columns.FindByTableColumn(Table.Columns(e.ColumnIndex))
            Dim style As New RowCellStyleEventArgs(e.RowIndex, col)
            RaiseEvent RowCellStyle(Me, style)
            ' Only ForeColor is applied in this stub, while DevExpress also applies the BackColor,
            ' Font and other settings that a RowCellStyle handler puts in Appearance.
            If style.Appearance.ForeColor <> Color.Empty Then e.CellStyle.ForeColor = style.Appearance.ForeColor
        End Sub
    End Class

    Public Class GridOptionsBehavior
        ''' <summary>
        ''' These are kept only, and the table stays read-only whatever they say, whereas in
        ''' DevExpress Editable (True by default) lets the user edit cells in place.
        ''' </summary>
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
    End Class

    Public Class GridOptionsView
        ''' <summary>
        ''' This is kept only and no group panel is drawn, whereas DevExpress shows a group panel
        ''' above the column headers while this is True.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
    End Class

    ''' <summary>The look of each part of the grid; kept only (look only).</summary>
    Public Class GridViewAppearances
        Public ReadOnly Property ColumnFilterButton As New AppearanceSettings()
        Public ReadOnly Property ColumnFilterButtonActive As New AppearanceSettings()
        Public ReadOnly Property CustomizationFormHint As New AppearanceSettings()
        Public ReadOnly Property DetailTip As New AppearanceSettings()
        Public ReadOnly Property Empty As New AppearanceSettings()
        Public ReadOnly Property EvenRow As New AppearanceSettings()
        Public ReadOnly Property FilterCloseButton As New AppearanceSettings()
        Public ReadOnly Property FilterPanel As New AppearanceSettings()
        Public ReadOnly Property FixedLine As New AppearanceSettings()
        Public ReadOnly Property FocusedCell As New AppearanceSettings()
        Public ReadOnly Property FocusedRow As New AppearanceSettings()
        Public ReadOnly Property FooterPanel As New AppearanceSettings()
        Public ReadOnly Property GroupButton As New AppearanceSettings()
        Public ReadOnly Property GroupFooter As New AppearanceSettings()
        Public ReadOnly Property GroupPanel As New AppearanceSettings()
        Public ReadOnly Property GroupRow As New AppearanceSettings()
        Public ReadOnly Property HeaderPanel As New AppearanceSettings()
        Public ReadOnly Property HideSelectionRow As New AppearanceSettings()
        Public ReadOnly Property HorzLine As New AppearanceSettings()
        Public ReadOnly Property OddRow As New AppearanceSettings()
        Public ReadOnly Property Preview As New AppearanceSettings()
        Public ReadOnly Property Row As New AppearanceSettings()
        Public ReadOnly Property RowSeparator As New AppearanceSettings()
        Public ReadOnly Property SelectedRow As New AppearanceSettings()
        Public ReadOnly Property TopNewRow As New AppearanceSettings()
        Public ReadOnly Property VertLine As New AppearanceSettings()
        Public ReadOnly Property ViewCaption As New AppearanceSettings()
    End Class

End Namespace
