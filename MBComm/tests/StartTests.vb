Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithEnglishMenus()
        Using form = OpenTerminal()
            Assert.Equal("&File", form.MnuFile.Text)
            Assert.Equal("&Connect Device...", form.MnuMBConnect.Text)
            Assert.Equal("&Tools", form.MenuTools.Text)
            Assert.Equal("Chat mode off", form.SbrStatus.Panels(0).Text)
        End Using
    End Sub
End Class
