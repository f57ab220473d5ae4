''' <summary>
''' Composes one MIDI channel message from its fields. The hex is written as MidiEventToHexString
''' writes it: three two-digit bytes, upper case, single spaces.
''' </summary>
Public Class MidiCalculatorForm
    Public Sub New()
        InitializeComponent()
        ' Control Change is the usual message of a fader.
        cmbMessageType.SelectedIndex = 3
    End Sub

    ''' <summary>
    ''' The message types are listed from Note Off (8n) to Pitch Bend (En), so the item index plus 8
    ''' is the status byte's high nibble.
    ''' </summary>
    Public ReadOnly Property SelectedHex As String
        Get
            Dim status As Integer = ((cmbMessageType.SelectedIndex + 8) << 4) Or CInt(numChannel.Value - 1)
            Return $"{status:X2} {CInt(numData1.Value):X2} {CInt(numData2.Value):X2}"
        End Get
    End Property

    ''' <summary>
    ''' Text that is not two-digit hex bytes starting with a channel status leaves the fields as they
    ''' were. Data bytes above 127 are clamped to 127: "B0 00 FF" gives data2 127.
    ''' </summary>
    Public Sub ParseAndSet(hex As String)
        Dim bytes As New List(Of Integer)
        For Each part In hex.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim value As Integer
            If part.Length > 2 OrElse Not Integer.TryParse(part, Globalization.NumberStyles.HexNumber, Nothing, value) Then Return
            bytes.Add(value)
        Next
        If bytes.Count = 0 OrElse bytes(0) < &H80 OrElse bytes(0) > &HEF Then Return

        cmbMessageType.SelectedIndex = (bytes(0) >> 4) - 8
        numChannel.Value = (bytes(0) And &HF) + 1
        If bytes.Count > 1 Then numData1.Value = Math.Min(127, bytes(1))
        If bytes.Count > 2 Then numData2.Value = Math.Min(127, bytes(2))
    End Sub

    Private Sub Fields_Changed(sender As Object, e As EventArgs) Handles cmbMessageType.SelectedIndexChanged, numChannel.ValueChanged, numData1.ValueChanged, numData2.ValueChanged
        lblHex.Text = SelectedHex
    End Sub
End Class
