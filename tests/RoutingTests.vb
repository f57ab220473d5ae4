Public Class RoutingTests
    Private Const TwoPorts As String = "{""MidiInPortName"":""Stub MIDI In 1"",""MidiOutPortName"":""Stub MIDI Out 2"",""SecondOutputEnabled"":true,""MidiOutPort2Name"":""Stub MIDI Out 3"",""Mappings"":[{""InputHexStart"":""B0 07 00"",""InputHexEnd"":""B0 07 7F"",""OutputHex"":""90 3C 7F"",""PlayoutHex"":""91 3C 7F"",""FaderBehavior"":""Button""}]}"

    ''' <summary>A line on the input port's file reaches both monitors and the mapped ports' files.</summary>
    <Fact>
    Public Sub MessageOnTheInputPort_GoesOutOnTheMappedPorts()
        BehindGate(Sub(form)
            File.AppendAllText(Path.Combine(StubDir, "in1"), "B0 07 64" & vbLf)
            Assert.True(PumpUntil(Function() PortLines("out3").Length > 0))
            Assert.Equal({"90 3C 7F"}, PortLines("out2"))
            Assert.Equal({"91 3C 7F"}, PortLines("out3"))
            Assert.Equal({"B0 07 64"}, Lines(form, "lstMidiInMonitor"))
            Assert.Equal({"Port1 (Stub MIDI Out 2): 90 3C 7F", "Port2 (Stub MIDI Out 3): 91 3C 7F"}, Lines(form, "lstMidiOutMonitor"))
        End Sub, TwoPorts)
    End Sub

    ''' <summary>
    ''' Output 1 lists "(None)" before the ports and closes on it; output 3 opens only with output 2,
    ''' and disabling output 2 closes and unchecks both. A port listed at start and gone since stays
    ''' closed: the input and output 1 say so in "MIDI Error".
    ''' </summary>
    <Fact>
    Public Sub PortChoices_OpenAndCloseTheOutputs()
        BehindGate(Sub(form)
            Dim output1 = Member(Of ComboBox)(form, "cmbMidiOut")
            Assert.Equal({"(None)", "Stub MIDI Out 1", "Stub MIDI Out 2", "Stub MIDI Out 3"}, output1.Items.Cast(Of String))
            Assert.NotNull(Member(Of MidiOut)(form, "midiOut"))
            output1.SelectedIndex = 0
            Assert.Null(Member(Of MidiOut)(form, "midiOut"))

            Dim third = Member(Of CheckBox)(form, "chkEnableThirdOutput")
            third.Checked = True
            Assert.True(Member(Of ComboBox)(form, "cmbMidiOut3").Visible)
            Assert.NotNull(Member(Of MidiOut)(form, "midiOut3"))
            Member(Of CheckBox)(form, "chkEnableSecondOutput").Checked = False
            Assert.False(third.Checked)
            Assert.False(Member(Of ComboBox)(form, "cmbMidiOut2").Visible)
            Assert.Null(Member(Of MidiOut)(form, "midiOut2"))
            Assert.Null(Member(Of MidiOut)(form, "midiOut3"))

            Dim seen = AnswerDialogs(Click("OK"), Click("OK"))
            Dim input = Member(Of ComboBox)(form, "cmbMidiIn")
            input.Items.Add("Stub MIDI In 2")
            input.SelectedIndex = 1
            output1.Items.Add("Stub MIDI Out 4")
            output1.SelectedIndex = 4
            Dim output2 = Member(Of ComboBox)(form, "cmbMidiOut2")
            output2.Items.Add("Stub MIDI Out 4")
            output2.SelectedIndex = 3
            Assert.Equal({"MIDI Error", "MIDI Error"}, seen)
            Assert.Null(Member(Of MidiIn)(form, "midiIn"))
            Assert.Null(Member(Of MidiOut)(form, "midiOut"))
            Assert.Null(Member(Of MidiOut)(form, "midiOut2"))
        End Sub, TwoPorts)
    End Sub

    ''' <summary>Closing the window releases the ports: no handle to the port files stays open.</summary>
    <Fact>
    Public Sub Closing_ReleasesTheMidiPorts()
        Dim openPortFiles = Function() New DirectoryInfo("/proc/self/fd").GetFileSystemInfos().Count(
            Function(fd)
                Dim target(4095) As Byte
                Dim length = readlink(fd.FullName, target, target.Length)
                Return length > 0 AndAlso Text.Encoding.UTF8.GetString(target, 0, length).StartsWith(StubDir & "/")
            End Function)
        BehindGate(Sub(form)
            Assert.NotEqual(0, openPortFiles())
            form.Close()
            Assert.True(PumpUntil(Function() openPortFiles() = 0))
        End Sub, TwoPorts)
    End Sub

    Private Declare Ansi Function readlink Lib "libc" (path As String, buffer As Byte(), size As Integer) As Integer

    <Fact>
    Public Sub Matching_NeedsEqualStatusAndData1_AndData2WithinStartToEnd()
        Using form As New Form1()
            ' The end's status and data1 are not compared: only its data2 bounds the range.
            Dim mapping As New MidiMapping With {.InputHexStart = "B0 07 10", .InputHexEnd = "B1 09 20"}
            Dim matches = Function(hex As String) CBool(CallMember(form, "MatchesMapping", MidiEvent.FromRawMessage(CInt(CallMember(form, "HexStringToShortMessage", hex))), mapping))
            Assert.True(matches("B0 07 10"))
            Assert.True(matches("B0 07 20"))
            Assert.False(matches("B0 07 0F"))
            Assert.False(matches("B0 07 21"))
            Assert.False(matches("B1 07 18"))
            Assert.False(matches("B0 08 18"))
            ' An end left empty or not hex matches nothing.
            mapping.InputHexEnd = Nothing
            Assert.False(matches("B0 07 18"))
            mapping.InputHexEnd = "B0 07 2G"
            Assert.False(matches("B0 07 18"))
            mapping.InputHexStart = "B0 07"
            Assert.False(matches("B0 07 18"))
        End Using
    End Sub

    <Fact>
    Public Sub HexText_AndShortMessages_ConvertBothWays()
        Using form As New Form1()
            Assert.Equal(&H7F3C90, CallMember(form, "HexStringToShortMessage", " 90  3C 7F 12 "))
            Assert.Equal(0, CallMember(form, "HexStringToShortMessage", ""))
            Dim message = MidiEvent.FromRawMessage(&H6407B0)
            Assert.Equal("B0 07 64", CallMember(form, "MidiEventToHexString", message, 3))
            Assert.Equal("B0 07", CallMember(form, "MidiEventToHexString", message, 2))
        End Using
    End Sub

    ''' <summary>
    ''' Up and Down record a value and send on the next rise or fall from it; Button and Info send on
    ''' every match.
    ''' </summary>
    <Fact>
    Public Sub FaderBehaviours_DecideWhichMatchesSend()
        BehindGate(Sub(form)
            For Each test In {("Up", "0A 0C 0E 10", 2), ("Up", "10 0E 0C", 0), ("Down", "10 0E 0C 0A", 2), ("Down", "0A 0C 0E", 0), ("Button", "0A 0A 0A", 3), ("Info", "0A 0A 0A", 3)}
                Mappings(form).Clear()
                Mappings(form).Add(Row("B0 07 00", "90 3C 7F", test.Item1))
                Member(Of ListBox)(form, "lstMidiOutMonitor").Items.Clear()
                For Each value In test.Item2.Split(" "c)
                    Receive(form, "B0 07 " & value)
                Next
                Assert.True(test.Item3 = Sent(form).Length, test.Item1 & " " & test.Item2)
            Next
        End Sub)
    End Sub

    ''' <summary>
    ''' A matched row sends the blank-start rows below it up to the next row with a start, and a port
    ''' skips a repeat of the last hex it sent; an output that is not hex is not sent.
    ''' </summary>
    <Fact>
    Public Sub MatchedRow_SendsItsContinuationRows_AndAPortSkipsARepeat()
        BehindGate(Sub(form)
            Mappings(form).AddRange({Row("B0 07 00", "90 01 7F"), Row("", "90 02 7F"), Row("", "90 03 7F"), Row("B0 08 00", "90 04 7F"), Row("B0 08 00", "90 04 7F")})
            Receive(form, "B0 07 40")
            Assert.Equal({"90 01 7F", "90 02 7F", "90 03 7F"}, PortLines("out2"))
            Receive(form, "B0 08 40")
            Receive(form, "B0 08 41")
            Assert.Equal({"90 01 7F", "90 02 7F", "90 03 7F", "90 04 7F"}, PortLines("out2"))
            Mappings(form).Add(Row("B0 09 00", "90 3C XY"))
            Receive(form, "B0 09 40")
            Assert.Equal(4, PortLines("out2").Length)
        End Sub, "{""MidiOutPortName"":""Stub MIDI Out 2""}")
    End Sub
End Class
