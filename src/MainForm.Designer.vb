<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnuMain = New System.Windows.Forms.MenuStrip()
        Me.mnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDemo = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDemoRecord = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDemoStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDemoSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDemoPlay = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuMain
        '
        Me.mnuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFile, Me.mnuDemo})
        Me.mnuMain.Name = "mnuMain"
        '
        'mnuFile
        '
        Me.mnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuFileOpen})
        Me.mnuFile.Name = "mnuFile"
        Me.mnuFile.Text = "&File"
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Name = "mnuFileOpen"
        Me.mnuFileOpen.Text = "&Open World..."
        '
        'mnuDemo
        '
        Me.mnuDemo.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDemoRecord, Me.mnuDemoStop, Me.mnuDemoSave, Me.mnuDemoPlay})
        Me.mnuDemo.Name = "mnuDemo"
        Me.mnuDemo.Text = "&Demo"
        '
        'mnuDemoRecord
        '
        Me.mnuDemoRecord.Name = "mnuDemoRecord"
        Me.mnuDemoRecord.Text = "&Record"
        '
        'mnuDemoStop
        '
        Me.mnuDemoStop.Name = "mnuDemoStop"
        Me.mnuDemoStop.Text = "S&top"
        '
        'mnuDemoSave
        '
        Me.mnuDemoSave.Name = "mnuDemoSave"
        Me.mnuDemoSave.Text = "&Save..."
        '
        'mnuDemoPlay
        '
        Me.mnuDemoPlay.Name = "mnuDemoPlay"
        Me.mnuDemoPlay.Text = "&Play..."
        '
        'MainForm
        '
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.mnuMain)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.mnuMain
        Me.Name = "MainForm"
        Me.Text = "Lyon"
        Me.mnuMain.ResumeLayout(False)
        Me.mnuMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuMain As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDemo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDemoRecord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDemoStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDemoSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDemoPlay As System.Windows.Forms.ToolStripMenuItem
End Class
