Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithEnglishMenus()
        Using form As New FrmTerminal()
            form.Show()
            Application.DoEvents()
            Assert.False(String.IsNullOrEmpty(form.MnuFile.Text))
        End Using
    End Sub
End Class
