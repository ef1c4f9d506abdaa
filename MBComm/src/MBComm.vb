''' <summary>
''' This module lists the encodings offered to the user and builds their display text from localized
''' resources. Each CodePageFormat wraps one CodePage value, and its Name joins CodePageName and
''' CodePageLanguages into "name (languages)". Those names are worked out each time Name is read,
''' not stored. Adding an encoding means extending the enum, the list and both Select statements
''' together.
''' </summary>
Module MBComm

    Public ReadOnly CodePages As New List(Of CodePageFormat) From {
        New CodePageFormat(CodePage.CentralEuropean),
        New CodePageFormat(CodePage.CyrillicScript),
        New CodePageFormat(CodePage.WesternEuropean),
        New CodePageFormat(CodePage.Greek),
        New CodePageFormat(CodePage.Arabic),
        New CodePageFormat(CodePage.Baltic)
    }

    ''' <summary>
    ''' Any value that is not one of the six enum members, such as an integer cast to CodePage,
    ''' returns an empty string.
    ''' </summary>
    Friend Function CodePageName(page As CodePage) As String
        Select Case page
            Case CodePage.CentralEuropean : Return My.Resources.Strings.EncodingCentralEuropean
            Case CodePage.CyrillicScript : Return My.Resources.Strings.EncodingCyrillicScript
            Case CodePage.WesternEuropean : Return My.Resources.Strings.EncodingWesternEuropean
            Case CodePage.Greek : Return My.Resources.Strings.EncodingGreek
            Case CodePage.Arabic : Return My.Resources.Strings.EncodingArabic
            Case CodePage.Baltic : Return My.Resources.Strings.EncodingBaltic
            Case Else
                Return ""
        End Select
    End Function

    Friend Function CodePageLanguages(page As CodePage) As String
        Select Case page
            Case CodePage.CentralEuropean : Return My.Resources.Strings.EncodingLanguagesCentralEuropean
            Case CodePage.CyrillicScript : Return My.Resources.Strings.EncodingLanguagesCyrillicScript
            Case CodePage.WesternEuropean : Return My.Resources.Strings.EncodingLanguagesWesternEuropean
            Case CodePage.Greek : Return My.Resources.Strings.EncodingLanguagesGreek
            Case CodePage.Arabic : Return My.Resources.Strings.EncodingLanguagesArabic
            Case CodePage.Baltic : Return My.Resources.Strings.EncodingLanguagesBaltic
            Case Else
                Return ""
        End Select
    End Function

    Public Structure CodePageFormat
        Private ReadOnly ResourceName As String
        Public ReadOnly Value As CodePage

        Public Sub New(val As CodePage)
            Value = val
        End Sub

        Public ReadOnly Property Name As String
            Get
                ' For Greek this gives the Greek encoding name followed by its language list in
                ' parentheses. For an unlisted value it gives " ()".
                Return CodePageName(Value) & " (" & CodePageLanguages(Value) & ")"
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Member values equal the standard Windows code page identifiers, so converting one to Integer
    ''' yields a usable code page number, for example 1252.
    ''' </summary>
    Public Enum CodePage As Integer
        CentralEuropean = 1250
        CyrillicScript = 1251
        WesternEuropean = 1252
        Greek = 1253
        Arabic = 1256
        Baltic = 1257
    End Enum

End Module
