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

End Class
