' Routes MIDI messages through a single Windows Forms window. Each message from the chosen input
' port is shown in a monitor list and compared against an ordered list of mappings. On a match,
' the mapped hex messages are sent on up to three output ports. The mappings live in a List bound
' to a grid, and the grid is rebound after every add, remove, copy, move, load or save, with
' SetupMappingsGridColumns recreating its columns each time. Settings, port names and a license
' email and key are stored as JSON in the user's application-data folder. Ports are opened and
' closed by the combo-box and checkbox handlers and disposed when the form closes.
Imports NAudio.Midi
Imports System.IO
Imports Newtonsoft.Json
Imports System.Runtime.InteropServices
Imports Microsoft.Win32


''' <summary>
''' Holds all port, mapping and license state for the process. The input callback and the UI
''' handlers share midiMappings, lastFaderValues and the last-sent hex fields, and the callback
''' reaches the controls only through Invoke.
''' </summary>
Public Class Form1
    Private midiIn As MidiIn
    Private midiOut As MidiOut
    ''' <summary>
    ''' The second and third output ports. Each is Nothing while its output is disabled, has no
    ''' selection or failed to open, and every send path checks for Nothing first.
    ''' </summary>
    Private midiOut2 As MidiOut
    Private midiOut3 As MidiOut
    ''' <summary>
    ''' Order matters: a row whose InputHexStart is blank sends nothing by itself and acts as a
    ''' follower of the nearest matched row above it.
    ''' </summary>
    Private midiMappings As List(Of MidiMapping)
    ''' <summary>
    ''' Last hex string sent on port 1 by any mapping, in upper case and trimmed. A repeat of the
    ''' same string is skipped until a different one has been sent. The two PlayoutHex fields play
    ''' the same role for ports 2 and 3.
    ''' </summary>
    Private lastOutputHex As String = Nothing
    Private lastPlayoutHex As String = Nothing
    Private lastPlayoutHex3 As String = Nothing
    Private settingsFolder As String
    Private settingsPath As String
    Private midiInPort As Integer = 0
    Private midiOutPort As Integer = 0
    Private midiOutPort2 As Integer = 0
    Private midiOutPort3 As Integer = 0
    ''' <summary>
    ''' Last third-byte value seen for each mapping, used by the "Up" and "Down" behaviors. The
    ''' entry is removed again after each send, so comparisons restart from scratch.
    ''' </summary>
    Private lastFaderValues As New Dictionary(Of MidiMapping, Integer)
    ''' <summary>
    ''' Set on MouseDown and read by DragDrop as the index of the row being moved.
    ''' </summary>
    Private dragRowIndex As Integer = -1 ' No row selected (at start)
    ''' <summary>
    ''' Cancelled in FormClosing after the MIDI devices are disposed.
    ''' </summary>
    Private cts As New Threading.CancellationTokenSource
    Private lastMidiOutIndex As Integer = -1
    ''' <summary>
    ''' Client coordinates where the left button went down; MouseMove measures the drag distance
    ''' from here.
    ''' </summary>
    Private dragStartPoint As Point = Point.Empty
    ''' <summary>
    ''' True between a left-button press on a row and either the start of the drag or the release of
    ''' the button.
    ''' </summary>
    Private isPotentialDrag As Boolean = False



    ''' <summary>
    ''' Filled by LoadSettings only when the stored email and key verify, and otherwise cleared. Set
    ''' by PromptForActivation on success and written back by every SaveSettings call.
    ''' </summary>
    Private licenseEmail As String = ""
    Private licenseKey As String = ""
    Private isActivated As Boolean = False

    ''' <summary>
    ''' Builds settingsPath as settings.json under a folder named after the product in the roaming
    ''' application-data folder, creating the folder so later writes need no check. Save As can
    ''' later repoint settingsPath for the current session only, because this constructor rebuilds
    ''' it on each start.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Set settings folder and file path
        settingsFolder = Path.Combine(
        Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
        Application.ProductName)
        If Not Directory.Exists(settingsFolder) Then Directory.CreateDirectory(settingsFolder)
        settingsPath = Path.Combine(settingsFolder, "settings.json")
    End Sub

    ''' <summary>
    ''' Startup order matters here. The combo boxes are filled first, then settings are loaded
    ''' (which selects ports and fills the license fields), then activation and devices are checked,
    ''' and only then is the grid bound and the input opened. Any failed check shows a message and
    ''' ends the application.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        cmbMidiIn.Items.Clear()
        ' The position of an item in the input combo equals the device index later passed to
        ' MidiIn.
        For i As Integer = 0 To MidiIn.NumberOfDevices - 1
            cmbMidiIn.Items.Add(MidiIn.DeviceInfo(i).ProductName)
        Next

        cmbMidiOut.Items.Clear()
        ' The "(None)" entry at index 0 shifts output 1's items one place from the device numbers.
        ' cmbMidiOut2 and cmbMidiOut3 have no such entry, so their indexes equal device indexes.
        cmbMidiOut.Items.Add("(None)")
        cmbMidiOut2.Items.Clear()
        cmbMidiOut3.Items.Clear()
        For i As Integer = 0 To MidiOut.NumberOfDevices - 1
            Dim portName = MidiOut.DeviceInfo(i).ProductName
            cmbMidiOut.Items.Add(portName)

            ' Output 2
            cmbMidiOut2.Items.Add(portName)
            ' Output 3
            cmbMidiOut3.Items.Add(portName)
        Next
        ' Show/hide on toggle
        cmbMidiOut2.Visible = chkEnableSecondOutput.Checked
        ' This sets the initial visibility from the checkbox defaults; the handler calls further
        ' down reapply it after settings are loaded.
        Label5.Visible = chkEnableSecondOutput.Checked
        cmbMidiOut3.Visible = chkEnableThirdOutput.Checked
        Label6.Visible = chkEnableThirdOutput.Checked

        ' Setting SelectedItem and SelectedIndex inside LoadSettings fires the combo handlers,
        ' which open the ports. It also fills the license fields that the activation check below
        ' reads.
        LoadSettings(settingsPath) ' <-- Always load settings first!

        ' ---- ACTIVATION CHECK ----
        If Not isActivated Then
            ' If NOT activated, prompt for activation. If the user does not activate, exit.
            If Not PromptForActivation() Then
                MessageBox.Show("Activation is required to run this application. The program will now exit.", "Activation Required", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Application.Exit does not stop this handler from running, so each failure path
                ' returns right after it.
                Application.Exit()
                Return
            End If
        End If
        ' If activated (from settings or prompt), continue loading...
        ' Sanity/critical device checks
        If cmbMidiIn.Items.Count = 0 Then
            MessageBox.Show("No MIDI input ports available. The program will now close.", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        ' The count includes "(None)", so a count of 1 means the system has no output devices at
        ' all.
        If cmbMidiOut.Items.Count <= 1 Then
            MessageBox.Show("No MIDI output ports available. The program will now close.", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        If chkEnableSecondOutput.Checked AndAlso cmbMidiOut2.Items.Count = 0 Then
            MessageBox.Show("No MIDI output ports available for the second output. The program will now close.", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If
        If chkEnableThirdOutput.Checked AndAlso cmbMidiOut3.Items.Count = 0 Then
            MessageBox.Show("No MIDI output ports available for the third output. The program will now close.", "Critical Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Return
        End If

        ' === At this point, all UI elements are known, data loaded ===

        dgvMappings.AutoGenerateColumns = False
        ' DataSource is cleared before the columns so the grid does not try to keep the old
        ' columns bound while they are being removed.
        dgvMappings.DataSource = Nothing
        dgvMappings.Columns.Clear()
        dgvMappings.DataSource = midiMappings

        ' Set up the columns for the user
        SetupMappingsGridColumns()

        ' --- Apply column visibility according to checkbox states ---
        dgvMappings.Columns("PlayoutHex").Visible = chkEnableSecondOutput.Checked
        ' SetupMappingsGridColumns creates every column visible, so the output-2 and output-3
        ' columns must be hidden again here.
        dgvMappings.Columns("PlayoutHex3").Visible = chkEnableThirdOutput.Checked

        dgvMappings.Refresh()

        ' The handlers are called directly so that ports 2 and 3 are opened and the controls shown
        ' or hidden for the loaded checkbox states, whether or not LoadSettings changed those
        ' checkboxes.
        chkEnableSecondOutput_CheckedChanged(Nothing, Nothing)
        chkEnableThirdOutput_CheckedChanged(Nothing, Nothing)

        ' Initialize MIDI In
        Try
            ' LoadSettings may already have opened an input through cmbMidiIn's
            ' SelectedIndexChanged handler, so that instance is disposed before a new one is
            ' created.
            If midiIn IsNot Nothing Then midiIn.Dispose()
            ' Device 0 is used when nothing is selected, so an input opens whenever the system has
            ' at least one device (checked above).
            midiIn = New MidiIn(If(cmbMidiIn.SelectedIndex >= 0, cmbMidiIn.SelectedIndex, 0))
            AddHandler midiIn.MessageReceived, AddressOf MidiIn_MessageReceived
            midiIn.Start()
        Catch ex As NAudio.MmException
            MessageBox.Show("Could not open MIDI input device: " & ex.Message, "MIDI Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            midiIn = Nothing
        End Try

        dgvMappings.AutoGenerateColumns = False
        dgvMappings.DataSource = midiMappings

        NotifyIcon1.Text = "OnAir MIDI hub"
        ' Starting minimized also hides the taskbar button and shows the tray icon, the same state
        ' that Form1_Resize produces.
        If minimized1.Checked Then
            Me.WindowState = FormWindowState.Minimized
            Me.ShowInTaskbar = False
            NotifyIcon1.Visible = True
        End If

        dgvMappings.EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
        ' With AllowUserToAddRows on, the grid shows a placeholder row whose DataBoundItem is
        ' Nothing. The copy, remove, drag and double-click handlers guard against that row.
        dgvMappings.AllowUserToAddRows = True
        dgvMappings.AllowUserToDeleteRows = True
        dgvMappings.ReadOnly = False
        For Each col As DataGridViewColumn In dgvMappings.Columns
            col.ReadOnly = False
        Next

        ' Wired here instead of with Handles, so it is attached once for each time Load runs.
        AddHandler dgvMappings.CellMouseDoubleClick, AddressOf dgvMappings_CellMouseDoubleClick

    End Sub


    ''' <summary>
    ''' Runs for every incoming message. It logs the message, then tests it against every mapping in
    ''' list order, applies the fader rule of each matching mapping, and sends that mapping's
    ''' outputs together with those of the blank-start rows directly below it.
    ''' </summary>
    Private Sub MidiIn_MessageReceived(sender As Object, e As MidiInMessageEventArgs)
        Dim msg = e.MidiEvent
        ' Invoke marshals the monitor update onto the UI thread and waits for it to finish before
        ' the mappings are scanned.
        Me.lstMidiInMonitor.Invoke(New Action(Sub()
                                                  ' Old lines are trimmed from the top before adding,
                                                  ' so the monitor never holds more than 1000 lines.
                                                  While Me.lstMidiInMonitor.Items.Count >= 1000
                                                      Me.lstMidiInMonitor.Items.RemoveAt(0)
                                                  End While
                                                  Me.lstMidiInMonitor.Items.Add(MidiEventToHexString(msg, 3))
                                                  ' AFTER Items.Add
                                                  Me.lstMidiInMonitor.TopIndex = Math.Max(0, Me.lstMidiInMonitor.Items.Count - 1)
                                              End Sub))

        ' There is no early exit, so one incoming message can trigger several matching mappings in
        ' turn.
        For i As Integer = 0 To midiMappings.Count - 1
            Dim mapping = midiMappings(i)
            ' Rows with a blank start are never matched on their own; they are only sent as
            ' followers in the inner loop below.
            If String.IsNullOrWhiteSpace(mapping.InputHexStart) Then Continue For

            If MatchesMapping(msg, mapping) Then

                ' Extract the value from bytes 2 & 3
                Dim hexStr As String = MidiEventToHexString(msg, 3).ToUpperInvariant().Trim()
                Dim parts = hexStr.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' MidiEventToHexString always returns three two-digit tokens, so parts(2) exists
                ' and is the data2 value (for example, "B0 07 64" gives 100).
                Dim currentValue As Integer = Convert.ToInt32(parts(2), 16)

                Dim shouldSend As Boolean = True
                Dim hasLastValue As Boolean = lastFaderValues.ContainsKey(mapping)
                Dim lastValue As Integer = If(hasLastValue, lastFaderValues(mapping), -1)

                ' "Up" sends only when the stored value exists and is lower than the current one;
                ' "Down" is the mirror image. "Button", "Info" and any other value leave
                ' shouldSend True. The first message after a send is never sent under "Up" or
                ' "Down", because it has no stored value to compare with.
                Select Case mapping.FaderBehavior
                    Case "Up"
                        ' Only send if higher than last value
                        If Not (hasLastValue AndAlso currentValue > lastValue) Then
                            shouldSend = False
                        End If
                    Case "Down"
                        ' Only send if lower than last value
                        If Not (hasLastValue AndAlso currentValue < lastValue) Then
                            shouldSend = False
                        End If
                    Case "Button"
                        ' Always allow triggers
                        shouldSend = True
                End Select

                ' The current value is always recorded here, and then removed again below when
                ' this message is sent.
                lastFaderValues(mapping) = currentValue

                If shouldSend Then
                    ' ONLY reset the tracker for *this* mapping
                    lastFaderValues.Remove(mapping)

                    ' Sends the matched row (j = i) and then each following row while that row's
                    ' InputHexStart is blank. The loop stops at the first later row that has its
                    ' own start, or at the end of the list.
                    For j As Integer = i To midiMappings.Count - 1
                        Dim m = midiMappings(j)
                        If j > i AndAlso Not String.IsNullOrWhiteSpace(m.InputHexStart) Then Exit For
                        SendOutputsForMapping(m)
                    Next
                End If

                ' Don't "exit loop" here, so other mappings can trigger if you want!
            End If
        Next
    End Sub


    ''' <summary>
    ''' Sends up to three messages, one for each non-blank output column of the mapping. Each
    ''' message is upper-cased and trimmed, then skipped when it equals the last string sent on that
    ''' port by any mapping. So two different mappings with the same port-1 hex send only once until
    ''' something else goes out on port 1.
    ''' </summary>
    Private Sub SendOutputsForMapping(mapping As MidiMapping)
        ' Port 1 Output
        If Not String.IsNullOrWhiteSpace(mapping.OutputHex) Then
            Dim outputHexReal As String = mapping.OutputHex.ToUpperInvariant().Trim()
            ' Nothing means no send has succeeded yet on this port, so the first message always
            ' passes.
            If lastOutputHex Is Nothing OrElse lastOutputHex <> outputHexReal Then
                ' Port 1 logs before trying to send, so the line appears even when no port 1
                ' device is open. lastOutputHex changes only after a successful Send, so a failed
                ' or skipped send is tried again next time.
                Me.lstMidiOutMonitor.Invoke(New Action(Sub()
                                                           Me.lstMidiOutMonitor.Items.Add($"Port1 ({Me.cmbMidiOut.Text}): {outputHexReal}")
                                                           Me.lstMidiOutMonitor.TopIndex = Me.lstMidiOutMonitor.Items.Count - 1
                                                           If Me.lstMidiOutMonitor.Items.Count > 1000 Then Me.lstMidiOutMonitor.Items.RemoveAt(0)
                                                       End Sub))
                If midiOut IsNot Nothing Then
                    Try
                        ' A token that is not hex makes HexStringToShortMessage throw, which lands
                        ' in the Catch and leaves lastOutputHex unchanged.
                        midiOut.Send(HexStringToShortMessage(mapping.OutputHex))
                        lastOutputHex = outputHexReal
                    Catch ex As Exception
                        ' handle send error (optional)
                    End Try
                End If
            End If
        End If

        ' Port 2 Playout
        If Not String.IsNullOrWhiteSpace(mapping.PlayoutHex) Then
            Dim playoutHexReal As String = mapping.PlayoutHex.ToUpperInvariant().Trim()
            ' Unlike port 1, ports 2 and 3 log only after the Send succeeds, and they do nothing
            ' at all while their device is Nothing.
            If lastPlayoutHex Is Nothing OrElse lastPlayoutHex <> playoutHexReal Then
                If midiOut2 IsNot Nothing Then
                    Try
                        midiOut2.Send(HexStringToShortMessage(playoutHexReal))
                        lastPlayoutHex = playoutHexReal
                        Me.lstMidiOutMonitor.Invoke(New Action(Sub()
                                                                   Me.lstMidiOutMonitor.Items.Add($"Port2 ({Me.cmbMidiOut2.Text}): {playoutHexReal}")
                                                                   Me.lstMidiOutMonitor.TopIndex = Me.lstMidiOutMonitor.Items.Count - 1
                                                                   If Me.lstMidiOutMonitor.Items.Count > 1000 Then Me.lstMidiOutMonitor.Items.RemoveAt(0)
                                                               End Sub))
                    Catch ex As Exception
                        ' handle send error (optional)
                    End Try
                End If
            End If
        End If

        ' Port 3 Playout 
        If Not String.IsNullOrWhiteSpace(mapping.PlayoutHex3) Then
            Dim playoutHexReal3 = mapping.PlayoutHex3.ToUpperInvariant().Trim()
            If lastPlayoutHex3 Is Nothing OrElse lastPlayoutHex3 <> playoutHexReal3 Then
                If midiOut3 IsNot Nothing Then
                    Try
                        midiOut3.Send(HexStringToShortMessage(playoutHexReal3))
                        lastPlayoutHex3 = playoutHexReal3
                        Me.lstMidiOutMonitor.Invoke(New Action(Sub()
                                                                   Me.lstMidiOutMonitor.Items.Add($"Port3 ({Me.cmbMidiOut3.Text}): {playoutHexReal3}")
                                                                   Me.lstMidiOutMonitor.TopIndex = Me.lstMidiOutMonitor.Items.Count - 1
                                                                   If Me.lstMidiOutMonitor.Items.Count > 1000 Then Me.lstMidiOutMonitor.Items.RemoveAt(0)
                                                               End Sub))
                    Catch ex As Exception
                        ' handle send error (optional)
                    End Try
                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Disposes every port that is open, so no further input callbacks arrive while the form
    ''' closes.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If midiIn IsNot Nothing Then midiIn.Dispose()
        If midiOut IsNot Nothing Then midiOut.Dispose()
        If midiOut2 IsNot Nothing Then midiOut2.Dispose()
        If midiOut3 IsNot Nothing Then midiOut3.Dispose()
        cts.Cancel()
    End Sub

    ''' <summary>
    ''' Minimizing hides the taskbar button and shows the tray icon, so the window is restored only
    ''' through the tray.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Me.ShowInTaskbar = False
            NotifyIcon1.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Reverses Form1_Resize: restores the window and taskbar button and hides the tray icon.
    ''' </summary>
    Private Sub notifyIcon1_DoubleClick(sender As Object, e As EventArgs) Handles NotifyIcon1.DoubleClick
        Me.WindowState = FormWindowState.Normal
        Me.ShowInTaskbar = True
        NotifyIcon1.Visible = False
    End Sub

    ' --- Matching logic ---
    Private Function MatchesMapping(msg As MidiEvent, mapping As MidiMapping) As Boolean
        ' Each of start, end and message must split into exactly three tokens. Status and data1
        ' must equal start's tokens as text, and data2 must lie within start's and end's third
        ' bytes, inclusive. End's first two tokens are not compared. For example, with start "90
        ' 00 40" and end "90 00 4F", the message "90 00 45" matches because 0x45 (69) lies between
        ' 64 and 79.
        Dim hexStr As String = MidiEventToHexString(msg, 3).ToUpperInvariant().Trim()
        Dim startParts = mapping.InputHexStart.ToUpperInvariant().Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim endParts = If(mapping.InputHexEnd, "").ToUpperInvariant().Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim msgParts = hexStr.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        ' A blank or null InputHexEnd gives zero tokens, so such a mapping never matches. The
        ' token comparison is text-based, so "0" does not equal the formatted "00".
        If startParts.Length <> 3 Or endParts.Length <> 3 Or msgParts.Length <> 3 Then
            Return False
        End If

        ' Status and data1 (controller/note number) must always match
        If startParts(0) <> msgParts(0) OrElse startParts(1) <> msgParts(1) Then Return False

        ' Convert.ToInt32 throws FormatException on text that is not hex.
        ' A start or end that is not hex matches nothing.
        Try
            ' When start's third byte is above end's, no value can satisfy the range and the
            ' mapping never matches.
            Dim val As Integer = Convert.ToInt32(msgParts(2), 16)
            Dim startVal As Integer = Convert.ToInt32(startParts(2), 16)
            Dim endVal As Integer = Convert.ToInt32(endParts(2), 16)

            ' RANGE LOGIC: value must lie between start and end (inclusive)
            Return (val >= startVal AndAlso val <= endVal)
        Catch ex As FormatException
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Reads status and data1 as hex from the first two tokens of OutputHex, and data2 from a third
    ''' token when present (otherwise 0). Fewer than two tokens returns Nothing, and a token that is
    ''' not a hex byte throws from Convert.ToByte.
    ''' </summary>
    Private Function CreateMidiEventFromMapping(mapping As MidiMapping) As MidiEvent
        Dim parts = mapping.OutputHex.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length < 2 Then Return Nothing
        Dim status As Byte = Convert.ToByte(parts(0), 16)
        Dim data1 As Byte = Convert.ToByte(parts(1), 16)
        Dim data2 As Byte = If(parts.Length > 2, Convert.ToByte(parts(2), 16), CType(0, Byte))
        Dim msg As Integer = status Or data1 << 8 Or If(parts.Length > 2, data2 << 16, 0)
        Return New MidiEvent(0, 1, CType(msg, Byte))
    End Function
    ''' <summary>
    ''' Unpacks the short message, with status in the lowest byte, data1 in the next and data2 in
    ''' the third, into upper-case two-digit hex. A byteCount of 2 drops data2 (for example, "B0 07"
    ''' instead of "B0 07 64"); any other value gives all three.
    ''' </summary>
    Private Function MidiEventToHexString(ev As MidiEvent, Optional byteCount As Integer = 3) As String
        Dim msg = ev.GetAsShortMessage()
        Dim status = CByte(msg And &HFF)
        Dim data1 = CByte((msg >> 8) And &HFF)
        Dim data2 = CByte((msg >> 16) And &HFF)

        If byteCount = 2 Then
            Return $"{status:X2} {data1:X2}"
        Else
            Return $"{status:X2} {data1:X2} {data2:X2}"
        End If
    End Function
    ''' <summary>
    ''' Packs up to three hex tokens with the first in the lowest byte, matching
    ''' MidiEventToHexString's order. For example, "B0 07 7F" gives &amp;HB0 Or &amp;H07 &lt;&lt; 8
    ''' Or &amp;H7F &lt;&lt; 16 = &amp;H7F07B0. Tokens beyond the third are ignored, and a token
    ''' that is not hex throws FormatException.
    ''' </summary>
    Private Function HexStringToShortMessage(hex As String) As Integer
        Dim parts = hex.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Message As Integer = 0
        For i As Integer = 0 To Math.Min(parts.Length, 3) - 1
            Message = Message Or (Convert.ToInt32(parts(i), 16) << (8 * i))
        Next
        Return Message
    End Function

    ''' <summary>
    ''' Combines the message type with the channel's low four bits: "NoteOn" on channel 3 gives
    ''' &amp;H93, and channel 17 wraps to 1. Any other type returns 0.
    ''' </summary>
    Private Function GetStatusByte(msgType As String, channel As Integer) As Byte
        Select Case msgType
            Case "NoteOn" : Return CByte(&H90 Or (channel And &HF))
            Case "NoteOff" : Return CByte(&H80 Or (channel And &HF))
            Case Else : Return 0
        End Select
    End Function
    ' DataGridView button handlers
    Private Sub btnAddMapping_Click(sender As Object, e As EventArgs) Handles btnAddMapping.Click
        ' New rows get a fixed sample range and the "Info" behavior, which the fader logic treats
        ' like "Button".
        midiMappings.Add(New MidiMapping With {
        .InputHexStart = "90 00 40",
        .InputHexEnd = "90 00 4F",
        .OutputHex = "B0 07 7F",
        .PlayoutHex = "",
        .PlayoutHex3 = "",
        .FaderBehavior = "Info"
        })
        ' A plain List raises no change notifications to the grid, so every edit of midiMappings
        ' is followed by unbinding, rebinding and rebuilding the columns.
        dgvMappings.DataSource = Nothing
        dgvMappings.AutoGenerateColumns = False
        ' Bind to the user midimappings db
        dgvMappings.DataSource = midiMappings

        SetupMappingsGridColumns()
        dgvMappings.Refresh()

        If dgvMappings.Rows.Count > 0 Then
            Dim lastRowIndex = dgvMappings.Rows.Count - 1
            dgvMappings.CurrentCell = dgvMappings.Rows(lastRowIndex).Cells(0)
            dgvMappings.Rows(lastRowIndex).Selected = True
        End If
    End Sub

    Private Sub btnRemoveMapping_Click(sender As Object, e As EventArgs) Handles btnRemoveMapping.Click
        ' The placeholder new row has no bound item, so clicking Remove on it does nothing.
        If dgvMappings.CurrentRow Is Nothing OrElse dgvMappings.CurrentRow.DataBoundItem Is Nothing Then
            Return
        End If
        Dim selectedMapping = CType(dgvMappings.CurrentRow.DataBoundItem, MidiMapping)
        ' List.Remove removes the first element equal to the selected item.
        midiMappings.Remove(selectedMapping)


        dgvMappings.DataSource = Nothing
        ' Bind to the user midimappings db
        dgvMappings.DataSource = midiMappings

        SetupMappingsGridColumns()
        dgvMappings.Refresh()
    End Sub

    ''' <summary>
    ''' Writes the whole settings object as indented JSON, replacing the file, then applies the
    ''' Windows-startup checkbox to the registry. Port names come from the combo text rather than
    ''' from indexes, so a saved port of "(None)" is found again at index 0 on load.
    ''' </summary>
    Private Sub SaveSettings(filePath As String)
        Dim settings = New AppSettings
        settings.Mappings = midiMappings
        ' With nothing selected, an empty string is stored, and LoadSettings then falls back to
        ' index 0.
        settings.MidiInPortName = If(cmbMidiIn.SelectedItem?.ToString(), "")
        settings.MidiOutPortName = If(cmbMidiOut.SelectedItem?.ToString(), "")
        settings.MidiOutPort2Name = If(cmbMidiOut2.SelectedItem?.ToString(), "")
        settings.MidiOutPort3Name = If(cmbMidiOut3.SelectedItem?.ToString(), "")


        settings.StartMinimized = minimized1.Checked
        settings.StartWithWindows = onStartup1.Checked
        settings.SecondOutputEnabled = chkEnableSecondOutput.Checked
        settings.ThirdOutputEnabled = chkEnableThirdOutput.Checked

        ' ----- ALWAYS SAVE ACTIVATION STATE -----
        settings.LicenseEmail = licenseEmail
        settings.LicenseKey = licenseKey
        ' Saved for completeness, but LoadSettings ignores this flag and decides activation by
        ' re-checking the email and key.
        settings.IsActivated = isActivated
        ' ----------------------------------------

        Dim json = JsonConvert.SerializeObject(settings, Newtonsoft.Json.Formatting.Indented)
        File.WriteAllText(filePath, json)


        ' Runs on every save, so unchecking the startup box removes the registry entry at the next
        ' save.
        SetStartup(onStartup1.Checked)
    End Sub
    ''' <summary>
    ''' A blank email or key never validates. Otherwise the key is trimmed and compared without
    ''' regard to case against the code derived from the email.
    ''' </summary>
    Private Function ValidateLicense(email As String, key As String) As Boolean
        If String.IsNullOrWhiteSpace(email) OrElse String.IsNullOrWhiteSpace(key) Then Return False

        ' License key must match the activation code computed from the email
        Dim expectedKey As String = ComputeActivationCode(email).ToUpperInvariant()
        Return String.Equals(expectedKey, key.Trim().ToUpperInvariant(), StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Replaces midiMappings and the port, checkbox and license state from the given JSON file. A
    ''' missing file gives one sample mapping; unreadable JSON or a null result gives an empty list.
    ''' Every path ends by forcing FaderBehavior to one of the four known values. The combo and
    ''' checkbox assignments fire their change handlers, which open or close ports as a side effect.
    ''' </summary>
    Private Sub LoadSettings(filePath As String)
        Dim appFolder = Application.StartupPath

        ' Try loading a default settings file from the app folder if user settings don't exist
        Dim defaultFromApp = Path.Combine(appFolder, "settings.json")

        If Not File.Exists(filePath) AndAlso File.Exists(defaultFromApp) Then
            ' Copies only when the user file is missing, so an existing user file is never
            ' overwritten by the bundled default.
            File.Copy(defaultFromApp, filePath) ' optionally give user a copy
        End If

        ' Load user settings (or defaults if copied)
        Dim settings As AppSettings = Nothing
        If File.Exists(filePath) Then
            Dim json = File.ReadAllText(filePath)
            ' A file that is not settings JSON is taken as no valid settings.
            Try
                ' Only JsonException is caught; read errors from the file system still propagate
                ' to the caller.
                settings = JsonConvert.DeserializeObject(Of AppSettings)(json)
            Catch ex As JsonException
            End Try
            If settings IsNot Nothing Then
                ' A file without a Mappings entry yields an empty list, so midiMappings is never
                ' Nothing after loading.
                midiMappings = If(settings.Mappings, New List(Of MidiMapping))
                ' The input is matched with Items.Contains, which is exact, while the outputs go
                ' through SelectComboBoxItemByName, which trims and ignores case.
                If Not String.IsNullOrEmpty(settings.MidiInPortName) AndAlso cmbMidiIn.Items.Contains(settings.MidiInPortName) Then
                    cmbMidiIn.SelectedItem = settings.MidiInPortName
                ElseIf cmbMidiIn.Items.Count > 0 Then
                    cmbMidiIn.SelectedIndex = 0
                End If

                ' Output 1
                If Not String.IsNullOrEmpty(settings.MidiOutPortName) Then
                    SelectComboBoxItemByName(cmbMidiOut, settings.MidiOutPortName)
                Else
                    ' Index 0 is "(None)", and selecting it closes port 1 through cmbMidiOut's
                    ' handler.
                    cmbMidiOut.SelectedIndex = 0
                End If
                ' Output 2
                If Not String.IsNullOrEmpty(settings.MidiOutPort2Name) Then
                    SelectComboBoxItemByName(cmbMidiOut2, settings.MidiOutPort2Name)
                ElseIf cmbMidiOut2.Items.Count > 0 Then
                    cmbMidiOut2.SelectedIndex = 0
                End If

                ' Output 3
                If Not String.IsNullOrEmpty(settings.MidiOutPort3Name) AndAlso cmbMidiOut3.Items.Count > 0 Then
                    SelectComboBoxItemByName(cmbMidiOut3, settings.MidiOutPort3Name)
                ElseIf cmbMidiOut3.Items.Count > 0 Then
                    cmbMidiOut3.SelectedIndex = 0
                End If
                minimized1.Checked = settings.StartMinimized
                onStartup1.Checked = settings.StartWithWindows
                chkEnableSecondOutput.Checked = settings.SecondOutputEnabled
                chkEnableThirdOutput.Checked = settings.ThirdOutputEnabled

                ' --- LICENSE/ACTIVATION LOGIC ---
                licenseEmail = If(settings.LicenseEmail, "").Trim()
                licenseKey = If(settings.LicenseKey, "").Trim()

                ' Activation is recomputed from the stored email and key each time, so editing the
                ' file's IsActivated value has no effect.
                If ValidateLicense(licenseEmail, licenseKey) Then
                    ' License email/key match, this software is activated!
                    isActivated = True
                Else
                    ' No valid license stored, force re-activation
                    isActivated = False
                    licenseEmail = ""
                    licenseKey = ""
                End If
            Else
                ' No valid settings found, use empty defaults
                midiMappings = New List(Of MidiMapping)
                midiInPort = 0
                midiOutPort = 0
                midiOutPort2 = 0
                midiOutPort3 = 0
                minimized1.Checked = False
                onStartup1.Checked = False
                licenseEmail = ""
                licenseKey = ""
                isActivated = False
            End If
        Else
            ' No settings file at all, use fallback default
            midiMappings = New List(Of MidiMapping) From {
            New MidiMapping With {
                .InputHexStart = "B0 00 06",
                .InputHexEnd = "B0 00 FF",
                .OutputHex = "90 01 3C",
                .PlayoutHex = "",
                .PlayoutHex3 = "",
                .FaderBehavior = "Info"
            }
    }
            ' This branch resets the license fields, so with no settings file the activation
            ' prompt always appears at startup.
            midiInPort = 0
            midiOutPort = 0
            midiOutPort2 = 0
            midiOutPort3 = 0
            minimized1.Checked = False
            onStartup1.Checked = False
            licenseEmail = ""
            licenseKey = ""
            isActivated = False
        End If

        ' Normalizes FaderBehavior for data loaded from any source: null, empty or any other value
        ' becomes "Info".
        For Each mapping In midiMappings
            If String.IsNullOrEmpty(mapping.FaderBehavior) OrElse (mapping.FaderBehavior <> "Up" AndAlso mapping.FaderBehavior <> "Down" AndAlso mapping.FaderBehavior <> "Button" AndAlso mapping.FaderBehavior <> "Info") Then
                mapping.FaderBehavior = "Info"
            End If
        Next

    End Sub


    ''' <summary>
    ''' Commits any open cell edit, normalizes every mapping, saves to settingsPath, then rebinds
    ''' the grid and reapplies column visibility.
    ''' </summary>
    Private Sub btnSaveMappings_Click(sender As Object, e As EventArgs) Handles btnSaveMappings.Click
        ' EndEdit and CommitEdit push a cell still being edited into its bound MidiMapping;
        ' without them, the last typed value would be missing from the file.
        dgvMappings.EndEdit()
        If dgvMappings.CurrentCell IsNot Nothing Then
            dgvMappings.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

        For Each mapping In midiMappings
            ' Null columns become empty strings so the JSON holds "" and the match and send code,
            ' which test for blank, treat them alike.
            mapping.InputHexStart = If(mapping.InputHexStart, "").Trim()
            mapping.InputHexEnd = If(mapping.InputHexEnd, "").Trim()
            mapping.OutputHex = If(mapping.OutputHex, "").Trim()
            mapping.PlayoutHex = If(mapping.PlayoutHex, "").Trim()
            mapping.PlayoutHex3 = If(mapping.PlayoutHex3, "").Trim()

            If String.IsNullOrEmpty(mapping.FaderBehavior) OrElse (mapping.FaderBehavior <> "Up" AndAlso mapping.FaderBehavior <> "Down" AndAlso mapping.FaderBehavior <> "Button" AndAlso mapping.FaderBehavior <> "Info") Then
                mapping.FaderBehavior = "Info"
            End If
        Next

        SaveSettings(settingsPath)

        dgvMappings.AutoGenerateColumns = False
        dgvMappings.DataSource = Nothing
        ' Bind to the user midimappings db
        dgvMappings.DataSource = midiMappings
        SetupMappingsGridColumns()

        ' The columns are recreated visible by SetupMappingsGridColumns, so the output-2 and
        ' output-3 columns are hidden again to follow the checkboxes.
        If dgvMappings.Columns.Contains("PlayoutHex") Then
            dgvMappings.Columns("PlayoutHex").Visible = chkEnableSecondOutput.Checked
        End If
        If dgvMappings.Columns.Contains("PlayoutHex3") Then
            dgvMappings.Columns("PlayoutHex3").Visible = chkEnableThirdOutput.Checked
        End If
        dgvMappings.Refresh()
        MessageBox.Show("Mappings and ports saved Successful", "Save Settings", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Loads any chosen JSON file in place of the current settings, including its ports and license
    ''' fields. settingsPath is not changed, so the next Save still writes to the previous path.
    ''' </summary>
    Private Sub btnLoadMappings_Click(sender As Object, e As EventArgs) Handles btnLoadMappings.Click
        Using dlg As New OpenFileDialog()
            dlg.Filter = "JSON Files|*.json"
            If dlg.ShowDialog() = DialogResult.OK Then
                LoadSettings(dlg.FileName)
                dgvMappings.AutoGenerateColumns = False
                dgvMappings.DataSource = Nothing
                dgvMappings.Columns.Clear()
                ' Bind to the user midimappings db
                dgvMappings.DataSource = midiMappings
                SetupMappingsGridColumns()
                dgvMappings.Refresh()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Closes the current input and opens the newly selected device. The handler is attached to
    ''' each new instance, and a disposed instance raises no further events.
    ''' </summary>
    Private Sub cmbMidiIn_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMidiIn.SelectedIndexChanged
        ' Dispose of the old MidiIn instance (if any)
        If midiIn IsNot Nothing Then midiIn.Dispose()

        ' Opening failures leave midiIn as Nothing, so no messages arrive until another device is
        ' chosen.
        Try
            ' Create a new MidiIn instance with the selected device
            midiIn = New MidiIn(cmbMidiIn.SelectedIndex)

            ' Attach the event handler (only once per instance)
            AddHandler midiIn.MessageReceived, AddressOf MidiIn_MessageReceived

            ' Start receiving messages
            midiIn.Start()
        Catch ex As NAudio.MmException
            MessageBox.Show("Could not open MIDI input device: " & ex.Message, "MIDI Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            midiIn = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Index 0 ("(None)") or no selection closes port 1 and leaves it closed; SendOutputsForMapping
    ''' then skips port 1 sends.
    ''' </summary>
    Private Sub cmbMidiOut_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMidiOut.SelectedIndexChanged
        If cmbMidiOut.SelectedIndex <= 0 Then
            If midiOut IsNot Nothing Then
                midiOut.Dispose()
                midiOut = Nothing
            End If
            Return
        End If

        If midiOut IsNot Nothing Then
            midiOut.Dispose()
            midiOut = Nothing
        End If
        ' Because of the "(None)" entry, combo index 3 opens device 2. midiOut is already Nothing
        ' here, so a failure leaves port 1 closed.
        Try
            ' Subtract 1 to account for "(None)" at index 0
            midiOut = New MidiOut(cmbMidiOut.SelectedIndex - 1)
        Catch ex As NAudio.MmException
            MessageBox.Show("Could not open MIDI output device: " & ex.Message, "MIDI Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' The combo index is used directly as the device index. An open failure is ignored and leaves
    ''' port 2 as Nothing, and this handler opens the port even while the second output is disabled.
    ''' </summary>
    Private Sub cmbMidiOut2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMidiOut2.SelectedIndexChanged
        If midiOut2 IsNot Nothing Then
            midiOut2.Dispose()
            midiOut2 = Nothing
        End If
        Try
            If cmbMidiOut2.SelectedIndex >= 0 Then
                midiOut2 = New MidiOut(cmbMidiOut2.SelectedIndex)
            End If
        Catch ex As NAudio.MmException
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' The combo index is used directly as the device index. An open failure is ignored and leaves
    ''' port 3 as Nothing.
    ''' </summary>
    Private Sub cmbMidiOut3_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMidiOut3.SelectedIndexChanged
        If midiOut3 IsNot Nothing Then
            midiOut3.Dispose()
            midiOut3 = Nothing
        End If
        Try
            If cmbMidiOut3.SelectedIndex >= 0 Then
                midiOut3 = New NAudio.Midi.MidiOut(cmbMidiOut3.SelectedIndex)
            End If
        Catch ex As NAudio.MmException
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds or removes a value named after the product under the current user's Run key, which
    ''' Windows reads at sign-in to start programs.
    ''' </summary>
    Private Sub SetStartup(enabled As Boolean)
        ' App name for registry entry
        Dim appName As String = Application.ProductName
        Dim exePath As String = Application.ExecutablePath

        ' Open the Run registry key for the current user
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)

            If enabled Then
                ' The path is wrapped in quotes so an install folder containing spaces still
                ' starts correctly.
                key.SetValue(appName, """" & exePath & """")
            Else
                ' Remove from startup
                key.DeleteValue(appName, False)
            End If

        End Using
    End Sub


    ''' <summary>
    ''' Shows or hides output 2 and reopens or closes its port. The third output depends on the
    ''' second: it is offered only while the second is checked.
    ''' </summary>
    Private Sub chkEnableSecondOutput_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableSecondOutput.CheckedChanged
        If chkEnableSecondOutput.Checked Then
            cmbMidiOut2.Visible = True
            Label5.Visible = True
            chkEnableThirdOutput.Visible = True
            ' Dispose/recreate Port 2
            Try
                If midiOut2 IsNot Nothing Then midiOut2.Dispose()
                If cmbMidiOut2.SelectedIndex >= 0 Then
                    midiOut2 = New NAudio.Midi.MidiOut(cmbMidiOut2.SelectedIndex)
                End If
            Catch ex As NAudio.MmException
                MessageBox.Show("Could not open MIDI output device 2: " & ex.Message, "MIDI Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                midiOut2 = Nothing
            End Try
        Else
            cmbMidiOut2.Visible = False
            If midiOut2 IsNot Nothing Then
                midiOut2.Dispose()
                midiOut2 = Nothing
            End If
            Label5.Visible = False
            ' Unchecking the third box raises its CheckedChanged handler, which closes port 3.
            chkEnableThirdOutput.Checked = False
            chkEnableThirdOutput.Visible = False

        End If
    End Sub

    ''' <summary>
    ''' Port 3 opens only while both boxes are checked; in every other case it is closed and hidden.
    ''' </summary>
    Private Sub chkEnableThirdOutput_CheckedChanged(sender As Object, e As EventArgs) Handles chkEnableThirdOutput.CheckedChanged
        If chkEnableThirdOutput.Checked AndAlso chkEnableSecondOutput.Checked Then
            cmbMidiOut3.Visible = True
            Label6.Visible = True
            Try
                If midiOut3 IsNot Nothing Then midiOut3.Dispose()
                If cmbMidiOut3.SelectedIndex >= 0 Then
                    midiOut3 = New NAudio.Midi.MidiOut(cmbMidiOut3.SelectedIndex)
                End If
            Catch ex As NAudio.MmException
                MessageBox.Show("Could not open MIDI output device 3: " & ex.Message, "MIDI Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                midiOut3 = Nothing
            End Try
        Else
            ' In a single-line If, both statements after Then are conditional, so midiOut3 is set
            ' to Nothing only when it was open.
            If midiOut3 IsNot Nothing Then midiOut3.Dispose() : midiOut3 = Nothing
            cmbMidiOut3.Visible = False
            Label6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Appends a copy of the selected mapping with the same six text fields. It goes at the end of
    ''' the list, so it does not act as a follower of the original.
    ''' </summary>
    Private Sub btnCopyMapping_Click(sender As Object, e As EventArgs) Handles btnCopyMapping.Click

        If dgvMappings.CurrentRow Is Nothing OrElse dgvMappings.CurrentRow.DataBoundItem Is Nothing Then
            MessageBox.Show("Please select a mapping row to copy.", "Copy Mapping", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Identify the mapping to copy
        Dim selected = CType(dgvMappings.CurrentRow.DataBoundItem, MidiMapping)

        ' Clone to a new mapping (deep copy all fields)
        Dim newMapping As New MidiMapping With {
        .InputHexStart = selected.InputHexStart,
        .InputHexEnd = selected.InputHexEnd,
        .OutputHex = selected.OutputHex,
        .PlayoutHex = selected.PlayoutHex,
        .PlayoutHex3 = selected.PlayoutHex3,
        .FaderBehavior = selected.FaderBehavior
    }
        midiMappings.Add(newMapping)

        ' Rebind DGV to show the new row, and all columns are set up
        dgvMappings.AutoGenerateColumns = False
        dgvMappings.DataSource = Nothing
        dgvMappings.Columns.Clear()

        ' Bind to the user midimappings db
        dgvMappings.DataSource = midiMappings
        SetupMappingsGridColumns()
        dgvMappings.Refresh()


    End Sub

    Private Sub dgvMappings_MouseDown(sender As Object, e As MouseEventArgs) Handles dgvMappings.MouseDown
        ' Only trigger a potential drag when the left mouse button is pressed
        If e.Button <> MouseButtons.Left Then
            isPotentialDrag = False
            dragRowIndex = -1
            Exit Sub
        End If

        ' HitTest gives RowIndex -1 for headers and empty space, which leaves no drag source.
        Dim ht = dgvMappings.HitTest(e.X, e.Y)
        If ht.RowIndex >= 0 Then
            dragRowIndex = ht.RowIndex
            dragStartPoint = New Point(e.X, e.Y) ' Where the mouse went down
            isPotentialDrag = True
        Else
            dragRowIndex = -1
            isPotentialDrag = False
        End If
    End Sub

    Private Sub dgvMappings_MouseMove(sender As Object, e As MouseEventArgs) Handles dgvMappings.MouseMove
        ' SystemInformation.DragSize is the system's minimum movement before a press counts as a
        ' drag.
        Dim dragSize As Size = SystemInformation.DragSize

        ' Only start the drag if mouse moved far enough (to avoid accidental drags)
        If isPotentialDrag AndAlso dragRowIndex >= 0 Then
            If Math.Abs(e.X - dragStartPoint.X) >= dragSize.Width OrElse
           Math.Abs(e.Y - dragStartPoint.Y) >= dragSize.Height Then

                ' Cleared before DoDragDrop, which blocks until the drop ends, so later MouseMove
                ' events during the drag start nothing new.
                isPotentialDrag = False ' Prevents multiple triggers
                Try
                    dgvMappings.DoDragDrop(dgvMappings.Rows(dragRowIndex), DragDropEffects.Move)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the pending-drag state is cleared here; dragRowIndex stays set until the next MouseDown
    ''' or a completed drop.
    ''' </summary>
    Private Sub dgvMappings_MouseUp(sender As Object, e As MouseEventArgs) Handles dgvMappings.MouseUp
        ' Always reset drag tracking when the mouse is released
        isPotentialDrag = False
        dragStartPoint = Point.Empty
    End Sub

    Private Sub dgvMappings_DragOver(sender As Object, e As DragEventArgs) Handles dgvMappings.DragOver
        ' Only a dragged grid row is accepted; any other data leaves the effect at None, so no
        ' drop occurs.
        If e.Data.GetDataPresent(GetType(DataGridViewRow)) Then e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Moves the dragged mapping to the row under the drop point. A drop outside the mapping rows,
    ''' or on the dragged row itself, changes nothing.
    ''' </summary>
    Private Sub dgvMappings_DragDrop(sender As Object, e As DragEventArgs) Handles dgvMappings.DragDrop
        dgvMappings.EndEdit()
        ' The drag-event coordinates are in screen space, so they are converted to grid client
        ' coordinates before HitTest.
        Dim clientPoint = dgvMappings.PointToClient(New Point(e.X, e.Y))
        Dim targetIndex = dgvMappings.HitTest(clientPoint.X, clientPoint.Y).RowIndex
        ' Checking against midiMappings.Count excludes the placeholder new row as both source and
        ' target.
        If targetIndex >= 0 AndAlso targetIndex < midiMappings.Count AndAlso dragRowIndex < midiMappings.Count AndAlso targetIndex <> dragRowIndex Then
            Dim moved = midiMappings(dragRowIndex)
            ' RemoveAt happens before Insert, so the item lands at the target index in the
            ' shortened list. For example, A,B,C,D with index 0 dropped on index 2 becomes
            ' B,C,A,D.
            midiMappings.RemoveAt(dragRowIndex)
            midiMappings.Insert(targetIndex, moved)

            dgvMappings.DataSource = Nothing
            dgvMappings.DataSource = midiMappings
            SetupMappingsGridColumns()
        End If
        dragRowIndex = -1
    End Sub

    ''' <summary>
    ''' Rebuilds the six columns in a fixed order. Column names equal the MidiMapping property
    ''' names, and other handlers look columns up by these names, so renaming one breaks the
    ''' visibility toggles and the double-click editor.
    ''' </summary>
    Private Sub SetupMappingsGridColumns()
        dgvMappings.AutoGenerateColumns = False
        ' Clearing first keeps repeated calls from adding duplicate columns.
        dgvMappings.Columns.Clear()

        dgvMappings.Columns.Add(New DataGridViewTextBoxColumn With {
            .DataPropertyName = "InputHexStart",
            .HeaderText = "IncomingHex Start",
            .Name = "InputHexStart"
        })
        dgvMappings.Columns.Add(New DataGridViewTextBoxColumn With {
            .DataPropertyName = "InputHexEnd",
            .HeaderText = "IncomingHex End",
            .Name = "InputHexEnd"
        })
        dgvMappings.Columns.Add(New DataGridViewTextBoxColumn With {
            .DataPropertyName = "OutputHex",
            .HeaderText = "Output Port 1",
            .Name = "OutputHex"
        })
        dgvMappings.Columns.Add(New DataGridViewTextBoxColumn With {
            .DataPropertyName = "PlayoutHex",
            .HeaderText = "Output Port 2",
            .Name = "PlayoutHex"
        })
        dgvMappings.Columns.Add(New DataGridViewTextBoxColumn With {
            .DataPropertyName = "PlayoutHex3",
            .HeaderText = "Output Port 3",
            .Name = "PlayoutHex3"
        })
        dgvMappings.Columns.Add(New DataGridViewTextBoxColumn With {
            .DataPropertyName = "FaderBehavior",
            .HeaderText = "Fader Behavior",
            .Name = "FaderBehavior"
    })
    End Sub

    ''' <summary>
    ''' Selects the first item whose text equals the name after trimming and ignoring case. If none
    ''' matches, index 0 is selected, which for output 1 is "(None)" and for outputs 2 and 3 is the
    ''' first device.
    ''' </summary>
    Private Sub SelectComboBoxItemByName(cmb As ComboBox, name As String)
        For i As Integer = 0 To cmb.Items.Count - 1
            If String.Equals(cmb.Items(i).ToString().Trim(), name.Trim(), StringComparison.OrdinalIgnoreCase) Then
                cmb.SelectedIndex = i
                Exit Sub
            End If
        Next
        cmb.SelectedIndex = 0 ' fallback if not found
    End Sub

    ''' <summary>
    ''' Same commit and normalization as Save, but writes to a file the user picks and then treats
    ''' that file as the save target for the rest of the session.
    ''' </summary>
    Private Sub btnSaveMappingAs_Click(sender As Object, e As EventArgs) Handles btnSaveMappingAs.Click
        ' === Sync DGV data to midiMappings ===
        dgvMappings.EndEdit()
        If dgvMappings.CurrentCell IsNot Nothing Then
            dgvMappings.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

        For Each mapping In midiMappings
            mapping.InputHexStart = If(mapping.InputHexStart, "").Trim()
            mapping.InputHexEnd = If(mapping.InputHexEnd, "").Trim()
            mapping.OutputHex = If(mapping.OutputHex, "").Trim()
            mapping.PlayoutHex = If(mapping.PlayoutHex, "").Trim()
            mapping.PlayoutHex3 = If(mapping.PlayoutHex3, "").Trim()
            If String.IsNullOrEmpty(mapping.FaderBehavior) OrElse (mapping.FaderBehavior <> "Up" AndAlso mapping.FaderBehavior <> "Down" AndAlso mapping.FaderBehavior <> "Button" AndAlso mapping.FaderBehavior <> "Info") Then
                mapping.FaderBehavior = "Info"
            End If
        Next

        ' ==== Now prompt user for file ====
        Using dlg As New SaveFileDialog()
            dlg.Filter = "JSON Files|*.json|All Files|*.*"
            dlg.DefaultExt = "json"
            dlg.AddExtension = True
            dlg.InitialDirectory = settingsFolder
            ' The dialog is prefilled with the current file's name, or settings.json when the path
            ' has no file name.
            dlg.FileName = If(String.IsNullOrWhiteSpace(Path.GetFileName(settingsPath)), "settings.json", Path.GetFileName(settingsPath))
            If dlg.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            ' The file is written before settingsPath changes, so a cancelled dialog leaves the
            ' old target in place.
            SaveSettings(dlg.FileName)
            ' Update settingsPath so future saves default to this new path
            settingsPath = dlg.FileName
        End Using

        dgvMappings.AutoGenerateColumns = False
        dgvMappings.DataSource = Nothing
        ' Bind to the user midimappings db
        dgvMappings.DataSource = midiMappings
        SetupMappingsGridColumns()

        If dgvMappings.Columns.Contains("PlayoutHex") Then
            dgvMappings.Columns("PlayoutHex").Visible = chkEnableSecondOutput.Checked
        End If

        If dgvMappings.Columns.Contains("PlayoutHex3") Then
            dgvMappings.Columns("PlayoutHex3").Visible = chkEnableThirdOutput.Checked
        End If

        dgvMappings.Refresh()
        MessageBox.Show("Mappings saved succesfully", "Save Setting as", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    ''' <summary>
    ''' Lets only digits and control keys such as Backspace through. Pasted text bypasses this, so
    ''' the Validating handler also checks the value.
    ''' </summary>
    Private Sub NumericTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Non-numeric or overflowing text becomes "0", and numbers are clamped to the 0–127 range:
    ''' "200" becomes "127" and "-5" becomes "0".
    ''' </summary>
    Private Sub NumericTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs)
        Dim tb = DirectCast(sender, TextBox)
        Dim result As Integer
        If Not Integer.TryParse(tb.Text.Trim(), result) Then
            tb.Text = "0"
        Else
            ' Clamp to 0..127
            result = Math.Max(0, Math.Min(127, result))
            tb.Text = result.ToString()
        End If
    End Sub

    ''' <summary>
    ''' A left double-click on one of the five hex columns of a bound row opens MidiCalculatorForm
    ''' with the cell's current text. Confirming the dialog writes its SelectedHex back to the
    ''' mapping. FaderBehavior cells are not opened.
    ''' </summary>
    Private Sub dgvMappings_CellMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        Try
            ' Only respond to left double click
            If e.Button <> MouseButtons.Left Then Exit Sub
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Exit Sub

            ' --- Check column by HEADER NAME ---
            Dim allowed = New HashSet(Of String)
            allowed.Add("InputHexStart")
            allowed.Add("InputHexEnd")
            allowed.Add("OutputHex")
            allowed.Add("PlayoutHex")
            allowed.Add("PlayoutHex3")

            ' The check uses the column Name, which SetupMappingsGridColumns sets equal to the
            ' property name.
            Dim colName As String = dgvMappings.Columns(e.ColumnIndex).Name
            If Not allowed.Contains(colName) Then Exit Sub

            ' --- Check row bounds ---
            If e.RowIndex >= midiMappings.Count Then Exit Sub

            ' --- Prevent DataGridView from being in "edit" mode ---
            dgvMappings.EndEdit()

            ' --- Get the mapping for this row ---
            Dim mapping = TryCast(dgvMappings.Rows(e.RowIndex).DataBoundItem, MidiMapping)
            If mapping Is Nothing Then Exit Sub

            ' --- Get the current value ---
            Dim currentHex As String = ""
            Select Case colName
                Case "InputHexStart"
                    currentHex = If(mapping.InputHexStart, "")
                Case "InputHexEnd"
                    currentHex = If(mapping.InputHexEnd, "")
                Case "OutputHex"
                    currentHex = If(mapping.OutputHex, "")
                Case "PlayoutHex"
                    currentHex = If(mapping.PlayoutHex, "")
                Case "PlayoutHex3"
                    currentHex = If(mapping.PlayoutHex3, "")
            End Select

            ' BeginInvoke shows the dialog after the mouse event has finished. The Try here covers
            ' only the checks above; the lambda runs later on the message loop, outside it.
            Me.BeginInvoke(New Action(
            Sub()
                Using calc As New MidiCalculatorForm()
                    ' Blank cells open the calculator without preset values.
                    If Not String.IsNullOrWhiteSpace(currentHex) Then calc.ParseAndSet(currentHex)
                    If calc.ShowDialog(Me) = DialogResult.OK Then
                        Dim newHex = calc.SelectedHex
                        Select Case colName
                            Case "InputHexStart" : mapping.InputHexStart = newHex
                            Case "InputHexEnd" : mapping.InputHexEnd = newHex
                            Case "OutputHex" : mapping.OutputHex = newHex
                            Case "PlayoutHex" : mapping.PlayoutHex = newHex
                            Case "PlayoutHex3" : mapping.PlayoutHex3 = newHex
                        End Select
                        ' The property is written directly on the bound object, so only a repaint
                        ' is needed, with no rebinding.
                        dgvMappings.Refresh()
                    End If
                End Using
            End Sub))

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The JSON shape of a settings file. Property names become the keys in the file, so renaming
    ''' one makes older files load that value as its default.
    ''' </summary>
    Public Class AppSettings
        Public Property Mappings As List(Of MidiMapping)
        Public Property MidiInPortName As String
        Public Property MidiOutPortName As String
        Public Property MidiOutPort2Name As String
        Public Property MidiOutPort3Name As String

        Public Property StartMinimized As Boolean
        Public Property StartWithWindows As Boolean
        Public Property SecondOutputEnabled As Boolean
        Public Property ThirdOutputEnabled As Boolean

        ' LICENSE/ACTIVATION
        Public Property LicenseEmail As String
        Public Property LicenseKey As String
        Public Property IsActivated As Boolean
    End Class

    ''' <summary>
    ''' Derives a 16-character upper-case hex code from the email. The email is trimmed and
    ''' lower-cased, a fixed suffix is appended, and the SHA-256 of the UTF-8 bytes is taken. Two
    ''' emails differing only in letter case or surrounding spaces give the same code, and a blank
    ''' email gives "".
    ''' </summary>
    Private Function ComputeActivationCode(email As String) As String
        If String.IsNullOrWhiteSpace(email) Then Return ""
        ' Use the email plus the secret (must match the generator)
        Dim data As String = email.Trim().ToLowerInvariant() & "<ACTIVATION_SALT>"
        Using sha256 = System.Security.Cryptography.SHA256.Create()
            Dim inputBytes = System.Text.Encoding.UTF8.GetBytes(data)
            Dim hashBytes = sha256.ComputeHash(inputBytes)
            ' Take the first 16 hex digits of the hash
            Dim sb As New System.Text.StringBuilder
            For i = 0 To hashBytes.Length - 1
                sb.Append(hashBytes(i).ToString("X2"))
            Next
            ' The full hash is 64 hex characters, and the code keeps the first 16 of them, which
            ' is the first 8 bytes.
            Return sb.ToString().Substring(0, 16)
        End Using
    End Function

    ''' <summary>
    ''' The result is ignored here. A cancelled or failed prompt changes nothing, because the
    ''' license fields are assigned only on success.
    ''' </summary>
    Private Sub ActivateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ActivateToolStripMenuItem.Click
        PromptForActivation()
    End Sub

    ''' <summary>
    ''' Returns True only when the dialog is confirmed and its code matches the one derived from its
    ''' email. A mismatch shows an error first; a cancel or a blank field returns False silently.
    ''' </summary>
    Private Function PromptForActivation() As Boolean
        Using dlg As New ActivationForm()
            ' Preselect any known email, if present
            If Not String.IsNullOrWhiteSpace(licenseEmail) Then dlg.Email = licenseEmail
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return False

            Dim email As String = If(dlg.Email, "").Trim()
            Dim code As String = If(dlg.ActivationCode, "").Trim().ToUpperInvariant()
            If String.IsNullOrWhiteSpace(email) OrElse String.IsNullOrWhiteSpace(code) Then Return False

            Dim expectedCode = ComputeActivationCode(email).ToUpperInvariant()
            ' On success the trimmed email and the upper-cased code are stored, so the next
            ' LoadSettings validates them.
            If String.Equals(expectedCode, code, StringComparison.OrdinalIgnoreCase) Then
                licenseEmail = email
                licenseKey = code
                isActivated = True
                ' WRITE TO SETTINGS IMMEDIATELY
                Try
                    ' A failed save does not undo the activation for this session, but the next
                    ' start will prompt again unless some later save succeeds.
                    SaveSettings(settingsPath)
                Catch ex As Exception
                End Try
                Return True
            Else
                MessageBox.Show("Activation failed. The code does not match the provided e-mail.", "Activation", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If
        End Using
    End Function

End Class
