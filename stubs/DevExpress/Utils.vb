' Stand-in for DevExpress.Utils: the wait window the long database jobs show.
Namespace DevExpress.Utils

    ''' <summary>
    ''' A small window showing a caption and a title while work runs; Dispose closes it.
    ''' </summary>
    Public Class WaitDialogForm
        Inherits Form
        Private ReadOnly lbCaption As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

        Public Sub New(ByVal caption As String, ByVal title As String, ByVal size As Size)
            Text = title
            ClientSize = New Size(Math.Min(size.Width, 600), size.Height)
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            StartPosition = FormStartPosition.CenterScreen
            ShowInTaskbar = False
            Controls.Add(lbCaption)
            Me.Caption = caption
            Show()
            Refresh()
        End Sub

        Public Property Caption As String
            Get
                Return lbCaption.Text
            End Get
            Set(ByVal value As String)
                lbCaption.Text = value
                lbCaption.Refresh()
            End Set
        End Property
    End Class

End Namespace
