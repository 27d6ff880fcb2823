Imports System.IO.Compression
Imports Launcher = Mortal_Online_Launcher.frmMain
Imports LauncherSettings = Mortal_Online_Launcher.My.MySettings

<TestFixture>
Public Class LauncherTests
    Const Base As String = "http://www.gamepatch.example/"

    ' Runs the launcher's check with the server knowing this test process (or the given hash) as the
    ' current launcher and the given updater; the game file lies where patches in the downloads
    ' folder find it; returns the console text.
    Private Function Check(ByVal game() As Byte, ByVal revisions As String, ByVal updater As String, ByVal serverUpdater() As Byte, Optional ByVal launcherHash As String = Nothing) As String
        Dim folder As String = TempFolder()
        Dim monitor As String = Path.Combine(folder, "UnrealEngine3", "Binaries", "Win32", "NowGame.exe")
        Directory.CreateDirectory(Path.GetDirectoryName(monitor))
        File.WriteAllBytes(monitor, game)
        Serve(Base & "patchhash.txt", If(launcherHash, Md5(File.ReadAllBytes(Application.ExecutablePath))))
        ' The updater hash and the mirror copy come from the same bytes, so the served updater
        ' always matches its hash; a test makes the local updater stale by passing different
        ' bytes.
        Serve(Base & "updaterhash.txt", Md5(serverUpdater))
        Serve("http://mirror.gamepatch.example/updater.exe", serverUpdater)
        Serve(Base & "revisions.txt", revisions)
        Using form As New Launcher
            SetField(form, "stMonitorFile", monitor)
            SetField(form, "stUpdaterFile", updater)
            SetField(form, "stDownloadsPath", folder)
            SetField(form, "stPatchFolder", Path.Combine(folder, "patches"))
            ' CreateHandle gives the form a window handle without showing it, and CheckPatch then
            ' runs synchronously on the test thread.
            CallPrivate(form, "CreateHandle")
            CallPrivate(form, "CheckPatch")
            Return GetField(form, "stConsole")
        End Using
    End Function

    Private Function CurrentUpdater() As String
        Dim updater As String = Path.Combine(TempFolder(), "updater.exe")
        File.WriteAllBytes(updater, GameBytes())
        Return updater
    End Function

    <Test>
    Public Sub RevisionCheck()
        Dim game() As Byte = {1, 2, 3}
        ' Each line is an MD5 and a revision number. The game bytes {1,2,3} match the first line,
        ' marked 102, so the client counts as up to date.
        Dim revisions As String = Md5(game) & ",102" & vbLf & "00,101"
        Assert.That(Check(game, revisions, CurrentUpdater, GameBytes), [Is].EqualTo("Client is up to date." & vbCrLf & "Ready!"))
        ' The single byte 9 hashes to neither listed value, so no revision is found.
        Assert.That(Check({9}, revisions, CurrentUpdater, GameBytes), Does.StartWith("Unknown file version!"))
    End Sub

    <Test>
    Public Sub NewUpdaterReplacesTheOldOne()
        Dim updater As String = CurrentUpdater()
        ' One extra zero byte makes the server's updater hash differ from the local copy's, so the
        ' check should overwrite the local updater with exactly these bytes.
        Dim newer() As Byte = GameBytes.Concat({CByte(0)}).ToArray
        Check({1}, Md5({1}) & ",102", updater, newer)
        Assert.That(File.ReadAllBytes(updater), [Is].EqualTo(newer))
    End Sub

    <Test>
    Public Sub NewLauncherStartsTheUpdater()
        Dim updater As String = CurrentUpdater()
        ' The hash "00" cannot equal the MD5 of the test executable, so the launcher counts as
        ' outdated and the check stops after its first message.
        Assert.That(Check({1}, Md5({1}) & ",102", updater, GameBytes, "00"), [Is].EqualTo("Scanning launcher..."))
        Assert.That(WaitForFile(Path.Combine(Path.GetDirectoryName(updater), "NowGame.args")), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub TorrentPatchBringsTheGameUpToDate()
        Dim game() As Byte = {1, 2, 3}
        Dim patched() As Byte = game.Concat(System.Text.Encoding.ASCII.GetBytes("revision" & vbLf)).ToArray
        Dim installer() As Byte = File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PatchInstaller.exe"))
        ' A hand-written single-file info dictionary: the name is the 14-character
        ' "mopatch101.exe" and the length is the installer's size, so the stub treats the served
        ' installer as the complete file.
        Serve(Base & "patches/mopatch101.torrent", "d4:infod6:lengthi" & installer.Length & "e4:name14:mopatch101.exeee")
        Serve(Base & "seed/mopatch101.exe", installer)
        Serve(Base & "webseeds.txt", Base & "seed/")
        ' The unpatched game matches 101 and the patched bytes match 102, so the up-to-date
        ' message proves that the patch ran and changed the file.
        Dim revisions As String = Md5(patched) & ",102" & vbLf & Md5(game) & ",101"
        Assert.That(Check(game, revisions, CurrentUpdater, GameBytes), [Is].EqualTo("Client is up to date." & vbCrLf & "Ready!"))
    End Sub

    <Test>
    Public Sub StoppedDownloadEndsInAnError()
        Dim folder As String = TempFolder()
        ' The torrent promises 10 bytes, but no file is served under seed/. The stub's fetches
        ' then fail and retry, and the manager stays in Downloading until it is stopped.
        Serve(Base & "patches/mopatch100.torrent", "d4:infod6:lengthi10e4:name14:mopatch100.exeee")
        Serve(Base & "webseeds.txt", Base & "seed/")
        Using form As New Launcher
            SetField(form, "stDownloadsPath", folder)
            SetField(form, "stPatchFolder", Path.Combine(folder, "patches"))
            CallPrivate(form, "CreateHandle")
            Dim managerField = form.GetType.Assembly.GetType("Mortal_Online_Launcher.modTorrent").GetField("manager")
            ' The shared manager is cleared first, so the wait below cannot see a manager left
            ' over from another test.
            managerField.SetValue(Nothing, Nothing)
            Dim result As Object = Nothing
            ' GetPatch blocks until the download ends, so it runs on a background thread while
            ' this thread pumps messages for the form.
            Dim worker As New Threading.Thread(Sub() result = CallPrivate(form, "GetPatch", "mopatch100.torrent")) With {.IsBackground = True}
            worker.Start()
            Do Until managerField.GetValue(Nothing) IsNot Nothing AndAlso managerField.GetValue(Nothing).State.ToString = "Downloading"
                Application.DoEvents()
            Loop
            ' Stopping moves the manager out of Downloading, and its worker then ends without
            ' reaching Seeding.
            managerField.GetValue(Nothing).Stop()
            For i As Integer = 1 To 300
                If Not worker.IsAlive Then Exit For
                Application.DoEvents()
                Threading.Thread.Sleep(100)
            Next
            ' The worker is given up to 30 seconds (300 waits of 100 ms) before its result is
            ' checked.
            Assert.That(result, [Is].False)
            Assert.That(GetField(form, "stConsole"), Does.StartWith("Download error!"))
        End Using
    End Sub

    <Test>
    Public Sub PlayStartsTheGame()
        Dim game As String = Path.Combine(TempFolder(), "NowGame.exe")
        File.WriteAllBytes(game, GameBytes)
        Using form As New Launcher
            SetField(form, "blPlayEnabled", True)
            SetField(form, "stGameExecutable", game)
            ' Both thread fields get the same unstarted thread, so the click handler finds thread
            ' objects in them.
            SetField(form, "thNotes", New Threading.Thread(New Threading.ThreadStart(AddressOf Application.DoEvents)))
            SetField(form, "thCheckPatch", GetField(form, "thNotes"))
            CallPrivate(form, "butPlay_Click", form, EventArgs.Empty)
        End Using
        Assert.That(WaitForFile(Path.Combine(Path.GetDirectoryName(game), "NowGame.args")), [Is].EqualTo("-hdL7jhsD"))
    End Sub

    <Test>
    Public Sub ClosingWhileDownloadingAsksFirst()
        Using form As New Launcher, answer As New Timer With {.Interval = 500, .Enabled = True}
            ' After 500 ms the timer closes the most recently opened form, which is the dialog
            ' that the closing handler shows, without giving an answer.
            AddHandler answer.Tick, Sub() Application.OpenForms(Application.OpenForms.Count - 1).Close()
            SetField(form, "blDownloading", True)
            Dim closing As New FormClosingEventArgs(CloseReason.UserClosing, False)
            CallPrivate(form, "frmMain_FormClosing", form, closing)
            ' Closing the dialog unanswered must cancel the launcher's close while a download
            ' runs.
            Assert.That(closing.Cancel, [Is].True)
        End Using
    End Sub

    <Test>
    Public Sub PatchExitCodes()
        Using form As New Launcher
            CallPrivate(form, "PatchLevel", 0)
            Assert.That(GetField(form, "stConsole"), [Is].EqualTo("Installing patch... done."))
            ' The console text accumulates, so the second message is checked only at its end.
            CallPrivate(form, "PatchLevel", 5)
            Assert.That(GetField(form, "stConsole"), Does.EndWith("The patch was aborted by the user."))
        End Using
    End Sub

    <Test>
    Public Sub PatchNotes()
        Dim gz As New MemoryStream
        Using zip As New GZipStream(gz, CompressionMode.Compress, True)
            Dim rtf() As Byte = System.Text.Encoding.ASCII.GetBytes("{\rtf1 notes\par }")
            zip.Write(rtf, 0, rtf.Length)
        End Using
        ' A stray byte after the gzip stream must not stop the notes from being read.
        gz.WriteByte(0)
        Serve(Base & "launchernotes.mof", gz.ToArray)
        Using form As New Launcher
            CallPrivate(form, "BackgroundProcess")
            Assert.That(GetField(form, "stNotes"), [Is].EqualTo("{\rtf1 notes\par }"))
            Unserve(Base & "launchernotes.mof")
            ' With the notes file removed, the same call must put an error text into the notes
            ' instead.
            CallPrivate(form, "BackgroundProcess")
            Assert.That(GetField(form, "stNotes"), Does.Contain("Error getting patch notes"))
        End Using
    End Sub

    <Test>
    Public Sub MusicChoiceIsRemembered()
        LauncherSettings.Default.MusicEnabled = True
        Using form As New Launcher
            ' The music is marked as playing, so the first click turns it off and stores false;
            ' the second click turns it back on.
            SetField(form, "blMusicPlaying", True)
            CallPrivate(form, "butMusic_Click", form, EventArgs.Empty)
            Assert.That(LauncherSettings.Default.MusicEnabled, [Is].False)
            CallPrivate(form, "butMusic_Click", form, EventArgs.Empty)
            Assert.That(LauncherSettings.Default.MusicEnabled, [Is].True)
        End Using
    End Sub
End Class

<TestFixture>
Public Class SettingsTests
    <Test>
    Public Sub OkAppliesFallbacksAndWritesTheIni()
        Dim ini As String = Path.Combine(TempFolder(), "NowEngine.ini")
        Using form As New Mortal_Online_Launcher.frmSettings
            SetField(form, "stIniFile", ini)
            form.Show()
            Assert.That(File.Exists(ini), "ini created from NowEngine")
            GetField(form, "txtPort").Text = "0"
            GetField(form, "txtConnections").Text = ""
            GetField(form, "chkLimitUpload").Checked = True
            GetField(form, "txtLimitUpload").Text = "3"
            GetField(form, "chkLimitDownload").Checked = False
            GetField(form, "cbVSync").Checked = True
            CallPrivate(form, "OK_Button_Click", form, EventArgs.Empty)
        End Using
        Dim settings = LauncherSettings.Default
        ' Port "0" falls back to 1108, blank connections fall back to 200 and an upload limit of 3
        ' is raised to 10, while the unchecked download limit stores 0.
        Assert.That({settings.TorrentPort, settings.MaxConnections, settings.UploadLimit, settings.DownloadLimit}, [Is].EqualTo({1108, 200, 10, 0}))
        ' The VSync box ends up as UseVsync in the SystemSettings section, read back through
        ' IniReader.
        Assert.That(New Mortal_Online_Launcher.IniReader(ini).ReadBoolean("SystemSettings", "UseVsync", False), [Is].True)
    End Sub

    <Test>
    Public Sub IniRoundTrip()
        Dim reader As New Mortal_Online_Launcher.IniReader(Path.Combine(TempFolder(), "a.ini"))
        ' The ini file does not exist yet, so the first Write creates it with a new section; the
        ' Integer and Boolean overloads store their ToString text.
        reader.Write("SystemSettings", "ResX", 1280)
        reader.Write("SystemSettings", "UseVsync", True)
        reader.Write("Engine.Engine", "Name", "x")
        Assert.That(reader.ReadInteger("SystemSettings", "ResX", 0), [Is].EqualTo(1280))
        Assert.That(reader.ReadBoolean("SystemSettings", "UseVsync", False), [Is].True)
        Assert.That(reader.ReadString("Engine.Engine", "Name", ""), [Is].EqualTo("x"))
        ' A key that is absent from an existing section returns the default.
        Assert.That(reader.ReadInteger("SystemSettings", "Missing", 7), [Is].EqualTo(7))
    End Sub
End Class
