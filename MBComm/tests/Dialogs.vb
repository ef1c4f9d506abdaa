''' <summary>
''' Answers the modal dialogs that a job opens: while the action runs, each form that opens
''' on top of the main window is handed to the answer, which fills it in and closes it.
''' </summary>
Module Dialogs
    ''' <summary>Opens the main window as the program does, as the default instance of both kinds.</summary>
    Friend Function OpenTerminal() As FrmTerminal
        FrmTerminal.DefInstance = Nothing
        ' Each test starts from the program's state at its start: Module1's fields are all
        ' initialised to their defaults, FileHandler's as declared.
        For Each field In GetType(MB_Comm.Module1).GetFields(Reflection.BindingFlags.Static Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
            If field.IsLiteral OrElse field.IsInitOnly Then Continue For
            Dim value = field.GetValue(Nothing)
            If TypeOf value Is Array Then
                Array.Clear(CType(value, Array), 0, CType(value, Array).Length)
            Else
                field.SetValue(Nothing, If(field.FieldType.IsValueType, Activator.CreateInstance(field.FieldType), Nothing))
            End If
        Next
        FileHandler.CurrentEncoding = MBComm.CodePage.WesternEuropean
        FileHandler.ForwardTranslation = False
        FileHandler.LastForward = 0
        Dim form = MB_Comm.My.MyProject.Forms.FrmTerminal
        FrmTerminal.DefInstance = form
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Friend Function Answering(action As Action, answer As Action(Of Form)) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    If f.Modal AndAlso f.Visible AndAlso handled.Add(f) Then
                        ' Mono's message box draws its text instead of holding it in a control.
                        Dim message = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                        seen.Add(f.Text & "|" & If(message?.GetValue(f), "") & "|" & String.Join("|", AllTexts(f)))
                        ' Answered after this tick, so that a dialog opened by the answer gets its own.
                        Dim shown = f
                        f.BeginInvoke(New Action(Sub() answer(shown)))
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function

    ''' <summary>Pumps the window's messages until the condition holds or the time is up.</summary>
    Friend Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 30) As Boolean
        Dim until = Date.Now.AddSeconds(seconds)
        Do Until condition() OrElse Date.Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Friend Function AllTexts(c As Control) As IEnumerable(Of String)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x.Text}.Concat(AllTexts(x)))
    End Function

    ''' <summary>Clicks the button with the given text on the form.</summary>
    Friend Sub Click(f As Form, text As String)
        Dim b = FindAll(f).OfType(Of Button).First(Function(x) x.Text.Replace("&", "") = text)
        b.PerformClick()
    End Sub

    ''' <summary>Mono's file dialog: types the path in its file name box and clicks Open or Save.</summary>
    Friend Sub ChooseFile(f As Form, path As String, button As String)
        FindAll(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
        Click(f, button)
    End Sub

    Friend Function FindAll(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(FindAll(x)))
    End Function
End Module

Module Connection
    ''' <summary>
    ''' Device > Connect (or another connect action), choosing the stand-in's port and confirming
    ''' the check dialog.
    ''' </summary>
    Friend Function Connect(form As FrmTerminal, device As StandInDevice, Optional baudRate As String = Nothing, Optional connectAction As Action = Nothing) As List(Of String)
        Return Answering(If(connectAction, Sub() form.MnuMBConnect.PerformClick()),
            Sub(f)
                If TypeOf f Is PortSelect Then
                    Dim ports = CType(f, PortSelect).PortSelectionCombo
                    ports.SelectedIndex = ports.FindString(device.Port & " ")
                    If baudRate IsNot Nothing Then Click(f, "Settings")
                    Click(f, "OK")
                ElseIf TypeOf f Is FrmPortProperty Then
                    CType(f, FrmPortProperty).SpeedCombo.Text = baudRate
                    Click(f, "OK")
                ElseIf TypeOf f Is FrmCheck Then
                    Click(f, "Continue")
                Else
                    Click(f, "OK")
                End If
            End Sub)
    End Function
End Module
