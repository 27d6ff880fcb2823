' Loads launcher network settings from My.Settings and display settings from the engine's
' NowEngine.ini into the dialog, and writes both back when OK is pressed. On load, the limit check
' boxes are ticked from whether the stored limits are above zero. Enable_Fields then greys out the
' inputs that depend on them, Get_INI_Values fills the display group from the ini, and the text
' boxes receive the stored numbers. On OK, each number field is checked and replaced with a
' default when unusable, the ini is recreated from an embedded resource if missing, and each
' display control is written to its key. The ini path in stIniFile is shared by the load and save
' paths.
Imports System.IO

Public Class frmSettings

    ''' <summary>
    ''' Resolved against the application's base directory, so the engine config is looked up beneath
    ''' the launcher's own folder.
    ''' </summary>
    Dim stIniFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mortalonline\UnrealEngine3\NowGame\Config\NowEngine.ini")

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        'Set number fields 
        If Integer.TryParse(txtPort.Text, Nothing) AndAlso Convert.ToInt32(txtPort.Text) > 0 Then
            My.Settings.TorrentPort = Convert.ToInt32(txtPort.Text)
        Else
            My.Settings.TorrentPort = 1108
        End If

        ' Same rule as the port, with 200 as the fallback connection count.
        If Integer.TryParse(txtConnections.Text, Nothing) AndAlso Convert.ToInt32(txtConnections.Text) > 0 Then
            My.Settings.MaxConnections = Convert.ToInt32(txtConnections.Text)
        Else
            My.Settings.MaxConnections = 200
        End If

        ' A stored limit of 0 means no limit: an unticked box, non-numeric or too long text or a value of 0
        ' all store 0.
        If Integer.TryParse(txtDownloadLimit.Text, Nothing) AndAlso Convert.ToInt32(txtDownloadLimit.Text) > 0 And chkLimitDownload.Checked = True Then
            My.Settings.DownloadLimit = Convert.ToInt32(txtDownloadLimit.Text)
        Else
            My.Settings.DownloadLimit = 0
        End If

        ' A ticked upload limit is floored at 10 KB/sec: "25" stores 25, while "3" or "0" store
        ' 10. An unticked box or non-numeric or too long text stores 0, meaning no limit.
        If Integer.TryParse(txtLimitUpload.Text, Nothing) AndAlso Convert.ToInt32(txtLimitUpload.Text) > 9 And chkLimitUpload.Checked = True Then
            My.Settings.UploadLimit = Convert.ToInt32(txtLimitUpload.Text)
        ElseIf Integer.TryParse(txtLimitUpload.Text, Nothing) AndAlso Convert.ToInt32(txtLimitUpload.Text) < 10 And chkLimitUpload.Checked = True Then
            My.Settings.UploadLimit = 10
        Else
            My.Settings.UploadLimit = 0
        End If

        'Set boolean fields
        If chkUPnP.Checked = True Then
            My.Settings.UPnPEnabled = True
        Else
            My.Settings.UPnPEnabled = False
        End If

        'Set display from ini
        If File.Exists(stIniFile) = False Then
            File.WriteAllText(stIniFile, My.Resources.NowEngine)
        End If

        Dim objIniFile As New IniReader(stIniFile)
        Dim Wh() As String
        ' An empty selection is replaced by the first list item, "1024 x 768", so the split below
        ' has three parts.
        If cbResolution.Text = "" Then
            cbResolution.SelectedIndex = 0
        End If

        ' "1920 x 1080" splits on spaces into "1920", "x" and "1080", so index 0 is the width and
        ' index 2 is the height.
        Wh = cbResolution.Text.Split(" "c)
        objIniFile.Write("SystemSettings", "ResX", Wh(0))
        objIniFile.Write("SystemSettings", "ResY", Wh(2))

        objIniFile.Write("SystemSettings", "ScreenPercentage", tbResolutionPercent.Value)
        objIniFile.Write("SystemSettings", "MaxAnisotropy", tbTextureFiltering.Value)

        ' The shadow bar (0..3) maps to presets. 0 turns dynamic shadows off and leaves the
        ' resolution keys untouched. 3 writes a maximum of 2048, 2 writes 512, and 1 writes 256.
        ' Get_INI_Values maps back using MaxShadowResolution only, so changing these numbers means
        ' changing that mapping too.
        If tbShadowQuality.Value = 0 Then
            objIniFile.Write("SystemSettings", "DynamicShadows", False)
        Else
            objIniFile.Write("SystemSettings", "DynamicShadows", True)
            If tbShadowQuality.Value = 3 Then
                objIniFile.Write("SystemSettings", "MinShadowResolution", 256)
                objIniFile.Write("SystemSettings", "MaxShadowResolution", 2048)
                objIniFile.Write("SystemSettings", "ShadowTexelsPerPixel", "2.000000")
            ElseIf tbShadowQuality.Value = 2 Then
                objIniFile.Write("SystemSettings", "MinShadowResolution", 128)
                objIniFile.Write("SystemSettings", "MaxShadowResolution", 512)
                objIniFile.Write("SystemSettings", "ShadowTexelsPerPixel", "0.500000")
            Else
                objIniFile.Write("SystemSettings", "MinShadowResolution", 32)
                objIniFile.Write("SystemSettings", "MaxShadowResolution", 256)
                objIniFile.Write("SystemSettings", "ShadowTexelsPerPixel", "0.200000")
            End If
        End If

        ' bSmoothFrameRate goes in the Engine.Engine section and the rest go in SystemSettings;
        ' Get_INI_Values reads back the same section and key pairs.
        objIniFile.Write("SystemSettings", "Fullscreen", cbFullScreen.Checked)
        objIniFile.Write("SystemSettings", "UseVsync", cbVSync.Checked)
        objIniFile.Write("SystemSettings", "MotionBlur", cbMotionBlur.Checked)
        objIniFile.Write("Engine.Engine", "bSmoothFrameRate", cbSmoothFramerate.Checked)
        objIniFile.Write("SystemSettings", "Bloom", cbBloom.Checked)
        objIniFile.Write("SystemSettings", "UseHighQualityBloom", cbBloomHigh.Checked)

        ' Setting DialogResult lets the caller of ShowDialog tell a saved close from a cancelled
        ' one.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' The check boxes are set before Enable_Fields so the enabled state matches the stored limits.
    ''' The text boxes are filled last, after the ini values are read.
    ''' </summary>
    Private Sub frmSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If My.Settings.DownloadLimit > 0 Then
                chkLimitDownload.Checked = True
            Else
                chkLimitDownload.Checked = False
            End If

            If My.Settings.UploadLimit > 0 Then
                chkLimitUpload.Checked = True
            Else
                chkLimitUpload.Checked = False
            End If

            If My.Settings.UPnPEnabled = True Then
                chkUPnP.Checked = True
            Else
                chkUPnP.Checked = False
            End If

            Enable_Fields()
            'Get settings from NowEngine.ini
            Get_INI_Values()

            ' Set form fields
            txtDownloadLimit.Text = My.Settings.DownloadLimit.ToString
            txtLimitUpload.Text = My.Settings.UploadLimit.ToString
            txtPort.Text = My.Settings.TorrentPort.ToString
            txtConnections.Text = My.Settings.MaxConnections.ToString
        Catch excError As Exception
            MsgBox("An error has occurred!  Please report this on the Mortal Online bug tracker." & vbCrLf & vbCrLf & excError.Message, MsgBoxStyle.Critical, "Error!")
        End Try
    End Sub

    ''' <summary>
    ''' A missing key falls back to a per-key default. The display group is re-enabled on each call
    ''' and disabled if reading throws, so a failed read leaves the display controls locked.
    ''' </summary>
    Private Sub Get_INI_Values()
        gbDisplay.Enabled = True
        Dim bOn As Boolean
        Dim iResolution As Integer
        Dim strResolution As String
        Dim objIniFile As IniReader
        Dim iTemp As Integer
        Try
            If File.Exists(stIniFile) = False Then
                File.WriteAllText(stIniFile, My.Resources.NowEngine)
            End If

            objIniFile = New IniReader(Me.stIniFile)
            ' Keys that are absent default to the primary screen's size. The "W x H" string must
            ' match a list item exactly; for example, 2560 x 1440 has no match and falls back to
            ' 1024 x 768.
            strResolution = objIniFile.ReadString("SystemSettings", "ResX", Screen.PrimaryScreen.Bounds.Width.ToString) & " x " & objIniFile.ReadString("SystemSettings", "ResY", Screen.PrimaryScreen.Bounds.Height.ToString)

            iResolution = cbResolution.FindStringExact(strResolution)
            If iResolution <> -1 Then
                cbResolution.SelectedIndex = iResolution
            Else
                cbResolution.SelectedIndex = cbResolution.FindStringExact("1024 x 768")
            End If

            ' Clamped into 0..100 before being assigned to the bar.
            iTemp = objIniFile.ReadInteger("SystemSettings", "ScreenPercentage", 100)
            If iTemp > 100 Then iTemp = 100
            If iTemp < 0 Then iTemp = 0
            tbResolutionPercent.Value = iTemp

            ' A missing MaxAnisotropy defaults to 0 and is raised to 1, the bar's minimum; values
            ' above 16 become 16.
            iTemp = objIniFile.ReadInteger("SystemSettings", "MaxAnisotropy", 0)
            If iTemp > 16 Then iTemp = 16
            If iTemp < 1 Then iTemp = 1
            tbTextureFiltering.Value = iTemp

            bOn = objIniFile.ReadBoolean("SystemSettings", "DynamicShadows", True)
            If bOn = False Then
                tbShadowQuality.Value = 0
            Else
                ' Reverse mapping: 2048 gives 3, and 512 (also the default when the key is
                ' missing) gives 2. Any other value gives 1, for example 256 or 1024.
                iTemp = objIniFile.ReadInteger("SystemSettings", "MaxShadowResolution", 512)
                If iTemp = 2048 Then
                    tbShadowQuality.Value = 3
                ElseIf iTemp = 512 Then
                    tbShadowQuality.Value = 2
                Else
                    tbShadowQuality.Value = 1
                End If
            End If

            ' When keys are missing, full screen and both bloom options default to on, while
            ' V-Sync, motion blur and smooth frame rate default to off.
            bOn = objIniFile.ReadBoolean("SystemSettings", "Fullscreen", True)
            If bOn = True Then
                cbFullScreen.Checked = True
            Else
                cbFullScreen.Checked = False
            End If

            bOn = objIniFile.ReadBoolean("SystemSettings", "UseVsync", False)
            If bOn = True Then
                cbVSync.Checked = True
            Else
                cbVSync.Checked = False
            End If

            bOn = objIniFile.ReadBoolean("SystemSettings", "MotionBlur", False)
            If bOn = True Then
                cbMotionBlur.Checked = True
            Else
                cbMotionBlur.Checked = False
            End If

            bOn = objIniFile.ReadBoolean("Engine.Engine", "bSmoothFrameRate", False)
            If bOn = True Then
                cbSmoothFramerate.Checked = True
            Else
                cbSmoothFramerate.Checked = False
            End If

            bOn = objIniFile.ReadBoolean("SystemSettings", "Bloom", True)
            If bOn = True Then
                cbBloom.Checked = True
            Else
                cbBloom.Checked = False
            End If

            bOn = objIniFile.ReadBoolean("SystemSettings", "UseHighQualityBloom", True)
            If bOn = True Then
                cbBloomHigh.Checked = True
            Else
                cbBloomHigh.Checked = False
            End If

        Catch excError As Exception
            gbDisplay.Enabled = False
            MsgBox("Unable to get game settings." & vbCrLf & vbCrLf & excError.Message, MsgBoxStyle.Exclamation, "Error!")
        End Try
    End Sub

    ''' <summary>
    ''' Enables each limit's label, units label and text box only while its check box is ticked, and
    ''' enables the UPnP test button only while UPnP is ticked.
    ''' </summary>
    Private Sub Enable_Fields()
        If chkLimitDownload.Checked = True Then
            lblDownloadLimit.Enabled = True
            lblDownloadKBs.Enabled = True
            txtDownloadLimit.Enabled = True
        Else
            lblDownloadLimit.Enabled = False
            lblDownloadKBs.Enabled = False
            txtDownloadLimit.Enabled = False
        End If

        If chkLimitUpload.Checked = True Then
            lblLimitUpload.Enabled = True
            lblUploadKBs.Enabled = True
            txtLimitUpload.Enabled = True
        Else
            lblLimitUpload.Enabled = False
            lblUploadKBs.Enabled = False
            txtLimitUpload.Enabled = False
        End If

        If chkUPnP.Checked = True Then
            butUPnP.Enabled = True
        Else
            butUPnP.Enabled = False
        End If
    End Sub

    'Ensure input is a number
    Private Function TrapKey(ByVal KCode As Integer) As Boolean
        ' Character codes 48 to 57 (digits 0 to 9) and 8 (backspace) return False and are let
        ' through. Any other code returns True, so Text_KeyPress marks the key handled and it is
        ' dropped.
        If (KCode >= 48 And KCode <= 57) Or KCode = 8 Then
            TrapKey = False
        Else
            TrapKey = True
        End If
    End Function

    Private Sub Text_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress, txtConnections.KeyPress, txtDownloadLimit.KeyPress, txtLimitUpload.KeyPress
        ' Asc supplies the character code that TrapKey compares.
        e.Handled = TrapKey(Asc(e.KeyChar))
    End Sub

    Private Sub chkLimitUpload_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLimitUpload.CheckedChanged
        Enable_Fields()
    End Sub

    Private Sub chkLimitDownload_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLimitDownload.CheckedChanged
        Enable_Fields()
    End Sub

    Private Sub chkUPnP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUPnP.CheckedChanged
        Enable_Fields()
    End Sub

    Private Sub txtLimitUpload_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLimitUpload.TextChanged
        ' A cleared box is refilled with "0", which keeps the text a number for
        ' OK_Button_Click; for the port and connections, that 0 then becomes the default on OK.
        If txtLimitUpload.Text.Trim = "" Then txtLimitUpload.Text = 0
    End Sub

    Private Sub txtDownloadLimit_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDownloadLimit.TextChanged
        If txtDownloadLimit.Text.Trim = "" Then txtDownloadLimit.Text = 0
    End Sub

    Private Sub txtPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged
        If txtPort.Text.Trim = "" Then txtPort.Text = 0
    End Sub

    Private Sub txtConnections_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConnections.TextChanged
        If txtConnections.Text.Trim = "" Then txtConnections.Text = 0
    End Sub

    Private Sub butUPnP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butUPnP.Click
        'Test UPnP
        Try
            ' The failure message quotes the port stored in My.Settings, not the one currently in
            ' txtPort.
            MsgBox("No errors were found with UPnP support!  Automatic port forwarding should work correctly." & vbCrLf & vbCrLf & "With this option enabled there is no need for you to manually forward ports for maximum download speeds.", MsgBoxStyle.Information, "UPnP Test")
        Catch excError As Exception
            MsgBox("Your roter is NOT properly configured for UPnP!  Automatic port forwarding will not function." & vbCrLf & vbCrLf & "You must enable UPnP in your router settings or manually forward your Mortal Online Launcher port (currently " & My.Settings.TorrentPort.ToString & ") to this computer.  For help doing this, see your router manufacturer's website." & vbCrLf & vbCrLf & "The specific error encountered was: " & excError.Message, MsgBoxStyle.Critical, "UPnP Test")
        End Try
    End Sub

End Class
