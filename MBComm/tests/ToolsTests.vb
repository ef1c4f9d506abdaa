Imports System.Globalization

Public Class ToolsTests
    Private Shared Function LanguageItem(form As FrmTerminal, tag As Integer) As MenuItem
        Return form.MenuLanguage.MenuItems.Cast(Of MenuItem).First(Function(m) CInt(m.Tag) = tag)
    End Function

    <Fact>
    Public Sub ChosenLanguageIsCheckedAndKeptForTheNextStart()
        Try
            Using form = OpenTerminal()
                LanguageItem(form, 1031).PerformClick()
                Assert.True(LanguageItem(form, 1031).Checked)
                Assert.False(LanguageItem(form, 1033).Checked)
                Assert.Equal(1031, MBUtils.Options.InterfaceLanguage)
                Assert.Equal("de", CultureInfo.DefaultThreadCurrentUICulture.TwoLetterISOLanguageName)
            End Using
            Using form = OpenTerminal()
                Assert.True(LanguageItem(form, 1031).Checked)
            End Using
        Finally
            MBUtils.Options.InterfaceLanguage = 0
            CultureInfo.DefaultThreadCurrentUICulture = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub WithNoSavedLanguageTheLocaleIsUsedOrEnglish()
        Dim old = Environment.GetEnvironmentVariable("LC_ALL")
        Try
            MBUtils.Options.InterfaceLanguage = 0
            Environment.SetEnvironmentVariable("LC_ALL", "fr_FR.UTF-8")
            Using form = OpenTerminal()
                Assert.True(LanguageItem(form, 1036).Checked)
            End Using
            ' A locale with no interface language falls back to English, with no item checked.
            Environment.SetEnvironmentVariable("LC_ALL", "ja_JP.UTF-8")
            Using form = OpenTerminal()
                Assert.Equal(1033, InterfaceLanguage)
                Assert.DoesNotContain(form.MenuLanguage.MenuItems.Cast(Of MenuItem), Function(m) m.Checked)
            End Using
        Finally
            Environment.SetEnvironmentVariable("LC_ALL", old)
            CultureInfo.DefaultThreadCurrentUICulture = Nothing
        End Try
    End Sub

    <Fact>
    Public Sub LanguageTagsMapToNamesAndNeutralCultures()
        Assert.Equal("Swedish", Utils.LanguageTagToName(1053))
        Assert.Equal("sv", Utils.LanguageTagToCulture(1053).Name)
        Assert.Equal("Chinese", Utils.LanguageTagToName(2052))
        Assert.Equal("de", Utils.LanguageTagToCulture(1031).Name)
        ' Tags with no language of their own fall back to English in both.
        Assert.Equal("English", Utils.LanguageTagToName(1041))
        Assert.Equal("en", Utils.LanguageTagToCulture(1041).Name)
    End Sub

    ''' <summary>
    ''' The terminal fills the window between the toolbar and the status bar, not one line: the
    ''' bars' heights depend on the fonts installed, so more than half the window counts.
    ''' </summary>
    Private Shared Function Fills(form As FrmTerminal) As Boolean
        Return form.TxtTerm.Height > form.ClientRectangle.Height \ 2
    End Function

    <Fact>
    Public Sub ChosenTerminalFontIsKeptForTheNextStart()
        Try
            Using form = OpenTerminal()
                Answering(Sub() form.MenuSelectFont.PerformClick(),
                          Sub(f)
                              ' The size list is the first list of the font dialog.
                              Dim sizes = FindAll(f).OfType(Of ListBox).First()
                              sizes.SelectedIndex = sizes.FindStringExact("14")
                              Click(f, "OK")
                          End Sub)
                Assert.Equal(14, form.TxtTerm.Font.Size)
                ' The terminal keeps filling the window, toolbar to status bar.
                Assert.True(WaitFor(Function() Fills(form)), form.TxtTerm.Height.ToString())
            End Using
            Using form = OpenTerminal()
                Assert.Equal(14, form.TxtTerm.Font.Size)
                Assert.True(WaitFor(Function() Fills(form)), form.TxtTerm.Height.ToString())
                ' A font of the braille font list sets the terminal font at the same size; no
                ' installed font here has "braille" in its name, so the item is made as Load makes it.
                Dim item As New MenuItem("DejaVu Sans Mono")
                form.GetType().GetMethod("MenuItemFontName_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form, {item, EventArgs.Empty})
                Assert.Equal(("DejaVu Sans Mono", 14.0F), (form.TxtTerm.Font.Name, form.TxtTerm.Font.Size))
                Assert.True(WaitFor(Function() Fills(form)), form.TxtTerm.Height.ToString())
                Assert.StartsWith("DejaVu Sans Mono", MBUtils.Options.TerminalFont)
            End Using
        Finally
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\MB-Comm", True).DeleteValue("Fonts", False)
        End Try
    End Sub
End Class
