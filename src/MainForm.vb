Public Class MainForm
    Public ActiveEnvironment As Roton.Environment 'Environment of the game window that has focus

    'Menu mnemonics take Alt, as on Windows: under Mono a letter typed into a game would open a menu
    Protected Overrides Function ProcessMnemonic(ByVal charCode As Char) As Boolean
        Return Control.ModifierKeys = Keys.Alt AndAlso MyBase.ProcessMnemonic(charCode)
    End Function

#Region "File Menu"
    Private Sub mnuFileOpen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuFileOpen.Click
        Dim OpenDialog As New OpenFileDialog
        With OpenDialog
            .Filter = "ZZT worlds|*.zzt"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                OpenWorld(.FileName)
            End If
        End With
        OpenDialog.Dispose()
    End Sub

    'Open a world file in a new game window
    Public Function OpenWorld(ByVal FileName As String) As GameForm
        Dim Game As New GameForm(New Roton.Environment(IO.File.ReadAllBytes(FileName)), My.Resources.Font)
        Game.MdiParent = Me
        Game.Show()

        'Mono lays out a child that maximized itself while being shown only once its state is set again
        If Game.WindowState = FormWindowState.Maximized Then
            Game.WindowState = FormWindowState.Normal
            Game.WindowState = FormWindowState.Maximized
        End If
        Return Game
    End Function
#End Region

#Region "Demo Menu"
    Private Function ActiveGame() As GameForm
        Return TryCast(Me.ActiveMdiChild, GameForm)
    End Function

    Private Sub mnuDemoRecord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDemoRecord.Click
        If Not ActiveGame() Is Nothing Then ActiveGame.RecordDemo()
    End Sub

    Private Sub mnuDemoStop_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDemoStop.Click
        If Not ActiveGame() Is Nothing Then ActiveGame.StopDemo()
    End Sub

    Private Sub mnuDemoSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDemoSave.Click
        If ActiveGame() Is Nothing Then Exit Sub
        Dim SaveDialog As New SaveFileDialog
        With SaveDialog
            .Filter = "Demos|*.dem"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                IO.File.WriteAllBytes(.FileName, ActiveGame.ExportDemo())
            End If
        End With
        SaveDialog.Dispose()
    End Sub

    Private Sub mnuDemoPlay_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuDemoPlay.Click
        If ActiveGame() Is Nothing Then Exit Sub
        Dim OpenDialog As New OpenFileDialog
        With OpenDialog
            .Filter = "Demos|*.dem"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ActiveGame.PlayDemo(New IO.MemoryStream(IO.File.ReadAllBytes(.FileName)))
            End If
        End With
        OpenDialog.Dispose()
    End Sub
#End Region
End Class
