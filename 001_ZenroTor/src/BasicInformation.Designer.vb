<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicInformation
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BasicInformation))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.lbSetupTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lkExit = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControlBasicInfo = New DevExpress.XtraLayout.LayoutControl()
        Me.teInfoName = New DevExpress.XtraEditors.TextEdit()
        Me.cbInfoType = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btInfoDelete = New DevExpress.XtraEditors.SimpleButton()
        Me.btInfoNew = New DevExpress.XtraEditors.SimpleButton()
        Me.btInfoSave = New DevExpress.XtraEditors.SimpleButton()
        Me.grdInfoList = New DevExpress.XtraGrid.GridControl()
        Me.gvInfoList = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DxValidationProvider = New DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LayoutControlBasicInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControlBasicInfo.SuspendLayout()
        CType(Me.teInfoName.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbInfoType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdInfoList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvInfoList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DxValidationProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.Black
        Me.PanelControl1.Appearance.BackColor2 = System.Drawing.Color.White
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.Controls.Add(Me.lbSetupTitle)
        Me.PanelControl1.Controls.Add(Me.lkExit)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.LookAndFeel.SkinName = "Darkroom"
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(386, 54)
        Me.PanelControl1.TabIndex = 9
        '
        'lbSetupTitle
        '
        Me.lbSetupTitle.Appearance.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.lbSetupTitle.Location = New System.Drawing.Point(14, 13)
        Me.lbSetupTitle.Name = "lbSetupTitle"
        Me.lbSetupTitle.Size = New System.Drawing.Size(226, 25)
        Me.lbSetupTitle.TabIndex = 49
        Me.lbSetupTitle.Text = "Basic Information Setup"
        '
        'lkExit
        '
        Me.lkExit.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkExit.Location = New System.Drawing.Point(342, 33)
        Me.lkExit.Name = "lkExit"
        Me.lkExit.Size = New System.Drawing.Size(26, 13)
        Me.lkExit.TabIndex = 49
        Me.lkExit.Text = "Close"
        '
        'LayoutControlBasicInfo
        '
        Me.LayoutControlBasicInfo.Controls.Add(Me.teInfoName)
        Me.LayoutControlBasicInfo.Controls.Add(Me.cbInfoType)
        Me.LayoutControlBasicInfo.Controls.Add(Me.btInfoDelete)
        Me.LayoutControlBasicInfo.Controls.Add(Me.btInfoNew)
        Me.LayoutControlBasicInfo.Controls.Add(Me.btInfoSave)
        Me.LayoutControlBasicInfo.Controls.Add(Me.grdInfoList)
        Me.LayoutControlBasicInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControlBasicInfo.Location = New System.Drawing.Point(0, 54)
        Me.LayoutControlBasicInfo.Name = "LayoutControlBasicInfo"
        Me.LayoutControlBasicInfo.Root = Me.LayoutControlGroup
        Me.LayoutControlBasicInfo.Size = New System.Drawing.Size(386, 377)
        Me.LayoutControlBasicInfo.TabIndex = 10
        Me.LayoutControlBasicInfo.Text = "LayoutControl1"
        '
        'teInfoName
        '
        Me.teInfoName.Location = New System.Drawing.Point(12, 36)
        Me.teInfoName.Name = "teInfoName"
        Me.teInfoName.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.teInfoName.Properties.Appearance.Options.UseFont = True
        Me.teInfoName.Size = New System.Drawing.Size(362, 20)
        Me.teInfoName.StyleController = Me.LayoutControlBasicInfo
        Me.teInfoName.TabIndex = 48
        '
        'cbInfoType
        '
        Me.cbInfoType.Location = New System.Drawing.Point(12, 12)
        Me.cbInfoType.Name = "cbInfoType"
        Me.cbInfoType.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbInfoType.Properties.Appearance.Options.UseFont = True
        Me.cbInfoType.Properties.AppearanceDropDown.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbInfoType.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cbInfoType.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cbInfoType.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cbInfoType.Size = New System.Drawing.Size(362, 20)
        Me.cbInfoType.StyleController = Me.LayoutControlBasicInfo
        Me.cbInfoType.TabIndex = 46
        '
        'btInfoDelete
        '
        Me.btInfoDelete.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btInfoDelete.Appearance.Options.UseFont = True
        Me.btInfoDelete.Location = New System.Drawing.Point(257, 60)
        Me.btInfoDelete.Name = "btInfoDelete"
        Me.btInfoDelete.Size = New System.Drawing.Size(117, 22)
        Me.btInfoDelete.StyleController = Me.LayoutControlBasicInfo
        Me.btInfoDelete.TabIndex = 45
        Me.btInfoDelete.Text = "Delete"
        '
        'btInfoNew
        '
        Me.btInfoNew.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btInfoNew.Appearance.Options.UseFont = True
        Me.btInfoNew.Location = New System.Drawing.Point(12, 60)
        Me.btInfoNew.Name = "btInfoNew"
        Me.btInfoNew.Size = New System.Drawing.Size(118, 22)
        Me.btInfoNew.StyleController = Me.LayoutControlBasicInfo
        Me.btInfoNew.TabIndex = 43
        Me.btInfoNew.Text = "New"
        '
        'btInfoSave
        '
        Me.btInfoSave.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btInfoSave.Appearance.Options.UseFont = True
        Me.btInfoSave.Location = New System.Drawing.Point(134, 60)
        Me.btInfoSave.Name = "btInfoSave"
        Me.btInfoSave.Size = New System.Drawing.Size(119, 22)
        Me.btInfoSave.StyleController = Me.LayoutControlBasicInfo
        Me.btInfoSave.TabIndex = 44
        Me.btInfoSave.Text = "Save"
        '
        'grdInfoList
        '
        Me.grdInfoList.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdInfoList.Location = New System.Drawing.Point(12, 96)
        Me.grdInfoList.MainView = Me.gvInfoList
        Me.grdInfoList.Name = "grdInfoList"
        Me.grdInfoList.Size = New System.Drawing.Size(362, 269)
        Me.grdInfoList.TabIndex = 47
        Me.grdInfoList.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvInfoList})
        '
        'gvInfoList
        '
        Me.gvInfoList.Appearance.ColumnFilterButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.ColumnFilterButton.Options.UseFont = True
        Me.gvInfoList.Appearance.ColumnFilterButtonActive.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.ColumnFilterButtonActive.Options.UseFont = True
        Me.gvInfoList.Appearance.CustomizationFormHint.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.CustomizationFormHint.Options.UseFont = True
        Me.gvInfoList.Appearance.DetailTip.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.DetailTip.Options.UseFont = True
        Me.gvInfoList.Appearance.Empty.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.Empty.Options.UseFont = True
        Me.gvInfoList.Appearance.EvenRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.EvenRow.Options.UseFont = True
        Me.gvInfoList.Appearance.FilterCloseButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.FilterCloseButton.ForeColor = System.Drawing.Color.OrangeRed
        Me.gvInfoList.Appearance.FilterCloseButton.Options.UseFont = True
        Me.gvInfoList.Appearance.FilterCloseButton.Options.UseForeColor = True
        Me.gvInfoList.Appearance.FilterPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.FilterPanel.ForeColor = System.Drawing.Color.OrangeRed
        Me.gvInfoList.Appearance.FilterPanel.Options.UseFont = True
        Me.gvInfoList.Appearance.FilterPanel.Options.UseForeColor = True
        Me.gvInfoList.Appearance.FixedLine.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.FixedLine.Options.UseFont = True
        Me.gvInfoList.Appearance.FocusedCell.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.FocusedCell.Options.UseFont = True
        Me.gvInfoList.Appearance.FocusedRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.FocusedRow.Options.UseFont = True
        Me.gvInfoList.Appearance.FooterPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.FooterPanel.Options.UseFont = True
        Me.gvInfoList.Appearance.GroupButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.GroupButton.Options.UseFont = True
        Me.gvInfoList.Appearance.GroupFooter.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.GroupFooter.Options.UseFont = True
        Me.gvInfoList.Appearance.GroupPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.GroupPanel.ForeColor = System.Drawing.Color.Transparent
        Me.gvInfoList.Appearance.GroupPanel.Options.UseFont = True
        Me.gvInfoList.Appearance.GroupPanel.Options.UseForeColor = True
        Me.gvInfoList.Appearance.GroupRow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gvInfoList.Appearance.GroupRow.ForeColor = System.Drawing.Color.Transparent
        Me.gvInfoList.Appearance.GroupRow.Options.UseFont = True
        Me.gvInfoList.Appearance.GroupRow.Options.UseForeColor = True
        Me.gvInfoList.Appearance.HeaderPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvInfoList.Appearance.HideSelectionRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.HideSelectionRow.Options.UseFont = True
        Me.gvInfoList.Appearance.HorzLine.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.HorzLine.Options.UseFont = True
        Me.gvInfoList.Appearance.OddRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.OddRow.Options.UseFont = True
        Me.gvInfoList.Appearance.Preview.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.Preview.ForeColor = System.Drawing.Color.DodgerBlue
        Me.gvInfoList.Appearance.Preview.Options.UseFont = True
        Me.gvInfoList.Appearance.Preview.Options.UseForeColor = True
        Me.gvInfoList.Appearance.Row.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.Row.Options.UseFont = True
        Me.gvInfoList.Appearance.RowSeparator.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.RowSeparator.Options.UseFont = True
        Me.gvInfoList.Appearance.SelectedRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.SelectedRow.Options.UseFont = True
        Me.gvInfoList.Appearance.TopNewRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.TopNewRow.Options.UseFont = True
        Me.gvInfoList.Appearance.VertLine.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.VertLine.Options.UseFont = True
        Me.gvInfoList.Appearance.ViewCaption.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvInfoList.Appearance.ViewCaption.Options.UseFont = True
        Me.gvInfoList.GridControl = Me.grdInfoList
        Me.gvInfoList.Name = "gvInfoList"
        Me.gvInfoList.OptionsBehavior.Editable = False
        Me.gvInfoList.OptionsBehavior.ReadOnly = True
        Me.gvInfoList.OptionsSelection.EnableAppearanceFocusedCell = False
        Me.gvInfoList.OptionsView.ShowGroupPanel = False
        '
        'LayoutControlGroup
        '
        Me.LayoutControlGroup.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup.GroupBordersVisible = False
        Me.LayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4, Me.LayoutControlItem5, Me.LayoutControlItem7, Me.LayoutControlItem6, Me.EmptySpaceItem1})
        Me.LayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup.Name = "LayoutControlGroup"
        Me.LayoutControlGroup.Size = New System.Drawing.Size(386, 377)
        Me.LayoutControlGroup.Text = "LayoutControlGroup"
        Me.LayoutControlGroup.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.btInfoNew
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(122, 26)
        Me.LayoutControlItem2.Text = "LayoutControlItem2"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextToControlDistance = 0
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.btInfoSave
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(122, 48)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(123, 26)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.btInfoDelete
        Me.LayoutControlItem4.CustomizationFormText = "LayoutControlItem4"
        Me.LayoutControlItem4.Location = New System.Drawing.Point(245, 48)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(121, 26)
        Me.LayoutControlItem4.Text = "LayoutControlItem4"
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextToControlDistance = 0
        Me.LayoutControlItem4.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.cbInfoType
        Me.LayoutControlItem5.CustomizationFormText = "Type"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(366, 24)
        Me.LayoutControlItem5.Text = "Type"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.teInfoName
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(366, 24)
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.grdInfoList
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 84)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(366, 273)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 74)
        Me.EmptySpaceItem1.MaxSize = New System.Drawing.Size(0, 10)
        Me.EmptySpaceItem1.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(366, 10)
        Me.EmptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'BasicInformation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(386, 431)
        Me.Controls.Add(Me.LayoutControlBasicInfo)
        Me.Controls.Add(Me.PanelControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BasicInformation"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Basic Information :: Smart X-Manager"
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.LayoutControlBasicInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControlBasicInfo.ResumeLayout(False)
        CType(Me.teInfoName.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbInfoType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdInfoList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvInfoList, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DxValidationProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControlBasicInfo As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents cbInfoType As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btInfoDelete As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btInfoNew As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btInfoSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents DxValidationProvider As DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider
    Friend WithEvents grdInfoList As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvInfoList As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents teInfoName As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbSetupTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lkExit As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
End Class
