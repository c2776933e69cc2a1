''' <summary>
''' Checks menu options against the running engine. Each test opens the sample world through Game,
''' changes options by clicking their menu items, then presses keys, runs game cycles and reads
''' engine state, sidebar text or played sounds. The demo test records moves in one window, saves
''' them through a file dialog that Game.AnswerFile fills in, plays them back in a second window and
''' compares player positions.
''' </summary>
Public Class OptionTests
    <Fact>
    Public Sub WithoutRunInBackgroundTicksWaitForFocus()
        Dim Form As GameForm = Game.Open()
        Form.mnuOptionsBackground.PerformClick()
        ' Opening a second window takes the focus from Form, so with run-in-background off its
        ' ticks should not advance the game.
        Game.Open() 'Takes the focus
        Assert.False(Form.Focused)
        Game.Press(Form, Keys.P)
        Game.Cycle(Form)
        ' The player is still the Monitor, so the P press did not start play.
        Assert.Equal(Roton.ElementID.Monitor, Form.Environment.State.PlayerElement.ID)
    End Sub

    <Fact>
    Public Sub DisabledAlertsAndSoundsShowAndPlayNothing()
        Dim Form As GameForm = Game.Open()
        Form.mnuOptionsAlerts.PerformClick()
        Form.mnuOptionsSounds.PerformClick()
        Game.Press(Form, Keys.P)
        Game.Cycle(Form)
        ' Each key would normally give feedback: T with no torches, and Left into the water beside
        ' the start, which PlayTests shows gives a message and a sound.
        For Each Key As Keys In {Keys.T, Keys.T, Keys.Left}
            Game.Press(Form, Key)
            Game.Cycle(Form)
        Next Key
        Assert.Equal(0, Form.Environment.World.Torches)
        ' Row 24 of the board view, where messages appear, stays blank.
        Assert.Equal("", Game.Sidebar(Form, 24, "Video").Trim)
        Assert.Empty(Form.Environment.Audio.Played)
    End Sub

    <Fact>
    Public Sub DemoPlaysBackRecordedMoves()
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "lyon.dem")
        IO.File.Delete(FileName)
        Dim Recorded As GameForm = Game.Open()
        Dim Main As MainForm = CType(Recorded.MdiParent, MainForm)
        Main.mnuDemoRecord.PerformClick()
        For Each Key As Keys In {Keys.P, Keys.Down, Keys.Down, Keys.Left, Keys.Right}
            Game.Press(Recorded, Key)
            ' Each key gets two game cycles while recording.
            Game.Cycle(Recorded, 2)
        Next Key
        Main.mnuDemoStop.PerformClick()
        ' The timer is armed before the click because the save dialog is modal and blocks until
        ' answered.
        Game.AnswerFile(FileName)
        Main.mnuDemoSave.PerformClick()

        Dim Played As GameForm = Game.Open()
        Main = CType(Played.MdiParent, MainForm)
        Game.AnswerFile(FileName)
        Main.mnuDemoPlay.PerformClick()
        Game.Cycle(Played, 2)
        Assert.Contains("/14", Game.Sidebar(Played, 3))
        Game.Cycle(Played, 8)
        Assert.Equal("SAMPLE - First room", Played.Text)
        ' The start is row 10, so the two recorded Down presses end on row 12.
        Assert.Equal(12, Played.Environment.PlayerY)
        Assert.Equal(Recorded.Environment.PlayerX, Played.Environment.PlayerX)
        Assert.Equal(Recorded.Environment.PlayerY, Played.Environment.PlayerY)
    End Sub
End Class
