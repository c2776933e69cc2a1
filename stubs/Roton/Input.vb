'Stand-in for the Roton engine's inputs: the engine reads one key a cycle from any of them.

Public MustInherit Class Input
    Protected Keyboard As Input 'The input this one wraps, which holds the cheat text
    Private CheatText As String = ""

    Public Property Cheat As String
        Get
            If Keyboard IsNot Nothing Then Return Keyboard.Cheat
            Return CheatText
        End Get
        Set(ByVal Value As String)
            If Keyboard IsNot Nothing Then Keyboard.Cheat = Value Else CheatText = Value
        End Set
    End Property

    'The key pressed since the last read, or Keys.None
    Public MustOverride Function ReadKey() As Keys
End Class

Public Class InputForm
    Inherits Input

    Private Pressed As Keys = Keys.None

    'A key pressed is held until the engine reads it, so a repeat changes nothing
    Public Sub KeyDown(ByVal e As KeyEventArgs)
        Pressed = e.KeyCode
    End Sub

    'A key released before the engine read it still counts
    Public Sub KeyUp(ByVal e As KeyEventArgs)
    End Sub

    Public Overrides Function ReadKey() As Keys
        ReadKey = Pressed
        Pressed = Keys.None
    End Function
End Class

'Hands on the keys of another input and writes each one read, no key included, to a stream
Public Class DemoRecorder
    Inherits Input

    Private Target As IO.Stream

    Public Sub New(ByVal Source As Input, ByVal Target As IO.Stream)
        Keyboard = Source
        Me.Target = Target
    End Sub

    Public Overrides Function ReadKey() As Keys
        ReadKey = Keyboard.ReadKey()
        If Target IsNot Nothing Then Target.WriteByte(CByte(ReadKey))
    End Function

    'Ends recording; the stream stays open
    Public Sub Close()
        Target = Nothing
    End Sub
End Class

'Gives the keys of a recorded stream in order, then those of another input once the stream ends
Public Class DemoInput
    Inherits Input

    Private Source As IO.Stream

    Public Sub New(ByVal Source As IO.Stream, ByVal Fallback As Input)
        Me.Source = Source
        Keyboard = Fallback
    End Sub

    Public Overrides Function ReadKey() As Keys
        Dim Key As Integer = Source.ReadByte()
        If Key < 0 Then Return Keyboard.ReadKey()
        Return CType(Key, Keys)
    End Function
End Class
