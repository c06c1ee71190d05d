<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class License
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbLicenseName = New DevExpress.XtraEditors.LabelControl()
        Me.lbUserCode = New DevExpress.XtraEditors.LabelControl()
        Me.lbActivationCode = New DevExpress.XtraEditors.LabelControl()
        Me.teUserCode = New DevExpress.XtraEditors.TextEdit()
        Me.teActivationCode = New DevExpress.XtraEditors.TextEdit()
        Me.btSave = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'lbLicenseName
        '
        Me.lbLicenseName.Location = New System.Drawing.Point(20, 20)
        Me.lbLicenseName.Name = "lbLicenseName"
        '
        'lbUserCode
        '
        Me.lbUserCode.Location = New System.Drawing.Point(20, 55)
        Me.lbUserCode.Name = "lbUserCode"
        Me.lbUserCode.Text = "User code"
        '
        'lbActivationCode
        '
        Me.lbActivationCode.Location = New System.Drawing.Point(20, 87)
        Me.lbActivationCode.Name = "lbActivationCode"
        Me.lbActivationCode.Text = "Activation code"
        '
        'teUserCode
        '
        Me.teUserCode.Location = New System.Drawing.Point(130, 52)
        Me.teUserCode.Name = "teUserCode"
        Me.teUserCode.ReadOnly = True
        Me.teUserCode.Size = New System.Drawing.Size(400, 20)
        Me.teUserCode.TabIndex = 1
        '
        'teActivationCode
        '
        Me.teActivationCode.Location = New System.Drawing.Point(130, 84)
        Me.teActivationCode.Name = "teActivationCode"
        Me.teActivationCode.Size = New System.Drawing.Size(400, 20)
        Me.teActivationCode.TabIndex = 0
        '
        'btSave
        '
        Me.btSave.Location = New System.Drawing.Point(430, 120)
        Me.btSave.Name = "btSave"
        Me.btSave.Size = New System.Drawing.Size(100, 26)
        Me.btSave.TabIndex = 2
        Me.btSave.Text = "Save"
        '
        'License
        '
        Me.AcceptButton = Me.btSave
        Me.ClientSize = New System.Drawing.Size(554, 164)
        Me.Controls.Add(Me.btSave)
        Me.Controls.Add(Me.teActivationCode)
        Me.Controls.Add(Me.teUserCode)
        Me.Controls.Add(Me.lbActivationCode)
        Me.Controls.Add(Me.lbUserCode)
        Me.Controls.Add(Me.lbLicenseName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "License"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "License"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbLicenseName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbUserCode As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbActivationCode As DevExpress.XtraEditors.LabelControl
    Friend WithEvents teUserCode As DevExpress.XtraEditors.TextEdit
    Friend WithEvents teActivationCode As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btSave As DevExpress.XtraEditors.SimpleButton
End Class
