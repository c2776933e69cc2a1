''' <summary>
''' Checks the View menu and the window size through the form's own menus and keys. The 1x size is
''' 640 by 350, which is 80 text columns of 8 pixels and 25 rows of 14, and the zoom, sidebar and
''' maximize tests all measure against it. Bright mode and screenshots are read back pixel by pixel,
''' and saved settings are reset afterwards so later tests start from the defaults.
''' </summary>
Public Class ViewTests
    <Fact>
    Public Sub ZoomAndResetSizeFitTheWindow()
        Dim Form As GameForm = Game.Open()
        Assert.Equal(New Size(640, 350), Form.ClientSize)
        Form.mnuView2x.PerformClick()
        Assert.Equal(New Size(1280, 700), Form.ClientSize)
        ' 2x is a toggle: a second click returns to 1x.
        Form.mnuView2x.PerformClick()
        Assert.Equal(New Size(640, 350), Form.ClientSize)

        ' A size set by hand stays until Reset Size puts back 1x.
        Form.ClientSize = New Size(300, 200) 'By hand
        Assert.Equal(New Size(300, 200), Form.ClientSize)
        Form.mnuViewResetSize.PerformClick()
        Assert.Equal(New Size(640, 350), Form.ClientSize)
    End Sub

    <Fact>
    Public Sub SidebarToggleAndMaximize()
        Dim Form As GameForm = Game.Open()
        Game.Press(Form, Keys.F11)
        ' Hiding the sidebar removes 160 pixels, which is 20 columns of 8.
        Assert.Equal(New Size(480, 350), Form.ClientSize)
        Game.Press(Form, Keys.F11)
        Assert.Equal(New Size(640, 350), Form.ClientSize)

        ' While maximized the size items are disabled, and restoring brings back 640 by 350.
        Game.Press(Form, Keys.Control Or Keys.Enter)
        Assert.Equal(FormWindowState.Maximized, Form.WindowState)
        Assert.False(Form.mnuView2x.Enabled)
        Assert.False(Form.mnuViewResetSize.Enabled)
        Game.Press(Form, Keys.Control Or Keys.Enter)
        Assert.Equal(FormWindowState.Normal, Form.WindowState)
        Assert.True(Form.mnuView2x.Enabled)
        Assert.Equal(New Size(640, 350), Form.ClientSize)
    End Sub

    <Fact>
    Public Sub BrightModeShowsBrightBackground()
        Dim Form As GameForm = Game.Play()
        Dim Video As Roton.VideoGDI = CType(Game.Member(Form, "Video"), Roton.VideoGDI)
        ' Colour 9Fh has background 9; without bright mode its high bit blinks, leaving background
        ' 1, &HFF0000AA, and bright mode shows 9, &HFF5555FF.
        Assert.Equal(&HFF0000AA, Video.Bitmap.GetPixel(9 * 8, 10 * 14).ToArgb) 'Water, colour 9Fh
        Form.mnuViewBright.PerformClick()
        ' A cycle is needed to redraw the bitmap.
        Game.Cycle(Form)
        Assert.Equal(&HFF5555FF, Video.Bitmap.GetPixel(9 * 8, 10 * 14).ToArgb)
        Form.mnuViewBright.PerformClick()
        Game.Cycle(Form)
        Assert.Equal(&HFF0000AA, Video.Bitmap.GetPixel(9 * 8, 10 * 14).ToArgb)
    End Sub

    <Fact>
    Public Sub SavedSettingsStartTheNextWindow()
        Dim Form As GameForm = Game.Open()
        Form.mnuViewAutoMaximize.PerformClick()
        ' Settings go to the folder that Game's constructor points XDG_DATA_HOME to.
        Form.mnuOptionsSaveSettings.PerformClick()
        Try
            Dim NextForm As GameForm = Game.Open()
            Assert.True(NextForm.mnuViewAutoMaximize.Checked)
            Assert.True(NextForm.ClientSize.Width > 640)
        Finally
            ' Reset in Finally so a failed assert cannot leave auto-maximize on for later tests.
            Lyon.My.MySettings.Default.Reset()
        End Try
    End Sub

    <Fact>
    Public Sub DoubleClickSavesScreenshot()
        Dim Form As GameForm = Game.Open()
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "lyon-screenshot.png")
        IO.File.Delete(FileName)
        ' Armed before the double-click, since the save dialog is modal.
        Game.AnswerFile(FileName)
        GetType(Form).GetMethod("OnDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Form, New Object() {EventArgs.Empty})
        Using Screenshot As New Bitmap(FileName)
            Assert.Equal(New Size(640, 350), Screenshot.Size)
            ' X 620 lies past 480, inside the sidebar.
            Assert.Equal(&HFF0000AA, Screenshot.GetPixel(620, 45).ToArgb) 'The sidebar
        End Using
    End Sub
End Class
