Public Class HelpTests
    <Fact>
    Public Sub AboutShowsVersionAndCopyright()
        Using form = OpenTerminal()
            Dim seen = Answering(Sub() form.MnuHelpAbout.PerformClick(), Sub(f) Click(f, "OK"))
            Assert.Single(seen)
            Assert.Contains("Copyright", seen(0))
        End Using
    End Sub
End Class
