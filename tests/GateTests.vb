Public Class GateTests
    Private Shared Function Fill(email As String, code As String) As Action(Of Form)
        Return Sub(dialog)
            Find(Of TextBox)(dialog, "txtEmail").Text = email
            Find(Of TextBox)(dialog, "txtActivationCode").Text = code
            Click("OK")(dialog)
        End Sub
    End Function

    ''' <summary>
    ''' The start: Form1_Load lists the ports and loads the settings, whose stored pair does not match
    ''' and is not taken, so the activation dialog opens; Cancel ends in "Activation Required".
    ''' </summary>
    <Fact>
    Public Sub Start_WithoutAValidLicence_AsksForActivation_AndCancelEndsTheProgram()
        Dim form As Form1 = Nothing
        Dim seen As List(Of String) = Nothing
        Dim failure As Exception = Nothing
        ' Form1_Load ends with Application.Exit, which ends the next modal loop of its thread, so
        ' the start gets a thread of its own.
        Dim start As New Threading.Thread(Sub()
            Try
                form = New Form1()
                SetMember(form, "settingsPath", TempFile("{""LicenseEmail"":""user@example.com"",""LicenseKey"":""0123456789ABCDEF""}"))
                seen = AnswerDialogs(Click("Cancel"), Click("OK"))
                CallMember(form, "Form1_Load", form, EventArgs.Empty)
                CallMember(form, "Form1_FormClosing", form, New FormClosingEventArgs(CloseReason.ApplicationExitCall, False))
            Catch ex As Exception
                failure = ex
            End Try
        End Sub)
        start.Start()
        start.Join()

        Assert.Null(failure)
        Assert.Equal({"Activation", "Activation Required"}, seen)
        Assert.False(Member(Of Boolean)(form, "isActivated"))
        Assert.Equal("", Member(Of String)(form, "licenseKey"))
        Assert.Equal({"(None)", "Stub MIDI Out 1", "Stub MIDI Out 2", "Stub MIDI Out 3"}, Member(Of ComboBox)(form, "cmbMidiOut").Items.Cast(Of String))
        Assert.Equal(0, Member(Of DataGridView)(form, "dgvMappings").Columns.Count)
    End Sub

    ''' <summary>
    ''' About > Activate opens the prompt with the known e-mail; a code that does not belong to the
    ''' e-mail is refused with "Activation failed", an empty field without it.
    ''' </summary>
    <Fact>
    Public Sub ActivateMenu_RefusesAWrongCode_AndAnEmptyField()
        BehindGate(Sub(form)
            SetMember(form, "licenseEmail", "user@example.com")
            Dim shownEmail As String = Nothing
            Dim seen = AnswerDialogs(Sub(dialog)
                shownEmail = Find(Of TextBox)(dialog, "txtEmail").Text
                Fill("user@example.com", "0123456789ABCDEF")(dialog)
            End Sub, Click("OK"))
            Member(Of ToolStripMenuItem)(form, "ActivateToolStripMenuItem").PerformClick()
            Assert.Equal({"Activation", "Activation"}, seen)
            Assert.Equal("user@example.com", shownEmail)
            Assert.False(Member(Of Boolean)(form, "isActivated"))

            seen = AnswerDialogs(Fill("user@example.com", ""))
            Assert.False(CBool(CallMember(form, "PromptForActivation")))
            Assert.Equal({"Activation"}, seen)
            Assert.False(Member(Of Boolean)(form, "isActivated"))
        End Sub)
    End Sub
End Class
