' Stand-in for the DevExpress skin calls: skins are look only, so these calls do nothing and the
' skin name is only kept.
Namespace DevExpress.Skins
    Public NotInheritable Class SkinManager
        Public Shared Sub EnableFormSkins()
        End Sub
    End Class
End Namespace

Namespace DevExpress.UserSkins
    Public NotInheritable Class BonusSkins
        Public Shared Sub Register()
        End Sub
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public NotInheritable Class LookAndFeelHelper
        Public Shared Sub ForceDefaultLookAndFeelChanged()
        End Sub
    End Class

    ''' <summary>The look of one control; only the skin name is set, and it changes nothing.</summary>
    Public Class UserLookAndFeel
        Public Property SkinName As String = ""
    End Class
End Namespace
