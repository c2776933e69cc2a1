''' <summary>
''' Plays the sample world through Game as a person would. It opens the title screen, starts play
''' with P, and moves with arrow keys, running one game cycle after each press. Results are read
''' from the window title, sidebar rows and the engine's player position and sound list.
''' </summary>
Public Class PlayTests
    <Fact>
    Public Sub OpenWorldShowsTitleScreen()
        Dim Form As GameForm = Game.Open()
        Assert.Equal("SAMPLE - Title screen", Form.Text)
        Assert.Contains("World:", Game.Sidebar(Form, 7))
        Assert.Contains("SAMPLE", Game.Sidebar(Form, 8))
    End Sub

    <Fact>
    Public Sub PlayStartsOnStartingBoardAndArrowsMoveOntoEmptyTiles()
        Dim Form As GameForm = Game.Open()
        Game.Press(Form, Keys.P)
        Game.Cycle(Form)
        Assert.Equal("SAMPLE - First room", Form.Text)
        Assert.Contains("Health:100", Game.Sidebar(Form, 6))
        Assert.Contains("Ammo:5", Game.Sidebar(Form, 7))
        Assert.Contains("Gems:3", Game.Sidebar(Form, 9))
        Assert.Contains("Score:42", Game.Sidebar(Form, 10))
        ' From column 12, row 11 shows one glyph per key slot: the first and fourth are held, the
        ' two between are blank.
        Assert.Equal(ChrW(12) & " " & " " & ChrW(12), Game.Sidebar(Form, 11).Substring(12, 4)) 'Blue and red keys

        Game.Press(Form, Keys.Right) 'A wall
        Game.Cycle(Form)
        Game.Press(Form, Keys.Down)
        Game.Cycle(Form)
        Assert.Equal(10, Form.Environment.PlayerX)
        ' Right was blocked, so X stays 10, and Down moved Y from 10 to 11.
        Assert.Equal(11, Form.Environment.PlayerY)

        Game.Press(Form, Keys.Up)
        Game.Cycle(Form)
        Game.Press(Form, Keys.Left) 'Water
        Game.Cycle(Form)
        Assert.Equal(10, Form.Environment.PlayerX)
        Assert.Contains("Your way is blocked by water.", Game.Sidebar(Form, 24, "Video"))
        ' Only the water bump played a sound; the wall gave none.
        Assert.Single(Form.Environment.Audio.Played)
    End Sub

    <Fact>
    Public Sub DirectDrawAndInterpolationSwitch()
        Dim Form As GameForm = Game.Open()
        ' The engine is read by reflection; it starts with interpolation on, and turning
        ' DirectDraw off drops it to Nothing.
        Dim DDraw As Roton.DirectDrawEngine = CType(Game.Member(Form, "DDraw"), Roton.DirectDrawEngine)
        Assert.NotNull(DDraw)
        Form.mnuViewInterpolated.PerformClick()
        Assert.False(DDraw.Interpolation)
        Form.mnuViewDirectDraw.PerformClick()
        Assert.Null(Game.Member(Form, "DDraw"))
    End Sub
End Class
