' Runs one game session in a window. It connects a Roton.Environment to GDI video, a second GDI
' surface for the sidebar, DirectX 9 audio and form keyboard input, then drives the environment
' from a form timer. Each tmrTick tick calls GameTimer.Proc, whose Tick event runs
' Environment.Execute; when that reports activity, the camera follows the player, the game and
' sidebar bitmaps are composited into Buffer, and painting scales Buffer into the client area with
' black bars. Environment events call back into the form to refresh the sidebar, prompt before
' quitting, begin cheat entry or change boards. The Action field then routes later keys to game
' input, cheat typing or a yes/no answer, and demos swap Environment.Input around one stream.
Imports Roton
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D

Public Class GameForm
    Private Video As VideoGDI 'Video
    Private Audio As AudioDirectX9 'Audio
    ''' <summary>
    ''' Separate text surface, HudWidth by HudHeight cells, for the sidebar; DrawBuffer places its
    ''' bitmap to the right of the scaled game bitmap.
    ''' </summary>
    Private HUDVideo As VideoGDI
    Private Buffer As Bitmap 'Buffer for rendering drawing to before blitting

    Public WithEvents Environment As Roton.Environment 'Game environment
    Private WithEvents GameTimer As Roton.Timer 'Game tick timer

    ''' <summary>
    ''' Routes keys and steps: KeyDown forwards game input only while Normal, KeyPress types cheats
    ''' or answers prompts in the other states, and Tick executes the environment only while Normal,
    ''' so Error halts the game.
    ''' </summary>
    Private Action As PlayerAction = PlayerAction.Normal 'Current player action
    Private FlagKeys As New List(Of FlagKey) 'List of flag keys set for this game
    Private KeyboardInput As InputForm 'Keyboard input manager
    ''' <summary>
    ''' YScale stays 1 in both constructor branches; XScale becomes 2 for wide displays, doubling
    ''' the game bitmap's width in DrawBuffer.
    ''' </summary>
    Private XScale As Integer 'Integer X scaling of the output
    Private YScale As Integer 'Integer Y scaling of the output
    ''' <summary>
    ''' Multiplies DisplaySize only when UpdateSize fits the window; the 2x menu toggles both zooms
    ''' between 1 and 2.
    ''' </summary>
    Private XZoom As Integer = 1 'User-managed X zooming of the output
    Private YZoom As Integer = 1 'User-managed Y zooming of the output
    ''' <summary>
    ''' Top-left of the view in board cells, recentred on the player at each board change and nudged
    ''' by UpdateCamera.
    ''' </summary>
    Private XCamera As Integer 'X location of the camera
    Private YCamera As Integer 'Y location of the camera
    Private DisplaySize As Size 'Size of the display output
    Private HudWidth As Integer 'Width of the HUD
    Private HudHeight As Integer 'Height of the HUD
    Private Status As ToolStripStatusLabel 'Status label for the parent window
    ''' <summary>
    ''' A third of the view size; the player can move inside the middle region without the camera
    ''' following.
    ''' </summary>
    Private CameraBoundWidth As Integer 'Width of the camera boundaries from the edge of the screen
    Private CameraBoundHeight As Integer 'Height of the camera boundaries from the edge of the screen
    ''' <summary>
    ''' Set by the Resize handler so that UpdateSize repaints without refitting the window;
    ''' UpdateSize clears it on each call.
    ''' </summary>
    Private Resized As Boolean 'Form has been resized
    Private HideSideBar As Boolean = False 'Sidebar switch
    ''' <summary>
    ''' Text typed while Action is Cheating, kept to at most 11 characters.
    ''' </summary>
    Private Cheat As String = ""

    Private DDraw As DirectDrawEngine 'DirectDraw renderer
    Private EnableDD As Boolean 'Use DirectDraw
    Private RecordingDemo As Boolean 'Recording a demo
    Private PlayingDemo As Boolean 'Playing a demo
    ''' <summary>
    ''' After StopDemo a recorded stream is kept here so ExportDemo can read it; a playback stream
    ''' is closed and dropped.
    ''' </summary>
    Private DemoStream As System.IO.Stream 'Destination or source demo stream
    Private DemoRecorder As DemoRecorder 'Demo recorder
    Private DemoInput As DemoInput 'Demo playback keyboard input

    ''' <summary>
    ''' Stops SetGameSpeed from drawing the sidebar during construction, before HUDVideo exists.
    ''' </summary>
    Private Loaded As Boolean 'The form is fully loaded

#Region "Enums"
    Private Enum PlayerAction
        Normal
        Cheating
        QuittingGame
        QuittingZZT
        [Error]
    End Enum
#End Region

#Region "Methods"
    'This allows program variables to be assigned at declaration
    Sub New(ByVal NewEnvironment As Roton.Environment, ByVal Font() As Byte)
        MyBase.New()
        InitializeComponent() 'Required for Windows Form Designer support
        Environment = NewEnvironment

        ' Menu check states are restored first because the video setup below reads mnuViewBright.
        LoadUserSettings() 'Load GUI options
        ' Runs while Loaded is still False, so it only sets the speed and checks the menu item;
        ' HUDVideo is created later in this constructor.
        SetGameSpeed(4)
        Loaded = True

        ' Event handlers are attached before Audio, Video and Input are given to the environment.
        InitEnvironment() 'Init environment variables

        Audio = New AudioDirectX9(Me)
        With Audio
            ' Ten effect slots, 0 to 9, each loaded from an embedded resource stream.
            .LoadSoundEffectStream(0, My.Resources.drum0)
            .LoadSoundEffectStream(1, My.Resources.drum1)
            .LoadSoundEffectStream(2, My.Resources.drum2)
            .LoadSoundEffectStream(3, My.Resources.player)
            .LoadSoundEffectStream(4, My.Resources.drum4)
            .LoadSoundEffectStream(5, My.Resources.drum5)
            .LoadSoundEffectStream(6, My.Resources.drum6)
            .LoadSoundEffectStream(7, My.Resources.drum7)
            .LoadSoundEffectStream(8, My.Resources.drum8)
            .LoadSoundEffectStream(9, My.Resources.drum9)
        End With

        Environment.Audio = Audio

        'Set required form styles for double buffering
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        ' Opaque, together with the empty OnPaintBackground, stops the form erasing itself, so
        ' each paint is a single UpdateDisplay pass that fills every pixel, bars included.
        Me.SetStyle(ControlStyles.Opaque, True)

        'Initialise the video
        Video = New VideoGDI
        ' Both surfaces get the same font bytes, so game and sidebar glyphs match.
        Video.SetFont(Font)
        Video.SetViewport(Environment.Parameters.ViewWidth, Environment.Parameters.ViewHeight)
        Video.SetBrightMode(mnuViewBright.Checked)

        'Initialise the HUD
        HudWidth = 20
        ' The sidebar is 20 cells wide and as tall as the game view.
        HudHeight = Environment.Parameters.ViewHeight
        HUDVideo = New VideoGDI
        HUDVideo.SetFont(Font)
        HUDVideo.SetSize(HudWidth, HudHeight)
        HUDVideo.SetViewport(HudWidth, HudHeight)

        Environment.Video = Video


        'Determine the scale of the video
        If Environment.Parameters.DisplayWide Then
            ' Wide mode doubles only the horizontal scale.
            XScale = 2
            YScale = 1
        Else
            XScale = 1
            YScale = 1
        End If

        'Determine render size
        Buffer = New Bitmap(Video.Bitmap.Width * XScale + HUDVideo.Bitmap.Width, Video.Bitmap.Height, PixelFormat.Format32bppPArgb)
        ' Buffer is as wide as the scaled game bitmap plus the sidebar bitmap, and as tall as the
        ' game bitmap. UpdateSize now finds a Buffer and Resized still False, so it fits the
        ' client area to it.
        DisplaySize = Buffer.Size
        UpdateSize()

        'Set up the input system
        KeyboardInput = New InputForm
        ' KeyboardInput is kept even while a demo replaces Environment.Input, so StopDemo can
        ' restore it.
        Environment.Input = KeyboardInput

        Environment.Messenger = New MessengerVideo(Video, Environment.Parameters)
        Environment.Scroll = New ScrollVideo(Video)

        ' Integer division; for example, a 60-cell view width gives a bound of 20 cells.
        CameraBoundWidth = Video.ViewWidth \ 3
        CameraBoundHeight = Video.ViewHeight \ 3

        AddHelpResource()

        BuildDebugBoardList()

        FlagKeys.Add(New FlagKey(Keys.I, "I"))
    End Sub

    ''' <summary>
    ''' Copies saved settings into the menu check states. SaveUserSettings writes the same seven
    ''' values back and persists them, but only when the Save Settings item is clicked.
    ''' </summary>
    Private Sub LoadUserSettings()
        mnuView2x.Checked = My.Settings.View2xZoom
        mnuViewBright.Checked = My.Settings.ViewBright
        mnuViewDirectDraw.Checked = My.Settings.ViewDirectDraw
        mnuViewInterpolated.Checked = My.Settings.ViewInterpolated
        mnuViewAutoMaximize.Checked = My.Settings.ViewAutoMaximize
        mnuOptionsAlerts.Checked = My.Settings.OptionsDisableAlerts
        mnuOptionsSounds.Checked = My.Settings.OptionsDisableAnnoyingSounds
    End Sub

    Private Sub SaveUserSettings()
        My.Settings.View2xZoom = mnuView2x.Checked
        My.Settings.ViewBright = mnuViewBright.Checked
        My.Settings.ViewDirectDraw = mnuViewDirectDraw.Checked
        My.Settings.ViewInterpolated = mnuViewInterpolated.Checked
        My.Settings.ViewAutoMaximize = mnuViewAutoMaximize.Checked
        My.Settings.OptionsDisableAlerts = mnuOptionsAlerts.Checked
        My.Settings.OptionsDisableAnnoyingSounds = mnuOptionsSounds.Checked
        My.Settings.Save()
    End Sub

    'Build the debug menu
    Private Sub BuildDebugBoardList()
        ' The list is cleared first so a new world does not append to the old list. Item order
        ' equals board index, which the debug click handler relies on.
        mnuDebugBoards.DropDownItems.Clear()
        For X As Integer = 0 To Environment.Boards.Count - 1
            mnuDebugBoards.DropDownItems.Add(X & ": " & Environment.Boards(X).Name)
        Next X
    End Sub

    'Update the title bar
    Private Sub UpdateTitle()
        Me.Text = Environment.World.Name & " - " & Environment.CurrentBoard.Name
    End Sub

    Private Sub BoardChangeHandler(ByVal B As Board)
        ' Centres the view on the player at every board change; from then on UpdateCamera only
        ' nudges it.
        XCamera = Environment.PlayerX - Video.ViewWidth \ 2
        YCamera = Environment.PlayerY - Video.ViewHeight \ 2
        UpdateTitle()
    End Sub

    Private Sub WorldChangeHandler(ByVal W As World)
        ' A new world brings a new board list, so the debug menu is rebuilt.
        BuildDebugBoardList()
        UpdateTitle()
    End Sub

    Private Sub ShowGameSpeed()
        mnuSpeed.ShowDropDown()
    End Sub

    'Initialise the game environment
    Private Sub InitEnvironment()
        ' Handlers for the environment's events: sidebar refresh and redraw, both quit prompts,
        ' cheat entry, board and world changes, and opening the speed menu.
        AddHandler Environment.UpdateStatus, AddressOf UpdateHud
        AddHandler Environment.RedrawStatus, AddressOf RedrawHud
        AddHandler Environment.QuitGame, AddressOf QuitGameHandler
        AddHandler Environment.QuitZZT, AddressOf QuitZZTHandler
        AddHandler Environment.EnterCheat, AddressOf BeginCheat
        AddHandler Environment.BoardChanged, AddressOf BoardChangeHandler
        AddHandler Environment.WorldChanged, AddressOf WorldChangeHandler
        AddHandler Environment.SetGameSpeed, AddressOf ShowGameSpeed
    End Sub

    ''' <summary>
    ''' Replaces any existing engine with a new one bound to this form. While DDraw is set,
    ''' UpdateDisplay hands frames to it and ResizeDisplay calls its Resized method instead of using
    ''' GDI.
    ''' </summary>
    Private Sub InitDirectDraw(ByVal IsFullScreen As Boolean)
        'Initialize the renderer
        EnableDD = True
        If Not DDraw Is Nothing Then DDraw = Nothing
        DDraw = New DirectDrawEngine(Me, False)
    End Sub

    Private Sub UnInitDirectDraw()
        ' UpdateDisplay and ResizeDisplay test DDraw for Nothing, so clearing it returns both to
        ' GDI.
        DDraw = Nothing
        EnableDD = False
    End Sub

    ''' <summary>
    ''' Scales the frame into the client area, keeping its aspect ratio, and fills the rest with
    ''' black bars. For example, an 800 by 500 client area and a 480 by 350 frame give ratios of 1.6
    ''' and about 1.371. The window is wider, so the frame is drawn 686 by 500 at X 57, leaving
    ''' 57-pixel bars on the left and right.
    ''' </summary>
    Private Sub UpdateDisplay()
        'Get bitmap to be drawn
        Dim RenderBitmap As Bitmap

        'Get aspect ratio of window
        Dim WindowRatio As Double = Me.ClientSize.Width / Me.ClientSize.Height

        'Get width and height
        Dim RenderWidth As Integer
        Dim RenderHeight As Integer

        ' With the sidebar hidden, only the unscaled game bitmap is drawn, so its width is doubled
        ' here to match the wide scale DrawBuffer would apply.
        If HideSideBar Then
            'Use video bitmap
            RenderBitmap = Video.Bitmap
            RenderWidth = RenderBitmap.Width
            RenderHeight = RenderBitmap.Height
            If Environment.Parameters.DisplayWide Then RenderWidth *= 2
        Else
            'Use buffer bitmap
            RenderBitmap = Buffer
            RenderWidth = RenderBitmap.Width
            RenderHeight = RenderBitmap.Height
        End If


        'Get aspect ratio of display
        Dim RenderRatio As Double = RenderWidth / RenderHeight

        ' Nothing is drawn while minimized, so the ratios computed above go unused.
        If WindowState = FormWindowState.Minimized Then
            'Stop rendering if minimized
        Else
            'Perform resizing if required
            If WindowRatio > RenderRatio Then
                'Window is wider than display
                'Size video to vertical so horizontal empty space results
                RenderHeight = Me.ClientSize.Height
                RenderWidth = CInt(RenderHeight * RenderRatio)
            Else
                'Display is wider than window
                'Size video to horizontal so vertical empty space results
                RenderWidth = Me.ClientSize.Width
                RenderHeight = CInt(RenderWidth / RenderRatio)
            End If

            'Get position of video and blackout width and height
            Dim PosX As Integer = (Me.ClientSize.Width - RenderWidth) \ 2
            Dim PosY As Integer = (Me.ClientSize.Height - RenderHeight) \ 2
            ' EmptyW and EmptyH take what is left after centring, so an odd leftover pixel lands
            ' in the right or bottom bar; for example, 115 spare pixels give 57 on the left and 58
            ' on the right.
            Dim EmptyW As Integer = Me.ClientRectangle.Width - (PosX + RenderWidth)
            Dim EmptyH As Integer = Me.ClientRectangle.Height - (PosY + RenderHeight)

            'Open graphics device for blacking out regions
            Dim Graphics As Graphics = Graphics.FromHwnd(Me.Handle)
            ' Draws straight onto the window handle rather than the paint event's Graphics.
            ' Nearest-neighbour keeps scaled cells sharp unless interpolation is chosen below.
            Graphics.PixelOffsetMode = PixelOffsetMode.Half
            Graphics.InterpolationMode = InterpolationMode.NearestNeighbor

            'Draw top black bar
            Graphics.FillRectangle(Brushes.Black, New Rectangle(0, 0, Me.ClientSize.Width, PosY))

            'Draw left black bar
            Graphics.FillRectangle(Brushes.Black, New Rectangle(0, PosY, PosX, RenderHeight))

            'Draw right black bar
            Graphics.FillRectangle(Brushes.Black, New Rectangle(PosX + RenderWidth, PosY, EmptyW, RenderHeight))

            'Draw bottom black bar
            Graphics.FillRectangle(Brushes.Black, New Rectangle(0, PosY + RenderHeight, Me.ClientSize.Width, EmptyH))

            'Draw with GDI
            If DDraw Is Nothing Then
                ' This affects only the GDI path; the DirectDraw engine gets its interpolation
                ' setting from the Interpolated menu handler.
                If mnuViewInterpolated.Checked Then
                    Graphics.InterpolationMode = InterpolationMode.Low
                End If
                Graphics.DrawImage(RenderBitmap, PosX, PosY, RenderWidth, RenderHeight)
            Else
                'Draw with DirectDraw
                DDraw.Update(RenderBitmap, New Rectangle(PosX, PosY, RenderWidth, RenderHeight))
            End If

            'Dispose of the graphics device
            Graphics.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Clears the whole client area to black, or lets DirectDraw react to the new size, so no stale
    ''' pixels stay outside the letterboxed frame.
    ''' </summary>
    Private Sub ResizeDisplay()
        If DDraw Is Nothing Then
            Dim Graphics As Graphics = Graphics.FromHwnd(Me.Handle)
            Graphics.FillRectangle(Brushes.Black, Me.ClientRectangle)
            Graphics.Dispose()
        Else
            DDraw.Resized()
        End If
    End Sub

    ''' <summary>
    ''' Follows the DirectDraw menu check state; called when the form is shown and each time the
    ''' item is clicked.
    ''' </summary>
    Private Sub SwitchDD()
        If mnuViewDirectDraw.Checked Then
            InitDirectDraw(False)
        Else
            UnInitDirectDraw()
        End If
    End Sub


    ''' <summary>
    ''' The help library is imported from an in-memory copy of the embedded resource, and the stream
    ''' is disposed once the cache has read it.
    ''' </summary>
    Private Sub AddHelpResource()
        'Get the ZZT help file
        Dim ZZTHelp As New IO.MemoryStream(My.Resources.ZZT)
        Environment.Cache.ImportHelpLibrary(ZZTHelp, CInt(ZZTHelp.Length))
        ZZTHelp.Dispose()
    End Sub

    ''' <summary>
    ''' Adds a trailing space and, for non-negative values, a leading one, so 5 becomes " 5 " and -3
    ''' becomes "-3 ".
    ''' </summary>
    Private Function HudNumber(ByVal InNumber As Integer) As String
        Dim Result As String = InNumber & " "
        If Not (InNumber < 0) Then
            Result = " " & Result
        End If
        Return Result
    End Function

    ''' <summary>
    ''' With health left, the player is asked to confirm and KeyPress handles the answer; with zero
    ''' or negative health the quit is confirmed at once.
    ''' </summary>
    Private Sub QuitGameHandler()
        If Environment.World.Health > 0 Then
            Action = PlayerAction.QuittingGame
            QuitGameHud()
            ' Every prompt change follows the same chain: HUDVideo.Update, then DrawBuffer to
            ' composite, then Invalidate to paint.
            HUDVideo.Update()
            DrawBuffer()
            Me.Invalidate()
        Else
            Environment.ConfirmQuitGame()
            Action = PlayerAction.Normal
        End If
    End Sub

    Private Sub QuitZZTHandler()
        ' Unlike QuitGameHandler, this always prompts.
        Action = PlayerAction.QuittingZZT
        QuitZZTHud()
        HUDVideo.Update()
        DrawBuffer()
        Me.Invalidate()
    End Sub


    ''' <summary>
    ''' Refreshes the value fields of the sidebar for the given world, laid out by PlayerElement:
    ''' stats, keys, torch bar and sound toggle for the player, or the world name and speed marker
    ''' for the monitor. RedrawHud must already have drawn the labels these fields sit beside.
    ''' </summary>
    Private Sub UpdateHud(ByVal W As World)
        'This updates the values on the HUD
        Dim I As Integer

        Dim FlagName As String = ""

        Select Case Environment.State.PlayerElement.ID
            Case ElementID.Player

                ' A negative stone count blanks the field. Otherwise the last flag starting with
                ' Z, minus that letter, labels the count and is placed to end just before column
                ' 12; for example, flag ZRUBY writes RUBY: at column 7.
                If W.Stones >= 0 Then
                    For I = 0 To W.Flags.Count - 1
                        If W.Flags(I).StartsWith("Z") Then FlagName = W.Flags(I).Substring(1) & ":"
                    Next I

                    HUDVideo.WriteOverlay(12 - FlagName.Length, 12, FlagName & W.Stones & " ", 30)
                Else
                    HUDVideo.WriteOverlay(2, 12, "                 ", 30)
                End If

                ' Shows the board's limit minus the time passed; boards without a positive limit
                ' blank the field.
                If Environment.CurrentBoard.TimeLimit > 0 Then
                    HUDVideo.WriteOverlay(7, 5, "Time:" & (Environment.CurrentBoard.TimeLimit - W.TimePassed) & " ", 30)
                Else
                    HUDVideo.WriteOverlay(7, 5, "           ", 30)
                End If

                'Display keys
                For I = 0 To 6
                    ' Seven key slots at columns 12 to 18 of row 11; a held key draws a glyph
                    ' whose attribute varies with the slot, and an absent key draws a blank.
                    If W.Keys(I) Then
                        HUDVideo.PlotOverlay(12 + I, 11, New AnsiChar(12, 16 Or (I + 9)))
                    Else
                        HUDVideo.PlotOverlay(12 + I, 11, New AnsiChar(32, 16))
                    End If
                Next

                If W.TorchCycles > 0 Then
                    For I = 2 To 5
                        If (W.TorchCycles * 5) \ 200 >= I Then
                            HUDVideo.PlotOverlay(13 + I, 8, New AnsiChar(177, 22))
                        Else
                            HUDVideo.PlotOverlay(13 + I, 8, New AnsiChar(176, 22))
                        End If
                    Next I
                Else
                    HUDVideo.WriteOverlay(15, 8, "    ", 28)
                End If

                ' The trailing space clears a leftover digit when a value shrinks, for example
                ' from 10 to 9.
                HUDVideo.WriteOverlay(12, 6, W.Health & " ", 30)
                HUDVideo.WriteOverlay(12, 7, W.Ammo & " ", 30)
                HUDVideo.WriteOverlay(12, 8, W.Torches & " ", 30)
                HUDVideo.WriteOverlay(12, 9, W.Gems & " ", 30)
                HUDVideo.WriteOverlay(12, 10, W.Score & " ", 30)
                ' The label names the state the toggle would switch to, the opposite of the
                ' current quiet state.
                If Environment.State.GameQuiet Then
                    HUDVideo.WriteOverlay(6, 15, "Be noisy", 31)
                Else
                    HUDVideo.WriteOverlay(6, 15, "Be quiet", 31)
                End If
            ' The speed marker sits at column 7 plus GameSpeed, above the F....:....S scale on row
            ' 23, so speed 4 lands at column 11. Row 22 is blanked first so the old marker
            ' disappears.
            Case ElementID.Monitor
                HUDVideo.WriteOverlay(9, 8, W.Name, 31)
                HUDVideo.WriteOverlay(6, 22, "          ", 31)
                HUDVideo.PlotOverlay(7 + Environment.State.GameSpeed, 22, New AnsiChar(31, 31))
        End Select

        ' The pause notice is drawn for either element and is not cleared by this method.
        If Environment.State.GamePaused Then
            HUDVideo.WriteOverlay(4, 4, "Pausing...", 31)
        End If

        ' Pushes overlay changes to the sidebar bitmap; callers still have to composite and
        ' invalidate, as Tick does after activity.
        HUDVideo.Update()
    End Sub
    ''' <summary>
    ''' Clears 12 cells, then writes the typed text with a trailing cursor; KeyPress caps Cheat at
    ''' 11 characters, so text and cursor fit in the cleared width.
    ''' </summary>
    Private Sub CheatHud()
        HUDVideo.WriteOverlay(2, 3, "            ", 15)
        HUDVideo.WriteOverlay(2, 3, Cheat & "_", 15)
    End Sub

    Private Sub QuitGameHud()
        HUDVideo.WriteOverlay(2, 4, "End this game? _", 31)
    End Sub

    Private Sub QuitZZTHud()
        HUDVideo.WriteOverlay(2, 5, "Quit ZZT? _      ", 31)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole sidebar: every cell is reset to a space, the framed title is drawn, then
    ''' the labels for the current PlayerElement. UpdateHud fills in the values afterwards, which is
    ''' why callers run the two in that order.
    ''' </summary>
    Private Sub RedrawHud()
        Dim X As Integer
        Dim Y As Integer

        For X = 0 To HudWidth - 1
            For Y = 0 To HudHeight - 1
                HUDVideo.PlotOverlay(X, Y, New AnsiChar(AscW(" "c), 30))
            Next Y
        Next X

        ' X values of 0, 2, 4 and 6 put glyphs at columns 9, 7, 5, 3 and 10, 12, 14, 16 on rows 0
        ' and 2, mirrored around the middle of the 20-cell sidebar.
        For X = 0 To 6 Step 2
            HUDVideo.PlotOverlay(9 - X, 0, New AnsiChar(196, 31))
            HUDVideo.PlotOverlay(10 + X, 0, New AnsiChar(196, 31))
            HUDVideo.PlotOverlay(9 - X, 2, New AnsiChar(196, 31))
            HUDVideo.PlotOverlay(10 + X, 2, New AnsiChar(196, 31))
        Next X
        HUDVideo.WriteOverlay(2, 1, "      Lyon      ", 112)

        Select Case Environment.State.PlayerElement.ID
            Case ElementID.Player
                HUDVideo.WriteOverlay(5, 6, "Health:", 30)
                HUDVideo.WriteOverlay(7, 7, "Ammo:", 30)
                HUDVideo.WriteOverlay(4, 8, "Torches:", 30)
                HUDVideo.WriteOverlay(7, 9, "Gems:", 30)
                HUDVideo.WriteOverlay(6, 10, "Score:", 30)
                HUDVideo.WriteOverlay(7, 11, "Keys:", 30)

                HUDVideo.WriteOverlay(2, 15, " B ", 48)
                HUDVideo.WriteOverlay(7, 18, "", 48)
                HUDVideo.WriteOverlay(1, 19, "", 112)

                HUDVideo.WriteOverlay(2, 21, " S ", 112)
                HUDVideo.WriteOverlay(2, 22, " P ", 48)
                HUDVideo.WriteOverlay(2, 23, " Q ", 112)

                ' The torch row appears only when the parameters enable torches, and the H row
                ' reads Hint or Help depending on the hints parameter.
                If Environment.Parameters.TorchesEnabled Then
                    HUDVideo.WriteOverlay(2, 14, " T ", 112)
                    HUDVideo.WriteOverlay(6, 14, "Torch", 31)
                End If
                HUDVideo.WriteOverlay(2, 16, " H ", 112)
                If Environment.Parameters.HintsEnabled Then
                    HUDVideo.WriteOverlay(6, 16, "Hint", 31)
                Else
                    HUDVideo.WriteOverlay(6, 16, "Help", 31)
                End If
                HUDVideo.WriteOverlay(13, 18, "Move", 31)
                HUDVideo.WriteOverlay(13, 19, "Shoot", 31)
                HUDVideo.WriteOverlay(6, 21, "Save game", 31)
                HUDVideo.WriteOverlay(6, 22, "Pause", 31)
                HUDVideo.WriteOverlay(6, 23, "Quit", 31)

                HUDVideo.PlotOverlay(2, 6, New AnsiChar(2, 31))
                HUDVideo.PlotOverlay(2, 7, New AnsiChar(132, 27))
                HUDVideo.PlotOverlay(2, 8, New AnsiChar(157, 22))
                HUDVideo.PlotOverlay(2, 9, New AnsiChar(4, 27))
                HUDVideo.PlotOverlay(2, 11, New AnsiChar(12, 31))

            ' Labels for the monitor screen; UpdateHud writes the world name and speed marker
            ' beside them.
            Case ElementID.Monitor
                HUDVideo.WriteOverlay(2, 5, "Pick a command:", 27)

                HUDVideo.WriteOverlay(2, 7, " W ", 48)
                HUDVideo.WriteOverlay(2, 11, " P ", 112)
                HUDVideo.WriteOverlay(2, 12, " R ", 48)
                HUDVideo.WriteOverlay(2, 13, " Q ", 112)
                HUDVideo.WriteOverlay(2, 16, " A ", 48)
                HUDVideo.WriteOverlay(2, 17, " - ", 112)
                HUDVideo.WriteOverlay(2, 18, " - ", 48)
                HUDVideo.WriteOverlay(2, 21, " S ", 112)

                HUDVideo.WriteOverlay(6, 7, "World:", 30)
                HUDVideo.WriteOverlay(6, 11, "Play", 31)
                HUDVideo.WriteOverlay(6, 12, "Restore game", 30)
                HUDVideo.WriteOverlay(6, 13, "Quit", 30)
                HUDVideo.WriteOverlay(6, 16, "About", 30)
                HUDVideo.WriteOverlay(6, 17, "High Scores", 24)
                HUDVideo.WriteOverlay(6, 18, "Board Editor", 24)
                HUDVideo.WriteOverlay(6, 21, "Game speed:", 30)
                HUDVideo.WriteOverlay(6, 23, "F....:....S", 30)
        End Select
    End Sub

    ''' <summary>
    ''' All drawing goes through UpdateDisplay, which opens its own Graphics on the window handle
    ''' instead of using e.Graphics.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        UpdateDisplay()
    End Sub

    ''' <summary>
    ''' Skipping the erase avoids flicker; UpdateDisplay covers the whole client area itself.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'Ignore the event
    End Sub

    ''' <summary>
    ''' Saves Buffer, the composited game and sidebar frame at its unscaled size, whatever the zoom,
    ''' the window size or the sidebar setting.
    ''' </summary>
    Protected Sub SaveScreenshot()
        Dim ScreenshotDialog As New SaveFileDialog
        With ScreenshotDialog
            .Filter = "PNG screenshots|*.png"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.Buffer.Save(.FileName, ImageFormat.Png)
            End If
        End With
        ScreenshotDialog.Dispose()
    End Sub

    'Handle command keys such as ctrl+enter before they reach the menus
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' Every command key goes to the game input first, before the cases below decide whether
        ' the form also acts on it.
        Dim KeyArgs As New KeyEventArgs(keyData)
        KeyboardInput.KeyDown(KeyArgs)

        Select Case keyData
            ' Ctrl+Enter switches between maximized and normal and is reported as handled.
            Case Keys.Control Or Keys.Enter
                If Me.WindowState = FormWindowState.Maximized Then
                    Me.WindowState = FormWindowState.Normal
                Else
                    Me.WindowState = FormWindowState.Maximized
                End If
                Return True
            Case Keys.Control Or Keys.Tab
                ' Returning False without the base call skips the base command-key handling for
                ' Ctrl+Tab.
                Return False
            Case Keys.F11
                ToggleSideBar()
                Return True
            Case Else
                ' Arrows, Shift and Tab are reported as handled, so WinForms does not use them to
                ' move focus or navigate menus; they have already reached the game above, since no
                ' KeyDown event follows. Other keys go on to menu shortcuts through the base call.
                Select Case KeyArgs.KeyCode
                    Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.ShiftKey, Keys.LShiftKey, Keys.RShiftKey, Keys.Tab
                        Return True
                    Case Else
                        Return MyBase.ProcessCmdKey(msg, keyData)
                End Select
        End Select
    End Function

    ''' <summary>
    ''' Sidebar visibility changes both what UpdateDisplay draws and the DisplaySize that UpdateSize
    ''' fits the window to.
    ''' </summary>
    Private Sub ToggleSideBar()
        HideSideBar = Not HideSideBar
        UpdateSize()
    End Sub
#End Region

#Region "Event Handlers"
    ''' <summary>
    ''' Clicking takes focus back, which Tick needs unless background play is on.
    ''' </summary>
    Private Sub GameForm_Click(sender As Object, e As EventArgs) Handles Me.Click
        Me.Focus()
    End Sub
    Private Sub GameForm_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        SaveScreenshot()
    End Sub

    ''' <summary>
    ''' Drops the subsystem references, stops audio and closes any demo stream; with Environment
    ''' cleared, a later Tick closes the form instead of executing.
    ''' </summary>
    Private Sub GameForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Environment = Nothing
        Video = Nothing
        Audio.Stop()
        Audio = Nothing
        KeyboardInput = Nothing

        DemoInput = Nothing
        If Not (DemoStream Is Nothing) Then
            DemoStream.Close()
            DemoStream = Nothing
        End If
    End Sub

    Private Sub GameForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The form publishes its environment to MainForm while it has focus and withdraws it when
        ' closing.
        MainForm.ActiveEnvironment = Nothing
    End Sub

    Private Sub GameForm_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        MainForm.ActiveEnvironment = Environment
        ' Blacks out the client area on focus, so nothing stale shows before the next frame.
        ResizeDisplay()
    End Sub

    ''' <summary>
    ''' While Normal, a key that matches a FlagKey becomes a flag toggle instead of game input:
    ''' minus the flag if FindFlag reports it set, plus the flag if the world is still under
    ''' MaxFlags, and nothing otherwise. In the other states key downs are dropped and KeyPress
    ''' reads characters instead.
    ''' </summary>
    Private Sub GameForm_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case Action
            Case PlayerAction.Normal
                'Handle cheats
                Dim CheatPressed As Boolean

                For I As Integer = 0 To FlagKeys.Count - 1
                    Dim P = FlagKeys(I)
                    If P.Key = e.KeyCode Then
                        CheatPressed = True

                        'Remove flag if exists
                        If Environment.FindFlag(P.Flag) Then
                            KeyboardInput.Cheat = "-" & P.Flag
                            'Set flag if unset and available
                        ElseIf Environment.World.Flags.Count < Environment.Parameters.MaxFlags Then
                            KeyboardInput.Cheat = "+" & P.Flag
                        End If
                    End If
                Next

                ' Only keys that are not flag keys reach the game here.
                If Not CheatPressed Then
                    KeyboardInput.KeyDown(e)
                End If
            Case PlayerAction.Cheating
            Case PlayerAction.QuittingGame
            Case PlayerAction.QuittingZZT
        End Select
    End Sub

    ''' <summary>
    ''' Switches key handling to cheat typing and shows an empty entry line with its cursor.
    ''' </summary>
    Private Sub BeginCheat()
        Action = PlayerAction.Cheating
        CheatHud()
        HUDVideo.Update()
        DrawBuffer()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Characters matter only outside Normal: they build the cheat text or answer a yes/no prompt,
    ''' and each of those paths ends by updating and repainting the sidebar.
    ''' </summary>
    Private Sub GameForm_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Select Case Action
            Case PlayerAction.Normal
            Case PlayerAction.Cheating
                Select Case e.KeyChar
                    Case Chr(8) 'Backspace
                        If Cheat.Length > 0 Then Cheat = Cheat.Substring(0, Cheat.Length - 1)
                    Case Chr(13) 'Enter
                        Action = PlayerAction.Normal
                        ' DEBUG, in any letter case, only reveals the debug menu and is not passed
                        ' on; any other text goes to the input as a cheat.
                        Select Case Cheat.ToUpper
                            Case "DEBUG"
                                mnuDebug.Visible = True
                                mnuDebug.GetCurrentParent().PerformLayout() 'Mono lays out the merged menu bar only when asked
                            Case Else
                                KeyboardInput.Cheat = Cheat
                        End Select
                        Cheat = ""
                    Case Chr(27) 'Esc
                        Action = PlayerAction.Normal
                        Cheat = ""
                    Case Else
                        Cheat = Cheat & e.KeyChar
                End Select
                ' The 11-character cap keeps text plus cursor within CheatHud's 12 cleared cells.
                If Cheat.Length > 11 Then Cheat = Cheat.Substring(0, 11)
                ' While still cheating only the entry line is refreshed; leaving rebuilds the
                ' whole sidebar over it.
                If Action = PlayerAction.Cheating Then
                    CheatHud()
                Else
                    RedrawHud()
                    UpdateHud(Environment.World)
                End If
                HUDVideo.Update()
                DrawBuffer()
                Me.Invalidate()
            Case PlayerAction.QuittingGame

                ' Y confirms and N or Esc cancels; any other key leaves Action at QuittingGame,
                ' though the sidebar is redrawn either way.
                Select Case e.KeyChar.ToString.ToUpper
                    Case "Y"
                        Environment.ConfirmQuitGame()
                        Action = PlayerAction.Normal
                    Case "N", Chr(27)
                        Action = PlayerAction.Normal
                End Select

                RedrawHud()
                UpdateHud(Environment.World)
                HUDVideo.Update()
                DrawBuffer()
                Me.Invalidate()

            Case PlayerAction.QuittingZZT

                ' Same answers for the program-quit prompt; Tick closes the form once
                ' State.QuitZZT is set.
                Select Case e.KeyChar.ToString.ToUpper
                    Case "Y"
                        Environment.ConfirmQuitZZT()
                        Action = PlayerAction.Normal
                    Case "N", Chr(27)
                        Action = PlayerAction.Normal
                End Select

                RedrawHud()
                UpdateHud(Environment.World)
                HUDVideo.Update()
                DrawBuffer()
                Me.Invalidate()
        End Select
    End Sub

    Private Sub GameForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Key releases reach the game input in every Action state.
        KeyboardInput.KeyUp(e)
    End Sub
#End Region

#Region "Rendering"
    ''' <summary>
    ''' Moves the camera only when the player leaves the middle region set by the bounds, and only
    ''' far enough to put the player back on that region's edge. For example, with a 60-cell view, a
    ''' bound of 20 and XCamera 0, the right bound is 39; a player at X 45 sets XCamera to 6, which
    ''' makes the new right bound 45.
    ''' </summary>
    Private Sub UpdateCamera()
        Dim LeftBound As Integer = XCamera + CameraBoundWidth
        Dim TopBound As Integer = YCamera + CameraBoundHeight
        Dim RightBound As Integer = XCamera + Video.ViewWidth - CameraBoundWidth - 1
        Dim BottomBound As Integer = YCamera + Video.ViewHeight - CameraBoundHeight - 1
        If Environment.PlayerX < LeftBound Then XCamera = Environment.PlayerX - CameraBoundWidth
        If Environment.PlayerX > RightBound Then XCamera = Environment.PlayerX - Video.ViewWidth + CameraBoundWidth + 1
        If Environment.PlayerY < TopBound Then YCamera = Environment.PlayerY - CameraBoundHeight
        If Environment.PlayerY > BottomBound Then YCamera = Environment.PlayerY - Video.ViewHeight + CameraBoundHeight + 1
        Video.SetCamera(XCamera, YCamera)
    End Sub

    ''' <summary>
    ''' Raised by GameTimer, which tmrTick drives through Proc.
    ''' </summary>
    Private Sub GameTimerTick(ByVal e As EventArgs)
        Tick()
    End Sub

    ''' <summary>
    ''' Composites into Buffer: the game bitmap stretched by XScale and YScale at the left, and the
    ''' sidebar bitmap unscaled beside it. Both surfaces should be updated before this is called.
    ''' </summary>
    Private Sub DrawBuffer()
        'Open graphics device for buffer
        Dim Graphics As Graphics = Graphics.FromImage(Buffer)
        Graphics.InterpolationMode = InterpolationMode.NearestNeighbor
        Graphics.PixelOffsetMode = PixelOffsetMode.Half

        'Draw video to render bitmap
        Graphics.DrawImage(Video.Bitmap, 0, 0, Video.Bitmap.Width * XScale, Video.Bitmap.Height * YScale)
        Graphics.DrawImageUnscaled(HUDVideo.Bitmap, Video.Bitmap.Width * XScale, 0)

        Graphics.Dispose()
    End Sub

    Private Sub Tick()
        ' Without focus the game waits unless background play is enabled; the close check at the
        ' end is skipped as well.
        If Not Me.Focused AndAlso Not mnuOptionsBackground.Checked Then
            Exit Sub
        End If

        If Action = PlayerAction.Normal AndAlso Not Environment Is Nothing Then
            Dim Active As Boolean 'Whether the display needs to be redrawn

            ' With a debugger attached, exceptions are not caught, so execution breaks where they
            ' are thrown. Otherwise a failure sets Action to Error, which stops later steps
            ' because they run only while Normal, and the user is offered the exception type and
            ' stack trace on the clipboard.
            If Debugger.IsAttached Then
                Active = Environment.Execute
            Else
                Try
                    Active = Environment.Execute
                Catch ex As Exception
                    Action = PlayerAction.Error

                    If MsgBox("Game: " & Environment.World.Name & vbCrLf & vbCrLf & ex.Message & vbCrLf & vbCrLf & "Would you like to copy the stack trace to your clipboard?", MsgBoxStyle.YesNo, ex.GetType.ToString) = MsgBoxResult.Yes Then
                        Clipboard.Clear()
                        Clipboard.SetText(ex.GetType.ToString & vbCrLf & ex.StackTrace)
                    End If
                End Try
            End If


            If Not Environment Is Nothing Then
                ' A redraw follows only when Execute returned True: demo progress as stream
                ' position over length, then camera, game surface, composite and a client-area
                ' paint, in that order.
                If Active Then
                    If PlayingDemo Then
                        HUDVideo.WriteOverlay(1, 3, DemoStream.Position & "/" & DemoStream.Length, 48)
                        HUDVideo.Update()
                    End If

                    UpdateCamera()
                    Video.Update()
                    DrawBuffer()
                    Me.Invalidate(Me.ClientRectangle)
                End If

            End If
        End If

        ' Closes when there is no environment or its state asks to quit; this check runs whatever
        ' the Action.
        If Environment Is Nothing OrElse Environment.State.QuitZZT Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Sets the environment's speed when there is one and checks only the speed item at Index, so 4
    ''' checks the fifth. The sidebar marker is redrawn only once construction has set Loaded.
    ''' </summary>
    Private Sub SetGameSpeed(ByVal Index As Integer)
        If Not Environment Is Nothing Then
            Environment.State.GameSpeed = Index
        End If

        Dim I As Integer
        For I = 0 To mnuSpeed.DropDownItems.Count - 1
            ' Each speed drop-down item is treated as a ToolStripMenuItem here, so the list may
            ' hold only those.
            Dim M As ToolStripMenuItem = mnuSpeed.DropDownItems(I)
            M.Checked = (I = Index)
        Next I

        If Loaded Then
            UpdateHud(Environment.World)
        End If
    End Sub
#End Region

#Region "Recording and Playing Back Demos"
    ''' <summary>
    ''' Starts only when no demo is recording or playing. A memory stream begins with the
    ''' environment's RNG seed, then a recorder built on the keyboard input and that stream replaces
    ''' Environment.Input.
    ''' </summary>
    Public Sub RecordDemo()
        If Not RecordingDemo AndAlso Not PlayingDemo Then
            'Put initial state into stream
            DemoStream = New System.IO.MemoryStream
            Dim DemoWriter As New System.IO.BinaryWriter(DemoStream)
            DemoWriter.Write(Environment.RNGSeed)

            DemoRecorder = New DemoRecorder(KeyboardInput, DemoStream)
            Environment.Input = DemoRecorder
            RecordingDemo = True
        End If
    End Sub

    ''' <summary>
    ''' Mirror of RecordDemo: the stream's first Int32 becomes the RNG seed, then demo input that
    ''' reads the rest of the stream, given KeyboardInput, replaces Environment.Input. Does nothing
    ''' while a demo is recording or playing.
    ''' </summary>
    Public Sub PlayDemo(ByVal SourceStream As System.IO.Stream)
        If Not RecordingDemo AndAlso Not PlayingDemo Then
            'Get RNG seed
            DemoStream = SourceStream
            Dim DemoReader As New System.IO.BinaryReader(DemoStream)
            Environment.RNGSeed = DemoReader.ReadInt32

            DemoInput = New Roton.DemoInput(DemoStream, KeyboardInput)
            Environment.Input = DemoInput
            PlayingDemo = True
        End If
    End Sub

    ''' <summary>
    ''' A recorded stream is flushed but kept for ExportDemo; a playback stream is closed and
    ''' dropped. The keyboard input is restored in every case, even with no demo running.
    ''' </summary>
    Public Sub StopDemo()
        If RecordingDemo Then
            DemoRecorder.Close()
            DemoStream.Flush()
            RecordingDemo = False
        ElseIf PlayingDemo Then
            PlayingDemo = False
            DemoStream.Close()
            DemoStream = Nothing
        End If

        Environment.Input = KeyboardInput
    End Sub

    ''' <summary>
    ''' Rewinds DemoStream and returns its whole content, seed included, from one Read call; it
    ''' needs a stream still held, which after StopDemo means a recording.
    ''' </summary>
    Public Function ExportDemo() As Byte()
        DemoStream.Position = 0

        Dim Output() As Byte

        ReDim Output(DemoStream.Length - 1)
        DemoStream.Read(Output, 0, DemoStream.Length)
        Return Output
    End Function
#End Region

#Region "Debug Menu"
    Private Sub mnuDebugBoards_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles mnuDebugBoards.DropDownItemClicked
        ' Item position equals board index because BuildDebugBoardList adds items in board order.
        Dim BoardNumber As Integer = mnuDebugBoards.DropDownItems.IndexOf(e.ClickedItem)
        Environment.EditorSetBoard(BoardNumber)
    End Sub
#End Region

#Region "View Menu"
    Private Sub mnuView2x_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuView2x.Click
        ' The check state read here is the one after the click toggled it; the window is then
        ' refitted at the new zoom.
        If mnuView2x.Checked Then
            XZoom = 2
            YZoom = 2
        Else
            XZoom = 1
            YZoom = 1
        End If
        UpdateSize()
    End Sub

    Private Sub mnuViewResetSize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuViewResetSize.Click
        ' Resized is normally False here, so the window is fitted to the display size. Setting
        ' ClientSize raises Resize, which sets Resized again, hence the reset afterwards.
        UpdateSize()
        Resized = False
    End Sub

    ''' <summary>
    ''' Speed menu items 0 to 8 map directly to the speed index.
    ''' </summary>
    Private Sub mnuSpeed0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed0.Click
        SetGameSpeed(0)
    End Sub

    Private Sub mnuSpeed1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed1.Click
        SetGameSpeed(1)
    End Sub

    Private Sub mnuSpeed2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed2.Click
        SetGameSpeed(2)
    End Sub

    Private Sub mnuSpeed3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed3.Click
        SetGameSpeed(3)
    End Sub

    Private Sub mnuSpeed4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed4.Click
        SetGameSpeed(4)
    End Sub

    Private Sub mnuSpeed5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed5.Click
        SetGameSpeed(5)
    End Sub

    Private Sub mnuSpeed6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed6.Click
        SetGameSpeed(6)
    End Sub

    Private Sub mnuSpeed7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed7.Click
        SetGameSpeed(7)
    End Sub

    Private Sub mnuSpeed8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSpeed8.Click
        SetGameSpeed(8)
    End Sub

    Private Sub mnuViewBright_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewBright.Click
        ' Applies to the game surface only; the sidebar surface keeps its own mode.
        Video.SetBrightMode(mnuViewBright.Checked)
    End Sub

    Private Sub mnuViewInterpolated_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewInterpolated.Click
        ' Only DirectDraw reads this; the GDI path checks the menu item on every draw.
        If Not DDraw Is Nothing Then DDraw.Interpolation = mnuViewInterpolated.Checked
    End Sub

    Private Sub mnuViewDirectDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewDirectDraw.Click
        SwitchDD()
    End Sub
#End Region

#Region "Options Menu"

    Private Sub mnuOptionsAlerts_Click(sender As Object, e As System.EventArgs) Handles mnuOptionsAlerts.Click
        ' Acts only when checked; unchecking calls nothing.
        If mnuOptionsAlerts.Checked Then Environment.Alerts.Disable()
    End Sub

    Private Sub mnuOptionsSounds_Click(sender As Object, e As EventArgs) Handles mnuOptionsSounds.Click
        ' Checking blanks the water message and empties the water sound; unchecking changes
        ' nothing.
        If mnuOptionsSounds.Checked Then
            With Environment.Parameters
                .WaterMessage = ""
            End With
            With Environment.SoundBank
                .Water = New Byte() {}
            End With
        End If
    End Sub

    Private Sub mnuOptionsSaveSettings_Click(sender As Object, e As EventArgs) Handles mnuOptionsSaveSettings.Click
        SaveUserSettings()
    End Sub
#End Region

#Region "Superspeed Menu Item"
    Private Sub SuperspeedToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuperspeedToolStripMenuItem.Click
        'Set the tick rate to 1 microsecond
        InitTimer(1000000)

        ' InitTimer(1000000) gives a period of CInt(1000000 / 1000000) = 1, and speed 0 is
        ' selected with it.
        SetGameSpeed(0)
    End Sub
#End Region

    ''' <summary>
    ''' Pairs a key with the flag name that KeyDown toggles for it.
    ''' </summary>
    Public Class FlagKey
        Public Key As Keys = Keys.None
        Public Flag As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal NewKey As Keys, ByVal NewFlag As String)
            Key = NewKey
            Flag = NewFlag
        End Sub
    End Class

#Region "Timer"
    ''' <summary>
    ''' Replaces the game timer. The old timer's handler is removed before it is dropped so it can
    ''' no longer call Tick, and the new timer gets a period of CInt(1000000 / TPS); for example,
    ''' 71.2 gives 14045.
    ''' </summary>
    Private Sub InitTimer(TPS As Double)
        'Destroy the GameTimer object host
        If Not GameTimer Is Nothing Then
            RemoveHandler GameTimer.Tick, AddressOf GameTimerTick
            GameTimer = Nothing
        End If

        'Initialise the game timer
        GameTimer = New Roton.Timer(CInt(1000000 / TPS))

        'Execute game timer requests
        AddHandler GameTimer.Tick, AddressOf GameTimerTick
    End Sub

    Private Sub GameForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The game timer must exist before tmrTick is enabled, because the tmrTick handler calls
        ' GameTimer.Proc.
        InitTimer(71.2)

        'Start the timer
        tmrTick.Enabled = True

        If mnuViewAutoMaximize.Checked Then Me.WindowState = FormWindowState.Maximized

        ' DirectDraw is set up from the saved menu state only once the form is shown.
        SwitchDD()
    End Sub

    Private Sub tmrTick_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrTick.Tick
        GameTimer.Proc()
    End Sub

#End Region

#Region "Resizing"

    Private Sub GameForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = My.Resources.Lyon
    End Sub

    'Resize handler
    Private Sub GameForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Reset and 2x are available only in the normal window state, the only state in which
        ' UpdateSize changes the client size.
        mnuViewResetSize.Enabled = (WindowState = FormWindowState.Normal)
        mnuView2x.Enabled = (WindowState = FormWindowState.Normal)

        ' Marks the size as set by the user or by the window state, so UpdateSize repaints without
        ' refitting.
        Resized = True
        UpdateSize()
    End Sub

    'Fit the window to the display times the zoom; a resize by hand or by the window state is only repainted
    Private Sub UpdateSize()
        Dim FitWindow As Boolean = Not Resized
        Resized = False
        If Buffer Is Nothing Then Exit Sub 'Resize fires before the buffer exists

        If HideSideBar Then
            ' With the sidebar hidden, the window fits the scaled game bitmap alone.
            DisplaySize = New Size(Video.Bitmap.Width * XScale, Video.Bitmap.Height * YScale)
        Else
            DisplaySize = Buffer.Size
        End If

        ' Only a normal window is refitted; for example, a 1120 by 350 display at 2x zoom gives a
        ' 2240 by 700 client area.
        If FitWindow AndAlso WindowState = FormWindowState.Normal Then
            Me.ClientSize = New Size(DisplaySize.Width * XZoom, DisplaySize.Height * YZoom)
        End If
        Me.Invalidate()
    End Sub

#End Region
End Class
