Public Class HelpTests
    <Fact>
    Public Sub AboutShowsVersionAndCopyright()
        Using form = OpenTerminal()
            Dim seen = Answering(Sub() form.MnuHelpAbout.PerformClick(), Sub(f) Click(f, "OK"))
            ' Single proves that no other modal form, such as an alert, opened during the click.
            Assert.Single(seen)
            Assert.Contains("Copyright", seen(0))
        End Using
    End Sub

    <Fact>
    Public Sub HelpTopicsOpenTheHelpFileOfTheLanguageOrTheEnglishOne()
        ' The desktop's opener is replaced by one that notes what it is given.
        Dim bin = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(bin)
        Dim opened = Path.Combine(bin, "opened")
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> """ & opened & """" & vbLf)
        ' The script must be executable, or it could not run when the program calls xdg-open
        ' through PATH.
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        Environment.SetEnvironmentVariable("PATH", bin & ":" & oldPath)
        Try
            Using form = OpenTerminal()
                ' German has no help file of its own, so the English one opens.
                InterfaceLanguage = 1031
                form.MnuHelpTopics.PerformClick()
                Assert.True(WaitFor(Function() File.Exists(opened), 10))
                Assert.EndsWith("/Languages/1033/MBCommHelp.chm", File.ReadAllText(opened).Trim())
            End Using
        Finally
            Environment.SetEnvironmentVariable("PATH", oldPath)
        End Try
    End Sub
End Class
