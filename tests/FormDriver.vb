<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real Form1 as the program builds it. Its members are Private, so tests reach them by
''' reflection. No licence key is made: a test starts behind the gate (BehindGate) or at its refusal.
''' </summary>
Friend Module FormDriver
    Private Const Members As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>Answers not yet given when a test ends are dropped with its window.</summary>
    Private ReadOnly answering As New List(Of Timer)

    ''' <summary>The stand-in's hardware folder (stubs/winmm), where in1 and out1..out3 live.</summary>
    Friend ReadOnly StubDir As String = Path.GetFullPath(If(Environment.GetEnvironmentVariable("MIDI_STUB_DIR"), "."))

    ''' <summary>Form1 whose Load, and with it the licence gate, never runs.</summary>
    Private Class Form1BehindGate
        Inherits Form1
        Protected Overrides Sub OnLoad(e As EventArgs)
        End Sub
    End Class

    ''' <summary>
    ''' Runs a test on Form1 behind the gate: shown, its ports listed as Form1_Load lists them, the
    ''' settings loaded from the test's own file (ports chosen by name through the combos) and the
    ''' grid bound. The window is closed afterwards, which releases its ports.
    ''' </summary>
    Sub BehindGate(test As Action(Of Form1), Optional settingsJson As String = "{}")
        For Each old In Directory.GetFiles(StubDir, "out*")
            File.Delete(old)
        Next
        Dim form As New Form1BehindGate()
        form.Show()
        Member(Of ComboBox)(form, "cmbMidiIn").Items.AddRange(Enumerable.Range(0, MidiIn.NumberOfDevices).Select(Function(i) CObj(MidiIn.DeviceInfo(i).ProductName)).ToArray())
        Member(Of ComboBox)(form, "cmbMidiOut").Items.Add("(None)")
        For Each combo In {"cmbMidiOut", "cmbMidiOut2", "cmbMidiOut3"}
            Member(Of ComboBox)(form, combo).Items.AddRange(Enumerable.Range(0, MidiOut.NumberOfDevices).Select(Function(i) CObj(MidiOut.DeviceInfo(i).ProductName)).ToArray())
        Next
        Dim settingsPath = TempFile(settingsJson)
        SetMember(form, "settingsPath", settingsPath)
        CallMember(form, "LoadSettings", settingsPath)
        Rebind(form)
        Try
            test(form)
        Finally
            answering.ForEach(Sub(timer) timer.Dispose())
            answering.Clear()
            If Not form.IsDisposed Then form.Close()
        End Try
    End Sub

    ''' <summary>Binds the grid to midiMappings as the row handlers do.</summary>
    Sub Rebind(form As Form1)
        Dim grid = Member(Of DataGridView)(form, "dgvMappings")
        grid.DataSource = Nothing
        grid.DataSource = Mappings(form)
        CallMember(form, "SetupMappingsGridColumns")
        Application.DoEvents()
    End Sub

    Function TempFile(Optional text As String = Nothing) As String
        Dim file = Path.GetTempFileName()
        If text Is Nothing Then IO.File.Delete(file) Else IO.File.WriteAllText(file, text)
        Return file
    End Function

    Function Member(Of T)(form As Form1, name As String) As T
        Dim field = GetType(Form1).GetField(name, Members)
        Return CType(If(field IsNot Nothing, field.GetValue(form), GetType(Form1).GetProperty(name, Members).GetValue(form)), T)
    End Function

    Sub SetMember(form As Form1, name As String, value As Object)
        GetType(Form1).GetField(name, Members).SetValue(form, value)
    End Sub

    Function CallMember(form As Form1, name As String, ParamArray args As Object()) As Object
        Try
            Return GetType(Form1).GetMethod(name, Members).Invoke(form, args)
        Catch ex As TargetInvocationException
            Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
            Return Nothing
        End Try
    End Function

    Function Mappings(form As Form1) As List(Of MidiMapping)
        Return Member(Of List(Of MidiMapping))(form, "midiMappings")
    End Function

    ''' <summary>A mapping row whose range is data2 00 to 7F of its start; "" makes a continuation row.</summary>
    Function Row(start As String, Optional output As String = "", Optional behavior As String = "Info") As MidiMapping
        Return New MidiMapping With {.InputHexStart = start, .InputHexEnd = If(start = "", "", start.Substring(0, 6) & "7F"), .OutputHex = output, .PlayoutHex = "", .PlayoutHex3 = "", .FaderBehavior = behavior}
    End Function

    ''' <summary>Hands a message to Form1 as NAudio's input callback does.</summary>
    Sub Receive(form As Form1, hex As String)
        CallMember(form, "MidiIn_MessageReceived", Nothing, New MidiInMessageEventArgs(CInt(CallMember(form, "HexStringToShortMessage", hex)), 0))
    End Sub

    Function Lines(form As Form1, list As String) As String()
        Return Member(Of ListBox)(form, list).Items.Cast(Of Object).Select(Function(item) item.ToString()).ToArray()
    End Function

    ''' <summary>The hex of each line of the output monitor.</summary>
    Function Sent(form As Form1) As String()
        Return Lines(form, "lstMidiOutMonitor").Select(Function(line) line.Substring(line.IndexOf(": ") + 2)).ToArray()
    End Function

    Function PortLines(file As String) As String()
        Dim portFile = Path.Combine(StubDir, file)
        Return If(IO.File.Exists(portFile), IO.File.ReadAllLines(portFile), New String() {})
    End Function

    ''' <summary>Runs the message loop until the condition holds, for five seconds at most.</summary>
    Function PumpUntil(condition As Func(Of Boolean)) As Boolean
        Dim deadline = DateTime.Now.AddSeconds(5)
        While Not condition() AndAlso DateTime.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        End While
        Return condition()
    End Function

    ''' <summary>
    ''' Answers the modal dialogs as they open, one answer each, in order, as a user would. The
    ''' returned list gets each dialog's caption as it is answered.
    ''' </summary>
    Function AnswerDialogs(ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim seen As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
            Dim dialog = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.Modal AndAlso Not answered.Contains(f))
            If dialog Is Nothing Then Return
            answered.Add(dialog)
            seen.Add(dialog.Text)
            If seen.Count = answers.Length Then timer.Dispose()
            answers(seen.Count - 1)(dialog)
        End Sub
        timer.Start()
        answering.Add(timer)
        Return seen
    End Function

    Function Click(button As String) As Action(Of Form)
        Return Sub(dialog) dialog.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick()
    End Function

    Function Find(Of T As Control)(dialog As Form, name As String) As T
        Return CType(dialog.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Types a path into a file dialog's file name box and presses its button.</summary>
    Function ChooseFile(file As String, button As String) As Action(Of Form)
        Return Sub(dialog)
            dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = file
            Click(button)(dialog)
        End Sub
    End Function
End Module
