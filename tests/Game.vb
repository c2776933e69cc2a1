Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

'Drives a game window the way the program does: MainForm opens it, keys arrive through WinForms' key path, the timer ticks
Public Module Game
    Private Const Hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public

    'Settings are saved in a folder of the tests' own, made anew each run
    Sub New()
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "lyon-tests")
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
        System.Environment.SetEnvironmentVariable("XDG_DATA_HOME", Folder)
    End Sub

    Public Function Open(Optional ByVal World As String = "Sample.zzt") As GameForm
        Dim Main As New MainForm
        Main.Show()
        Dim Form As GameForm = Main.OpenWorld(World)
        Tick(Form, 1)
        Return Form
    End Function

    'Opens the world and plays it from the title screen
    Public Function Play() As GameForm
        Dim Form As GameForm = Open()
        Press(Form, Keys.P)
        Cycle(Form)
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
        If Not CBool(GetType(GameForm).GetMethod("ProcessCmdKey", Hidden).Invoke(Form, New Object() {New Message, Key})) Then
            GetType(Form).GetMethod("OnKeyDown", Hidden).Invoke(Form, New Object() {New KeyEventArgs(Key)})
        End If
        If Character <> Nothing Then GetType(Form).GetMethod("OnKeyPress", Hidden).Invoke(Form, New Object() {New KeyPressEventArgs(Character)})
    End Sub

    Public Sub Type(ByVal Form As GameForm, ByVal Text As String)
        For Each Character As Char In Text
            Press(Form, CType(AscW(Char.ToUpper(Character)), Keys), Character)
        Next Character
    End Sub

    'Answers the next modal dialog from a timer, as a person would
    Public Sub Answer(ByVal Handle As Action(Of Form))
        Dim Watch As New Timer With {.Interval = 100}
        AddHandler Watch.Tick, Sub()
                                   For Each Dialog As Form In Application.OpenForms
                                       If Dialog.Modal Then
                                           Watch.Dispose()
                                           Handle(Dialog)
                                           Exit For
                                       End If
                                   Next Dialog
                               End Sub
        Watch.Start()
    End Sub

    'Types a file name into a file dialog and takes it
    Public Sub AnswerFile(ByVal FileName As String)
        Answer(Sub(Dialog)
                   Dialog.Controls.OfType(Of ComboBox)().First(Function(Box) Box.Text = "").Text = FileName
                   Dialog.Controls.OfType(Of Button)().Last(Function(Button) Button.Text <> "Cancel" AndAlso Button.Text <> "Help").PerformClick()
               End Sub)
    End Sub

    'The text in one row of the sidebar, or of the board view
    Public Function Sidebar(ByVal Form As GameForm, ByVal Row As Integer, Optional ByVal Video As String = "HUDVideo") As String
        Dim Cells As Array = CType(Member(Member(Form, Video), "Overlay"), Array)
        Dim Text As String = ""
        For X As Integer = 0 To Cells.GetLength(0) - 1
            Dim Cell As Roton.AnsiChar? = CType(Cells.GetValue(X, Row), Roton.AnsiChar?)
            Text &= If(Cell.HasValue, ChrW(Cell.Value.Char), " ")
        Next X
        Return Text
    End Function
End Module
