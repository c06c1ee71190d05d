<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserMessageForm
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
        Me.MemoMessage = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'MemoMessage
        '
        Me.MemoMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MemoMessage.Multiline = True
        Me.MemoMessage.Name = "MemoMessage"
        Me.MemoMessage.ReadOnly = True
        Me.MemoMessage.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.MemoMessage.TabIndex = 0
        '
        'UserMessageForm
        '
        Me.ClientSize = New System.Drawing.Size(560, 300)
        Me.Controls.Add(Me.MemoMessage)
        Me.Name = "UserMessageForm"
        Me.Text = "Message"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MemoMessage As System.Windows.Forms.TextBox
End Class
