<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.butClose = New System.Windows.Forms.Button()
        Me.butMinimize = New System.Windows.Forms.Button()
        Me.tmrGetNotes = New System.Windows.Forms.Timer(Me.components)
        Me.butQuit = New System.Windows.Forms.Button()
        Me.butScrollDown = New System.Windows.Forms.Button()
        Me.butScrollUp = New System.Windows.Forms.Button()
        Me.lblConsole = New System.Windows.Forms.Label()
        Me.tmrUpdateConsole = New System.Windows.Forms.Timer(Me.components)
        Me.butSettings = New System.Windows.Forms.Button()
        Me.pbProgressBack = New System.Windows.Forms.PictureBox()
        Me.pbProgressFore = New System.Windows.Forms.PictureBox()
        Me.tmrProgressBar = New System.Windows.Forms.Timer(Me.components)
        Me.butPlay = New System.Windows.Forms.Button()
        Me.butScrollBar = New System.Windows.Forms.Button()
        Me.tmrScrolling = New System.Windows.Forms.Timer(Me.components)
        Me.butMusic = New System.Windows.Forms.Button()
        Me.tmrTorrent = New System.Windows.Forms.Timer(Me.components)
        Me.rtNotes = New System.Windows.Forms.RichTextBox()
        Me.linkAdvanced = New System.Windows.Forms.LinkLabel()
        Me.tmrWebSeeds = New System.Windows.Forms.Timer(Me.components)
        CType(Me.pbProgressBack, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbProgressFore, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'butClose
        '
        Me.butClose.BackColor = System.Drawing.Color.Transparent
        Me.butClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butClose.FlatAppearance.BorderSize = 0
        Me.butClose.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butClose.ForeColor = System.Drawing.Color.Transparent
        Me.butClose.Location = New System.Drawing.Point(652, 1)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(11, 10)
        Me.butClose.TabIndex = 0
        Me.butClose.UseVisualStyleBackColor = False
        '
        'butMinimize
        '
        Me.butMinimize.BackColor = System.Drawing.Color.Transparent
        Me.butMinimize.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butMinimize.FlatAppearance.BorderSize = 0
        Me.butMinimize.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butMinimize.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butMinimize.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butMinimize.ForeColor = System.Drawing.Color.Transparent
        Me.butMinimize.Location = New System.Drawing.Point(641, 1)
        Me.butMinimize.Name = "butMinimize"
        Me.butMinimize.Size = New System.Drawing.Size(11, 10)
        Me.butMinimize.TabIndex = 1
        Me.butMinimize.UseVisualStyleBackColor = False
        '
        'tmrGetNotes
        '
        Me.tmrGetNotes.Enabled = True
        Me.tmrGetNotes.Interval = 250
        '
        'butQuit
        '
        Me.butQuit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butQuit.BackColor = System.Drawing.Color.Transparent
        Me.butQuit.BackgroundImage = My.Resources.Resources.QuitMoOff
        Me.butQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butQuit.FlatAppearance.BorderSize = 0
        Me.butQuit.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butQuit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butQuit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butQuit.ForeColor = System.Drawing.Color.Transparent
        Me.butQuit.Location = New System.Drawing.Point(185, 431)
        Me.butQuit.Name = "butQuit"
        Me.butQuit.Size = New System.Drawing.Size(94, 44)
        Me.butQuit.TabIndex = 3
        Me.butQuit.UseVisualStyleBackColor = False
        '
        'butScrollDown
        '
        Me.butScrollDown.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butScrollDown.BackColor = System.Drawing.Color.Transparent
        Me.butScrollDown.BackgroundImage = My.Resources.Resources.ScrollBarDownMoOff
        Me.butScrollDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butScrollDown.FlatAppearance.BorderSize = 0
        Me.butScrollDown.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butScrollDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butScrollDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butScrollDown.ForeColor = System.Drawing.Color.Transparent
        Me.butScrollDown.Location = New System.Drawing.Point(420, 384)
        Me.butScrollDown.Name = "butScrollDown"
        Me.butScrollDown.Size = New System.Drawing.Size(11, 23)
        Me.butScrollDown.TabIndex = 5
        Me.butScrollDown.UseVisualStyleBackColor = False
        '
        'butScrollUp
        '
        Me.butScrollUp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butScrollUp.BackColor = System.Drawing.Color.Transparent
        Me.butScrollUp.BackgroundImage = My.Resources.Resources.ScrollBarUpMoOff
        Me.butScrollUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butScrollUp.FlatAppearance.BorderSize = 0
        Me.butScrollUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butScrollUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butScrollUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butScrollUp.ForeColor = System.Drawing.Color.Transparent
        Me.butScrollUp.Location = New System.Drawing.Point(420, 116)
        Me.butScrollUp.Name = "butScrollUp"
        Me.butScrollUp.Size = New System.Drawing.Size(11, 23)
        Me.butScrollUp.TabIndex = 6
        Me.butScrollUp.UseVisualStyleBackColor = False
        '
        'lblConsole
        '
        Me.lblConsole.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblConsole.BackColor = System.Drawing.Color.Transparent
        Me.lblConsole.ForeColor = System.Drawing.Color.White
        Me.lblConsole.Location = New System.Drawing.Point(456, 209)
        Me.lblConsole.Name = "lblConsole"
        Me.lblConsole.Size = New System.Drawing.Size(174, 172)
        Me.lblConsole.TabIndex = 7
        Me.lblConsole.Text = "Scanning..."
        Me.lblConsole.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'tmrUpdateConsole
        '
        Me.tmrUpdateConsole.Enabled = True
        Me.tmrUpdateConsole.Interval = 200
        '
        'butSettings
        '
        Me.butSettings.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butSettings.BackColor = System.Drawing.Color.Transparent
        Me.butSettings.BackgroundImage = My.Resources.Resources.OptionsMoOff
        Me.butSettings.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butSettings.FlatAppearance.BorderSize = 0
        Me.butSettings.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butSettings.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butSettings.ForeColor = System.Drawing.Color.Transparent
        Me.butSettings.Location = New System.Drawing.Point(300, 448)
        Me.butSettings.Name = "butSettings"
        Me.butSettings.Size = New System.Drawing.Size(94, 26)
        Me.butSettings.TabIndex = 9
        Me.butSettings.UseVisualStyleBackColor = False
        '
        'pbProgressBack
        '
        Me.pbProgressBack.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pbProgressBack.BackgroundImage = My.Resources.Resources.MeterEmpty
        Me.pbProgressBack.Location = New System.Drawing.Point(452, 380)
        Me.pbProgressBack.Name = "pbProgressBack"
        Me.pbProgressBack.Size = New System.Drawing.Size(178, 20)
        Me.pbProgressBack.TabIndex = 10
        Me.pbProgressBack.TabStop = False
        Me.pbProgressBack.Visible = False
        '
        'pbProgressFore
        '
        Me.pbProgressFore.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.pbProgressFore.BackgroundImage = My.Resources.Resources.MeterFull
        Me.pbProgressFore.Location = New System.Drawing.Point(452, 380)
        Me.pbProgressFore.Name = "pbProgressFore"
        Me.pbProgressFore.Size = New System.Drawing.Size(114, 20)
        Me.pbProgressFore.TabIndex = 11
        Me.pbProgressFore.TabStop = False
        Me.pbProgressFore.Visible = False
        '
        'tmrProgressBar
        '
        Me.tmrProgressBar.Enabled = True
        Me.tmrProgressBar.Interval = 1000
        '
        'butPlay
        '
        Me.butPlay.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butPlay.BackColor = System.Drawing.Color.Transparent
        Me.butPlay.BackgroundImage = My.Resources.Resources.PlayDisabled
        Me.butPlay.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butPlay.FlatAppearance.BorderSize = 0
        Me.butPlay.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butPlay.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butPlay.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butPlay.ForeColor = System.Drawing.Color.Transparent
        Me.butPlay.Location = New System.Drawing.Point(414, 430)
        Me.butPlay.Name = "butPlay"
        Me.butPlay.Size = New System.Drawing.Size(94, 44)
        Me.butPlay.TabIndex = 12
        Me.butPlay.UseVisualStyleBackColor = False
        '
        'butScrollBar
        '
        Me.butScrollBar.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butScrollBar.BackColor = System.Drawing.Color.Transparent
        Me.butScrollBar.BackgroundImage = My.Resources.Resources.ScrollBarSliderMoOff
        Me.butScrollBar.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butScrollBar.FlatAppearance.BorderSize = 0
        Me.butScrollBar.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.butScrollBar.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.butScrollBar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butScrollBar.ForeColor = System.Drawing.Color.Transparent
        Me.butScrollBar.Location = New System.Drawing.Point(420, 140)
        Me.butScrollBar.Name = "butScrollBar"
        Me.butScrollBar.Size = New System.Drawing.Size(11, 46)
        Me.butScrollBar.TabIndex = 13
        Me.butScrollBar.UseVisualStyleBackColor = False
        '
        'tmrScrolling
        '
        Me.tmrScrolling.Interval = 10
        '
        'butMusic
        '
        Me.butMusic.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butMusic.BackgroundImage = My.Resources.Resources.MusicPlayMoOff
        Me.butMusic.Cursor = System.Windows.Forms.Cursors.Hand
        Me.butMusic.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.butMusic.FlatAppearance.BorderSize = 0
        Me.butMusic.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Black
        Me.butMusic.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Black
        Me.butMusic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.butMusic.Location = New System.Drawing.Point(618, 78)
        Me.butMusic.Name = "butMusic"
        Me.butMusic.Size = New System.Drawing.Size(12, 11)
        Me.butMusic.TabIndex = 14
        Me.butMusic.UseVisualStyleBackColor = True
        '
        'tmrTorrent
        '
        Me.tmrTorrent.Interval = 1000
        '
        'rtNotes
        '
        Me.rtNotes.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.rtNotes.BackColor = System.Drawing.Color.FromArgb(CType(CType(161, Byte), Integer), CType(CType(146, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.rtNotes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtNotes.Cursor = System.Windows.Forms.Cursors.Default
        Me.rtNotes.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtNotes.ForeColor = System.Drawing.Color.Black
        Me.rtNotes.Location = New System.Drawing.Point(48, 126)
        Me.rtNotes.Name = "rtNotes"
        Me.rtNotes.ReadOnly = True
        Me.rtNotes.RightMargin = 350
        Me.rtNotes.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.rtNotes.ShortcutsEnabled = False
        Me.rtNotes.Size = New System.Drawing.Size(357, 271)
        Me.rtNotes.TabIndex = 2
        Me.rtNotes.Text = "Loading..."
        '
        'linkAdvanced
        '
        Me.linkAdvanced.ActiveLinkColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.linkAdvanced.AutoSize = True
        Me.linkAdvanced.BackColor = System.Drawing.Color.Transparent
        Me.linkAdvanced.LinkColor = System.Drawing.Color.Olive
        Me.linkAdvanced.Location = New System.Drawing.Point(45, 431)
        Me.linkAdvanced.Name = "linkAdvanced"
        Me.linkAdvanced.Size = New System.Drawing.Size(111, 13)
        Me.linkAdvanced.TabIndex = 16
        Me.linkAdvanced.TabStop = True
        Me.linkAdvanced.Text = "Advanced Information"
        Me.linkAdvanced.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.linkAdvanced.Visible = False
        Me.linkAdvanced.VisitedLinkColor = System.Drawing.Color.Olive
        '
        'tmrWebSeeds
        '
        Me.tmrWebSeeds.Interval = 15000
        '
        'frmMain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(103, Byte), Integer), CType(CType(93, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.BackgroundImage = My.Resources.Resources.background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(686, 493)
        Me.ControlBox = False
        Me.Controls.Add(Me.linkAdvanced)
        Me.Controls.Add(Me.pbProgressFore)
        Me.Controls.Add(Me.butMusic)
        Me.Controls.Add(Me.butScrollBar)
        Me.Controls.Add(Me.butPlay)
        Me.Controls.Add(Me.pbProgressBack)
        Me.Controls.Add(Me.butSettings)
        Me.Controls.Add(Me.lblConsole)
        Me.Controls.Add(Me.butScrollUp)
        Me.Controls.Add(Me.butScrollDown)
        Me.Controls.Add(Me.butQuit)
        Me.Controls.Add(Me.butMinimize)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.rtNotes)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(686, 493)
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mortal Online Launcher"
        Me.TransparencyKey = System.Drawing.Color.Fuchsia
        CType(Me.pbProgressBack, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbProgressFore, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents butMinimize As System.Windows.Forms.Button
    Friend WithEvents tmrGetNotes As System.Windows.Forms.Timer
    Friend WithEvents butQuit As System.Windows.Forms.Button
    Friend WithEvents butScrollDown As System.Windows.Forms.Button
    Friend WithEvents butScrollUp As System.Windows.Forms.Button
    Friend WithEvents lblConsole As System.Windows.Forms.Label
    Friend WithEvents tmrUpdateConsole As System.Windows.Forms.Timer
    Friend WithEvents butSettings As System.Windows.Forms.Button
    Friend WithEvents pbProgressBack As System.Windows.Forms.PictureBox
    Friend WithEvents tmrProgressBar As System.Windows.Forms.Timer
    Friend WithEvents pbProgressFore As System.Windows.Forms.PictureBox
    Friend WithEvents butPlay As System.Windows.Forms.Button
    Friend WithEvents butScrollBar As System.Windows.Forms.Button
    Friend WithEvents tmrScrolling As System.Windows.Forms.Timer
    Friend WithEvents butMusic As System.Windows.Forms.Button
    Friend WithEvents tmrTorrent As System.Windows.Forms.Timer
    Public WithEvents rtNotes As System.Windows.Forms.RichTextBox
    Friend WithEvents linkAdvanced As System.Windows.Forms.LinkLabel
    Friend WithEvents tmrWebSeeds As System.Windows.Forms.Timer

End Class
