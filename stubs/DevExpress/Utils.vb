' Stand-in for DevExpress.Utils: the wait window the long database jobs show, the appearance
' settings the designer files fill in, and the small enums they name.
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

    ''' <summary>
    ''' Font and colours of one part of a control. With a target control, Font and ForeColor are
    ''' applied to it (labels, buttons, editors); without one they are only kept (look only).
    ''' </summary>
    Public Class AppearanceSettings
        Private ReadOnly mTarget As Control
        Private mFont As Font
        Private mForeColor As Color = Color.Empty

        Public Sub New(Optional ByVal target As Control = Nothing)
            mTarget = target
        End Sub

        Public ReadOnly Property Options As New AppearanceOptions
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty

        Public Property Font As Font
            Get
                Return mFont
            End Get
            Set(ByVal value As Font)
                mFont = value
                If mTarget IsNot Nothing AndAlso value IsNot Nothing Then mTarget.Font = value
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return mForeColor
            End Get
            Set(ByVal value As Color)
                mForeColor = value
                If mTarget IsNot Nothing Then mTarget.ForeColor = value
            End Set
        End Property
    End Class

    Public Class AppearanceOptions
        Public Property UseFont As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBackColor As Boolean
    End Class

    Public Enum DefaultBoolean
        [Default]
        [True]
    End Enum

    Public Enum Locations
        [Default]
        Top
    End Enum

End Namespace
