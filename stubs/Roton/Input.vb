'Stand-in for the Roton engine's inputs: the engine reads one key a cycle from any of them.

Public MustInherit Class Input
    Private CheatText As String = ""

    Public Overridable Property Cheat As String
        Get
            Return CheatText
        End Get
        Set(ByVal Value As String)
            CheatText = Value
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

    Private Source As Input
    Private Target As IO.Stream

    Public Sub New(ByVal Source As Input, ByVal Target As IO.Stream)
        Me.Source = Source
        Me.Target = Target
    End Sub

    Public Overrides Property Cheat As String
        Get
            Return Source.Cheat
        End Get
        Set(ByVal Value As String)
            Source.Cheat = Value
        End Set
    End Property

    Public Overrides Function ReadKey() As Keys
        ReadKey = Source.ReadKey()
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
    Private Fallback As Input

    Public Sub New(ByVal Source As IO.Stream, ByVal Fallback As Input)
        Me.Source = Source
        Me.Fallback = Fallback
    End Sub

    Public Overrides Property Cheat As String
        Get
            Return Fallback.Cheat
        End Get
        Set(ByVal Value As String)
            Fallback.Cheat = Value
        End Set
    End Property

    Public Overrides Function ReadKey() As Keys
        Dim Key As Integer = Source.ReadByte()
        If Key < 0 Then Return Fallback.ReadKey()
        Return CType(Key, Keys)
    End Function
End Class
