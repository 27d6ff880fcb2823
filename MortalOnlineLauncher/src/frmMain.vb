' Drives the launcher window: on load, one worker thread fetches gzip-compressed RTF patch notes
' and another checks the updater, this launcher and the game binary by MD5 against server lists.
' When the game is behind, patches are installed one at a time until the game hash matches the
' newest revision. Each patch arrives as a .torrent file over HTTP, its contents come through a
' MonoTorrent engine with DHT, peer exchange and HTTP web seeds, and the downloaded installer is
' run and its exit code turned into a message. Worker threads do not set controls directly: they
' write shared fields such as stConsole, stNotes, inPercent and the bl* flags, which UI timers
' copy into the label, notes box, progress bar and taskbar, or they marshal through Me.Invoke. The
' notes box is scrolled with EM_LINESCROLL messages, and intLine and intLines are kept in step
' with a custom slider.
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.IO.Compression
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Threading
Imports MonoTorrent.Client
Imports MonoTorrent.Common
Imports MonoTorrent.Dht
Imports MonoTorrent.Dht.Listeners

Partial Public Class frmMain
    ''' <summary>
    ''' user32 entry points used only when frmMain_Load makes the window layered and colour-keyed on
    ''' systems whose major version is below 6.
    ''' </summary>
    Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    ''' <summary>
    ''' Sends edit-control messages to rtNotes: EM_GETLINECOUNT returns the line count, and
    ''' EM_LINESCROLL scrolls by lParam lines, negative for up.
    ''' </summary>
    Private Declare Function SendMessage Lib "user32.dll" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal msg As Int32, ByVal ByValwParam As Int32, ByVal lParam As Int32) As Integer

    Private Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Integer, ByVal nIndex As Integer) As Integer

    Private Const GWL_EXSTYLE As Integer = (-20)
    Private Const WS_EX_TRANSPARENT As Long = &H20&

    Private Declare Function SetLayeredWindowAttributes Lib "user32" (ByVal hwnd As Integer, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Integer

    Private Const LWA_COLORKEY As Integer = &H1
    Private Const LWA_ALPHA As Integer = &H2
    Private Const WS_EX_LAYERED As Integer = &H80000

    'The following is used for playing sounds.
    Public Declare Function PlaySound Lib "winmm.dll" ( _
        ByVal data() As Byte, _
        ByVal hMod As IntPtr, _
        ByVal hwFlags As Integer) As Integer

    Public Const SND_ASYNC As Int32 = &H1
    Public Const SND_MEMORY As Int32 = &H4
    Public Shared ClickSound() As Byte

    'The following is used for querying patch notes.
    Const stGameArguments As String = "-hdL7jhsD"
    ''' <summary>
    ''' Serves gzip-compressed RTF, which BackgroundProcess decompresses into stNotes.
    ''' </summary>
    Const stNotesURL As String = "http://www.gamepatch.example/launchernotes.mof"
    ''' <summary>
    ''' Text of "hash,version" lines; CheckPatch treats a match on the first line as up to date and
    ''' any later match as needing the patch named by that line's version.
    ''' </summary>
    Const stRevisionURL As String = "http://www.gamepatch.example/revisions.txt"
    ''' <summary>
    ''' Base URL for patch torrent files, whose names are stPatchPrefix + version + stPatchSuffix.
    ''' </summary>
    Const stPatchURL As String = "http://www.gamepatch.example/patches/"
    ''' <summary>
    ''' Expected MD5 of this launcher's own executable, compared by CheckPatch.
    ''' </summary>
    Const stHashURL As String = "http://www.gamepatch.example/patchhash.txt"
    Const stUpdaterHashURL As String = "http://www.gamepatch.example/updaterhash.txt"
    Const stUpdaterURL As String = "http://mirror.gamepatch.example/updater.exe"
    ''' <summary>
    ''' One web-seed base URL per line; tmrWebSeeds_Tick appends the torrent's file path to each.
    ''' </summary>
    Const stWebSeedURL As String = "http://www.gamepatch.example/webseeds.txt"
    Const stPatchPrefix As String = "mopatch"
    Const stPatchSuffix As String = ".torrent"
    Const intScrollInterval As Integer = 3
    ''' <summary>
    ''' Milliseconds before the patch-notes request gives up (10 seconds).
    ''' </summary>
    Const inNotesTimeout As Integer = 10000

    'The following is used for patch sequencing.
    Dim stPatchFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "patches")
    Dim stTorrentsPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "patches")
    ''' <summary>
    ''' Torrent save folder; GetPatch expects the installer at the torrent file's relative path
    ''' under it.
    ''' </summary>
    Dim stDownloadsPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mortalonline")
    Dim stGameExecutable As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mortalonline\UnrealEngine3\Binaries\Win32\NowGame.exe")
    Dim stUpdaterFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "updater.exe")
    ''' <summary>
    ''' Hashed by CheckPatch to find the installed version in the revision list.
    ''' </summary>
    Dim stMonitorFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mortalonline\UnrealEngine3\Binaries\Win32\NowGame.exe")

    'These variables store patch notes and the state of the console.
    Dim stNotes As String = ""
    ''' <summary>
    ''' Shared status text written by both worker threads and tmrTorrent_Tick; tmrUpdateConsole_Tick
    ''' copies it to lblConsole on the UI thread.
    ''' </summary>
    Dim stConsole As String = "Loading..."

    'This stores the current level of patch completion.
    Dim inPercent As Short = 0

    'These variables control the state of the play button.
    Dim blPlayEnabled As Boolean = False

    'These variables control scrolling.
    Dim blScrolling As Boolean = False
    ''' <summary>
    ''' Read by tmrProgressBar_Tick to show or hide the bar, the Advanced link and the taskbar
    ''' progress.
    ''' </summary>
    Dim blShowProgressBar As Boolean = False
    ''' <summary>
    ''' True while GetPatch runs the torrent; gates tmrWebSeeds_Tick and the close confirmation.
    ''' </summary>
    Dim blDownloading As Boolean = False
    ''' <summary>
    ''' True while the patch installer runs, so closing the window asks for confirmation.
    ''' </summary>
    Dim blInstalling As Boolean = False
    Public Const EM_GETLINECOUNT As Integer = &HBA
    Public Const EM_LINESCROLL As Integer = &HB6
    ''' <summary>
    ''' intLines is the notes box line count from EM_GETLINECOUNT; intLine is the line this code
    ''' tracks as the top one, kept between 0 and intLines.
    ''' </summary>
    Dim intLines As Integer = 0
    Dim intLine As Integer = 0
    Dim thNotes As Thread
    Dim thCheckPatch As Thread
    ''' <summary>
    ''' inTopY and inBottomY bound the slider's Top in form pixels, a 198-pixel track.
    ''' </summary>
    Dim inTopY As Integer = 140
    Dim inBottomY As Integer = 338

    ''' <summary>
    ''' Becomes True at the first open connection and stays so until GetPatch clears it after the
    ''' download; until then tmrTorrent_Tick shows an initializing message.
    ''' </summary>
    Dim blDownloadStarted As Boolean = False
    Dim stWebSeedURLs As String
    Dim inProgress As Integer = 0
    Dim inProgressLast As Integer
    ''' <summary>
    ''' Version part of the current patch file name, shown in the download status.
    ''' </summary>
    Dim stFileVersions As String
    Dim blMusicPlaying As Boolean = False
    Dim basePath, downloadsPath, torrentsPath As String
    Dim objPlayer As New Media.SoundPlayer
    Dim taskList As New TaskbarLib.TaskbarList

    'This variable is used to store information about the OS.
    Dim osInfo As System.OperatingSystem = Environment.OSVersion

    Private Const WM_NCHITTEST As Integer = &H84
    Private Const HTCLIENT As Int32 = 1
    Private Const HTCAPTION As Int32 = 2

    ''' <summary>
    ''' Lets default hit-testing run, then reports client-area hits as caption hits, so the window
    ''' can be dragged by any part of its background.
    ''' </summary>
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_NCHITTEST
                MyBase.WndProc(m)
                If m.Result = HTCLIENT Then
                    m.Result = CType(HTCAPTION, System.IntPtr)
                End If
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim ver As Version = osInfo.Version

            'Set up the window to be transparent on older OS's.
            If ver.Major < 6 Then
                ' Adds WS_EX_LAYERED to the existing extended style bits instead of replacing
                ' them; the layered style must be set before SetLayeredWindowAttributes takes
                ' effect.
                Dim oldStyle As Long = GetWindowLong(Me.Handle.ToInt32, GWL_EXSTYLE)
                Dim newStyle As Long = oldStyle Or WS_EX_LAYERED

                SetWindowLong(Me.Handle.ToInt32, GWL_EXSTYLE, newStyle)

                Dim crKey As Long = Drawing.Color.Fuchsia.ToArgb
                Dim bAlpha As Byte = 0

                ' With LWA_COLORKEY alone, pixels painted fuchsia become transparent and bAlpha is
                ' not used.
                SetLayeredWindowAttributes(Me.Handle.ToInt32, crKey, bAlpha, LWA_COLORKEY)
            End If

            'Set up the background process thread.
            thNotes = New Thread(New ThreadStart(AddressOf BackgroundProcess))
            ' Background threads do not keep the process alive, so closing the form ends them as
            ' well.
            thNotes.IsBackground = True
            thNotes.Start()

            'Set up the patching system.
            thCheckPatch = New Thread(New ThreadStart(AddressOf CheckPatch))
            thCheckPatch.IsBackground = True
            thCheckPatch.Start()

            'Check if music is enabled.
            If My.Settings.MusicEnabled = True Then
                butMusic.BackgroundImage = My.Resources.MusicPauseMoOff
                My.Computer.Audio.Play(My.Resources.music, AudioPlayMode.BackgroundLoop)
                blMusicPlaying = True
            Else
                butMusic.BackgroundImage = My.Resources.MusicPlayMoOff
                blMusicPlaying = False
            End If

            'Check if the taskbar progress bar is supported.
            If SupportsTaskProgress() = True Then
                ' The taskbar list must be initialised before tmrProgressBar_Tick calls
                ' SetProgressState and SetProgressValue on it.
                taskList.HrInit()
            End If

        Catch ex As Exception
            ' Any setup failure is reported and the application exits.
            MsgBox("A system error has occurred.  Please report this on the Mortal Online bug tracker." & vbCrLf & vbCrLf & ex.Message, MsgBoxStyle.Critical, "System Error")
            Application.Exit()
        End Try
    End Sub

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Me.Close()
    End Sub

    Private Sub butMinimize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMinimize.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub

    ''' <summary>
    ''' Changes a control, so CheckPatch reaches it through Me.Invoke.
    ''' </summary>
    Private Sub EnablePlay()
        stConsole = "Client is up to date." & vbCrLf & "Ready!"
        blPlayEnabled = True
        butPlay.BackgroundImage = My.Resources.PlayMoOff
    End Sub

    Private Sub butQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butQuit.Click
        Me.Close()
    End Sub

    Private Sub butScrollDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butScrollDown.Click
        ' Scrolls three lines down; intLine advances by the same amount and is clamped to intLines
        ' so the slider stays in step with the text.
        SendMessage(rtNotes.Handle, EM_LINESCROLL, 0, intScrollInterval)
        intLine += intScrollInterval
        If intLine > intLines Then intLine = intLines
        SetSliderPosition(intLine)
    End Sub

    Private Sub butScrollUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butScrollUp.Click
        SendMessage(rtNotes.Handle, EM_LINESCROLL, 0, -intScrollInterval)
        intLine -= intScrollInterval
        If intLine < 0 Then intLine = 0
        SetSliderPosition(intLine)
    End Sub

    ''' <summary>
    ''' Does nothing until EnablePlay has set blPlayEnabled after a successful version check.
    ''' </summary>
    Private Sub butPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butPlay.Click
        Try
            If blPlayEnabled = True Then
                Dim objProgram As New Process
                objProgram.StartInfo.FileName = stGameExecutable
                objProgram.StartInfo.Arguments = stGameArguments
                objProgram.Start()
                ' Each worker is aborted only when its state reads Running; after that the
                ' launcher exits.
                If thNotes.ThreadState = Threading.ThreadState.Running Then thNotes.Abort()
                If thCheckPatch.ThreadState = Threading.ThreadState.Running Then thCheckPatch.Abort()
                Application.Exit()
            End If
        Catch ex As Exception
            ' Keeps the launcher open and shows the failure together with the executable path it
            ' tried.
            stConsole = "Unable to start!" & vbCrLf & ex.Message & vbCrLf + vbCrLf & stGameExecutable
        End Try
    End Sub

    Private Sub butSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butSettings.Click
        frmSettings.ShowDialog()
    End Sub

    Private Sub butScrollBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butScrollBar.MouseDown
        butScrollBar.BackgroundImage = My.Resources.ScrollBarSliderMoDown
        ' While the button is held, tmrScrolling_Tick follows the mouse; MouseUp stops it.
        blScrolling = True
        tmrScrolling.Enabled = True
    End Sub

    Private Sub butScrollBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butScrollBar.MouseUp
        butScrollBar.BackgroundImage = My.Resources.ScrollBarSliderMoOff
        blScrolling = False
        tmrScrolling.Enabled = False
    End Sub

    Private Sub butMusic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butMusic.Click
        If blMusicPlaying = True Then
            ' The choice goes into MusicEnabled, which frmMain_Load reads to decide whether to
            ' start the music.
            My.Settings.MusicEnabled = False
            My.Computer.Audio.Stop()
            butMusic.BackgroundImage = My.Resources.MusicPlayMoOver
            blMusicPlaying = False
        Else
            My.Settings.MusicEnabled = True
            My.Computer.Audio.Play(My.Resources.music, AudioPlayMode.BackgroundLoop)
            butMusic.BackgroundImage = My.Resources.MusicPauseMoOver
            blMusicPlaying = True
        End If
    End Sub

    Private Sub linkAdvanced_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles linkAdvanced.LinkClicked
        ' Marks the dialog as open so GetPatch and TorrentStateChanged know to close it when the
        ' download ends.
        blStatusOpen = True
        frmStatus.ShowDialog()
    End Sub

    Private Sub tmrGetNotes_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrGetNotes.Tick
        ' Polls until BackgroundProcess has filled stNotes with either the notes or its error RTF,
        ' loads it once, records the line count for scrolling and stops.
        If stNotes.Length > 0 Then
            rtNotes.Rtf = stNotes
            intLines = SendMessage(rtNotes.Handle, EM_GETLINECOUNT, 0, 0)
            tmrGetNotes.Enabled = False
        End If
    End Sub

    Private Sub tmrUpdateConsole_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrUpdateConsole.Tick
        ' Assigns only when the text differs, so an unchanged status does not reset the label
        ' every tick.
        If Not lblConsole.Text = stConsole Then SetConsole(stConsole)
    End Sub

    Private Sub tmrProgressBar_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrProgressBar.Tick
        If blShowProgressBar Then
            If pbProgressBack.Visible = False Then pbProgressBack.Visible = True
            If pbProgressFore.Visible = False Then pbProgressFore.Visible = True
            If linkAdvanced.Visible = False Then linkAdvanced.Visible = True
            ' Fills the foreground bar in proportion; for example, 40 percent of a 300-pixel track
            ' is 120 pixels.
            pbProgressFore.Width = CInt(inPercent * pbProgressBack.Width / 100)
            If SupportsTaskProgress() = True Then
                taskList.SetProgressState(Me.Handle, TaskbarLib.TBPFLAG.TBPF_NORMAL)
                ' Mirrors the same percentage on the taskbar button, out of 100.
                taskList.SetProgressValue(Me.Handle, inPercent, 100)
            End If
        Else
            pbProgressBack.Visible = False
            pbProgressFore.Visible = False
            linkAdvanced.Visible = False
            If SupportsTaskProgress() = True Then
                taskList.SetProgressState(Me.Handle, TaskbarLib.TBPFLAG.TBPF_NOPROGRESS)
            End If
        End If
    End Sub

    Private Sub tmrScrolling_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrScrolling.Tick
        ' Mouse Y in form coordinates, from the screen position minus the form's Top.
        Dim inTarget As Integer = MousePosition.Y - Me.Top
        Dim intTargetLine As Integer
        Dim intPercent As Integer

        If blScrolling Then
            ' The slider's centre follows the mouse, clamped so its Top stays between inTopY and
            ' inBottomY.
            If inTarget < inTopY + butScrollBar.Height / 2 Then
                butScrollBar.Top = inTopY
            ElseIf inTarget > inBottomY + butScrollBar.Height / 2 Then
                butScrollBar.Top = inBottomY
            Else
                butScrollBar.Top = inTarget - butScrollBar.Height / 2
            End If
        End If

        ' Maps slider Top to a percentage: Top 140 gives (140 - 198) / 198 * 100 + 29, about -0.3,
        ' stored as 0; Top 338 gives 140 / 198 * 100 + 29, about 99.7, stored as 100.
        intPercent = (butScrollBar.Top - (inBottomY - inTopY)) / (inBottomY - inTopY) * 100 + 29
        intTargetLine = intPercent * intLines / 100

        If Not intTargetLine = intLine Then
            ' Scrolls by the difference only, because EM_LINESCROLL is relative to the current
            ' position.
            SendMessage(rtNotes.Handle, EM_LINESCROLL, 0, intTargetLine - intLine)
            intLine = intTargetLine
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the status text every tick from the engine's live numbers; GetPatch sets manager,
    ''' engine and torrent before it enables this timer.
    ''' </summary>
    Private Sub tmrTorrent_Tick(sender As Object, e As EventArgs) Handles tmrTorrent.Tick
        Dim timeSpan As System.TimeSpan
        Dim available As Long = 0
        Dim eta As String = ""

        If Not manager.State = TorrentState.Stopped Then
            stConsole = "Downloading " & manager.Torrent.Name & "..."

            If Not manager.State = TorrentState.Stopped And Not manager.State = TorrentState.Stopping Then
                ' Until a connection has opened, only an initializing message is shown.
                If engine.ConnectionManager.OpenConnections > 0 And blDownloadStarted = False Then blDownloadStarted = True

                If blDownloadStarted Then
                    Dim totalDownloaded As Long = 0
                    Dim totalSize As Long = 0

                    ' Sums byte counts across all files of the torrent, giving the totals for the
                    ' MB line and the ETA.
                    For Each file As TorrentFile In torrent.Files
                        totalDownloaded += file.BytesDownloaded
                        totalSize += file.Length
                    Next

                    ' Speeds are bytes per second divided by 1024, shown with a thousands
                    ' separator and two decimals.
                    stConsole += vbCrLf + vbCrLf + "Download Rate:    " + (engine.TotalDownloadSpeed / 1024).ToString(",0.00") + " KB/s"
                    stConsole += vbCrLf + "Upload Rate:    " + (engine.TotalUploadSpeed / 1024).ToString(",0.00") + " KB/s"
                    stConsole += vbCrLf + vbCrLf + "Connections:    " + engine.ConnectionManager.OpenConnections.ToString
                    stConsole += vbCrLf + ((totalDownloaded / 1024) / 1024).ToString(",0.00 MB") + " / " + ((totalSize / 1024) / 1024).ToString(",0.00 MB")
                    stConsole += vbCrLf + vbCrLf + "Progress:    " & Math.Floor(manager.Progress).ToString & "%"

                    If engine.TotalDownloadSpeed > 0 Then
                        available = totalSize - totalDownloaded

                        ' A negative remainder is shown as under a minute instead of a negative
                        ' time.
                        If available < 0 Then
                            available = 0
                            eta = "Less than a minute"
                        Else
                            ' Remaining bytes over current speed give seconds; for example,
                            ' 94,371,840 bytes at 1,048,576 bytes per second is 90 s, shown as "1
                            ' min 30 sec".
                            timeSpan = TimeSpan.FromSeconds(available / engine.TotalDownloadSpeed)
                            eta = ""

                            ' Zero parts are left out, so exactly 60 s reads "1 min ".
                            If Not timeSpan.Hours = 0 Then eta += timeSpan.Hours.ToString & " hour "
                            If Not timeSpan.Minutes = 0 Then eta += timeSpan.Minutes.ToString() & " min "
                            If Not timeSpan.Seconds = 0 Then eta += timeSpan.Seconds.ToString() & " sec"
                        End If
                    Else
                        eta = "Unknown"
                    End If

                    stConsole += vbCrLf + "ETA:    " & eta
                Else
                    stConsole += vbcrlf + vbCrLf + "Initializing download... please wait."
                End If

                stConsole += vbCrLf

                '''Set the progress bar and taskbar thumb location.
                inPercent = Math.Floor(manager.Progress)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the torrent's HTTP seeds while a download runs: each base URL from stWebSeedURLs
    ''' plus the torrent's file path becomes a seed, unless a connected peer already has exactly
    ''' that URI. Any failure is ignored and the next tick tries again.
    ''' </summary>
    Private Sub tmrWebSeeds_Tick(sender As Object, e As EventArgs) Handles tmrWebSeeds.Tick
        Try
            Dim strSeeds() As String
            Dim strSeed As String
            Dim strExtension As String = ""
            Dim blConnected As Boolean = False

            If blDownloading Then
                If Not manager.Torrent Is Nothing And Not stWebSeedURLs = "" Then
                    ' The loop leaves the last file's path in strExtension, the same file GetPatch
                    ' later runs.
                    For Each fileCurrent As TorrentFile In manager.Torrent.Files
                        strExtension = fileCurrent.Path
                    Next

                    strSeeds = stWebSeedURLs.Split(vbLf)
                    ' The seed list is rebuilt from scratch on every tick.
                    torrent.GetRightHttpSeeds.Clear()

                    For Each strSeed In strSeeds
                        blConnected = False

                        For Each peer In manager.GetPeers
                            If peer.Uri.AbsoluteUri = (strSeed & strExtension) Then
                                blConnected = True
                            End If
                        Next

                        If blConnected = False Then torrent.GetRightHttpSeeds.Add(strSeed & strExtension)
                    Next
                End If
            End If
        Catch exx As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on thNotes: fetches the compressed notes with the current user's default credentials
    ''' and stores the decoded RTF in stNotes for tmrGetNotes_Tick.
    ''' </summary>
    Private Sub BackgroundProcess()
        Try
            Dim request As HttpWebRequest = WebRequest.Create(stNotesURL)
            request.Credentials = CredentialCache.DefaultCredentials
            request.Timeout = inNotesTimeout

            Dim response As HttpWebResponse = request.GetResponse
            Dim requestStream As Stream = response.GetResponseStream()

            stNotes = DecompressMemory(StreamToMemory(requestStream))
        Catch ex As Exception
            ' On any failure stNotes gets a small RTF document holding the lower-cased message, so
            ' rtNotes.Rtf can still load it.
            stNotes = "{\rtf1\ansi\ansicpg1252\deff0\deflang4105{\fonttbl{\f0\fnil\fcharset0 Arial;}}\viewkind4\uc1\pard\fs20Error getting patch notes: " & ex.Message.ToLower & ".\par }"
        End Try
    End Sub

    ''' <summary>
    ''' Runs on thCheckPatch, and again after each installed patch. Outside a debugger it first
    ''' replaces and restarts updater.exe when its MD5 differs from the server's, then hands over to
    ''' updater.exe if this launcher's own MD5 differs. It then hashes the game binary, looks it up
    ''' in the revision list, and either enables Play or installs the matching patch; all errors end
    ''' in "Scan error!".
    ''' </summary>
    Private Sub CheckPatch()
        Try
            Dim stRevisionData, stGameVersion, stThatLauncherHash As String

            stThatLauncherHash = ""
            stRevisionData = ""
            stGameVersion = ""

            ' Under a debugger the updater and launcher checks are skipped and only the game files
            ' are scanned.
            If Debugger.IsAttached = False Then
                stConsole = "Scanning updater..."

                ' A missing updater.exe makes MD5CalcFile throw, which ends the scan with an
                ' error.
                Dim stUpdaterHash As String = MD5CalcFile(stUpdaterFile)
                Dim wrThatUpdater As New WebClient()
                Dim stThatUpdater As Stream = wrThatUpdater.OpenRead(stUpdaterHashURL)
                Dim stThatUpdaterHash As String

                Using srUpdater As New StreamReader(stThatUpdater)
                    stThatUpdaterHash = srUpdater.ReadToEnd()
                End Using

                ' The comparison is exact and untrimmed, so the served text must be just the 32
                ' uppercase hex digits MD5CalcFile returns.
                If Not stThatUpdaterHash = stUpdaterHash Then
                    stConsole = "Downloading new updater..."

                    Dim wrUpdater As New WebClient()
                    ' Downloads beside the old file and swaps it in, then starts the new updater
                    ' and exits.
                    wrUpdater.DownloadFile(stUpdaterURL, stUpdaterFile & ".temp")
                    If File.Exists(stUpdaterFile) Then File.Delete(stUpdaterFile)
                    File.Move(stUpdaterFile & ".temp", stUpdaterFile)
                    Process.Start(stUpdaterFile)
                    Application.Exit()
                    Exit Sub
                End If

                stConsole = "Scanning launcher..."

                Dim stLauncherHash As String = MD5CalcFile(Application.ExecutablePath())
                Dim wrThatLauncher As New WebClient()
                Dim stThatLauncher As Stream = wrThatLauncher.OpenRead(stHashURL)

                Using srLauncher As New StreamReader(stThatLauncher)
                    stThatLauncherHash = srLauncher.ReadToEnd()
                End Using

                If Not stThatLauncherHash = stLauncherHash Then
                    Process.Start(stUpdaterFile)
                    ' CheckPatch runs on a worker thread, so the form is closed through Invoke.
                    Me.Invoke(New MethodInvoker(AddressOf Close))
                    Exit Sub
                End If
            End If

            stConsole = "Scanning game files..."
            Dim stGameHash As String = MD5CalcFile(stMonitorFile)

            stConsole = "Getting revision data..."

            Dim wrRevisions As New WebClient()
            Dim strRevisions As Stream = wrRevisions.OpenRead(stRevisionURL)
            Using srRevisions As New StreamReader(strRevisions)
                stRevisionData = srRevisions.ReadToEnd()
            End Using

            ' For example, with lines "AAA,3", "BBB,2", "CCC,1" and a game hash of BBB, the loop
            ' stops with ctr = 2 and version "2", so the patch file is mopatch2.torrent; a hash of
            ' AAA stops with ctr = 1.
            Dim strArray() As String = stRevisionData.Split(vbLf)
            Dim strRevision As String
            Dim strFields() As String
            Dim ctr As Short = 1

            For Each strRevision In strArray
                strFields = strRevision.Split(",")

                If strFields(0) = stGameHash Then
                    stGameVersion = strFields(1)
                    Exit For
                End If

                ctr += 1
            Next

            If Not stGameVersion = "" Then
                If ctr > 1 Then
                    ' After a successful install, CheckPatch calls itself to re-hash the game and
                    ' fetch the next patch; the chain stops when the hash matches the first line
                    ' or GetPatch returns False.
                    If GetPatch(stPatchPrefix & stGameVersion.Trim & stPatchSuffix) Then CheckPatch()
                Else
                    Me.Invoke(New MethodInvoker(AddressOf EnablePlay))
                End If
            Else
                ' A hash absent from the list leaves Play disabled.
                stConsole = "Unknown file version!" & vbCrLf & "Your installation is corrupted." & vbCrLf & "Please re-install the game client."
            End If
        Catch ex As Exception
            stConsole = "Scan error!" + vbCrLf + vbCrLf + ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Downloads one patch: the .torrent file over HTTP with byte progress, then its contents
    ''' through MonoTorrent, then runs the downloaded installer and waits for it. Returns True only
    ''' when the download completed and the installer exited with 0; any exception sets a download
    ''' error and returns False.
    ''' </summary>
    Private Function GetPatch(ByVal stFilename As String)
        Dim blSuccess As Boolean
        Dim WC As WebClient
        Dim stream As Stream
        Dim dht As DhtEngine
        Dim nodes As String
        Dim settings As EngineSettings

        Try
            If Not System.IO.Directory.Exists(stPatchFolder) Then System.IO.Directory.CreateDirectory(stPatchFolder)

            ' FileMode.Create overwrites a torrent file left over from an earlier attempt.
            Dim fsPatch As New FileStream(Path.Combine(stPatchFolder, stFilename), FileMode.Create)
            Dim byBuffer() As Byte = New Byte(999) {}
            Dim intRead As Integer

            ' Strips prefix and suffix: "mopatch2.torrent" is 16 characters, so Substring(7, 16 -
            ' 7 - 8) gives "2".
            stFileVersions = stFilename.Substring(stPatchPrefix.Length, stFilename.Length - stPatchPrefix.Length - stPatchSuffix.Length)

            stConsole = "Downloading " & stFileVersions & "..."
            inPercent = 0
            inProgress = 0

            ''Setup request to download patch file.
            Dim request As HttpWebRequest = WebRequest.Create(stPatchURL & stFilename)
            Dim response As HttpWebResponse = request.GetResponse
            Dim requestStream As Stream = request.GetResponse.GetResponseStream()
            ' ContentLength is -1 when the server sends no length; then the comparison below fails
            ' on the first read and the bar jumps straight to 100.
            Dim intTotal As Integer = response.ContentLength

            ''Begin downloading patch file.
            Do
                intRead = requestStream.Read(byBuffer, 0, 1000)
                fsPatch.Write(byBuffer, 0, intRead)

                ' Progress is capped at intTotal; for example, 250,000 of 1,000,000 bytes gives 25
                ' percent.
                If inProgress + intRead <= intTotal Then
                    inProgress += intRead
                    inPercent = (inProgress / intTotal) * 100
                Else
                    inProgress = intTotal
                    inPercent = 100
                End If
            Loop Until intRead = 0

            requestStream.Close()
            fsPatch.Close()

            ''Start downloading actual patch contents.
            inPercent = 0
            stConsole = "Downloading patch contents..." & vbCrLf
            blDownloading = True

            settings = New EngineSettings(stDownloadsPath, My.Settings.TorrentPort)
            settings.PreferEncryption = False
            settings.AllowedEncryption = MonoTorrent.Client.Encryption.EncryptionTypes.All
            ' Speed limits are stored in KB/s, and the engine takes bytes per second.
            settings.GlobalMaxUploadSpeed = My.Settings.UploadLimit * 1024
            settings.GlobalMaxDownloadSpeed = My.Settings.DownloadLimit * 1024

            Dim tSettings = New TorrentSettings(20, My.Settings.MaxConnections, My.Settings.DownloadLimit * 1024, My.Settings.UploadLimit * 1024)
            tSettings.EnablePeerExchange = True
            tSettings.UseDht = True
            tSettings.ConnectionRetentionFactor = 0

            'Start the torrent.
            engine = New ClientEngine(settings)
            torrent = Torrent.Load(Path.Combine(stPatchFolder, stFilename))

            manager = New TorrentManager(torrent, stDownloadsPath, tSettings)
            AddHandler manager.TorrentStateChanged, AddressOf TorrentStateChanged

            'Enable web seeds.
            Me.Invoke(New MethodInvoker(Sub() tmrWebSeeds.Enabled = True))

            If Not manager.Torrent Is Nothing Then
                For Each file As TorrentFile In manager.Torrent.Files
                    ' From here on stFilename holds the last file path in the torrent, which is
                    ' the installer run after the download.
                    stFilename = file.Path
                Next
            End If

            WC = New WebClient()
            stream = WC.OpenRead(stWebSeedURL)

            Using srWebSeeds As New StreamReader(stream)
                stWebSeedURLs = srWebSeeds.ReadToEnd()
            End Using

            Dim port As Integer = My.Settings.TorrentPort

            ' The DHT listener uses the same port as the torrent engine, on all local addresses.
            Dim listener As DhtListener = New DhtListener(New IPEndPoint(Net.IPAddress.Any, port))
            dht = New DhtEngine(listener)

            engine.RegisterDht(dht)
            listener.Start()

            Dim nodebytes() As Byte = Nothing
            nodes = Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "nodes.mot")

            ' nodes.mot holds the DHT nodes saved at the end of the previous download.
            If System.IO.File.Exists(nodes) Then
                nodebytes = System.IO.File.ReadAllBytes(nodes)
                dht.Start(nodebytes)
            End If

            'Automatically start the torrent.
            engine.Register(manager)
            engine.StartAll()
            blShowProgressBar = True

            'Start the download timer.
            Me.Invoke(New MethodInvoker(Sub() tmrTorrent.Enabled = True))

            ' Polls until the torrent is complete (Seeding) or Stopped.
            While manager.State <> TorrentState.Seeding And manager.State <> TorrentState.Stopped
                inPercent = Math.Floor(manager.Progress)

                ''doevents.
                Application.DoEvents()
            End While

            'Disable web seeds.
            Me.Invoke(New MethodInvoker(Sub() tmrWebSeeds.Enabled = False))

            'Disable download timer.
            Me.Invoke(New MethodInvoker(Sub() tmrTorrent.Enabled = False))

            blShowProgressBar = False
            inPercent = 0
            blDownloading = False

            ' Closes the Advanced status dialog if the user opened it.
            If blStatusOpen = True Then
                blStatusOpen = False
                Me.Invoke(New MethodInvoker(Sub() frmStatus.Close()))
            End If

            stConsole = "Installing patch... please wait." + vbCrLf + vbCrLf + "This may take several minutes."

            manager.Stop()
            RemoveHandler manager.TorrentStateChanged, AddressOf TorrentStateChanged
            ' Saves the DHT node list for the next run.
            System.IO.File.WriteAllBytes(nodes, dht.SaveNodes)

            'Set download to false.
            blDownloadStarted = False

            ' A torrent that stopped short ends the patch chain through the catch below.
            If manager.Progress < 100 Then Throw New Exception("The patch download stopped before it was complete.")

            'Wait for file to be available.
            Do While Not File.Exists(Path.Combine(stDownloadsPath, stFilename))
                ''doevents.
                Application.DoEvents()
            Loop

            Dim prcInstaller As Process

            ''Launch the executable.
            blInstalling = True
            ' blInstalling makes closing the window ask first while the installer runs.
            prcInstaller = Process.Start(Path.Combine(stDownloadsPath, stFilename))

            Do While Not prcInstaller.HasExited
                ''doevents.
                Application.DoEvents()
            Loop

            'Set installing to false.
            blInstalling = False

            ''Return error code.
            blSuccess = PatchLevel(prcInstaller.ExitCode)

            ' The installer is deleted only after a successful run; DeleteFile ignores failures.
            If blSuccess Then DeleteFile(Path.Combine(stDownloadsPath, stFilename))
            Return blSuccess
        Catch ex As Exception
            stConsole = "Download error!" + vbCrLf + ex.Message
            blDownloading = False
            Return False
        End Try
    End Function

    ''' <summary>
    ''' When the torrent reaches Stopped, closes the status dialog and hides the Advanced link
    ''' through Invoke, then unregisters and disposes the manager and engine, so GetPatch builds new
    ''' ones for the next patch.
    ''' </summary>
    Private Sub TorrentStateChanged(ByVal o As Object, ByVal e As TorrentStateChangedEventArgs)
        If e.NewState = TorrentState.Stopped Then
            If blStatusOpen = True Then
                blStatusOpen = False
                Me.Invoke(New MethodInvoker(Sub() frmStatus.Close()))
            End If
            Me.Invoke(New MethodInvoker(Sub() linkAdvanced.Visible = False))
            engine.Unregister(manager)
            manager.Dispose()
            engine.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The scroll, play, quit, music and settings buttons swap background images for their pressed,
    ''' hover and normal states; the play images change only once blPlayEnabled is True, and the
    ''' music images follow blMusicPlaying.
    ''' </summary>
    Private Sub butScrollUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butScrollUp.MouseDown
        butScrollUp.BackgroundImage = My.Resources.ScrollBarUpMoDown
    End Sub

    Private Sub butScrollUp_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butScrollUp.MouseEnter
        butScrollUp.BackgroundImage = My.Resources.ScrollBarUpMoOver
    End Sub

    Private Sub butScrollUp_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butScrollUp.MouseLeave
        butScrollUp.BackgroundImage = My.Resources.ScrollBarUpMoOff
    End Sub

    Private Sub butScrollUp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butScrollUp.MouseUp
        butScrollUp.BackgroundImage = My.Resources.ScrollBarUpMoOff
    End Sub

    Private Sub butScrollDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butScrollDown.MouseDown
        butScrollDown.BackgroundImage = My.Resources.ScrollBarDownMoDown
    End Sub

    Private Sub butScrollDown_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butScrollDown.MouseEnter
        butScrollDown.BackgroundImage = My.Resources.ScrollBarDownMoOver
    End Sub

    Private Sub butScrollDown_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butScrollDown.MouseLeave
        butScrollDown.BackgroundImage = My.Resources.ScrollBarDownMoOff
    End Sub

    Private Sub butScrollDown_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butScrollDown.MouseUp
        butScrollDown.BackgroundImage = My.Resources.ScrollBarDownMoOff
    End Sub

    Private Sub butScrollBar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butScrollBar.MouseEnter
        butScrollBar.BackgroundImage = My.Resources.ScrollBarSliderMoOver
    End Sub

    Private Sub butScrollBar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butScrollBar.MouseLeave
        butScrollBar.BackgroundImage = My.Resources.ScrollBarSliderMoOff
    End Sub

    Private Sub butPlay_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butPlay.MouseDown
        If blPlayEnabled Then butPlay.BackgroundImage = My.Resources.PlayMoDown
    End Sub

    Private Sub butPlay_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPlay.MouseEnter
        If blPlayEnabled Then butPlay.BackgroundImage = My.Resources.PlayMoOver
    End Sub

    Private Sub butPlay_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butPlay.MouseLeave
        If blPlayEnabled Then butPlay.BackgroundImage = My.Resources.PlayMoOff
    End Sub

    Private Sub butPlay_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butPlay.MouseUp
        If blPlayEnabled Then butPlay.BackgroundImage = My.Resources.PlayMoOff
    End Sub

    Private Sub butQuit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butQuit.MouseDown
        butQuit.BackgroundImage = My.Resources.QuitMoDown
    End Sub

    Private Sub butQuit_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butQuit.MouseEnter
        butQuit.BackgroundImage = My.Resources.QuitMoOver
    End Sub

    Private Sub butQuit_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butQuit.MouseLeave
        butQuit.BackgroundImage = My.Resources.QuitMoOff
    End Sub

    Private Sub butQuit_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles butQuit.MouseUp
        butQuit.BackgroundImage = My.Resources.QuitMoOff
    End Sub

    Private Sub butMusic_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butMusic.MouseEnter
        If blMusicPlaying = True Then
            butMusic.BackgroundImage = My.Resources.MusicPauseMoOver
        Else
            butMusic.BackgroundImage = My.Resources.MusicPlayMoOver
        End If
    End Sub

    Private Sub butMusic_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butMusic.MouseLeave
        If blMusicPlaying = True Then
            butMusic.BackgroundImage = My.Resources.MusicPauseMoOff
        Else
            butMusic.BackgroundImage = My.Resources.MusicPlayMoOff
        End If
    End Sub

    Private Sub butSettings_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSettings.MouseEnter
        butSettings.BackgroundImage = My.Resources.OptionsMoOver
    End Sub

    Private Sub butSettings_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles butSettings.MouseLeave
        butSettings.BackgroundImage = My.Resources.OptionsMoOff
    End Sub

    ''' <summary>
    ''' Returns a value from low to high inclusive, since Next excludes its upper bound, so
    ''' RandomNumber(1, 6) gives 1 to 6; the Static Random is created once and shared by every call.
    ''' </summary>
    Private Function RandomNumber(ByVal low As Integer, ByVal high As Integer) As Integer
        Static rndWizard As System.Random = New System.Random()
        Return rndWizard.Next(low, high + 1)
    End Function

    ''' <summary>
    ''' Touches lblConsole directly, so it is called only from tmrUpdateConsole_Tick on the UI
    ''' thread.
    ''' </summary>
    Private Sub SetConsole(ByVal Text As String)
        stConsole = Text
        lblConsole.Text = Text
    End Sub

    ''' <summary>
    ''' Taskbar progress needs version 6.1 or later: 6.0 gives False, while 6.1 and 10.0 give True.
    ''' </summary>
    Private Function SupportsTaskProgress()
        If Environment.OSVersion.Version.Major = 6 Then
            If Environment.OSVersion.Version.Minor >= 1 Then
                Return True
            Else
                Return False
            End If
        ElseIf Environment.OSVersion.Version.Major > 6 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the file's MD5 as 32 uppercase hex digits, the form CheckPatch compares with the
    ''' server's text; the file must exist.
    ''' </summary>
    Private Function MD5CalcFile(ByVal filepath As String) As String
        Dim md5 As New MD5CryptoServiceProvider()
        Dim fs As New IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)

        md5.ComputeHash(fs)

        fs.Close()

        Dim hash() As Byte = md5.Hash
        Dim sb As New System.Text.StringBuilder

        For Each b As Byte In hash
            sb.Append(String.Format("{0:X2}", b))
        Next

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Moves the slider to match intLine, which callers set beforehand: 30 of 120 lines is 25
    ''' percent, placing Top at 25 * 198 / 100 + 140 = 189.5, rounded to 190. With intLines = 0 the
    ''' division gives a value an Integer cannot hold, and the resulting exception is swallowed so
    ''' the slider stays put.
    ''' </summary>
    Private Sub SetSliderPosition(ByVal inTargetLine)
        Try
            Dim intPercent As Integer = intLine * 100 / intLines
            butScrollBar.Top = intPercent * (inBottomY - inTopY) / 100 + inTopY
        Catch ex As Exception
            'Ignore error.
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the delete call succeeds and False on any exception.
    ''' </summary>
    Private Function DeleteFile(ByVal Filename As String)
        Try
            IO.File.Delete(Filename)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Decompresses a whole gzip stream held in memory, decodes it as ASCII and disposes the passed
    ''' stream. Errors are shown in a message box and rethrown, so BackgroundProcess falls back to
    ''' its error notes.
    ''' </summary>
    Public Function DecompressMemory(ByRef Stream As System.IO.MemoryStream)
        Try
            'Uncompress the stream
            Dim GZipDecompressor As New System.IO.Compression.GZipStream(Stream, IO.Compression.CompressionMode.Decompress)
            'The next 3 lines of code retrieve the decompressed size
            Stream.Position = Stream.Length - 5
            Dim Bytes4(3) As Byte
            Stream.Read(Bytes4, 0, Bytes4.Length)
            ' Four bytes read near the end of the data, in machine byte order, give the size of
            ' the output buffer; the stream is rewound before decompressing.
            Dim DecompSize As Integer = BitConverter.ToInt32(Bytes4, 0)
            Stream.Position = 0
            Dim stTemp(DecompSize - 1) As Byte
            'Perform the uncompression, puts it in stTemp(); one Read may return only a part.
            Dim intDone As Integer = 0
            ' Reads repeatedly because one Read may return fewer bytes than asked; a zero read
            ' ends the loop early, leaving the rest of the buffer as zeros.
            Do While intDone < DecompSize
                Dim intRead As Integer = GZipDecompressor.Read(stTemp, intDone, DecompSize - intDone)
                If intRead = 0 Then Exit Do
                intDone += intRead
            Loop
            'Release resources
            GZipDecompressor.Dispose()
            ' The bytes are then decoded as ASCII, so any byte above 127 turns into "?".
            Stream.Dispose()
            'Clean up, create an ascii encoding class to convert bytes into their
            'Character values.
            Dim enc As New System.Text.ASCIIEncoding()
            'Now this function returns a string, but as an object, we need to cast it so remember to do that.
            Return enc.GetString(stTemp)
        Catch ex As Exception
            MessageBox.Show("Compression error!" & vbCrLf + ex.ToString)
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Copies a stream from its current position into a new MemoryStream in 1024-byte blocks and
    ''' rewinds the result so callers read from the start.
    ''' </summary>
    Public Function StreamToMemory(ByVal input As Stream) As MemoryStream
        Dim bufferBlock(1023) As Byte
        ' Starting at 1024 makes the loop run; each later Read asks for at most as many bytes as
        ' the previous one returned, and a zero read ends the loop.
        Dim intCurrentRead As Integer = 1024
        Dim ms As MemoryStream

        'Initialize our memory stream to the length of the passed in stream
        If input.CanSeek Then
            ' Seekable input pre-sizes the buffer; non-seekable input, such as a response stream,
            ' grows it as it is written.
            ms = New MemoryStream(CInt(input.Length))
        Else
            ms = New MemoryStream
        End If

        'Start reading from beginning of the stream...
        Do Until intCurrentRead = 0
            'and read the content in block size...
            intCurrentRead = input.Read(bufferBlock, 0, intCurrentRead)
            'until we're done and then write the buffer contents
            ms.Write(bufferBlock, 0, intCurrentRead)
        Loop

        'Seek the beginning of the final output
        ms.Position = 0

        'and return 
        Return ms
    End Function

    ''' <summary>
    ''' Loads this executable as an assembly and returns its manifest resource named exactly
    ''' "music.wav", or Nothing when there is none.
    ''' </summary>
    Protected Function GetEmbeddedResourceStream() As Stream

        Dim a As Assembly = Assembly.LoadFrom(Application.ExecutablePath)
        'From the embedded resources, use the resource which is in the form
        'Namespace.SoundFilename
        Dim s As Stream = a.GetManifestResourceStream("music.wav")
        'Return the stream
        Return s

    End Function

    ''' <summary>
    ''' A negative delta (wheel toward the user) scrolls down three lines and anything else scrolls
    ''' up three, with intLine clamped and the slider moved as for the arrow buttons.
    ''' </summary>
    Private Sub rtNotes_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles rtNotes.MouseWheel
        If e.Delta < 0 Then
            SendMessage(rtNotes.Handle, EM_LINESCROLL, 0, intScrollInterval)
            intLine += intScrollInterval
            If intLine > intLines Then intLine = intLines
            SetSliderPosition(intLine)
        Else
            SendMessage(rtNotes.Handle, EM_LINESCROLL, 0, -intScrollInterval)
            intLine -= intScrollInterval
            If intLine < 0 Then intLine = 0
            SetSliderPosition(intLine)
        End If
    End Sub

    ''' <summary>
    ''' Turns the installer's exit code into a status message and returns True only for 0; unknown
    ''' codes are shown by number.
    ''' </summary>
    Private Function PatchLevel(ByVal errorLevel As Integer)
        Select Case errorLevel
            Case 0
                stConsole = "Installing patch... done."
            Case 1
                stConsole = "Patching error!" + vbCrLf + "The patch process was terminated unexpectedly."
            Case 5
                stConsole = "Patching error!" + vbCrLf + "The patch was aborted by the user."
            Case 10
                stConsole = "Patching error!" + vbCrLf + "Patch archive does not exist."
            Case 11
                stConsole = "Patching error!" + vbCrLf + "Invalid start mode: Missing __IRAFN command line switch."
            Case 12
                stConsole = "Patching error!" + vbCrLf + "Invalid module name."
            Case 13
                stConsole = "Patching error!" + vbCrLf + "Failed to initialize patch archive."
            Case 14
                stConsole = "Patching error!" + vbCrLf + "Failed to extract primer file."
            Case 15
                stConsole = "Patching error!" + vbCrLf + "Failed to extract patch data from archive."
            Case 16
                stConsole = "Patching error!" + vbCrLf + "Failed to find patch data file."
            Case 17
                stConsole = "Patching error!" + vbCrLf + "Failed to load patch data file."
            Case 18
                stConsole = "Patching error!" + vbCrLf + "Silent patch INI file not found."
            Case 19
                stConsole = "Patching error!" + vbCrLf + "Error extracting image file."
            Case 20
                stConsole = "Patching error!" + vbCrLf + "Archive integrity check failed."
            Case 50
                stConsole = "Patching error!" + vbCrLf + "Unable to open archive file."
            Case 51
                stConsole = "Patching error!" + vbCrLf + "Unable to allocate memory buffer."
            Case 52
                stConsole = "Patching error!" + vbCrLf + "Could not find data segment."
            Case 53
                stConsole = "Patching error!" + vbCrLf + "Could not find patch size."
            Case 54
                stConsole = "Patching error!" + vbCrLf + "Failed to read patch engine."
            Case 55
                stConsole = "Patching error!" + vbCrLf + "Unable to open patch file."
            Case 56
                stConsole = "Patching error!" + vbCrLf + "Could not determine a temp directory name."
            Case 57
                stConsole = "Patching error!" + vbCrLf + "You must have at least 2MB of free space on your TEMP drive!"
            Case 101
                stConsole = "Patching error!" + vbCrLf + "A plugin used in the patch failed to be initialized."
            Case 102
                stConsole = "Patching error!" + vbCrLf + "One or more of the patch's screens could not be displayed."
            Case 103
                stConsole = "Patching error!" + vbCrLf + "Invalid pointer during patch execution."
            Case 104
                stConsole = "Patching error!" + vbCrLf + "Patch failed during application."
            Case 105
                stConsole = "Patching error!" + vbCrLf + "The file that will be patched could not be found."
            Case 106
                stConsole = "Patching error!" + vbCrLf + "An error occurred when trying to delete the original file."
            Case 107
                stConsole = "Patching error!" + vbCrLf + "An error occurred when trying to rename the original file."
            Case 108
                stConsole = "Patching error!" + vbCrLf + "There is not enough free disk space to patch the software."
            Case 109
                stConsole = "Patching error!" + vbCrLf + "The target drive does not exist."
            Case 1200
                stConsole = "Patching error!" + vbCrLf + "The user is not running with administrative privileges."
            Case 1205
                stConsole = "Patching error!" + vbCrLf + "The software being patched is running and could not be shut down."
            Case 1210
                stConsole = "Patching error!" + vbCrLf + "The software being patched could not be found on the user's system."
            Case 1240
                stConsole = "Patching error!" + vbCrLf + "The current version of the software was already installed on the user's system. No patch was necessary."
            Case 1250
                stConsole = "Patching error!" + vbCrLf + "The system needs to be rebooted in order to complete the patch."
            Case 2000
                stConsole = "Patching error!" + vbCrLf + "Remove legacy file failed."
            Case 2001
                stConsole = "Patching error!" + vbCrLf + "Failed to backup a file."
            Case Else
                stConsole = "Patching error!" + vbCrLf + "(" + errorLevel.ToString + ") An unknown error has occurred!"
        End Select

        If errorLevel = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' While downloading or installing, closing needs confirmation: OK lets the form close, and any
    ''' other answer keeps it open.
    ''' </summary>
    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If blDownloading Or blInstalling Then
            Dim retval As MsgBoxResult

            If blDownloading Then
                retval = MsgBox("The Mortal Online launcher is currently downloading a patch!" & vbCrLf & vbCrLf & "While your progress for this patch will resume when the launcher is restarted, you will lose your download priority and thus downloading speed may be reduced." & vbCrLf & vbCrLf & "Are you sure you wish to close the launcher now?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Laucher Shutdown")
            ElseIf blInstalling Then
                retval = MsgBox("The Mortal Online launcher is currently installing a patch!" & vbCrLf & vbCrLf & "It is recommended that you do not close the launcher during this process.  Patch installation may take several minutes depending on the speed of your computer and the size of the patch." & vbCrLf & vbCrLf & "Are you sure you wish to close the launcher now?", MsgBoxStyle.OkCancel + MsgBoxStyle.Critical + MsgBoxStyle.Question, "Laucher Shutdown")
            End If

            If retval = MsgBoxResult.Ok Then
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        Else
            e.Cancel = False
        End If
    End Sub

End Class
