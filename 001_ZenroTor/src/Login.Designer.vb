<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Login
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
        Me.lbUserID = New DevExpress.XtraEditors.LabelControl()
        Me.lbPassword = New DevExpress.XtraEditors.LabelControl()
        Me.teUserID = New DevExpress.XtraEditors.TextEdit()
        Me.tePassword = New DevExpress.XtraEditors.TextEdit()
        Me.btLogin = New DevExpress.XtraEditors.SimpleButton()
        Me.SuspendLayout()
        '
        'lbUserID
        '
        Me.lbUserID.Location = New System.Drawing.Point(20, 23)
        Me.lbUserID.Name = "lbUserID"
        Me.lbUserID.Text = "User ID"
        '
        'lbPassword
        '
        Me.lbPassword.Location = New System.Drawing.Point(20, 55)
        Me.lbPassword.Name = "lbPassword"
        Me.lbPassword.Text = "Password"
        '
        'teUserID
        '
        Me.teUserID.Location = New System.Drawing.Point(100, 20)
        Me.teUserID.Name = "teUserID"
        Me.teUserID.Size = New System.Drawing.Size(160, 20)
        Me.teUserID.TabIndex = 0
        '
        'tePassword
        '
        Me.tePassword.Location = New System.Drawing.Point(100, 52)
        Me.tePassword.Name = "tePassword"
        Me.tePassword.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tePassword.Size = New System.Drawing.Size(160, 20)
        Me.tePassword.TabIndex = 1
        '
        'btLogin
        '
        Me.btLogin.Location = New System.Drawing.Point(160, 88)
        Me.btLogin.Name = "btLogin"
        Me.btLogin.Size = New System.Drawing.Size(100, 26)
        Me.btLogin.TabIndex = 2
        Me.btLogin.Text = "Login"
        '
        'Login
        '
        Me.AcceptButton = Me.btLogin
        Me.ClientSize = New System.Drawing.Size(284, 132)
        Me.Controls.Add(Me.btLogin)
        Me.Controls.Add(Me.tePassword)
        Me.Controls.Add(Me.teUserID)
        Me.Controls.Add(Me.lbPassword)
        Me.Controls.Add(Me.lbUserID)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "Login"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Login"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbUserID As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lbPassword As DevExpress.XtraEditors.LabelControl
    Friend WithEvents teUserID As DevExpress.XtraEditors.TextEdit
    Friend WithEvents tePassword As DevExpress.XtraEditors.TextEdit
    Friend WithEvents btLogin As DevExpress.XtraEditors.SimpleButton
End Class
