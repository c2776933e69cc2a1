'Stand-ins for the devices that the Roton engine drives on Windows and that Mono lacks:
'the DirectX 9 audio device, which makes no sound, and the DirectDraw renderer, which draws with GDI.
Imports System.Drawing.Drawing2D

Public Class AudioDirectX9
    Private SoundEffects As New Dictionary(Of Integer, IO.Stream)
    Public Played As New List(Of Byte()) 'What the engine asked to play

    Public Sub New(ByVal Owner As Form)
    End Sub

    Public Sub LoadSoundEffectStream(ByVal Index As Integer, ByVal Source As IO.Stream)
        SoundEffects(Index) = Source
    End Sub

    Public Sub Play(ByVal Sound As Byte())
        Played.Add(Sound)
    End Sub

    'Nothing is playing
    Public Sub [Stop]()
    End Sub
End Class

Public Class DirectDrawEngine
    Public Interpolation As Boolean = True

    Private Owner As Form

    Public Sub New(ByVal Owner As Form, ByVal FullScreen As Boolean)
        Me.Owner = Owner
    End Sub

    Public Sub Update(ByVal Source As Bitmap, ByVal Target As Rectangle)
        Using Graphics As Graphics = Graphics.FromHwnd(Owner.Handle)
            Graphics.PixelOffsetMode = PixelOffsetMode.Half
            Graphics.InterpolationMode = If(Interpolation, InterpolationMode.Bilinear, InterpolationMode.NearestNeighbor)
            Graphics.DrawImage(Source, Target)
        End Using
    End Sub

    Public Sub Resized()
        Using Graphics As Graphics = Graphics.FromHwnd(Owner.Handle)
            Graphics.Clear(Color.Black)
        End Using
    End Sub
End Class
