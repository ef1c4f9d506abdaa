' These helpers turn Windows locale identifiers into display names and CultureInfo objects for the
' languages the program offers. AvailableLanguages is the list offered to the user. Both mapping
' functions must cover every entry in it, or that entry silently shows and behaves as English.
' Both functions also accept 2052, which is not in the list, and both fall back to English for
' anything unknown.
Imports System.Globalization

Public Class Utils

    ''' <summary>
    ''' 2052 is handled by both functions below but is not offered in this list.
    ''' </summary>
    Friend Shared AvailableLanguages As New List(Of Integer) _
    From {Constants.LanguageCodeGerman,
          Constants.LanguageCodeEnglish,
          Constants.LanguageCodeSpanish,
          Constants.LanguageCodeFinnish,
          Constants.LanguageCodeFrench,
          Constants.LanguageCodeItalian,
          Constants.LanguageCodeDutch,
          Constants.LanguageCodePolish,
          Constants.LanguageCodePortuguese,
          Constants.LanguageCodeSwedish,
          Constants.LanguageCodeSlovenian,
          Constants.LanguageCodeLatvian
    }

    ''' <summary>
    ''' The name is read from resources, so its text follows the current UI culture. Unknown tags,
    ''' such as 1049, return the English name rather than empty text or an error.
    ''' </summary>
    Friend Shared Function LanguageTagToName(tag As Integer) As String
        Select Case tag
            Case Constants.LanguageCodeGerman : Return My.Resources.Strings.German
            Case Constants.LanguageCodeEnglish : Return My.Resources.Strings.English
            Case Constants.LanguageCodeSpanish : Return My.Resources.Strings.Spanish
            Case Constants.LanguageCodeFinnish : Return My.Resources.Strings.Finnish
            Case Constants.LanguageCodeFrench : Return My.Resources.Strings.French
            Case Constants.LanguageCodeItalian : Return My.Resources.Strings.Italian
            Case Constants.LanguageCodeDutch : Return My.Resources.Strings.Dutch
            Case Constants.LanguageCodePolish : Return My.Resources.Strings.Polish
            Case Constants.LanguageCodePortuguese : Return My.Resources.Strings.Portuguese
            Case Constants.LanguageCodeSwedish : Return My.Resources.Strings.Swedish
            Case Constants.LanguageCodeSlovenian : Return My.Resources.Strings.Slovenian
            Case Constants.LanguageCodeLatvian : Return My.Resources.Strings.Latvian
            Case 2052 : Return My.Resources.Strings.Chinese

            Case Else
                Return My.Resources.Strings.English
        End Select
    End Function

    ''' <summary>
    ''' Each case returns a neutral culture with a language code only, for example 1046 becomes "pt"
    ''' and 1033 becomes "en". Region-specific formatting is therefore not chosen here. A new
    ''' CultureInfo is created on every call.
    ''' </summary>
    Friend Shared Function LanguageTagToCulture(tag As Integer) As CultureInfo
        Select Case tag
            Case Constants.LanguageCodeGerman : Return New CultureInfo("de")
            Case Constants.LanguageCodeEnglish : Return New CultureInfo("en")
            Case Constants.LanguageCodeSpanish : Return New CultureInfo("es")
            Case Constants.LanguageCodeFinnish : Return New CultureInfo("fi")
            Case Constants.LanguageCodeFrench : Return New CultureInfo("fr")
            Case Constants.LanguageCodeItalian : Return New CultureInfo("it")
            Case Constants.LanguageCodeDutch : Return New CultureInfo("nl")
            Case Constants.LanguageCodePolish : Return New CultureInfo("pl")
            Case Constants.LanguageCodePortuguese : Return New CultureInfo("pt")
            Case Constants.LanguageCodeSwedish : Return New CultureInfo("sv")
            Case Constants.LanguageCodeSlovenian : Return New CultureInfo("sl")
            Case Constants.LanguageCodeLatvian : Return New CultureInfo("lv")
            Case 2052 : Return New CultureInfo("zh")

            ' Any tag not matched above, including 0 or a negative value, yields the English
            ' culture, matching the fallback in LanguageTagToName.
            Case Else
                Return New CultureInfo("en")
        End Select
    End Function

End Class
