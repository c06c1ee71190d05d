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

End Class
