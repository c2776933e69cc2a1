'Stand-in for the Roton engine's text-mode video: board cells seen through a camera, screen cells drawn over them.
Imports System.Drawing.Imaging

Public Class VideoGDI
    Public Bitmap As Bitmap
    Public ViewWidth As Integer
    Public ViewHeight As Integer

    Private Shared ReadOnly Palette As Integer() = {&HFF000000, &HFF0000AA, &HFF00AA00, &HFF00AAAA, &HFFAA0000, &HFFAA00AA, &HFFAA5500, &HFFAAAAAA,
        &HFF555555, &HFF5555FF, &HFF55FF55, &HFF55FFFF, &HFFFF5555, &HFFFF55FF, &HFFFFFF55, &HFFFFFFFF}
    Private Font As Byte()
    Private GlyphHeight As Integer
    Private Cells(-1, -1) As AnsiChar
    Private Overlay(-1, -1) As AnsiChar?
    Private CameraX As Integer
    Private CameraY As Integer
    Private Bright As Boolean

    Public Sub SetFont(ByVal NewFont As Byte())
        Font = NewFont
        GlyphHeight = Font.Length \ 256
    End Sub

    'Board cells held
    Public Sub SetSize(ByVal Width As Integer, ByVal Height As Integer)
        ReDim Cells(Width - 1, Height - 1)
        SetCamera(CameraX, CameraY)
    End Sub

    'Screen cells shown
    Public Sub SetViewport(ByVal Width As Integer, ByVal Height As Integer)
        ViewWidth = Width
        ViewHeight = Height
        ReDim Overlay(Width - 1, Height - 1)
        Bitmap = New Bitmap(Width * 8, Height * GlyphHeight, PixelFormat.Format32bppArgb)
    End Sub

    Public Sub SetCamera(ByVal X As Integer, ByVal Y As Integer)
        CameraX = Math.Max(0, Math.Min(X, Cells.GetLength(0) - ViewWidth))
        CameraY = Math.Max(0, Math.Min(Y, Cells.GetLength(1) - ViewHeight))
    End Sub

    'Bit 7 of a colour: bright background when set, else ignored
    Public Sub SetBrightMode(ByVal Enabled As Boolean)
        Bright = Enabled
    End Sub

    Public Sub Plot(ByVal X As Integer, ByVal Y As Integer, ByVal C As AnsiChar)
        Cells(X, Y) = C
    End Sub

    Public Sub PlotOverlay(ByVal X As Integer, ByVal Y As Integer, ByVal C As AnsiChar)
        Overlay(X, Y) = C
    End Sub

    Public Sub WriteOverlay(ByVal X As Integer, ByVal Y As Integer, ByVal Text As String, ByVal Color As Integer)
        For I As Integer = 0 To Text.Length - 1
            If X + I < ViewWidth Then Overlay(X + I, Y) = New AnsiChar(AscW(Text(I)), Color)
        Next I
    End Sub

    'Shows the board cells again in rows Top to Bottom
    Friend Sub ClearOverlay(ByVal Top As Integer, ByVal Bottom As Integer)
        For Y As Integer = Top To Bottom
            For X As Integer = 0 To ViewWidth - 1
                Overlay(X, Y) = Nothing
            Next X
        Next Y
    End Sub

    'Paints the cells into the bitmap
    Public Sub Update()
        Dim Width As Integer = Bitmap.Width
        Dim Pixels(Width * Bitmap.Height - 1) As Integer
        For Y As Integer = 0 To ViewHeight - 1
            For X As Integer = 0 To ViewWidth - 1
                Dim C As New AnsiChar(0, 0)
                If Overlay(X, Y).HasValue Then
                    C = Overlay(X, Y).Value
                ElseIf X + CameraX < Cells.GetLength(0) AndAlso Y + CameraY < Cells.GetLength(1) Then
                    C = Cells(X + CameraX, Y + CameraY)
                End If
                Dim Back As Integer = (C.Color >> 4) And 7
                If Bright AndAlso (C.Color And &H80) <> 0 Then Back += 8
                For Row As Integer = 0 To GlyphHeight - 1
                    Dim Bits As Integer = Font((C.Char And 255) * GlyphHeight + Row)
                    For Column As Integer = 0 To 7
                        Dim Lit As Boolean = (Bits And (&H80 >> Column)) <> 0
                        Pixels((Y * GlyphHeight + Row) * Width + X * 8 + Column) = Palette(If(Lit, C.Color And 15, Back))
                    Next Column
                Next Row
            Next X
        Next Y
        Dim Data As BitmapData = Bitmap.LockBits(New Rectangle(Point.Empty, Bitmap.Size), ImageLockMode.WriteOnly, PixelFormat.Format32bppArgb)
        Runtime.InteropServices.Marshal.Copy(Pixels, 0, Data.Scan0, Pixels.Length)
        Bitmap.UnlockBits(Data)
    End Sub
End Class

'Shows a message on the bottom row of the view for a few seconds
Public Class MessengerVideo
    Private Video As VideoGDI
    Private Parameters As Parameters
    Private Shown As New Stopwatch

    Public Sub New(ByVal Video As VideoGDI, ByVal Parameters As Parameters)
        Me.Video = Video
        Me.Parameters = Parameters
    End Sub

    Friend Sub Show(ByVal Message As String)
        Message = " " & Message & " "
        Video.ClearOverlay(Parameters.ViewHeight - 1, Parameters.ViewHeight - 1)
        Video.WriteOverlay(Math.Max(0, (Parameters.ViewWidth - Message.Length) \ 2), Parameters.ViewHeight - 1, Message, &HE)
        Shown.Restart()
    End Sub

    'Takes the message away once its time is up
    Friend Sub Update()
        If Shown.ElapsedMilliseconds > 3000 Then
            Video.ClearOverlay(Parameters.ViewHeight - 1, Parameters.ViewHeight - 1)
            Shown.Reset()
        End If
    End Sub
End Class

'Shows lines of text in a box over the view until a key is pressed
Public Class ScrollVideo
    Private Video As VideoGDI
    Friend Open As Boolean

    Public Sub New(ByVal Video As VideoGDI)
        Me.Video = Video
    End Sub

    Friend Sub Show(ByVal Lines As String())
        For Y As Integer = 2 To Video.ViewHeight - 3
            Dim Line As String = ""
            If Y - 3 >= 0 AndAlso Y - 3 < Lines.Length Then Line = Lines(Y - 3)
            Video.WriteOverlay(5, Y, " " & Line.PadRight(Video.ViewWidth - 12).Substring(0, Video.ViewWidth - 12) & " ", &H1F)
        Next Y
        Open = True
    End Sub

    Friend Sub Close()
        Video.ClearOverlay(2, Video.ViewHeight - 3)
        Open = False
    End Sub
End Class
