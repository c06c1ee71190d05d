<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CommunicationStatus_Fingerprint_UC
    Inherits DevExpress.XtraEditors.XtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CommunicationStatus_Fingerprint_UC))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.lbTitle = New DevExpress.XtraEditors.LabelControl()
        Me.lkExit = New DevExpress.XtraEditors.LabelControl()
        Me.LayoutControlBasicInfo = New DevExpress.XtraLayout.LayoutControl()
        Me.teFailedCount = New DevExpress.XtraEditors.TextEdit()
        Me.teCompletedCount = New DevExpress.XtraEditors.TextEdit()
        Me.btRetry = New DevExpress.XtraEditors.SimpleButton()
        Me.teInProgressCount = New DevExpress.XtraEditors.TextEdit()
        Me.btCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.btViewResults = New DevExpress.XtraEditors.SimpleButton()
        Me.teTotalCount = New DevExpress.XtraEditors.TextEdit()
        Me.teType = New DevExpress.XtraEditors.TextEdit()
        Me.rgpReportType = New DevExpress.XtraEditors.RadioGroup()
        Me.ProgressBarControl = New DevExpress.XtraEditors.ProgressBarControl()
        Me.grdCommStatus = New DevExpress.XtraGrid.GridControl()
        Me.gvCommStatus = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.LayoutControlGroup = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.grpResultView = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.grpResultType = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem6 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem1 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem10 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.grpStatus = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.lbType = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lbAllPackets = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lbInProgressPackets = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lbFailedPackets = New DevExpress.XtraLayout.LayoutControlItem()
        Me.lbCompletedPackets = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.DxValidationProvider = New DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider(Me.components)
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TimerRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tmrStopCheck = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LayoutControlBasicInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControlBasicInfo.SuspendLayout()
        CType(Me.teFailedCount.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.teCompletedCount.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.teInProgressCount.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.teTotalCount.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.teType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.rgpReportType.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCommStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvCommStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpResultView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpResultType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grpStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbAllPackets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbInProgressPackets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbFailedPackets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lbCompletedPackets, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DxValidationProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControl1
        '
        Me.PanelControl1.Appearance.BackColor = System.Drawing.Color.Black
        Me.PanelControl1.Appearance.BackColor2 = System.Drawing.Color.White
        Me.PanelControl1.Appearance.Options.UseBackColor = True
        Me.PanelControl1.Controls.Add(Me.lbTitle)
        Me.PanelControl1.Controls.Add(Me.lkExit)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.LookAndFeel.SkinName = "Darkroom"
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(821, 54)
        Me.PanelControl1.TabIndex = 9
        '
        'lbTitle
        '
        Me.lbTitle.Appearance.Font = New System.Drawing.Font("Tahoma", 15.75!)
        Me.lbTitle.Location = New System.Drawing.Point(14, 13)
        Me.lbTitle.Name = "lbTitle"
        Me.lbTitle.Size = New System.Drawing.Size(210, 25)
        Me.lbTitle.TabIndex = 49
        Me.lbTitle.Text = "Communication Status"
        '
        'lkExit
        '
        Me.lkExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lkExit.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lkExit.Location = New System.Drawing.Point(777, 34)
        Me.lkExit.Name = "lkExit"
        Me.lkExit.Size = New System.Drawing.Size(26, 13)
        Me.lkExit.TabIndex = 0
        Me.lkExit.Text = "Close"
        '
        'LayoutControlBasicInfo
        '
        Me.LayoutControlBasicInfo.Controls.Add(Me.teFailedCount)
        Me.LayoutControlBasicInfo.Controls.Add(Me.teCompletedCount)
        Me.LayoutControlBasicInfo.Controls.Add(Me.btRetry)
        Me.LayoutControlBasicInfo.Controls.Add(Me.teInProgressCount)
        Me.LayoutControlBasicInfo.Controls.Add(Me.btCancel)
        Me.LayoutControlBasicInfo.Controls.Add(Me.btViewResults)
        Me.LayoutControlBasicInfo.Controls.Add(Me.teTotalCount)
        Me.LayoutControlBasicInfo.Controls.Add(Me.teType)
        Me.LayoutControlBasicInfo.Controls.Add(Me.rgpReportType)
        Me.LayoutControlBasicInfo.Controls.Add(Me.ProgressBarControl)
        Me.LayoutControlBasicInfo.Controls.Add(Me.grdCommStatus)
        Me.LayoutControlBasicInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControlBasicInfo.Location = New System.Drawing.Point(0, 54)
        Me.LayoutControlBasicInfo.Name = "LayoutControlBasicInfo"
        Me.LayoutControlBasicInfo.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(797, 346, 583, 573)
        Me.LayoutControlBasicInfo.Root = Me.LayoutControlGroup
        Me.LayoutControlBasicInfo.Size = New System.Drawing.Size(821, 356)
        Me.LayoutControlBasicInfo.TabIndex = 10
        Me.LayoutControlBasicInfo.Text = "LayoutControl1"
        '
        'teFailedCount
        '
        Me.teFailedCount.Location = New System.Drawing.Point(702, 67)
        Me.teFailedCount.Name = "teFailedCount"
        Me.teFailedCount.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.teFailedCount.Properties.Appearance.Options.UseFont = True
        Me.teFailedCount.Properties.ReadOnly = True
        Me.teFailedCount.Size = New System.Drawing.Size(95, 20)
        Me.teFailedCount.StyleController = Me.LayoutControlBasicInfo
        Me.teFailedCount.TabIndex = 59
        Me.teFailedCount.TabStop = False
        '
        'teCompletedCount
        '
        Me.teCompletedCount.Location = New System.Drawing.Point(314, 67)
        Me.teCompletedCount.Name = "teCompletedCount"
        Me.teCompletedCount.Properties.AllowFocused = False
        Me.teCompletedCount.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.teCompletedCount.Properties.Appearance.Options.UseFont = True
        Me.teCompletedCount.Properties.ReadOnly = True
        Me.teCompletedCount.Size = New System.Drawing.Size(94, 20)
        Me.teCompletedCount.StyleController = Me.LayoutControlBasicInfo
        Me.teCompletedCount.TabIndex = 58
        Me.teCompletedCount.TabStop = False
        '
        'btRetry
        '
        Me.btRetry.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btRetry.Appearance.Options.UseFont = True
        Me.btRetry.Location = New System.Drawing.Point(279, 149)
        Me.btRetry.Name = "btRetry"
        Me.btRetry.Size = New System.Drawing.Size(263, 36)
        Me.btRetry.StyleController = Me.LayoutControlBasicInfo
        Me.btRetry.TabIndex = 57
        Me.btRetry.TabStop = False
        Me.btRetry.Text = "Re-Upload failed packets."
        '
        'teInProgressCount
        '
        Me.teInProgressCount.Location = New System.Drawing.Point(508, 67)
        Me.teInProgressCount.Name = "teInProgressCount"
        Me.teInProgressCount.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.teInProgressCount.Properties.Appearance.Options.UseFont = True
        Me.teInProgressCount.Properties.ReadOnly = True
        Me.teInProgressCount.Size = New System.Drawing.Size(94, 20)
        Me.teInProgressCount.StyleController = Me.LayoutControlBasicInfo
        Me.teInProgressCount.TabIndex = 56
        Me.teInProgressCount.TabStop = False
        '
        'btCancel
        '
        Me.btCancel.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btCancel.Appearance.Options.UseFont = True
        Me.btCancel.Location = New System.Drawing.Point(546, 149)
        Me.btCancel.Name = "btCancel"
        Me.btCancel.Size = New System.Drawing.Size(263, 36)
        Me.btCancel.StyleController = Me.LayoutControlBasicInfo
        Me.btCancel.TabIndex = 54
        Me.btCancel.TabStop = False
        Me.btCancel.Text = "Cancel"
        Me.btCancel.Visible = False
        '
        'btViewResults
        '
        Me.btViewResults.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btViewResults.Appearance.Options.UseFont = True
        Me.btViewResults.Enabled = False
        Me.btViewResults.Location = New System.Drawing.Point(12, 149)
        Me.btViewResults.Name = "btViewResults"
        Me.btViewResults.Size = New System.Drawing.Size(263, 36)
        Me.btViewResults.StyleController = Me.LayoutControlBasicInfo
        Me.btViewResults.TabIndex = 53
        Me.btViewResults.TabStop = False
        Me.btViewResults.Text = "View Results"
        '
        'teTotalCount
        '
        Me.teTotalCount.Location = New System.Drawing.Point(120, 67)
        Me.teTotalCount.Name = "teTotalCount"
        Me.teTotalCount.Properties.AllowFocused = False
        Me.teTotalCount.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.teTotalCount.Properties.Appearance.Options.UseFont = True
        Me.teTotalCount.Properties.ReadOnly = True
        Me.teTotalCount.Size = New System.Drawing.Size(94, 20)
        Me.teTotalCount.StyleController = Me.LayoutControlBasicInfo
        Me.teTotalCount.TabIndex = 52
        Me.teTotalCount.TabStop = False
        '
        'teType
        '
        Me.teType.Location = New System.Drawing.Point(120, 43)
        Me.teType.Name = "teType"
        Me.teType.Properties.AllowFocused = False
        Me.teType.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.teType.Properties.Appearance.Options.UseFont = True
        Me.teType.Properties.ReadOnly = True
        Me.teType.Size = New System.Drawing.Size(677, 20)
        Me.teType.StyleController = Me.LayoutControlBasicInfo
        Me.teType.TabIndex = 51
        Me.teType.TabStop = False
        '
        'rgpReportType
        '
        Me.rgpReportType.Location = New System.Drawing.Point(24, 230)
        Me.rgpReportType.Name = "rgpReportType"
        Me.rgpReportType.Properties.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rgpReportType.Properties.Appearance.Options.UseFont = True
        Me.rgpReportType.Properties.Items.AddRange(New DevExpress.XtraEditors.Controls.RadioGroupItem() {New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "All Process"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Canceled Process"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Finished Process"), New DevExpress.XtraEditors.Controls.RadioGroupItem(Nothing, "Failed Process")})
        Me.rgpReportType.Size = New System.Drawing.Size(773, 25)
        Me.rgpReportType.StyleController = Me.LayoutControlBasicInfo
        Me.rgpReportType.TabIndex = 50
        '
        'ProgressBarControl
        '
        Me.ProgressBarControl.Location = New System.Drawing.Point(24, 115)
        Me.ProgressBarControl.Name = "ProgressBarControl"
        Me.ProgressBarControl.Size = New System.Drawing.Size(773, 18)
        Me.ProgressBarControl.StyleController = Me.LayoutControlBasicInfo
        Me.ProgressBarControl.TabIndex = 49
        '
        'grdCommStatus
        '
        Me.grdCommStatus.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdCommStatus.Location = New System.Drawing.Point(24, 269)
        Me.grdCommStatus.MainView = Me.gvCommStatus
        Me.grdCommStatus.Name = "grdCommStatus"
        Me.grdCommStatus.Size = New System.Drawing.Size(773, 63)
        Me.grdCommStatus.TabIndex = 47
        Me.grdCommStatus.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvCommStatus})
        '
        'gvCommStatus
        '
        Me.gvCommStatus.Appearance.ColumnFilterButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.ColumnFilterButton.Options.UseFont = True
        Me.gvCommStatus.Appearance.ColumnFilterButtonActive.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.ColumnFilterButtonActive.Options.UseFont = True
        Me.gvCommStatus.Appearance.CustomizationFormHint.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.CustomizationFormHint.Options.UseFont = True
        Me.gvCommStatus.Appearance.DetailTip.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.DetailTip.Options.UseFont = True
        Me.gvCommStatus.Appearance.Empty.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.Empty.Options.UseFont = True
        Me.gvCommStatus.Appearance.EvenRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.EvenRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.FilterCloseButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.FilterCloseButton.ForeColor = System.Drawing.Color.OrangeRed
        Me.gvCommStatus.Appearance.FilterCloseButton.Options.UseFont = True
        Me.gvCommStatus.Appearance.FilterCloseButton.Options.UseForeColor = True
        Me.gvCommStatus.Appearance.FilterPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.FilterPanel.ForeColor = System.Drawing.Color.OrangeRed
        Me.gvCommStatus.Appearance.FilterPanel.Options.UseFont = True
        Me.gvCommStatus.Appearance.FilterPanel.Options.UseForeColor = True
        Me.gvCommStatus.Appearance.FixedLine.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.FixedLine.Options.UseFont = True
        Me.gvCommStatus.Appearance.FocusedCell.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.FocusedCell.Options.UseFont = True
        Me.gvCommStatus.Appearance.FocusedRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.FocusedRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.FooterPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.FooterPanel.Options.UseFont = True
        Me.gvCommStatus.Appearance.GroupButton.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.GroupButton.Options.UseFont = True
        Me.gvCommStatus.Appearance.GroupFooter.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.GroupFooter.Options.UseFont = True
        Me.gvCommStatus.Appearance.GroupPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.GroupPanel.ForeColor = System.Drawing.Color.Transparent
        Me.gvCommStatus.Appearance.GroupPanel.Options.UseFont = True
        Me.gvCommStatus.Appearance.GroupPanel.Options.UseForeColor = True
        Me.gvCommStatus.Appearance.GroupRow.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.gvCommStatus.Appearance.GroupRow.ForeColor = System.Drawing.Color.Transparent
        Me.gvCommStatus.Appearance.GroupRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.GroupRow.Options.UseForeColor = True
        Me.gvCommStatus.Appearance.HeaderPanel.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.HeaderPanel.Options.UseFont = True
        Me.gvCommStatus.Appearance.HideSelectionRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.HideSelectionRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.HorzLine.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.HorzLine.Options.UseFont = True
        Me.gvCommStatus.Appearance.OddRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.OddRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.Preview.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.Preview.ForeColor = System.Drawing.Color.DodgerBlue
        Me.gvCommStatus.Appearance.Preview.Options.UseFont = True
        Me.gvCommStatus.Appearance.Preview.Options.UseForeColor = True
        Me.gvCommStatus.Appearance.Row.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.Row.Options.UseFont = True
        Me.gvCommStatus.Appearance.RowSeparator.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.RowSeparator.Options.UseFont = True
        Me.gvCommStatus.Appearance.SelectedRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.SelectedRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.TopNewRow.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.TopNewRow.Options.UseFont = True
        Me.gvCommStatus.Appearance.VertLine.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.VertLine.Options.UseFont = True
        Me.gvCommStatus.Appearance.ViewCaption.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.gvCommStatus.Appearance.ViewCaption.Options.UseFont = True
        Me.gvCommStatus.GridControl = Me.grdCommStatus
        Me.gvCommStatus.Name = "gvCommStatus"
        Me.gvCommStatus.OptionsBehavior.Editable = False
        Me.gvCommStatus.OptionsBehavior.ReadOnly = True
        Me.gvCommStatus.OptionsView.ShowGroupPanel = False
        '
        'LayoutControlGroup
        '
        Me.LayoutControlGroup.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup.GroupBordersVisible = False
        Me.LayoutControlGroup.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem5, Me.LayoutControlItem7, Me.grpResultView, Me.LayoutControlItem10, Me.grpStatus, Me.LayoutControlGroup1, Me.EmptySpaceItem2})
        Me.LayoutControlGroup.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup.Name = "LayoutControlGroup"
        Me.LayoutControlGroup.Size = New System.Drawing.Size(821, 356)
        Me.LayoutControlGroup.Text = "LayoutControlGroup"
        Me.LayoutControlGroup.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.btViewResults
        Me.LayoutControlItem5.CustomizationFormText = "LayoutControlItem5"
        Me.LayoutControlItem5.Location = New System.Drawing.Point(0, 137)
        Me.LayoutControlItem5.MaxSize = New System.Drawing.Size(0, 40)
        Me.LayoutControlItem5.MinSize = New System.Drawing.Size(75, 40)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.Size = New System.Drawing.Size(267, 40)
        Me.LayoutControlItem5.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem5.Text = "LayoutControlItem5"
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextToControlDistance = 0
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.btCancel
        Me.LayoutControlItem7.CustomizationFormText = "LayoutControlItem7"
        Me.LayoutControlItem7.Location = New System.Drawing.Point(534, 137)
        Me.LayoutControlItem7.MinSize = New System.Drawing.Size(47, 26)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.Size = New System.Drawing.Size(267, 40)
        Me.LayoutControlItem7.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem7.Text = "LayoutControlItem7"
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextToControlDistance = 0
        Me.LayoutControlItem7.TextVisible = False
        '
        'grpResultView
        '
        Me.grpResultView.AppearanceGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpResultView.AppearanceGroup.ForeColor = System.Drawing.Color.DodgerBlue
        Me.grpResultView.AppearanceGroup.Options.UseFont = True
        Me.grpResultView.AppearanceGroup.Options.UseForeColor = True
        Me.grpResultView.CustomizationFormText = "Result"
        Me.grpResultView.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.grpResultType, Me.LayoutControlItem6, Me.EmptySpaceItem1})
        Me.grpResultView.Location = New System.Drawing.Point(0, 187)
        Me.grpResultView.Name = "grpResultView"
        Me.grpResultView.Size = New System.Drawing.Size(801, 149)
        Me.grpResultView.Text = "Result"
        '
        'grpResultType
        '
        Me.grpResultType.Control = Me.rgpReportType
        Me.grpResultType.CustomizationFormText = "Type"
        Me.grpResultType.Location = New System.Drawing.Point(0, 0)
        Me.grpResultType.MaxSize = New System.Drawing.Size(0, 29)
        Me.grpResultType.MinSize = New System.Drawing.Size(54, 29)
        Me.grpResultType.Name = "grpResultType"
        Me.grpResultType.Size = New System.Drawing.Size(777, 29)
        Me.grpResultType.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.grpResultType.Text = "Result Type"
        Me.grpResultType.TextLocation = DevExpress.Utils.Locations.Top
        Me.grpResultType.TextSize = New System.Drawing.Size(0, 0)
        Me.grpResultType.TextToControlDistance = 0
        Me.grpResultType.TextVisible = False
        '
        'LayoutControlItem6
        '
        Me.LayoutControlItem6.Control = Me.grdCommStatus
        Me.LayoutControlItem6.CustomizationFormText = "LayoutControlItem6"
        Me.LayoutControlItem6.Location = New System.Drawing.Point(0, 39)
        Me.LayoutControlItem6.Name = "LayoutControlItem6"
        Me.LayoutControlItem6.Size = New System.Drawing.Size(777, 67)
        Me.LayoutControlItem6.Text = "LayoutControlItem6"
        Me.LayoutControlItem6.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem6.TextToControlDistance = 0
        Me.LayoutControlItem6.TextVisible = False
        '
        'EmptySpaceItem1
        '
        Me.EmptySpaceItem1.AllowHotTrack = False
        Me.EmptySpaceItem1.CustomizationFormText = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Location = New System.Drawing.Point(0, 29)
        Me.EmptySpaceItem1.MaxSize = New System.Drawing.Size(0, 10)
        Me.EmptySpaceItem1.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItem1.Name = "EmptySpaceItem1"
        Me.EmptySpaceItem1.Size = New System.Drawing.Size(777, 10)
        Me.EmptySpaceItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem1.Text = "EmptySpaceItem1"
        Me.EmptySpaceItem1.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem10
        '
        Me.LayoutControlItem10.Control = Me.btRetry
        Me.LayoutControlItem10.CustomizationFormText = "LayoutControlItem10"
        Me.LayoutControlItem10.Location = New System.Drawing.Point(267, 137)
        Me.LayoutControlItem10.MinSize = New System.Drawing.Size(138, 26)
        Me.LayoutControlItem10.Name = "LayoutControlItem10"
        Me.LayoutControlItem10.Size = New System.Drawing.Size(267, 40)
        Me.LayoutControlItem10.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem10.Text = "LayoutControlItem10"
        Me.LayoutControlItem10.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem10.TextToControlDistance = 0
        Me.LayoutControlItem10.TextVisible = False
        '
        'grpStatus
        '
        Me.grpStatus.AppearanceGroup.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpStatus.AppearanceGroup.ForeColor = System.Drawing.Color.DodgerBlue
        Me.grpStatus.AppearanceGroup.Options.UseFont = True
        Me.grpStatus.AppearanceGroup.Options.UseForeColor = True
        Me.grpStatus.CustomizationFormText = "Status"
        Me.grpStatus.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.lbType, Me.lbAllPackets, Me.lbInProgressPackets, Me.lbFailedPackets, Me.lbCompletedPackets})
        Me.grpStatus.Location = New System.Drawing.Point(0, 0)
        Me.grpStatus.Name = "grpStatus"
        Me.grpStatus.Size = New System.Drawing.Size(801, 91)
        Me.grpStatus.Text = "Status"
        '
        'lbType
        '
        Me.lbType.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbType.AppearanceItemCaption.Options.UseFont = True
        Me.lbType.Control = Me.teType
        Me.lbType.CustomizationFormText = "Type"
        Me.lbType.Location = New System.Drawing.Point(0, 0)
        Me.lbType.Name = "lbType"
        Me.lbType.Size = New System.Drawing.Size(777, 24)
        Me.lbType.Text = "Type"
        Me.lbType.TextSize = New System.Drawing.Size(93, 13)
        '
        'lbAllPackets
        '
        Me.lbAllPackets.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbAllPackets.AppearanceItemCaption.Options.UseFont = True
        Me.lbAllPackets.Control = Me.teTotalCount
        Me.lbAllPackets.CustomizationFormText = "Number of all packets"
        Me.lbAllPackets.Location = New System.Drawing.Point(0, 24)
        Me.lbAllPackets.Name = "lbAllPackets"
        Me.lbAllPackets.Size = New System.Drawing.Size(194, 24)
        Me.lbAllPackets.Text = "All packets"
        Me.lbAllPackets.TextSize = New System.Drawing.Size(93, 13)
        '
        'lbInProgressPackets
        '
        Me.lbInProgressPackets.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbInProgressPackets.AppearanceItemCaption.Options.UseFont = True
        Me.lbInProgressPackets.Control = Me.teInProgressCount
        Me.lbInProgressPackets.CustomizationFormText = "Number of packets in progress"
        Me.lbInProgressPackets.Location = New System.Drawing.Point(388, 24)
        Me.lbInProgressPackets.Name = "lbInProgressPackets"
        Me.lbInProgressPackets.Size = New System.Drawing.Size(194, 24)
        Me.lbInProgressPackets.Text = "Packets in progress"
        Me.lbInProgressPackets.TextSize = New System.Drawing.Size(93, 13)
        '
        'lbFailedPackets
        '
        Me.lbFailedPackets.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFailedPackets.AppearanceItemCaption.Options.UseFont = True
        Me.lbFailedPackets.Control = Me.teFailedCount
        Me.lbFailedPackets.CustomizationFormText = "Number of failed packets"
        Me.lbFailedPackets.Location = New System.Drawing.Point(582, 24)
        Me.lbFailedPackets.Name = "lbFailedPackets"
        Me.lbFailedPackets.Size = New System.Drawing.Size(195, 24)
        Me.lbFailedPackets.Text = "Failed packets"
        Me.lbFailedPackets.TextSize = New System.Drawing.Size(93, 13)
        '
        'lbCompletedPackets
        '
        Me.lbCompletedPackets.AppearanceItemCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbCompletedPackets.AppearanceItemCaption.Options.UseFont = True
        Me.lbCompletedPackets.Control = Me.teCompletedCount
        Me.lbCompletedPackets.CustomizationFormText = "Number of completed packets"
        Me.lbCompletedPackets.Location = New System.Drawing.Point(194, 24)
        Me.lbCompletedPackets.Name = "lbCompletedPackets"
        Me.lbCompletedPackets.Size = New System.Drawing.Size(194, 24)
        Me.lbCompletedPackets.Text = "Completed packets"
        Me.lbCompletedPackets.TextSize = New System.Drawing.Size(93, 13)
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 91)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(801, 46)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ProgressBarControl
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem1.MaxSize = New System.Drawing.Size(0, 22)
        Me.LayoutControlItem1.MinSize = New System.Drawing.Size(54, 22)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(777, 22)
        Me.LayoutControlItem1.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.LayoutControlItem1.Text = "LayoutControlItem1"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextToControlDistance = 0
        Me.LayoutControlItem1.TextVisible = False
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 177)
        Me.EmptySpaceItem2.MaxSize = New System.Drawing.Size(0, 10)
        Me.EmptySpaceItem2.MinSize = New System.Drawing.Size(10, 10)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(801, 10)
        Me.EmptySpaceItem2.SizeConstraintsType = DevExpress.XtraLayout.SizeConstraintsType.Custom
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'TimerRefresh
        '
        Me.TimerRefresh.Interval = 1000
        '
        'CommunicationStatus_Fingerprint_UC
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ClientSize = New System.Drawing.Size(821, 410)
        Me.Controls.Add(Me.LayoutControlBasicInfo)
        Me.Controls.Add(Me.PanelControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "CommunicationStatus_Fingerprint_UC"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Communication Status :: Smart X-Manager"
        Me.TopMost = True
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.PanelControl1.PerformLayout()
        CType(Me.LayoutControlBasicInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControlBasicInfo.ResumeLayout(False)
        CType(Me.teFailedCount.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.teCompletedCount.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.teInProgressCount.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.teTotalCount.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.teType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.rgpReportType.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ProgressBarControl.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCommStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvCommStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpResultView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpResultType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grpStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbAllPackets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbInProgressPackets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbFailedPackets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lbCompletedPackets, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DxValidationProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControlBasicInfo As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents DxValidationProvider As DevExpress.XtraEditors.DXErrorProvider.DXValidationProvider
    Friend WithEvents grdCommStatus As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvCommStatus As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents lbTitle As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lkExit As DevExpress.XtraEditors.LabelControl
    Friend WithEvents LayoutControlItem6 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem1 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents ProgressBarControl As DevExpress.XtraEditors.ProgressBarControl
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents rgpReportType As DevExpress.XtraEditors.RadioGroup
    Friend WithEvents grpResultType As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents teTotalCount As DevExpress.XtraEditors.TextEdit
    Friend WithEvents teType As DevExpress.XtraEditors.TextEdit
    Friend WithEvents grpStatus As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents lbType As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lbAllPackets As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents btRetry As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents teInProgressCount As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btCancel As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btViewResults As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbInProgressPackets As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem10 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents grpResultView As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents teFailedCount As DevExpress.XtraEditors.TextEdit
    Friend WithEvents teCompletedCount As DevExpress.XtraEditors.TextEdit
    Friend WithEvents lbCompletedPackets As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents lbFailedPackets As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents TimerRefresh As System.Windows.Forms.Timer
    Friend WithEvents tmrStopCheck As System.Windows.Forms.Timer
End Class
