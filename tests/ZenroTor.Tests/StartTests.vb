Imports System.IO
Imports System.Xml

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' These tests share Common's globals, License.xml and the language files, so the assembly
''' attribute above runs them one at a time.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub LoginWindowOpens()
        Using form As New Login()
            form.Show()
            Application.DoEvents()
            Assert.True(form.Visible)
            Assert.Equal("*"c, form.tePassword.PasswordChar)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceRefusesTheShippedFileAndSavesTheEnteredCode()
        Dim strFile As String = Path.Combine(Application.StartupPath, "License.xml")
        ' Kept so the Finally block can restore the file that the test overwrites.
        Dim strShipped As String = File.ReadAllText(strFile)
        Dim strShownName As String = Nothing, strShownCode As String = Nothing
        Try
            Dim bResult As Boolean
            Using watcher As New ModalWatcher(
                Sub(form)
                    Dim dialog As License = CType(form, License)
                    strShownName = dialog.lbLicenseName.Text
                    strShownCode = dialog.teUserCode.Text
                    dialog.teActivationCode.Text = "0123ABCD"
                    dialog.btSave.PerformClick()
                End Sub)
                bResult = modLicense.CheckLicense("001")
                ' Two message boxes appear: first that the licence is not activated, then that the
                ' entered code is wrong.
                Assert.Equal(2, watcher.Messages.Count)
                Assert.Contains("not activated", watcher.Messages(0))
                Assert.Contains("wrong", watcher.Messages(1))
            End Using
            Assert.False(bResult)
            Assert.Equal(modLicense.GetLicenseName("001"), strShownName)
            ' The user code is at least 32 upper-case hex characters and equals the code taken
            ' from the system.
            Assert.Matches("^[0-9A-F]{32,}$", strShownCode)
            Assert.Equal(modLicense.gUserCodeFromSystem, strShownCode)

            Dim doc As New XmlDocument()
            doc.Load(strFile)
            ' The X001 element keeps the user code and then the entered activation code, even
            ' though that code was refused.
            Assert.Equal(strShownCode, doc.SelectSingleNode("//X001").FirstChild.InnerText)
            Assert.Equal("0123ABCD", doc.SelectSingleNode("//X001").FirstChild.NextSibling.InnerText)
        Finally
            File.WriteAllText(strFile, strShipped)
        End Try
    End Sub

    <Fact>
    Public Sub EncryptStringRoundTripsAndAnotherKeyFails()
        Dim strEncrypted As String = Common.EncryptString("sa-password")
        Assert.NotEqual("sa-password", strEncrypted)
        Assert.Equal("sa-password", Common.DecryptString(strEncrypted))

        Crypto.Encoding = Crypto.EncodingType.BASE_64
        ' Decrypting with a different key must either fail or give other text.
        Crypto.Key = "another key"
        Crypto.Content = strEncrypted
        Assert.False(Crypto.DecryptString() AndAlso Crypto.Content = "sa-password")
        ' Crypto's settings are shared, so they are cleared before the test ends.
        Crypto.Clear()
    End Sub

End Class
