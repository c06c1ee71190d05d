' Runs at application startup, before the main form opens, to switch on DevExpress skinning for
' forms.
Namespace My
    
    Partial Friend Class MyApplication
        Public Sub Me_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            DevExpress.Skins.SkinManager.EnableFormSkins()
            ' Raises the default look-and-feel change so controls apply the skin setting.
            DevExpress.LookAndFeel.LookAndFeelHelper.ForceDefaultLookAndFeelChanged()
        End Sub
    End Class

End Namespace
