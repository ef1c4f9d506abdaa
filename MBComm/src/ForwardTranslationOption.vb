''' <summary>Indicates the forward translation mode when switching from one table to another.</summary>
Public Enum ForwardTranslationOption
    ''' <summary>No translation (the default choice if both of them are NOT selected).</summary>
    NoTranslation
    ''' <summary>Straight forward translation (what we call Forward Translation).</summary>
    ForwardTranslation
    ''' <summary>Forward translation to a Lower Case Italian Table.</summary>
    FLIT
    ''' <summary>Forward translation to a Shadow Table.</summary>
    FSH
    ''' <summary>Forward translation to a Lower Case Italian Table and to a Shadow Table.</summary>
    FLITandFSH
End Enum
