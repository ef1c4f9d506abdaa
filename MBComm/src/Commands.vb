''' <summary>
''' Keyword strings for device commands. Composite commands join a base keyword with " on", " off"
''' or a number.
''' </summary>
Friend Class Commands
    ''' <summary>
    ''' These fields are Shared but not ReadOnly. Changing a base keyword later does not update
    ''' composites, which are built once at initialization.
    ''' </summary>
    Friend Shared MODE_ON As String = "on"
    Friend Shared MODE_OFF As String = "off"
    ''' <summary>
    ''' FakeSaveFile appends " EBDNO" to this and sends it only when the user answers Yes to the
    ''' embossing prompt.
    ''' </summary>
    Friend Shared PRINT As String = "pr"
    Friend Shared EMBOSS As String = "emb"
    Friend Shared EMBOSS_MULTIPLE As String = "memb"
    Friend Shared EMBOSSING As String = "em"
    ''' <summary>
    ''' Shared initializers run in declaration order. If EMBOSSING were declared below this line it
    ''' would still be Nothing here, and this value would be " on".
    ''' </summary>
    Friend Shared EMBOSSING_ON As String = EMBOSSING & " " & MODE_ON
    ''' <summary>
    ''' Built once as "em off"; FakeSaveFile sends it before its file transfer and sends
    ''' EMBOSSING_ON ("em on") after it.
    ''' </summary>
    Friend Shared EMBOSSING_OFF As String = EMBOSSING & " " & MODE_OFF
    ''' <summary>
    ''' Callers append a space and a device file name, for example "del EBDNO".
    ''' </summary>
    Friend Shared DELETE_FILE As String = "del"
    ''' <summary>
    ''' This is a literal rather than DELETE_FILE &amp; " all", so changing DELETE_FILE leaves it as
    ''' "del all".
    ''' </summary>
    Friend Shared DELETE_ALL_FILES As String = "del all"
    Friend Shared RESTORE_LAST_DELETED_FILE As String = "undel"
    ''' <summary>
    ''' Callers append a space and a file name, giving "begin EBDNO" in FakeSaveFile or "begin "
    ''' plus VZ80File in SendTextFile.
    ''' </summary>
    Friend Shared BEGIN_FILE_TRANSFER As String = "begin"
    ''' <summary>
    ''' After a non-mimic send, HandleFileSentOrCancelled sends this alone after a one-second wait.
    ''' </summary>
    Friend Shared END_FILE_TRANSFER As String = "end"
    Friend Shared FILES_NAMES_AND_SIZES As String = "dir"
    Friend Shared APPEND_TO_FILE As String = "append"
    Friend Shared RENAME_FILE As String = "rename"

    Friend Shared NETWORK As String = "nw"
    ''' <summary>
    ''' With the values above, this becomes "nw on", and NETWORK_OFF becomes "nw off".
    ''' </summary>
    Friend Shared NETWORK_ON As String = NETWORK & " " & MODE_ON
    Friend Shared NETWORK_OFF As String = NETWORK & " " & MODE_OFF
    Friend Shared FOFF As String = "foff"
    Friend Shared EPD As String = "epd"
    Friend Shared WORD_WRAP As String = "ww"
    Friend Shared WORD_WRAP_ON As String = WORD_WRAP & " " & MODE_ON
    Friend Shared WORD_WRAP_OFF As String = WORD_WRAP & " " & MODE_OFF
    Friend Shared SET_FORWARD_GRADE As String = "fgr"
    ''' <summary>
    ''' The grade is added after a space, so this is "fgr 1" and the next one is "fgr 2".
    ''' </summary>
    Friend Shared FORWARD_GRADE_1 As String = SET_FORWARD_GRADE & " 1"
    Friend Shared FORWARD_GRADE_2 As String = SET_FORWARD_GRADE & " 2"
    ''' <summary>
    ''' HandleFileSentOrCancelled sends this when it clears FileHandler.ForwardTranslation after a
    ''' send.
    ''' </summary>
    Friend Shared FORWARD_TRANSLATION As String = "fe"
    ''' <summary>
    ''' This literal is not built from any field here, so changes to MODE_OFF do not reach it.
    ''' </summary>
    Friend Shared FORWARD_OFF As String = "fwd off"
    Friend Shared BEGIN_FORWARD_TRANSLATION_FILE_TRANSFER As String = "fm"
    ''' <summary>
    ''' This repeats "fm" as text instead of using the field above, so the two values can differ if
    ''' one of them is changed.
    ''' </summary>
    Friend Shared END_FORWARD_TRANSLATION_FILE_TRANSFER As String = "fm end"

    Friend Shared HELP As String = "hp"
    Friend Shared VERSION As String = "ver"
    Friend Shared FREE_SPACE_AMOUNT As String = "free"
    Friend Shared SAVE_CURRENT_SETTINGS As String = "save"
    Friend Shared RESTORE_FACTORY_SETTINGS As String = "std"
    ''' <summary>
    ''' This becomes "std ft" because RESTORE_FACTORY_SETTINGS is declared above it.
    ''' </summary>
    Friend Shared RESTORE_FACTORY_FORWARD_TRANSLATION_SETTINGS As String = RESTORE_FACTORY_SETTINGS & " ft"
    Friend Shared ENTER_ASCII_CHAR_BY_CODE As String = "alt"
    Friend Shared PRINT_CURRENT_SETTINGS As String = "reportc"
    Friend Shared PRINT_SAVED_SETTINGS As String = "reports"
    Friend Shared PRINT_FACTORY_SETTINGS As String = "reportd"
    Friend Shared CENTER_TEXT As String = "ce"
    Friend Shared ALIGN_TO_RIGHT As String = "ra"
    Friend Shared LEFT_MARGIN As String = "lm"
    Friend Shared LEFT_MARGIN_TO_EMBOSSING_HEAD As String = "lmh"
    Friend Shared RIGHT_MARGIN As String = "rm"
    Friend Shared RIGHT_MARGIN_TO_EMBOSSING_HEAD As String = "rmh"
    Friend Shared TOP_MARGIN As String = "tm"
    Friend Shared BOTTOM_MARGIN As String = "bm"
    Friend Shared SET_TABULATR_TO_EMBOSSING_HEAD As String = "tsh"
    Friend Shared CLEAR_TABULATOR As String = "tc"
    Friend Shared SET_LINE_SPACING As String = "ls"
    Friend Shared CORRECTION_MODE As String = "cor"
    Friend Shared MANUAL_NEW_LINE_MODE As String = "man"
    Friend Shared NEW_PAGE As String = "np"
    Friend Shared START_PAGE_NUMBERING As String = "pn"
    Friend Shared END_OF_PAGE_WARNING_POSITION As String = "pbell"
    Friend Shared RIGHT_MARGIN_WARNING_POSITION As String = "rmbell"
    Friend Shared SHOW_COMMANDS As String = "show"
    Friend Shared ONE_HANDED_MODE As String = "ku"
    Friend Shared GRAPHICS_MODE As String = "gf"
    Friend Shared NUMBER_OF_HITS_PER_POINT As String = "ms"
    Friend Shared CARRIAGE_RETURN As String = "cr"
    Friend Shared CHAT_MODE As String = "chat"
    Friend Shared BOARD_MODE As String = "board"
    Friend Shared PC As String = "pc"
    Friend Shared PCR As String = "pcr"
    Friend Shared MR As String = "mr"
    Friend Shared BUILD As String = "build"
    Friend Shared FLASH As String = "flash"
    Friend Shared VCH As String = "vch"
    Friend Shared VCH1 As String = "vch1"
    Friend Shared BACKGROUND_TRANSLATION_GRADE As String = "bgr"
    ''' <summary>
    ''' This becomes "bgr 0", which is the background grade command with 0 as its argument.
    ''' </summary>
    Friend Shared DISABLE_BACKWARD_TRANSLATION As String = BACKGROUND_TRANSLATION_GRADE & " 0"
    Friend Shared BSH As String = "bsh"
    Friend Shared BLIT As String = "blit"
    ''' <summary>
    ''' Unlike WORD_WRAP_ON, BLIT_ON and BLIT_OFF are literals, so they do not follow changes to
    ''' BLIT or the mode keywords.
    ''' </summary>
    Friend Shared BLIT_ON As String = "blit on"
    Friend Shared BLIT_OFF As String = "blit off"
    Friend Shared FSH As String = "fsh"
    Friend Shared FLIT As String = "flit"
    Friend Shared KEY As String = "key"
    Friend Shared BACKWARD_TRANSLATION_ON_PREFIX As String = "b"
    ''' <summary>
    ''' For example, Wrap(BOARD_MODE) gives StartCmd &amp; "board" &amp; EndCmd. Callers build port
    ''' commands as MBPort &amp; " " &amp; MODE_OFF before wrapping.
    ''' </summary>
    Friend Shared Function Wrap(ByVal command As String) As String
        ' StartCmd and EndCmd are read on every call rather than once at initialization, so a
        ' change to them affects every later result. Wrap adds no spaces. SendFileToTutor joins
        ' several wrapped commands directly one after another.
        Return StartCmd & command & EndCmd
    End Function
End Class
