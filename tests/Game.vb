Imports System.Reflection

'Drives a game window the way the program does: MainForm opens it, keys arrive through WinForms' key path, the timer ticks
Public Module Game
    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    Public Function Open(Optional ByVal World As String = "Sample.zzt") As GameForm
        Dim Main As New MainForm
        Main.Show()
        Dim Form As GameForm = Main.OpenWorld(World)
        Tick(Form, 1)
        Return Form
    End Function

    Public Function Member(ByVal Target As Object, ByVal Name As String) As Object
        Return Target.GetType().GetField(Name, Hidden).GetValue(Target)
    End Function

    Public Sub Tick(ByVal Form As GameForm, ByVal Count As Integer)
        For I As Integer = 1 To Count
            GetType(GameForm).GetMethod("Tick", Hidden).Invoke(Form, Nothing)
        Next I
        Application.DoEvents()
    End Sub

    'Runs the timer until the engine has had Count game cycles
    Public Sub Cycle(ByVal Form As GameForm, Optional ByVal Count As Integer = 1)
        Tick(Form, Count * (Form.Environment.State.GameSpeed + 1))
    End Sub

    'A key press as WinForms hands it to the form: command key, key down, then its character
    Public Sub Press(ByVal Form As GameForm, ByVal Key As Keys, Optional ByVal Character As Char = Nothing)
        Dim Msg As New Message
        GetType(GameForm).GetMethod("ProcessCmdKey", Hidden).Invoke(Form, New Object() {Msg, Key})
        GetType(Form).GetMethod("OnKeyDown", Hidden).Invoke(Form, New Object() {New KeyEventArgs(Key)})
        If Character <> Nothing Then GetType(Form).GetMethod("OnKeyPress", Hidden).Invoke(Form, New Object() {New KeyPressEventArgs(Character)})
    End Sub

    'The text in one row of the sidebar
    Public Function Sidebar(ByVal Form As GameForm, ByVal Row As Integer) As String
        Dim Cells As Array = CType(Member(Member(Form, "HUDVideo"), "Overlay"), Array)
        Dim Text As String = ""
        For X As Integer = 0 To Cells.GetLength(0) - 1
            Dim Cell As Roton.AnsiChar? = CType(Cells.GetValue(X, Row), Roton.AnsiChar?)
            Text &= If(Cell.HasValue, ChrW(Cell.Value.Char), " ")
        Next X
        Return Text
    End Function
End Module
