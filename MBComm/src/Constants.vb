''' <summary>
''' Holds shared string and number constants plus two byte lookup tables that the rest of the
''' program reads by name. The strings cover port and connection labels, product-edition names, a
''' registry path and a command-line switch. The integers form two separate language numbering
''' schemes. The byte tables are built once by the shared constructor rather than inline, and
''' nothing here reads them.
''' </summary>
Public Class Constants
    Public Const EmulatorStart As String = "Emulator - "
    Public Const S1 As String = "S1"
    Public Const S2 As String = "S2"
    Public Const USB As String = "USB"
    Public Const CaltelioUSB = "Caltelio (USB)"
    ''' <summary>
    ''' This is the registry path under which Windows lists serial ports. The hive is not part of
    ''' the string, so callers must open it under the right root key.
    ''' </summary>
    Public Const SerialCommRegistryString As String = "Hardware\Devicemap\Serialcomm"
    Public Const Serial As String = "serial"
    Public Const Com As String = "com"
    Public Const Slab As String = "slab"
    Public Const Sila As String = "sila"
    Public Const VCP As String = "vcp"
    Public Const AllowSerialUpdateParameter As String = "-allowserialupdate"

    Public Const CaltelioLearningSystem As String = "Caltelio Learning System"
    Public Const CaltelioProfessional As String = "Caltelio Professional"
    Public Const CaltelioWriterPlus As String = "Caltelio Writer Plus"
    Public Const CaltelioOption2 As String = "Caltelio Option 2"
    Public Const CaltelioWriter As String = "Caltelio Writer"
    Public Const CaltelioStandard As String = "Caltelio Standard"

    ''' <summary>
    ''' These numbers are separate from the LanguageCode values below and cannot be swapped with
    ''' them. For example, passing 3 to Utils.LanguageTagToName hits no case and falls back to
    ''' English.
    ''' </summary>
    Public Const ArabicLanguage As Integer = 23
    Public Const CzechLanguage As Integer = 20
    Public Const DutchLanguage As Integer = 12
    Public Const EnglishLanguage As Integer = 3
    Public Const FinnishLanguage As Integer = 13
    Public Const FrenchLanguage As Integer = 4
    Public Const GreekLanguage As Integer = 14
    Public Const ItalianLanguage As Integer = 6
    Public Const KoreanLanguage As Integer = 24
    Public Const LatvianLanguage As Integer = 27
    Public Const PolishLanguage As Integer = 17
    Public Const RussianLanguage As Integer = 25
    Public Const SlovenianLanguage As Integer = 28
    Public Const SpanishLanguage As Integer = 5
    Public Const SriLankaLanguage As Integer = 26

    ''' <summary>
    ''' These are Windows locale identifiers. Utils maps each one to a resource name and a neutral
    ''' culture, for example 1031 to "de".
    ''' </summary>
    Public Const LanguageCodeGerman As Integer = 1031
    Public Const LanguageCodeEnglish As Integer = 1033
    Public Const LanguageCodeSpanish As Integer = 1034
    Public Const LanguageCodeFinnish As Integer = 1035
    Public Const LanguageCodeFrench As Integer = 1036
    Public Const LanguageCodeItalian As Integer = 1040
    Public Const LanguageCodeDutch As Integer = 1043
    Public Const LanguageCodePolish As Integer = 1045
    Public Const LanguageCodePortuguese As Integer = 1046
    Public Const LanguageCodeSwedish As Integer = 1053
    Public Const LanguageCodeSlovenian As Integer = 1060
    Public Const LanguageCodeLatvian As Integer = 1062

    ''' <summary>
    ''' ReadOnly only stops the field from being reassigned outside the shared constructor, and any
    ''' caller can still change the array elements. EuropeanCharacterMap, below, can also be
    ''' replaced outright.
    ''' </summary>
    Public Shared ReadOnly GreekCharacterMap() As Byte
    Public Shared EuropeanCharacterMap() As Byte

    Public Const BufferFileName As String = "EBDNO"

    ''' <summary>
    ''' The shared constructor runs once, before either map is first read. Reading a Const value
    ''' does not trigger it, because constants are substituted where they are used.
    ''' </summary>
    Shared Sub New()
        GreekCharacterMap = {&H80, &H81, &H82, &H83, &H84, &H85, &H86, &H87, &H88, &H89, &H8A, &H8B, &H8C, &H8D, &H8E, &H8F, &H90, &H0, &H91, &H92, &H93, &H94, &H95, &H96, &H97, &H0, &H0, &HE1, &HE2, &HE3, &HE5, &H0, &H98, &H99, &H9A, &H9B, &H9C, &H9D, &H9E, &H9F, &HA0, &HA1, &HA2, &HA3, &HA4, &HA5, &HA6, &HA7, &HA8, &HAA, &HA9, &HAB, &HAC, &HAD, &HAE, &HAF, &HE0, &HE4, &HE8, &HE6, &HE7, &HE9}
        EuropeanCharacterMap = {&HA1, &H9B, &H9C, &HFC, &H9D, &HA6, &H15, &HA8, &HA9, &HA6, &HAE, &HAC, &HAD, &HAE, &HAF, &HF8, &HB1, &HB2, &HB3, &HB4, &HB5, &H14, &HB7, &HB8, &HB9, &HA7, &HAF, &HAC, &HAB, &HBE, &HA8, &HC0, &HC1, &HC2, &HC3, &H8E, &H8F, &H92, &H80, &HC8, &H90, &HCA, &HCB, &HCC, &HCD, &HCE, &HCF, &H9E, &HA5, &HD2, &HD3, &HD4, &HD5, &H99, &HD7, &H9D, &HD9, &HDA, &HDB, &H9A, &HDD, &HDE, &HE1, &H85, &HA0, &H83, &HE3, &H84, &H86, &H91, &H87, &H8A, &H82, &H88, &H89, &H8D, &HA1, &H8C, &H8B, &HF0, &HA4, &H95, &HA2, &H93, &HF5, &H94, &HF6, &H9B, &H97, &HA3, &H96, &H81, &H99, &HFE, &H98, &H0, &H0, &H0, &H0, &H0, &H0}
    End Sub
End Class
