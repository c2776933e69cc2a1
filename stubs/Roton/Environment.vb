'Stand-in for the Roton game engine: loads a ZZT world, shows its title screen and lets the player walk its boards.
Public Class Environment
    Public Event UpdateStatus(ByVal W As World)
    Public Event RedrawStatus()
    Public Event QuitGame()
    Public Event QuitZZT()
    Public Event EnterCheat()
    Public Event BoardChanged(ByVal B As Board)
    Public Event WorldChanged(ByVal W As World)
    Public Event SetGameSpeed()

    Public Audio As AudioDirectX9
    Public Video As VideoGDI
    Public Input As Input
    Public Messenger As MessengerVideo
    Public Scroll As ScrollVideo
    Public Parameters As New Parameters
    Public State As New State
    Public World As World
    Public Boards As List(Of Board)
    Public Cache As New Cache
    Public Alerts As New Alerts
    Public SoundBank As New SoundBank
    Public RNGSeed As Integer

    'Character of each element id; text (47 and up) shows its colour byte
    Private Shared ReadOnly Glyphs As Integer() = {32, 32, 32, 32, 2, 132, 157, 4, 12, 10, 232, 240, 250, 11, 127, 47, 47, 92, 248, 176,
        176, 219, 178, 177, 254, 18, 29, 178, 32, 206, 60, 206, 42, 205, 153, 5, 2, 42, 94, 24, 16, 234, 227, 186, 233, 79, 32, 0, 0, 0, 0, 0, 0, 0}
    Private Const TextElement As Integer = 47

    Private Data As Byte() 'The world file, for reloading
    Private StartBoard As Integer
    Private BoardIndex As Integer
    Private Started As Boolean
    Private TickCount As Integer
    Private SkipKey As Boolean 'The key that answered the front end's prompt is not a move
    Private Clock As Stopwatch = Stopwatch.StartNew()

    Public Sub New(ByVal WorldData As Byte())
        Data = WorldData
        Load()
    End Sub

    Public ReadOnly Property CurrentBoard As Board
        Get
            Return Boards(BoardIndex)
        End Get
    End Property

    Public ReadOnly Property PlayerX As Integer
        Get
            Return CurrentBoard.PlayerX
        End Get
    End Property

    Public ReadOnly Property PlayerY As Integer
        Get
            Return CurrentBoard.PlayerY
        End Get
    End Property

    'Reads the world header and every board
    Private Sub Load()
        Dim Reader As New IO.BinaryReader(New IO.MemoryStream(Data))
        Reader.ReadInt16() 'World type
        Dim BoardCount As Integer = Reader.ReadInt16() + 1
        World = New World
        With World
            .Ammo = Reader.ReadInt16()
            .Gems = Reader.ReadInt16()
            For I As Integer = 0 To 6
                .Keys(I) = Reader.ReadByte() <> 0
            Next I
            .Health = Reader.ReadInt16()
            StartBoard = Reader.ReadInt16()
            .Torches = Reader.ReadInt16()
            .TorchCycles = Reader.ReadInt16()
            Reader.ReadBytes(4) 'Energy cycles, unused
            .Score = Reader.ReadInt16()
            .Name = ReadString(Reader, 20)
            For I As Integer = 1 To 10
                Dim Flag As String = ReadString(Reader, 20)
                If Flag <> "" Then .Flags.Add(Flag)
            Next I
            .TimePassed = Reader.ReadInt16()
        End With

        Reader.BaseStream.Position = 512
        Boards = New List(Of Board)
        For I As Integer = 1 To BoardCount
            Dim Size As Integer = Reader.ReadUInt16()
            Dim Start As Long = Reader.BaseStream.Position
            Dim B As New Board With {.Name = ReadString(Reader, 50)}
            Dim Tile As Integer = 0
            Do While Tile < 1500
                Dim Count As Integer = Reader.ReadByte()
                If Count = 0 Then Count = 256
                Dim Element As Byte = Reader.ReadByte()
                Dim Color As Byte = Reader.ReadByte()
                For J As Integer = 1 To Math.Min(Count, 1500 - Tile)
                    B.Elements(Tile Mod 60, Tile \ 60) = Element
                    B.Colors(Tile Mod 60, Tile \ 60) = Color
                    Tile += 1
                Next J
            Loop
            Reader.ReadBytes(7) 'Max shots, dark, exits, restart on zap
            ReadString(Reader, 58) 'Message
            Reader.ReadBytes(2) 'Enter X and Y
            B.TimeLimit = Reader.ReadInt16()
            Reader.ReadBytes(18) 'Unused, stat count
            ' Only the first stat, read as the player, is kept and the rest are skipped, so
            ' nothing else on a board moves or acts in this stub, unlike a ZZT engine, which runs
            ' every stat each cycle.
            B.PlayerX = Reader.ReadByte() - 1
            B.PlayerY = Reader.ReadByte() - 1
            Boards.Add(B)
            Reader.BaseStream.Position = Start + Size
        Next I
        BoardIndex = 0
    End Sub

    Private Function ReadString(ByVal Reader As IO.BinaryReader, ByVal Room As Integer) As String
        Dim Length As Integer = Reader.ReadByte()
        Return Text.Encoding.ASCII.GetString(Reader.ReadBytes(Room), 0, Math.Min(Length, Room))
    End Function

    'One call a timer tick; True when anything was drawn
    Public Function Execute() As Boolean
        If State.QuitZZT Then Return False
        If Not Started Then
            Started = True
            ShowTitle()
            Return True
        End If
        TickCount += 1
        If TickCount <= State.GameSpeed Then Return False
        TickCount = 0
        Cycle()
        Draw()
        Return True
    End Function

    Private Sub ShowTitle()
        State.PlayerElement.ID = ElementID.Monitor
        BoardIndex = 0
        Video.SetSize(60, 25)
        Draw()
        RaiseEvent WorldChanged(World)
        RaiseEvent BoardChanged(CurrentBoard)
        RaiseEvent RedrawStatus()
        RaiseEvent UpdateStatus(World)
    End Sub

    Private Sub Cycle()
        Dim Key As Keys = Input.ReadKey()
        If SkipKey Then Key = Keys.None
        SkipKey = False
        Dim Cheat As String = Input.Cheat
        Input.Cheat = ""
        ' Only +flag and -flag cheats do anything here; other ZZT cheat words such as AMMO or
        ' HEALTH are ignored, unlike in ZZT.
        If Cheat.Length > 1 Then
            Dim Flag As String = Cheat.Substring(1).ToUpper
            If Cheat(0) = "+"c AndAlso Not FindFlag(Flag) AndAlso World.Flags.Count < Parameters.MaxFlags Then World.Flags.Add(Flag)
            If Cheat(0) = "-"c Then World.Flags.Remove(Flag)
        End If
        Messenger.Update()

        If Scroll.Open Then
            If Key <> Keys.None Then Scroll.Close()
        ElseIf State.PlayerElement.ID = ElementID.Monitor Then
            Select Case Key
                Case Keys.P
                    State.PlayerElement.ID = ElementID.Player
                    EditorSetBoard(StartBoard)
                    RaiseEvent RedrawStatus()
                    RaiseEvent UpdateStatus(World)
                Case Keys.Q
                    SkipKey = True
                    RaiseEvent QuitZZT()
                Case Keys.S
                    RaiseEvent SetGameSpeed()
            End Select
        Else
            PlayCycle(Key)
        End If
    End Sub

    Private Sub PlayCycle(ByVal Key As Keys)
        Select Case Key
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                If Not State.GamePaused Then Move(Key)
            Case Keys.Q, Keys.Escape
                SkipKey = True
                RaiseEvent QuitGame()
            Case Keys.OemQuestion
                SkipKey = True
                RaiseEvent EnterCheat()
            Case Keys.P
                State.GamePaused = Not State.GamePaused
                RaiseEvent RedrawStatus()
                RaiseEvent UpdateStatus(World)
            Case Keys.B
                State.GameQuiet = Not State.GameQuiet
                RaiseEvent UpdateStatus(World)
            Case Keys.T
                ' A torch is spent on any board here, dark or not, whereas ZZT refuses to light
                ' one when the room is not dark.
                If World.Torches > 0 Then
                    World.Torches -= 1
                    World.TorchCycles = 200
                    RaiseEvent UpdateStatus(World)
                ElseIf Alerts.Take("You don't have any torches!") Then
                    Messenger.Show("You don't have any torches!")
                End If
            Case Keys.H
                Scroll.Show(Cache.Help)
        End Select
        If State.GamePaused Then Return

        If World.TorchCycles > 0 Then
            World.TorchCycles -= 1
            RaiseEvent UpdateStatus(World)
        End If
        If CurrentBoard.TimeLimit > 0 AndAlso Clock.ElapsedMilliseconds >= 1000 Then
            Clock.Restart()
            World.TimePassed += 1
            RaiseEvent UpdateStatus(World)
        End If
    End Sub

    'Steps the player onto an empty tile; water and everything else block
    Private Sub Move(ByVal Key As Keys)
        ' Only empty tiles take the player here; items, boulders and passages all block, whereas
        ' ZZT lets the player collect, push or use them.
        Dim B As Board = CurrentBoard
        Dim X As Integer = B.PlayerX - CInt(Key = Keys.Right) + CInt(Key = Keys.Left)
        Dim Y As Integer = B.PlayerY - CInt(Key = Keys.Down) + CInt(Key = Keys.Up)
        If X < 0 OrElse Y < 0 OrElse X >= 60 OrElse Y >= 25 Then Return
        Select Case B.Elements(X, Y)
            Case ElementID.Empty
                B.Elements(X, Y) = B.Elements(B.PlayerX, B.PlayerY)
                B.Colors(X, Y) = B.Colors(B.PlayerX, B.PlayerY)
                B.Elements(B.PlayerX, B.PlayerY) = ElementID.Empty
                B.Colors(B.PlayerX, B.PlayerY) = 0
                B.PlayerX = X
                B.PlayerY = Y
            Case ElementID.Water
                If Parameters.WaterMessage <> "" Then Messenger.Show(Parameters.WaterMessage)
                If SoundBank.Water.Length > 0 AndAlso Not State.GameQuiet Then Audio.Play(SoundBank.Water)
        End Select
    End Sub

    Private Sub Draw()
        Dim B As Board = CurrentBoard
        For X As Integer = 0 To 59
            For Y As Integer = 0 To 24
                Dim Glyph As Integer = Glyphs(B.Elements(X, Y))
                If B.Elements(X, Y) >= TextElement Then
                    Video.Plot(X, Y, New AnsiChar(B.Colors(X, Y), ((B.Elements(X, Y) - 46) Mod 7) * 16 + 15))
                Else
                    Video.Plot(X, Y, New AnsiChar(Glyph, B.Colors(X, Y)))
                End If
            Next Y
        Next X
    End Sub

    'Back to the title screen, the world as the file holds it
    Public Sub ConfirmQuitGame()
        Load()
        State.GamePaused = False
        ShowTitle()
    End Sub

    Public Sub ConfirmQuitZZT()
        State.QuitZZT = True
    End Sub

    Public Function FindFlag(ByVal Name As String) As Boolean
        Return World.Flags.Contains(Name)
    End Function

    Public Sub EditorSetBoard(ByVal Index As Integer)
        BoardIndex = Index
        Clock.Restart()
        RaiseEvent BoardChanged(CurrentBoard)
    End Sub
End Class
