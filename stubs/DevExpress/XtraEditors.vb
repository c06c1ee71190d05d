' Stand-in for the DevExpress WinForms editors, built on the plain WinForms controls so the
' screens show and work. Only the members the program calls are here.
Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form
    End Class

    Public Class LabelControl
        Inherits Label
        Public Sub New()
            AutoSize = True
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    Public Class TextEdit
        Inherits TextBox
        Public ReadOnly Property Properties As New RepositoryItemTextEdit(Me)
    End Class

    Public Class RepositoryItemTextEdit
        Private ReadOnly mOwner As TextBox
        Public Sub New(ByVal owner As TextBox)
            mOwner = owner
        End Sub
        Public Property PasswordChar As Char
            Get
                Return mOwner.PasswordChar
            End Get
            Set(ByVal value As Char)
                mOwner.PasswordChar = value
            End Set
        End Property
    End Class

End Namespace
