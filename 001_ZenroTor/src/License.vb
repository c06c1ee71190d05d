Imports ZenroTor.modLicense
''' <summary>
''' The licence dialog: shows the licence name and this machine's user code, and saves the
''' activation code the user enters into License.xml.
''' </summary>
Public Class License

    Private Sub License_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lbLicenseName.Text = gStrLicenceName
        teUserCode.Text = gUserCodeFromSystem
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        gActivationCodeFromUserInput = teActivationCode.Text.Trim
        SaveLicenseXml(gStrSWCode)
        Me.Close()
    End Sub

    Private Sub License_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' The program ends right after this dialog; with no owner left, Mono's finalizer of the
        ' undisposed dialog does not lay out the already disposed login window.
        Me.Owner = Nothing
    End Sub

End Class
