''' <summary>
''' xUnit facts that drive a game window through its keys, menus and cheat line, then check the
''' window title, sidebar rows, debug menus and engine state that result. Most start from Game.Play,
''' with a world already being played, and the title-screen ones from Game.Open. A key press is
''' followed by Game.Cycle so the engine reads it before anything is asserted. Board names, torches
''' and time limits come from the sample world the helpers load.
''' </summary>
Public Class EventTests
    <Fact>
    Public Sub QuitGameAsksAndYReturnsToTitleScreen()
        Dim Form As GameForm = Game.Play()
        For Each Answer As Keys In {Keys.N, Keys.Escape}
            Game.Press(Form, Keys.Q)
            Game.Cycle(Form)
            Assert.Contains("End this game? _", Game.Sidebar(Form, 4))
            ' The engine set SkipKey when it raised QuitGame, so this answer key is dropped on its
            ' next read instead of being taken as a move; Escape would otherwise ask to quit
            ' again.
            Game.Press(Form, Answer, ChrW(If(Answer = Keys.N, AscW("n"c), 27)))
            Game.Cycle(Form, 2)
            Assert.DoesNotContain("End this game?", Game.Sidebar(Form, 4))
            Assert.Equal("SAMPLE - First room", Form.Text)
        Next Answer

        ' The boards menu is emptied first, so the four items counted after Y prove it was rebuilt
        ' when the world reloaded and the title board was shown.
        Form.mnuDebugBoards.DropDownItems.Clear()
        Game.Press(Form, Keys.Q)
        Game.Cycle(Form)
        Game.Press(Form, Keys.Y, "y"c)
        Assert.Equal("SAMPLE - Title screen", Form.Text)
        Assert.Equal(4, Form.mnuDebugBoards.DropDownItems.Count)
        Assert.Contains("Pick a command:", Game.Sidebar(Form, 5))
    End Sub

    <Fact>
    Public Sub QuitGameWithNoHealthEndsAtOnce()
        Dim Form As GameForm = Game.Play()
        Form.Environment.World.Health = 0
        Game.Press(Form, Keys.Q)
        Game.Cycle(Form)
        Assert.Equal("SAMPLE - Title screen", Form.Text)
    End Sub

    <Fact>
    Public Sub QuitAsksOnTitleScreenAndYClosesWindow()
        Dim Form As GameForm = Game.Open()
        Game.Press(Form, Keys.Q)
        Game.Cycle(Form)
        Assert.Contains("Quit ZZT? _", Game.Sidebar(Form, 5))
        Game.Press(Form, Keys.N, "n"c)
        Game.Cycle(Form)
        Assert.False(Form.IsDisposed)
        Game.Press(Form, Keys.Q)
        Game.Cycle(Form)
        Game.Press(Form, Keys.Y, "y"c)
        Game.Tick(Form, 1)
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub CheatLineSetsFlagsAndDebugShowsMenu()
        Dim Form As GameForm = Game.Play()
        Game.Press(Form, Keys.OemQuestion, "?"c)
        Game.Cycle(Form)
        Game.Type(Form, "-XXXXXXXXXXXXX")
        Assert.Contains(" -XXXXXXXXXX_ ", Game.Sidebar(Form, 3)) 'Eleven characters at most
        Game.Type(Form, ChrW(27))
        Game.Cycle(Form)
        Assert.DoesNotContain("-X", Game.Sidebar(Form, 3))
        Game.Press(Form, Keys.OemQuestion, "?"c)
        Game.Cycle(Form)
        Game.Type(Form, "+FOOX" & ChrW(8))
        Assert.Contains("+FOO_", Game.Sidebar(Form, 3))
        ' Backspace removed the X, so Enter hands over +FOO; on the next cycle the engine sees the
        ' leading plus and adds the upper-cased FOO, since fewer than MaxFlags (10) flags are set.
        Game.Type(Form, ChrW(13))
        Game.Cycle(Form)
        Assert.True(Form.Environment.FindFlag("FOO"))
        Assert.Equal("SAMPLE - First room", Form.Text)

        Game.Press(Form, Keys.OemQuestion, "?"c)
        Game.Cycle(Form)
        Game.Type(Form, "debug" & ChrW(13))
        Assert.True(Form.mnuDebug.Available)
        Assert.True(Form.mnuDebug.Bounds.X > 0) 'Laid out in the menu bar
    End Sub

    <Fact>
    Public Sub FlagKeyTogglesFlag()
        Dim Form As GameForm = Game.Play()
        Game.Press(Form, Keys.I)
        Game.Cycle(Form)
        Assert.True(Form.Environment.FindFlag("I"))
        Game.Press(Form, Keys.I)
        Game.Cycle(Form)
        Assert.False(Form.Environment.FindFlag("I"))

        Form.Environment.World.Flags.AddRange({"A", "B", "C", "D", "E", "F", "G", "H", "J", "K"})
        Game.Press(Form, Keys.I)
        Game.Cycle(Form)
        Assert.False(Form.Environment.FindFlag("I")) 'No room
    End Sub

    <Fact>
    Public Sub DebugBoardsWarp()
        Dim Form As GameForm = Game.Play()
        Assert.Equal({"0: Title screen", "1: First room", "2: Timed room", "3: Broken room"},
                     Form.mnuDebugBoards.DropDownItems.Cast(Of ToolStripItem).Select(Function(Item) Item.Text))
        Form.mnuDebugBoards.DropDownItems(2).PerformClick()
        Assert.Equal("SAMPLE - Timed room", Form.Text)
        Assert.Equal(0, Game.Member(Form, "XCamera"))
    End Sub

    <Fact>
    Public Sub GameSpeedMenuAndKey()
        Dim Form As GameForm = Game.Open()
        Form.mnuSpeed2.PerformClick()
        ' At speed 2, Execute cycles on every third call: TickCount 1 and 2 are not above 2 and
        ' return False, and 3 runs a cycle.
        Assert.Equal(2, Form.Environment.State.GameSpeed)
        Assert.True(Form.mnuSpeed2.Checked)
        Assert.False(Form.mnuSpeed4.Checked)
        Assert.Equal(ChrW(31), Game.Sidebar(Form, 22)(9))

        Game.Press(Form, Keys.S)
        Game.Cycle(Form)
        Assert.True(Form.mnuSpeed.DropDown.Visible)
        Form.mnuSpeed.HideDropDown()

        Form.SuperspeedToolStripMenuItem.PerformClick()
        ' At speed 0, TickCount reaches 1 on the first call, which is already above 0, so every
        ' call runs a cycle.
        Assert.Equal(0, Form.Environment.State.GameSpeed)
        Assert.True(Form.mnuSpeed0.Checked)
    End Sub

    <Fact>
    Public Sub SidebarShowsPauseQuietTorchAndTime()
        Dim Form As GameForm = Game.Play()
        Game.Press(Form, Keys.P)
        Game.Cycle(Form)
        Assert.Contains("Pausing...", Game.Sidebar(Form, 4))
        Game.Press(Form, Keys.P)
        Game.Cycle(Form)
        Assert.DoesNotContain("Pausing...", Game.Sidebar(Form, 4))

        Game.Press(Form, Keys.B)
        Game.Cycle(Form)
        Assert.Contains("Be noisy", Game.Sidebar(Form, 15))

        ' The sample player holds one torch: using it leaves 0 and sets TorchCycles to 200, which
        ' the sidebar shows as a bar.
        Game.Press(Form, Keys.T)
        Game.Cycle(Form)
        Assert.Contains("Torches:0", Game.Sidebar(Form, 8))
        Assert.Equal(ChrW(177), Game.Sidebar(Form, 8)(15))
        ' With no torches left, Alerts.Take lets the message through the first time it is asked
        ' for, and the messenger writes it on the view's bottom row, 24 of 25.
        Game.Press(Form, Keys.T)
        Game.Cycle(Form)
        Assert.Contains("You don't have any torches!", Game.Sidebar(Form, 24, "Video"))

        ' Warping through EditorSetBoard restarts the clock, so on this timed board a second must
        ' pass before TimePassed goes up by one, taking the shown time from 100 to 99.
        Form.mnuDebugBoards.DropDownItems(2).PerformClick()
        Game.Cycle(Form)
        Assert.Contains("Time:100", Game.Sidebar(Form, 5))
        Threading.Thread.Sleep(1100)
        Game.Cycle(Form)
        Assert.Contains("Time:99", Game.Sidebar(Form, 5))
    End Sub

    <Fact>
    Public Sub HelpShowsHelpText()
        Dim Form As GameForm = Game.Play()
        Game.Press(Form, Keys.H)
        Game.Cycle(Form)
        ' ScrollVideo.Show writes help line Y - 3 on row Y, so row 3 holds the first help line;
        ' any key then closes the box.
        Assert.Contains("Playing a world", Game.Sidebar(Form, 3, "Video"))
        Game.Press(Form, Keys.Space)
        Game.Cycle(Form)
        Assert.DoesNotContain("Playing a world", Game.Sidebar(Form, 3, "Video"))
    End Sub

    <Fact>
    Public Sub EngineErrorShowsErrorBoxAndStops()
        Dim Form As GameForm = Game.Play()
        Form.mnuDebugBoards.DropDownItems(3).PerformClick()
        Game.Answer(Sub(Box) Box.DialogResult = DialogResult.Yes)
        Game.Cycle(Form)
        Assert.Contains("IndexOutOfRangeException", Clipboard.GetText())
        Game.Press(Form, Keys.Down)
        Game.Cycle(Form)
        ' After the error the engine runs no further cycles, so the Down press leaves the player
        ' on row 12.
        Assert.Equal(12, Form.Environment.PlayerY)
    End Sub
End Class
