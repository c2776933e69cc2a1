<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GameForm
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
        Me.components = New System.ComponentModel.Container()
        Me.mnuGame = New System.Windows.Forms.MenuStrip()
        Me.mnuView = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewDirectDraw = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewInterpolated = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewAutoMaximize = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuViewBright = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuView2x = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuViewResetSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSpeed8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptions = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsBackground = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsAlerts = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOptionsSounds = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuOptionsSaveSettings = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebug = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDebugBoards = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrTick = New System.Windows.Forms.Timer(Me.components)
        Me.ttip = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuperspeedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuGame.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuGame
        '
        Me.mnuGame.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuView, Me.mnuSpeed, Me.mnuOptions, Me.mnuDebug})
        Me.mnuGame.Location = New System.Drawing.Point(0, 0)
        Me.mnuGame.Name = "mnuGame"
        Me.mnuGame.Size = New System.Drawing.Size(292, 24)
        Me.mnuGame.TabIndex = 0
        Me.mnuGame.Visible = False
        '
        'mnuView
        '
        Me.mnuView.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuViewDirectDraw, Me.mnuViewInterpolated, Me.mnuViewAutoMaximize, Me.ToolStripMenuItem1, Me.mnuViewBright, Me.ToolStripMenuItem2, Me.mnuView2x, Me.mnuViewResetSize})
        Me.mnuView.Name = "mnuView"
        Me.mnuView.Size = New System.Drawing.Size(41, 20)
        Me.mnuView.Text = "&View"
        Me.mnuView.ToolTipText = "Change visual settings."
        '
        'mnuViewDirectDraw
        '
        Me.mnuViewDirectDraw.Checked = True
        Me.mnuViewDirectDraw.CheckOnClick = True
        Me.mnuViewDirectDraw.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewDirectDraw.Name = "mnuViewDirectDraw"
        Me.mnuViewDirectDraw.Size = New System.Drawing.Size(143, 22)
        Me.mnuViewDirectDraw.Text = "&DirectDraw"
        Me.mnuViewDirectDraw.ToolTipText = "Enable DirectDraw. May not allow interpolation."
        '
        'mnuViewInterpolated
        '
        Me.mnuViewInterpolated.Checked = True
        Me.mnuViewInterpolated.CheckOnClick = True
        Me.mnuViewInterpolated.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuViewInterpolated.Name = "mnuViewInterpolated"
        Me.mnuViewInterpolated.Size = New System.Drawing.Size(143, 22)
        Me.mnuViewInterpolated.Text = "&Interpolated"
        Me.mnuViewInterpolated.ToolTipText = "Enable image smoothing."
        '
        'mnuViewAutoMaximize
        '
        Me.mnuViewAutoMaximize.CheckOnClick = True
        Me.mnuViewAutoMaximize.Name = "mnuViewAutoMaximize"
        Me.mnuViewAutoMaximize.Size = New System.Drawing.Size(143, 22)
        Me.mnuViewAutoMaximize.Text = "Auto &Maximize"
        Me.mnuViewAutoMaximize.ToolTipText = "Automatically maximize game windows when opened. You must save options for this t" & _
    "o take effect."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(140, 6)
        '
        'mnuViewBright
        '
        Me.mnuViewBright.CheckOnClick = True
        Me.mnuViewBright.Name = "mnuViewBright"
        Me.mnuViewBright.Size = New System.Drawing.Size(143, 22)
        Me.mnuViewBright.Text = "&Bright Mode"
        Me.mnuViewBright.ToolTipText = "Enable bright background tiles in place of blinking tiles."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(140, 6)
        '
        'mnuView2x
        '
        Me.mnuView2x.CheckOnClick = True
        Me.mnuView2x.Name = "mnuView2x"
        Me.mnuView2x.Size = New System.Drawing.Size(143, 22)
        Me.mnuView2x.Text = "&2x Zoom"
        Me.mnuView2x.ToolTipText = "Enlarge the window to 2x size."
        '
        'mnuViewResetSize
        '
        Me.mnuViewResetSize.Name = "mnuViewResetSize"
        Me.mnuViewResetSize.Size = New System.Drawing.Size(143, 22)
        Me.mnuViewResetSize.Text = "&Reset Size"
        Me.mnuViewResetSize.ToolTipText = "Reset the window size to its normal size."
        '
        'mnuSpeed
        '
        Me.mnuSpeed.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSpeed0, Me.mnuSpeed1, Me.mnuSpeed2, Me.mnuSpeed3, Me.mnuSpeed4, Me.mnuSpeed5, Me.mnuSpeed6, Me.mnuSpeed7, Me.mnuSpeed8, Me.SuperspeedToolStripMenuItem})
        Me.mnuSpeed.Name = "mnuSpeed"
        Me.mnuSpeed.Size = New System.Drawing.Size(75, 20)
        Me.mnuSpeed.Text = "&Gamespeed"
        Me.mnuSpeed.ToolTipText = "Change game speed."
        '
        'mnuSpeed0
        '
        Me.mnuSpeed0.Name = "mnuSpeed0"
        Me.mnuSpeed0.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed0.Text = "&0 (Fastest)"
        '
        'mnuSpeed1
        '
        Me.mnuSpeed1.Name = "mnuSpeed1"
        Me.mnuSpeed1.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed1.Text = "&1"
        '
        'mnuSpeed2
        '
        Me.mnuSpeed2.Name = "mnuSpeed2"
        Me.mnuSpeed2.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed2.Text = "&2"
        '
        'mnuSpeed3
        '
        Me.mnuSpeed3.Name = "mnuSpeed3"
        Me.mnuSpeed3.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed3.Text = "&3"
        '
        'mnuSpeed4
        '
        Me.mnuSpeed4.Name = "mnuSpeed4"
        Me.mnuSpeed4.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed4.Text = "&4 (Normal)"
        '
        'mnuSpeed5
        '
        Me.mnuSpeed5.Name = "mnuSpeed5"
        Me.mnuSpeed5.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed5.Text = "&5"
        '
        'mnuSpeed6
        '
        Me.mnuSpeed6.Name = "mnuSpeed6"
        Me.mnuSpeed6.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed6.Text = "&6"
        '
        'mnuSpeed7
        '
        Me.mnuSpeed7.Name = "mnuSpeed7"
        Me.mnuSpeed7.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed7.Text = "&7"
        '
        'mnuSpeed8
        '
        Me.mnuSpeed8.Name = "mnuSpeed8"
        Me.mnuSpeed8.Size = New System.Drawing.Size(152, 22)
        Me.mnuSpeed8.Text = "&8 (Slowest)"
        '
        'mnuOptions
        '
        Me.mnuOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOptionsBackground, Me.mnuOptionsAlerts, Me.mnuOptionsSounds, Me.ToolStripMenuItem3, Me.mnuOptionsSaveSettings})
        Me.mnuOptions.Name = "mnuOptions"
        Me.mnuOptions.Size = New System.Drawing.Size(56, 20)
        Me.mnuOptions.Text = "&Options"
        Me.mnuOptions.ToolTipText = "Change options. You can save your preferences here."
        '
        'mnuOptionsBackground
        '
        Me.mnuOptionsBackground.Checked = True
        Me.mnuOptionsBackground.CheckOnClick = True
        Me.mnuOptionsBackground.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mnuOptionsBackground.Name = "mnuOptionsBackground"
        Me.mnuOptionsBackground.Size = New System.Drawing.Size(194, 22)
        Me.mnuOptionsBackground.Text = "Run in &Background"
        Me.mnuOptionsBackground.ToolTipText = "Allow running this world when not focused."
        '
        'mnuOptionsAlerts
        '
        Me.mnuOptionsAlerts.CheckOnClick = True
        Me.mnuOptionsAlerts.Name = "mnuOptionsAlerts"
        Me.mnuOptionsAlerts.Size = New System.Drawing.Size(194, 22)
        Me.mnuOptionsAlerts.Text = "Disable &Alerts"
        Me.mnuOptionsAlerts.ToolTipText = "Disable built-in one-off messages such as ""can't shoot in this place"", etc."
        '
        'mnuOptionsSounds
        '
        Me.mnuOptionsSounds.CheckOnClick = True
        Me.mnuOptionsSounds.Name = "mnuOptionsSounds"
        Me.mnuOptionsSounds.Size = New System.Drawing.Size(194, 22)
        Me.mnuOptionsSounds.Text = "Disable Annoying &Sounds"
        Me.mnuOptionsSounds.ToolTipText = "Disable water sound effect."
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(191, 6)
        '
        'mnuOptionsSaveSettings
        '
        Me.mnuOptionsSaveSettings.Name = "mnuOptionsSaveSettings"
        Me.mnuOptionsSaveSettings.Size = New System.Drawing.Size(194, 22)
        Me.mnuOptionsSaveSettings.Text = "&Save All Settings"
        Me.mnuOptionsSaveSettings.ToolTipText = "Save settings. They will save for this user only."
        '
        'mnuDebug
        '
        Me.mnuDebug.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDebugBoards})
        Me.mnuDebug.Name = "mnuDebug"
        Me.mnuDebug.Size = New System.Drawing.Size(50, 20)
        Me.mnuDebug.Text = "&Debug"
        Me.mnuDebug.ToolTipText = "Shhh. It's a secret."
        Me.mnuDebug.Visible = False
        '
        'mnuDebugBoards
        '
        Me.mnuDebugBoards.Name = "mnuDebugBoards"
        Me.mnuDebugBoards.Size = New System.Drawing.Size(119, 22)
        Me.mnuDebugBoards.Text = "&Boards..."
        Me.mnuDebugBoards.ToolTipText = "Select a board to warp to."
        '
        'tmrTick
        '
        Me.tmrTick.Interval = 1
        '
        'SuperspeedToolStripMenuItem
        '
        Me.SuperspeedToolStripMenuItem.Name = "SuperspeedToolStripMenuItem"
        Me.SuperspeedToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.SuperspeedToolStripMenuItem.Text = "Superspeed"
        '
        'GameForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(24, Byte), Integer), CType(CType(24, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ClientSize = New System.Drawing.Size(292, 273)
        Me.Controls.Add(Me.mnuGame)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.mnuGame
        Me.Name = "GameForm"
        Me.mnuGame.ResumeLayout(False)
        Me.mnuGame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents mnuGame As System.Windows.Forms.MenuStrip
    Friend WithEvents mnuSpeed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuSpeed8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuView2x As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewInterpolated As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsBackground As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewResetSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrTick As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewDirectDraw As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebug As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDebugBoards As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuViewBright As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsSaveSettings As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuOptionsAlerts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptionsSounds As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuViewAutoMaximize As ToolStripMenuItem
    Friend WithEvents ttip As ToolTip
    Friend WithEvents SuperspeedToolStripMenuItem As ToolStripMenuItem
End Class
