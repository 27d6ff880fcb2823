<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.tabSettings = New System.Windows.Forms.TabControl()
        Me.tpGameSettings = New System.Windows.Forms.TabPage()
        Me.lblPerformanceAlert = New System.Windows.Forms.Label()
        Me.gbDisplay = New System.Windows.Forms.GroupBox()
        Me.lblShadowQuality = New System.Windows.Forms.Label()
        Me.tbShadowQuality = New System.Windows.Forms.TrackBar()
        Me.cbSmoothFramerate = New System.Windows.Forms.CheckBox()
        Me.cbBloomHigh = New System.Windows.Forms.CheckBox()
        Me.tbTextureFiltering = New System.Windows.Forms.TrackBar()
        Me.lblTextureFiltering = New System.Windows.Forms.Label()
        Me.cbVSync = New System.Windows.Forms.CheckBox()
        Me.cbBloom = New System.Windows.Forms.CheckBox()
        Me.cbMotionBlur = New System.Windows.Forms.CheckBox()
        Me.tbResolutionPercent = New System.Windows.Forms.TrackBar()
        Me.lblResolutionPercent = New System.Windows.Forms.Label()
        Me.cbFullScreen = New System.Windows.Forms.CheckBox()
        Me.lblResolution = New System.Windows.Forms.Label()
        Me.cbResolution = New System.Windows.Forms.ComboBox()
        Me.tpLauncherSettings = New System.Windows.Forms.TabPage()
        Me.gbAdvanced = New System.Windows.Forms.GroupBox()
        Me.txtConnections = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblConnections = New System.Windows.Forms.Label()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.gbLimitUpload = New System.Windows.Forms.GroupBox()
        Me.lblLimitUpload = New System.Windows.Forms.Label()
        Me.lblUploadKBs = New System.Windows.Forms.Label()
        Me.txtLimitUpload = New System.Windows.Forms.TextBox()
        Me.chkLimitUpload = New System.Windows.Forms.CheckBox()
        Me.gbLimitDownload = New System.Windows.Forms.GroupBox()
        Me.lblDownloadLimit = New System.Windows.Forms.Label()
        Me.lblDownloadKBs = New System.Windows.Forms.Label()
        Me.txtDownloadLimit = New System.Windows.Forms.TextBox()
        Me.chkLimitDownload = New System.Windows.Forms.CheckBox()
        Me.gbUPnP = New System.Windows.Forms.GroupBox()
        Me.butUPnP = New System.Windows.Forms.Button()
        Me.chkUPnP = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tabSettings.SuspendLayout()
        Me.tpGameSettings.SuspendLayout()
        Me.gbDisplay.SuspendLayout()
        CType(Me.tbShadowQuality, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbTextureFiltering, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbResolutionPercent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpLauncherSettings.SuspendLayout()
        Me.gbAdvanced.SuspendLayout()
        Me.gbLimitUpload.SuspendLayout()
        Me.gbLimitDownload.SuspendLayout()
        Me.gbUPnP.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(426, 254)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'tabSettings
        '
        Me.tabSettings.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabSettings.Controls.Add(Me.tpGameSettings)
        Me.tabSettings.Controls.Add(Me.tpLauncherSettings)
        Me.tabSettings.Location = New System.Drawing.Point(12, 12)
        Me.tabSettings.Name = "tabSettings"
        Me.tabSettings.SelectedIndex = 0
        Me.tabSettings.Size = New System.Drawing.Size(560, 236)
        Me.tabSettings.TabIndex = 9
        '
        'tpGameSettings
        '
        Me.tpGameSettings.Controls.Add(Me.lblPerformanceAlert)
        Me.tpGameSettings.Controls.Add(Me.gbDisplay)
        Me.tpGameSettings.Location = New System.Drawing.Point(4, 22)
        Me.tpGameSettings.Name = "tpGameSettings"
        Me.tpGameSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tpGameSettings.Size = New System.Drawing.Size(552, 210)
        Me.tpGameSettings.TabIndex = 0
        Me.tpGameSettings.Text = "Game Options"
        Me.tpGameSettings.UseVisualStyleBackColor = True
        '
        'lblPerformanceAlert
        '
        Me.lblPerformanceAlert.BackColor = System.Drawing.SystemColors.ControlLight
        Me.lblPerformanceAlert.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPerformanceAlert.Location = New System.Drawing.Point(6, 169)
        Me.lblPerformanceAlert.Name = "lblPerformanceAlert"
        Me.lblPerformanceAlert.Padding = New System.Windows.Forms.Padding(8)
        Me.lblPerformanceAlert.Size = New System.Drawing.Size(540, 31)
        Me.lblPerformanceAlert.TabIndex = 1
        Me.lblPerformanceAlert.Text = "Lowering detail settings may improve game performance at the cost of display and" & _
            "/or audio quality."
        Me.lblPerformanceAlert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbDisplay
        '
        Me.gbDisplay.Controls.Add(Me.lblShadowQuality)
        Me.gbDisplay.Controls.Add(Me.tbShadowQuality)
        Me.gbDisplay.Controls.Add(Me.cbSmoothFramerate)
        Me.gbDisplay.Controls.Add(Me.cbBloomHigh)
        Me.gbDisplay.Controls.Add(Me.tbTextureFiltering)
        Me.gbDisplay.Controls.Add(Me.lblTextureFiltering)
        Me.gbDisplay.Controls.Add(Me.cbVSync)
        Me.gbDisplay.Controls.Add(Me.cbBloom)
        Me.gbDisplay.Controls.Add(Me.cbMotionBlur)
        Me.gbDisplay.Controls.Add(Me.tbResolutionPercent)
        Me.gbDisplay.Controls.Add(Me.lblResolutionPercent)
        Me.gbDisplay.Controls.Add(Me.cbFullScreen)
        Me.gbDisplay.Controls.Add(Me.lblResolution)
        Me.gbDisplay.Controls.Add(Me.cbResolution)
        Me.gbDisplay.Location = New System.Drawing.Point(6, 6)
        Me.gbDisplay.Name = "gbDisplay"
        Me.gbDisplay.Size = New System.Drawing.Size(540, 151)
        Me.gbDisplay.TabIndex = 0
        Me.gbDisplay.TabStop = False
        Me.gbDisplay.Text = "Display"
        '
        'lblShadowQuality
        '
        Me.lblShadowQuality.AutoSize = True
        Me.lblShadowQuality.Location = New System.Drawing.Point(374, 73)
        Me.lblShadowQuality.Name = "lblShadowQuality"
        Me.lblShadowQuality.Size = New System.Drawing.Size(84, 13)
        Me.lblShadowQuality.TabIndex = 12
        Me.lblShadowQuality.Text = "Shadow Quality:"
        '
        'tbShadowQuality
        '
        Me.tbShadowQuality.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tbShadowQuality.LargeChange = 1
        Me.tbShadowQuality.Location = New System.Drawing.Point(377, 89)
        Me.tbShadowQuality.Maximum = 3
        Me.tbShadowQuality.Name = "tbShadowQuality"
        Me.tbShadowQuality.Size = New System.Drawing.Size(157, 45)
        Me.tbShadowQuality.TabIndex = 11
        Me.tbShadowQuality.Value = 2
        '
        'cbSmoothFramerate
        '
        Me.cbSmoothFramerate.AutoSize = True
        Me.cbSmoothFramerate.Location = New System.Drawing.Point(197, 95)
        Me.cbSmoothFramerate.Name = "cbSmoothFramerate"
        Me.cbSmoothFramerate.Size = New System.Drawing.Size(112, 17)
        Me.cbSmoothFramerate.TabIndex = 9
        Me.cbSmoothFramerate.Text = "Smooth Framerate"
        Me.cbSmoothFramerate.UseVisualStyleBackColor = True
        '
        'cbBloomHigh
        '
        Me.cbBloomHigh.AutoSize = True
        Me.cbBloomHigh.Location = New System.Drawing.Point(197, 118)
        Me.cbBloomHigh.Name = "cbBloomHigh"
        Me.cbBloomHigh.Size = New System.Drawing.Size(115, 17)
        Me.cbBloomHigh.TabIndex = 8
        Me.cbBloomHigh.Text = "High Quality Bloom"
        Me.cbBloomHigh.UseVisualStyleBackColor = True
        '
        'tbTextureFiltering
        '
        Me.tbTextureFiltering.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tbTextureFiltering.LargeChange = 4
        Me.tbTextureFiltering.Location = New System.Drawing.Point(377, 35)
        Me.tbTextureFiltering.Maximum = 16
        Me.tbTextureFiltering.Minimum = 1
        Me.tbTextureFiltering.Name = "tbTextureFiltering"
        Me.tbTextureFiltering.Size = New System.Drawing.Size(157, 45)
        Me.tbTextureFiltering.TabIndex = 6
        Me.tbTextureFiltering.TickFrequency = 2
        Me.tbTextureFiltering.Value = 1
        '
        'lblTextureFiltering
        '
        Me.lblTextureFiltering.AutoSize = True
        Me.lblTextureFiltering.Location = New System.Drawing.Point(374, 19)
        Me.lblTextureFiltering.Name = "lblTextureFiltering"
        Me.lblTextureFiltering.Size = New System.Drawing.Size(85, 13)
        Me.lblTextureFiltering.TabIndex = 5
        Me.lblTextureFiltering.Text = "Texture Filtering:"
        '
        'cbVSync
        '
        Me.cbVSync.AutoSize = True
        Me.cbVSync.Location = New System.Drawing.Point(197, 72)
        Me.cbVSync.Name = "cbVSync"
        Me.cbVSync.Size = New System.Drawing.Size(157, 17)
        Me.cbVSync.TabIndex = 7
        Me.cbVSync.Text = "V-Sync (requires full screen)"
        Me.cbVSync.UseVisualStyleBackColor = True
        '
        'cbBloom
        '
        Me.cbBloom.AutoSize = True
        Me.cbBloom.Location = New System.Drawing.Point(9, 118)
        Me.cbBloom.Name = "cbBloom"
        Me.cbBloom.Size = New System.Drawing.Size(91, 17)
        Me.cbBloom.TabIndex = 6
        Me.cbBloom.Text = "Enable Bloom"
        Me.cbBloom.UseVisualStyleBackColor = True
        '
        'cbMotionBlur
        '
        Me.cbMotionBlur.AutoSize = True
        Me.cbMotionBlur.Location = New System.Drawing.Point(9, 95)
        Me.cbMotionBlur.Name = "cbMotionBlur"
        Me.cbMotionBlur.Size = New System.Drawing.Size(115, 17)
        Me.cbMotionBlur.TabIndex = 5
        Me.cbMotionBlur.Text = "Enable Motion Blur"
        Me.cbMotionBlur.UseVisualStyleBackColor = True
        '
        'tbResolutionPercent
        '
        Me.tbResolutionPercent.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.tbResolutionPercent.LargeChange = 10
        Me.tbResolutionPercent.Location = New System.Drawing.Point(197, 35)
        Me.tbResolutionPercent.Maximum = 100
        Me.tbResolutionPercent.Minimum = 1
        Me.tbResolutionPercent.Name = "tbResolutionPercent"
        Me.tbResolutionPercent.Size = New System.Drawing.Size(157, 45)
        Me.tbResolutionPercent.TabIndex = 4
        Me.tbResolutionPercent.TickFrequency = 10
        Me.tbResolutionPercent.Value = 100
        '
        'lblResolutionPercent
        '
        Me.lblResolutionPercent.AutoSize = True
        Me.lblResolutionPercent.Location = New System.Drawing.Point(194, 19)
        Me.lblResolutionPercent.Name = "lblResolutionPercent"
        Me.lblResolutionPercent.Size = New System.Drawing.Size(95, 13)
        Me.lblResolutionPercent.TabIndex = 3
        Me.lblResolutionPercent.Text = "Resolution Quality:"
        '
        'cbFullScreen
        '
        Me.cbFullScreen.AutoSize = True
        Me.cbFullScreen.Location = New System.Drawing.Point(9, 72)
        Me.cbFullScreen.Name = "cbFullScreen"
        Me.cbFullScreen.Size = New System.Drawing.Size(166, 17)
        Me.cbFullScreen.TabIndex = 2
        Me.cbFullScreen.Text = "Run game in full screen mode"
        Me.cbFullScreen.UseVisualStyleBackColor = True
        '
        'lblResolution
        '
        Me.lblResolution.AutoSize = True
        Me.lblResolution.Location = New System.Drawing.Point(6, 19)
        Me.lblResolution.Name = "lblResolution"
        Me.lblResolution.Size = New System.Drawing.Size(97, 13)
        Me.lblResolution.TabIndex = 1
        Me.lblResolution.Text = "Screen Resolution:"
        '
        'cbResolution
        '
        Me.cbResolution.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbResolution.FormattingEnabled = True
        Me.cbResolution.Items.AddRange(New Object() {"1024 x 768", "1152 x 864", "1280 x 720", "1280 x 768", "1280 x 800", "1280 x 960", "1280 x 1024", "1366 x 768", "1440 x 900", "1600 x 1200", "1680 x 1050", "1920 x 1080", "1920 x 1200"})
        Me.cbResolution.Location = New System.Drawing.Point(9, 35)
        Me.cbResolution.Name = "cbResolution"
        Me.cbResolution.Size = New System.Drawing.Size(157, 21)
        Me.cbResolution.TabIndex = 0
        '
        'tpLauncherSettings
        '
        Me.tpLauncherSettings.Controls.Add(Me.gbAdvanced)
        Me.tpLauncherSettings.Controls.Add(Me.Label1)
        Me.tpLauncherSettings.Controls.Add(Me.gbLimitUpload)
        Me.tpLauncherSettings.Controls.Add(Me.gbLimitDownload)
        Me.tpLauncherSettings.Controls.Add(Me.gbUPnP)
        Me.tpLauncherSettings.Location = New System.Drawing.Point(4, 22)
        Me.tpLauncherSettings.Name = "tpLauncherSettings"
        Me.tpLauncherSettings.Padding = New System.Windows.Forms.Padding(3)
        Me.tpLauncherSettings.Size = New System.Drawing.Size(552, 210)
        Me.tpLauncherSettings.TabIndex = 1
        Me.tpLauncherSettings.Text = "Launcher Options"
        Me.tpLauncherSettings.UseVisualStyleBackColor = True
        '
        'gbAdvanced
        '
        Me.gbAdvanced.Controls.Add(Me.txtConnections)
        Me.gbAdvanced.Controls.Add(Me.txtPort)
        Me.gbAdvanced.Controls.Add(Me.lblConnections)
        Me.gbAdvanced.Controls.Add(Me.lblPort)
        Me.gbAdvanced.Location = New System.Drawing.Point(6, 70)
        Me.gbAdvanced.Name = "gbAdvanced"
        Me.gbAdvanced.Size = New System.Drawing.Size(267, 57)
        Me.gbAdvanced.TabIndex = 18
        Me.gbAdvanced.TabStop = False
        Me.gbAdvanced.Text = "Advanced Settings"
        '
        'txtConnections
        '
        Me.txtConnections.Location = New System.Drawing.Point(148, 33)
        Me.txtConnections.Name = "txtConnections"
        Me.txtConnections.Size = New System.Drawing.Size(67, 20)
        Me.txtConnections.TabIndex = 13
        '
        'txtPort
        '
        Me.txtPort.Location = New System.Drawing.Point(148, 10)
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(67, 20)
        Me.txtPort.TabIndex = 11
        '
        'lblConnections
        '
        Me.lblConnections.AutoSize = True
        Me.lblConnections.Location = New System.Drawing.Point(6, 34)
        Me.lblConnections.Name = "lblConnections"
        Me.lblConnections.Size = New System.Drawing.Size(92, 13)
        Me.lblConnections.TabIndex = 14
        Me.lblConnections.Text = "Max Connections:"
        '
        'lblPort
        '
        Me.lblPort.AutoSize = True
        Me.lblPort.Location = New System.Drawing.Point(6, 16)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(94, 13)
        Me.lblPort.TabIndex = 12
        Me.lblPort.Text = "Torrent/DHT Port:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Location = New System.Drawing.Point(6, 169)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(8)
        Me.Label1.Size = New System.Drawing.Size(540, 31)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Changes made will take effect on next patch file download."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gbLimitUpload
        '
        Me.gbLimitUpload.Controls.Add(Me.lblLimitUpload)
        Me.gbLimitUpload.Controls.Add(Me.lblUploadKBs)
        Me.gbLimitUpload.Controls.Add(Me.txtLimitUpload)
        Me.gbLimitUpload.Controls.Add(Me.chkLimitUpload)
        Me.gbLimitUpload.Location = New System.Drawing.Point(279, 6)
        Me.gbLimitUpload.Name = "gbLimitUpload"
        Me.gbLimitUpload.Size = New System.Drawing.Size(267, 52)
        Me.gbLimitUpload.TabIndex = 10
        Me.gbLimitUpload.TabStop = False
        Me.gbLimitUpload.Text = "                                                           "
        '
        'lblLimitUpload
        '
        Me.lblLimitUpload.AutoSize = True
        Me.lblLimitUpload.Enabled = False
        Me.lblLimitUpload.Location = New System.Drawing.Point(13, 23)
        Me.lblLimitUpload.Name = "lblLimitUpload"
        Me.lblLimitUpload.Size = New System.Drawing.Size(54, 13)
        Me.lblLimitUpload.TabIndex = 3
        Me.lblLimitUpload.Text = "Maximum:"
        '
        'lblUploadKBs
        '
        Me.lblUploadKBs.AutoSize = True
        Me.lblUploadKBs.Enabled = False
        Me.lblUploadKBs.Location = New System.Drawing.Point(146, 23)
        Me.lblUploadKBs.Name = "lblUploadKBs"
        Me.lblUploadKBs.Size = New System.Drawing.Size(43, 13)
        Me.lblUploadKBs.TabIndex = 2
        Me.lblUploadKBs.Text = "KB/sec"
        '
        'txtLimitUpload
        '
        Me.txtLimitUpload.Enabled = False
        Me.txtLimitUpload.Location = New System.Drawing.Point(73, 20)
        Me.txtLimitUpload.Name = "txtLimitUpload"
        Me.txtLimitUpload.Size = New System.Drawing.Size(67, 20)
        Me.txtLimitUpload.TabIndex = 1
        '
        'chkLimitUpload
        '
        Me.chkLimitUpload.AutoSize = True
        Me.chkLimitUpload.Location = New System.Drawing.Point(6, -1)
        Me.chkLimitUpload.Name = "chkLimitUpload"
        Me.chkLimitUpload.Size = New System.Drawing.Size(165, 17)
        Me.chkLimitUpload.TabIndex = 0
        Me.chkLimitUpload.Text = "Limit Maximum Upload Speed"
        Me.chkLimitUpload.UseVisualStyleBackColor = True
        '
        'gbLimitDownload
        '
        Me.gbLimitDownload.Controls.Add(Me.lblDownloadLimit)
        Me.gbLimitDownload.Controls.Add(Me.lblDownloadKBs)
        Me.gbLimitDownload.Controls.Add(Me.txtDownloadLimit)
        Me.gbLimitDownload.Controls.Add(Me.chkLimitDownload)
        Me.gbLimitDownload.Location = New System.Drawing.Point(6, 6)
        Me.gbLimitDownload.Name = "gbLimitDownload"
        Me.gbLimitDownload.Size = New System.Drawing.Size(267, 52)
        Me.gbLimitDownload.TabIndex = 9
        Me.gbLimitDownload.TabStop = False
        Me.gbLimitDownload.Text = "                                                           "
        '
        'lblDownloadLimit
        '
        Me.lblDownloadLimit.AutoSize = True
        Me.lblDownloadLimit.Enabled = False
        Me.lblDownloadLimit.Location = New System.Drawing.Point(12, 23)
        Me.lblDownloadLimit.Name = "lblDownloadLimit"
        Me.lblDownloadLimit.Size = New System.Drawing.Size(54, 13)
        Me.lblDownloadLimit.TabIndex = 3
        Me.lblDownloadLimit.Text = "Maximum:"
        '
        'lblDownloadKBs
        '
        Me.lblDownloadKBs.AutoSize = True
        Me.lblDownloadKBs.Enabled = False
        Me.lblDownloadKBs.Location = New System.Drawing.Point(145, 23)
        Me.lblDownloadKBs.Name = "lblDownloadKBs"
        Me.lblDownloadKBs.Size = New System.Drawing.Size(43, 13)
        Me.lblDownloadKBs.TabIndex = 2
        Me.lblDownloadKBs.Text = "KB/sec"
        '
        'txtDownloadLimit
        '
        Me.txtDownloadLimit.Enabled = False
        Me.txtDownloadLimit.Location = New System.Drawing.Point(72, 20)
        Me.txtDownloadLimit.Name = "txtDownloadLimit"
        Me.txtDownloadLimit.Size = New System.Drawing.Size(67, 20)
        Me.txtDownloadLimit.TabIndex = 1
        '
        'chkLimitDownload
        '
        Me.chkLimitDownload.AutoSize = True
        Me.chkLimitDownload.Location = New System.Drawing.Point(6, 0)
        Me.chkLimitDownload.Name = "chkLimitDownload"
        Me.chkLimitDownload.Size = New System.Drawing.Size(179, 17)
        Me.chkLimitDownload.TabIndex = 0
        Me.chkLimitDownload.Text = "Limit Maximum Download Speed"
        Me.chkLimitDownload.UseVisualStyleBackColor = True
        '
        'gbUPnP
        '
        Me.gbUPnP.Controls.Add(Me.butUPnP)
        Me.gbUPnP.Controls.Add(Me.chkUPnP)
        Me.gbUPnP.Enabled = False
        Me.gbUPnP.Location = New System.Drawing.Point(279, 70)
        Me.gbUPnP.Name = "gbUPnP"
        Me.gbUPnP.Size = New System.Drawing.Size(267, 57)
        Me.gbUPnP.TabIndex = 16
        Me.gbUPnP.TabStop = False
        Me.gbUPnP.Text = "                                                           "
        '
        'butUPnP
        '
        Me.butUPnP.Enabled = False
        Me.butUPnP.Location = New System.Drawing.Point(96, 23)
        Me.butUPnP.Name = "butUPnP"
        Me.butUPnP.Size = New System.Drawing.Size(75, 23)
        Me.butUPnP.TabIndex = 1
        Me.butUPnP.Text = "Test UPnP"
        Me.butUPnP.UseVisualStyleBackColor = True
        '
        'chkUPnP
        '
        Me.chkUPnP.AutoSize = True
        Me.chkUPnP.Enabled = False
        Me.chkUPnP.Location = New System.Drawing.Point(6, 0)
        Me.chkUPnP.Name = "chkUPnP"
        Me.chkUPnP.Size = New System.Drawing.Size(161, 17)
        Me.chkUPnP.TabIndex = 0
        Me.chkUPnP.Text = "Enable Auto Port Forwarding"
        Me.chkUPnP.UseVisualStyleBackColor = True
        '
        'frmSettings
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(584, 295)
        Me.Controls.Add(Me.tabSettings)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tabSettings.ResumeLayout(False)
        Me.tpGameSettings.ResumeLayout(False)
        Me.gbDisplay.ResumeLayout(False)
        Me.gbDisplay.PerformLayout()
        CType(Me.tbShadowQuality, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbTextureFiltering, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbResolutionPercent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpLauncherSettings.ResumeLayout(False)
        Me.gbAdvanced.ResumeLayout(False)
        Me.gbAdvanced.PerformLayout()
        Me.gbLimitUpload.ResumeLayout(False)
        Me.gbLimitUpload.PerformLayout()
        Me.gbLimitDownload.ResumeLayout(False)
        Me.gbLimitDownload.PerformLayout()
        Me.gbUPnP.ResumeLayout(False)
        Me.gbUPnP.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents tabSettings As System.Windows.Forms.TabControl
    Friend WithEvents tpGameSettings As System.Windows.Forms.TabPage
    Friend WithEvents tpLauncherSettings As System.Windows.Forms.TabPage
    Friend WithEvents lblConnections As System.Windows.Forms.Label
    Friend WithEvents txtConnections As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents gbLimitUpload As System.Windows.Forms.GroupBox
    Friend WithEvents lblLimitUpload As System.Windows.Forms.Label
    Friend WithEvents lblUploadKBs As System.Windows.Forms.Label
    Friend WithEvents txtLimitUpload As System.Windows.Forms.TextBox
    Friend WithEvents chkLimitUpload As System.Windows.Forms.CheckBox
    Friend WithEvents gbLimitDownload As System.Windows.Forms.GroupBox
    Friend WithEvents lblDownloadLimit As System.Windows.Forms.Label
    Friend WithEvents lblDownloadKBs As System.Windows.Forms.Label
    Friend WithEvents txtDownloadLimit As System.Windows.Forms.TextBox
    Friend WithEvents gbUPnP As System.Windows.Forms.GroupBox
    Friend WithEvents butUPnP As System.Windows.Forms.Button
    Friend WithEvents chkUPnP As System.Windows.Forms.CheckBox
    Friend WithEvents gbDisplay As System.Windows.Forms.GroupBox
    Friend WithEvents lblResolution As System.Windows.Forms.Label
    Friend WithEvents cbResolution As System.Windows.Forms.ComboBox
    Friend WithEvents cbFullScreen As System.Windows.Forms.CheckBox
    Friend WithEvents tbResolutionPercent As System.Windows.Forms.TrackBar
    Friend WithEvents lblResolutionPercent As System.Windows.Forms.Label
    Friend WithEvents lblPerformanceAlert As System.Windows.Forms.Label
    Friend WithEvents cbMotionBlur As System.Windows.Forms.CheckBox
    Friend WithEvents cbBloom As System.Windows.Forms.CheckBox
    Friend WithEvents tbTextureFiltering As System.Windows.Forms.TrackBar
    Friend WithEvents lblTextureFiltering As System.Windows.Forms.Label
    Friend WithEvents cbVSync As System.Windows.Forms.CheckBox
    Friend WithEvents cbBloomHigh As System.Windows.Forms.CheckBox
    Friend WithEvents cbSmoothFramerate As System.Windows.Forms.CheckBox
    Friend WithEvents lblShadowQuality As System.Windows.Forms.Label
    Friend WithEvents tbShadowQuality As System.Windows.Forms.TrackBar
    Friend WithEvents chkLimitDownload As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbAdvanced As System.Windows.Forms.GroupBox

End Class
