Public Class SettingsTests
    Private Const Saved As String = "{""MidiInPortName"":""Stub MIDI In 1"",""MidiOutPortName"":"" stub midi out 2 "",""SecondOutputEnabled"":true,""MidiOutPort2Name"":""Nope"",""ThirdOutputEnabled"":true,""MidiOutPort3Name"":""Stub MIDI Out 3"",""StartMinimized"":true,""Mappings"":[{""InputHexStart"":""B0 07 00"",""InputHexEnd"":""B0 07 7F"",""OutputHex"":""90 3C 7F"",""PlayoutHex"":"""",""PlayoutHex3"":"""",""FaderBehavior"":""Sideways""}]}"

    ''' <summary>
    ''' LoadSettings takes the mappings, an unknown FaderBehavior as Info, the ports by name (trimmed,
    ''' any case; an unknown name gives the first port) and the options; a file that is not settings
    ''' JSON gives no mappings.
    ''' </summary>
    <Fact>
    Public Sub LoadSettings_ReadsMappingsPortsAndOptions()
        BehindGate(Sub(form)
            Dim mapping = Mappings(form).Single()
            Assert.Equal({"B0 07 00", "B0 07 7F", "90 3C 7F", "Info"}, {mapping.InputHexStart, mapping.InputHexEnd, mapping.OutputHex, mapping.FaderBehavior})
            Assert.Equal({"Stub MIDI In 1", "Stub MIDI Out 2", "Stub MIDI Out 1", "Stub MIDI Out 3"}, {"cmbMidiIn", "cmbMidiOut", "cmbMidiOut2", "cmbMidiOut3"}.Select(Function(combo) Member(Of ComboBox)(form, combo).SelectedItem))
            Assert.True(Member(Of CheckBox)(form, "minimized1").Checked)
            Assert.True(Member(Of CheckBox)(form, "chkEnableThirdOutput").Checked)
            CallMember(form, "LoadSettings", TempFile("{""Mappings"":[{"))
            Assert.Empty(Mappings(form))
        End Sub, Saved)
    End Sub

    ''' <summary>
    ''' With no user file, a settings.json beside the exe is copied to it; with neither, the default
    ''' mapping is used.
    ''' </summary>
    <Fact>
    Public Sub LoadSettings_WithoutAUserFile_CopiesTheAppFolderFile_ElseUsesTheDefaultMapping()
        BehindGate(Sub(form)
            Dim userFile = TempFile()
            CallMember(form, "LoadSettings", userFile)
            Dim mapping = Mappings(form).Single()
            Assert.Equal({"B0 00 06", "B0 00 FF", "90 01 3C", "Info"}, {mapping.InputHexStart, mapping.InputHexEnd, mapping.OutputHex, mapping.FaderBehavior})
            Assert.False(File.Exists(userFile))

            Dim appFile = Path.Combine(Application.StartupPath, "settings.json")
            File.WriteAllText(appFile, Saved)
            Try
                CallMember(form, "LoadSettings", userFile)
                Assert.Equal(Saved, File.ReadAllText(userFile))
                Assert.Equal("90 3C 7F", Mappings(form).Single().OutputHex)
            Finally
                File.Delete(appFile)
            End Try
        End Sub)
    End Sub

    ''' <summary>
    ''' Save Mapping writes what LoadSettings reads back, and writes or removes the start with
    ''' Windows value in the Run key.
    ''' </summary>
    <Fact>
    Public Sub SaveMapping_WritesTheSettings_AndTheStartWithWindowsValue()
        Dim runValue = Function()
            Using run = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run")
                Return run.GetValue("OnAirMidihub")
            End Using
        End Function
        BehindGate(Sub(form)
            Member(Of CheckBox)(form, "onStartup1").Checked = True
            Mappings(form).Add(New MidiMapping With {.InputHexStart = " b0 08 00 ", .FaderBehavior = "Down"})
            Dim seen = AnswerDialogs(Click("OK"))
            Member(Of Button)(form, "btnSaveMappings").PerformClick()
            Assert.Equal({"Save Settings"}, seen)
            Assert.Equal("""" & Application.ExecutablePath & """", runValue())

            BehindGate(Sub(reloaded)
                Assert.Equal(Newtonsoft.Json.JsonConvert.SerializeObject(Mappings(form)), Newtonsoft.Json.JsonConvert.SerializeObject(Mappings(reloaded)))
                Assert.Equal("b0 08 00", Mappings(reloaded)(1).InputHexStart)
                Assert.Equal("", Mappings(reloaded)(1).OutputHex)
                Assert.Equal({"Stub MIDI Out 2", "Stub MIDI Out 3"}, {Member(Of ComboBox)(reloaded, "cmbMidiOut").SelectedItem, Member(Of ComboBox)(reloaded, "cmbMidiOut3").SelectedItem})
                Assert.True(Member(Of CheckBox)(reloaded, "onStartup1").Checked)
            End Sub, File.ReadAllText(Member(Of String)(form, "settingsPath")))

            Member(Of CheckBox)(form, "onStartup1").Checked = False
            AnswerDialogs(Click("OK"))
            Member(Of Button)(form, "btnSaveMappings").PerformClick()
            Assert.Null(runValue())
        End Sub, Saved)
    End Sub

    ''' <summary>
    ''' Save mapping as writes the file chosen in the dialog, which becomes the settings path; Import
    ''' Mapping loads a chosen file into the grid.
    ''' </summary>
    <Fact>
    Public Sub SaveMappingAs_WritesTheChosenFile_AndImportMappingLoadsIt()
        BehindGate(Sub(form)
            Dim chosen = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".json")
            Dim seen = AnswerDialogs(ChooseFile(chosen, "Save"), Click("OK"))
            Member(Of Button)(form, "btnSaveMappingAs").PerformClick()
            Assert.Equal({"Save As", "Save Setting as"}, seen)
            Assert.Equal(chosen, Member(Of String)(form, "settingsPath"))

            Mappings(form).Clear()
            seen = AnswerDialogs(ChooseFile(chosen, "Open"))
            Member(Of Button)(form, "btnLoadMappings").PerformClick()
            Assert.Equal({"Open"}, seen)
            Assert.Equal("90 3C 7F", Mappings(form).Single().OutputHex)
            Assert.Same(Mappings(form)(0), Member(Of DataGridView)(form, "dgvMappings").Rows(0).DataBoundItem)
        End Sub, Saved)
    End Sub

    ''' <summary>
    ''' Minimizing hides the taskbar button and shows the tray icon; a double-click on it restores the
    ''' window. Xvfb has no window manager to minimize a shown window, so the form is not shown and
    ''' the test raises its Resize.
    ''' </summary>
    <Fact>
    Public Sub Minimizing_MovesTheWindowToTheTray_AndADoubleClickRestoresIt()
        Using form As New Form1()
            Dim tray = Member(Of NotifyIcon)(form, "NotifyIcon1")
            tray.Visible = False
            form.WindowState = FormWindowState.Minimized
            CallMember(form, "Form1_Resize", form, EventArgs.Empty)
            Assert.False(form.ShowInTaskbar)
            Assert.True(tray.Visible)
            CallMember(form, "notifyIcon1_DoubleClick", tray, EventArgs.Empty)
            Assert.Equal(FormWindowState.Normal, form.WindowState)
            Assert.True(form.ShowInTaskbar)
            Assert.False(tray.Visible)
        End Using
    End Sub
End Class
