''' <summary>
''' One row of the mapping table. Property names are the JSON keys in settings.json and the grid
''' columns' DataPropertyNames.
''' </summary>
Public Class MidiMapping
    Public Property InputHexStart As String
    Public Property InputHexEnd As String
    Public Property OutputHex As String
    Public Property PlayoutHex As String
    Public Property PlayoutHex3 As String
    Public Property FaderBehavior As String
End Class
