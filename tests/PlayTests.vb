Public Class PlayTests
    <Fact>
    Public Sub OpenWorldShowsTitleScreen()
        Dim Form As GameForm = Game.Open()
        Assert.Equal("SAMPLE - Title screen", Form.Text)
        Assert.Contains("World:", Game.Sidebar(Form, 7))
        Assert.Contains("SAMPLE", Game.Sidebar(Form, 8))
    End Sub
End Class
