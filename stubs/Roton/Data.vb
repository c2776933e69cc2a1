'Stand-in for the Roton engine's data types: only what Lyon and this stand-in use.

'A text-mode cell; colour = background * 16 + foreground, bit 7 the blink/bright bit
Public Structure AnsiChar
    Public [Char] As Integer
    Public Color As Integer

    Public Sub New(ByVal [Char] As Integer, ByVal Color As Integer)
        Me.Char = [Char]
        Me.Color = Color
    End Sub
End Structure

Public Enum ElementID
    Empty = 0
    Monitor = 3
    Player = 4
    Water = 19
End Enum

Public Class Element
    Public ID As ElementID
End Class

Public Class World
    Public Name As String = ""
    Public Health As Integer
    Public Ammo As Integer
    Public Gems As Integer
    Public Torches As Integer
    Public TorchCycles As Integer
    Public Score As Integer
    Public Keys(6) As Boolean
    Public Flags As New List(Of String)
    Public TimePassed As Integer
    Public Stones As Integer = -1 'A ZZT world has no stones
End Class

Public Class Board
    Public Name As String = ""
    Public TimeLimit As Integer
    Public Elements(59, 24) As Byte
    Public Colors(59, 24) As Byte
    Public PlayerX As Integer 'Stat 0, counted from 0
    Public PlayerY As Integer
End Class

Public Class Parameters
    Public ViewWidth As Integer = 60
    Public ViewHeight As Integer = 25
    Public DisplayWide As Boolean = False
    Public MaxFlags As Integer = 10
    Public TorchesEnabled As Boolean = True
    Public HintsEnabled As Boolean = False
    Public WaterMessage As String = "Your way is blocked by water."
End Class

Public Class State
    Public PlayerElement As New Element
    Public GameSpeed As Integer
    Public GamePaused As Boolean
    Public GameQuiet As Boolean
    Public QuitZZT As Boolean
End Class

Public Class SoundBank
    Public Water As Byte() = {&H40, 1, &H50, 1}
End Class

'One-off messages: each shows once, and none once they are disabled
Public Class Alerts
    Private Shown As New List(Of String)
    Private Disabled As Boolean

    Public Sub Disable()
        Disabled = True
    End Sub

    'Whether the message may show now; it may not again
    Friend Function Take(ByVal Message As String) As Boolean
        If Disabled OrElse Shown.Contains(Message) Then Return False
        Shown.Add(Message)
        Return True
    End Function
End Class

Public Class Cache
    Public Help As String() = {}

    'The help library is plain text here, one line a line
    Public Sub ImportHelpLibrary(ByVal Source As IO.Stream, ByVal Length As Integer)
        Dim Data(Length - 1) As Byte
        Source.Read(Data, 0, Length)
        Help = Text.Encoding.ASCII.GetString(Data).Replace(vbCr, "").Split(CChar(vbLf))
    End Sub
End Class
