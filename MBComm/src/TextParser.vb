' Shared helpers that prepare device text for the terminal display. ClearTextForDisplay re-encodes
' text, RemoveBackspaces applies backspace characters, and Parse strips {PC?} control commands
' from received data while updating shared state such as ReceiveFinished, StartCmd, EndCmd and
' DevInfo.
Imports System.Text
Imports System.IO.File
Friend Class TextParser
    ''' <summary>
    ''' Boot mode and the Sri Lankan and Czech languages get the text back unchanged; otherwise it
    ''' is encoded with the current file code page, passed to FileHandler.ReConvertBytes with UTF-8,
    ''' and the result decoded as UTF-8.
    ''' </summary>
    Friend Shared Function ClearTextForDisplay(ByVal IncomingString As String) As String
        Dim codePageEncoding As Encoding
        Dim Bytes(), OBytes() As Byte
        Dim codePageNumber As Integer

        If (BootVersion) Or (ValidLanguage = Constants.SriLankaLanguage) Or (ValidLanguage = Constants.CzechLanguage) Then
            Return IncomingString
        Else
            codePageNumber = FileHandler.CurrentEncoding
            codePageEncoding = Encoding.GetEncoding(codePageNumber)
            Bytes = codePageEncoding.GetBytes(IncomingString)
            OBytes = FileHandler.ReConvertBytes(Bytes, Encoding.UTF8, codePageNumber)
            Return Encoding.UTF8.GetString(OBytes)
        End If
    End Function
    ''' <summary>
    ''' Removes every backspace together with the character before it; a backspace at the very start
    ''' of Source instead selects the last character already in TxtTerm, then is dropped.
    ''' </summary>
    Friend Shared Function RemoveBackspaces(ByVal Source As String, ByVal TermSize As Integer, ByRef TxtTerm As System.Windows.Forms.RichTextBox) As String
        Dim tmpSource As String = Source
        Dim iPosition As Integer = 0
        iPosition = -1
        Do
            iPosition = tmpSource.IndexOf(Chr(8))
            If iPosition <> -1 Then
                If iPosition = 0 Then
                    If TermSize > 0 Then
                        TxtTerm.SelectionStart = TermSize - 1
                        TxtTerm.SelectionLength = 1
                    End If
                    tmpSource = tmpSource.Substring(1)
                Else
                    ' Substring(0, iPosition - 1) also drops the preceding character: for "ab" &
                    ' Chr(8) & "c", iPosition is 2, giving "a" & "c" = "ac".
                    tmpSource = tmpSource.Substring(0, iPosition - 1) & tmpSource.Substring(iPosition + 1)
                End If
            End If
        Loop Until iPosition = -1


        Return tmpSource
    End Function
    ''' <summary>
    ''' BuildState 0 copies text through; a '{' starts collecting a command and each further
    ''' character raises BuildState, while a space or carriage return aborts it so it passes through
    ''' as literal text.
    ''' </summary>
    Friend Shared Function Parse(ByVal Data As String) As String
        Dim i, LimitValue As Integer
        Dim tmpChar As String
        Dim NewData, NewCommand As String
        Dim BuildState As Integer

        i = 0

        LimitValue = Data.Length

        NewData = ""
        NewCommand = ""

        BuildState = 0

        Do While i < LimitValue
            i = i + 1
            tmpChar = Data(i - 1)
            If tmpChar = "{" Then
                ' A new '{' flushes any half-built command into the output as plain text.
                NewData = NewData & NewCommand
                NewCommand = "{"
                BuildState = 1
            Else
                ' State 4 means '{' plus three characters are held, so only five-character
                ' commands shaped {PC?} are recognised and removed; anything else, or a missing
                ' '}', is copied out unchanged.
                If BuildState = 4 Then
                    If tmpChar = "}" Then
                        Select Case NewCommand.Substring(0, 3)
                            Case "{PC"
                                Select Case Asc(NewCommand(NewCommand.Length - 1))    'The parameter is what the Terminal Detects.
                                    Case 253    'Finished. Recall May have $01 characters as part of Data.
                                        ReceiveFinished = True
                                    Case 252    '0 Numeric
                                        NewData &= vbNullChar
                                    Case 251    '26 Numeric
                                        NewData &= Chr(26)
                                    Case Else
                                        Select Case Asc(NewCommand(NewCommand.Length - 1))
                                            ' Codes 0, 17 and 26 switch command delimiters to
                                            ' doubled braces; any other code restores single
                                            ' braces.
                                            Case 0, 17, 26
                                                'Change Commands to Double Brackets, allow for {255} commands
                                                StartCmd = "{{"
                                                EndCmd = "}}"
                                            Case Else
                                                StartCmd = "{"
                                                EndCmd = "}"
                                        End Select


                                        If Asc(NewCommand(NewCommand.Length - 1)) = 17 Then
                                            DevInfo(4) = 1
                                            TaiwanSpecial = True
                                        Else
                                            TaiwanSpecial = False
                                        End If
                                        ' For Polish, DevInfo(4) becomes 1 only if it was 10, else
                                        ' 0; so with code 17 the 1 set above turns back into 0.
                                        If ValidLanguage = Constants.PolishLanguage Then
                                            If DevInfo(4) = 10 Then
                                                DevInfo(4) = 1
                                            Else
                                                DevInfo(4) = 0
                                            End If

                                        End If

                                End Select
                            Case Else
                                NewData = NewData & NewCommand & tmpChar
                        End Select
                    Else
                        NewData = NewData & NewCommand & tmpChar
                    End If 'End Build State 4
                    NewCommand = ""
                    BuildState = 0
                ElseIf BuildState > 0 Then
                    If (tmpChar = " ") Or (tmpChar = vbCr) Then
                        NewData = NewData & NewCommand & tmpChar
                        NewCommand = ""
                        BuildState = 0
                    Else
                        NewCommand = NewCommand & tmpChar
                        BuildState = BuildState + 1
                    End If

                Else
                    NewData = NewData & tmpChar
                End If
            End If
        Loop
        ' A command still being collected when Data ends is not added to the result.
        Return NewData


    End Function

End Class
