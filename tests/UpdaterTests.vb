' Each test drives the launcher form's private update routine directly. It serves fake HTTP
' responses for the hash lists and the files, points the form at a launcher path and runs
' ThreadedStuff synchronously. It then checks the returned console text and the files on disk.
' Every test goes through RunUpdater, which serves the support list first.
Imports Updater = MO_Launcher.frmMain

<TestFixture>
Public Class UpdaterTests
    Const Base As String = "http://www.launcherfiles.example/"

    ''' <summary>
    ''' The console text is read inside the Using block, so it comes from the form before disposal.
    ''' </summary>
    Private Function RunUpdater(ByVal launcher As String, ByVal supportList As String) As String
        Serve(Base & "supporthash.txt", supportList)
        Using form As New Updater
            SetField(form, "stLauncherExe", launcher)
            CallPrivate(form, "ThreadedStuff")
            Return GetField(form, "stConsole")
        End Using
    End Function

    <Test>
    Public Sub ReplacesChangedLauncherAndFetchesMissingAndChangedSupport()
        Dim folder As String = TempFolder()
        Dim launcher As String = Path.Combine(folder, "Mortal Online Launcher.exe")
        Dim game() As Byte = GameBytes()
        ' One extra zero byte makes the local launcher's MD5 differ from the served patch hash, so
        ' the test's final check depends on the updater replacing it.
        File.WriteAllBytes(launcher, game.Concat({CByte(0)}).ToArray)
        Serve(Base & "patchhash.txt", Md5(game))
        Serve("http://files.launcherfiles.example/launcher.exe", game)
        Dim here As String = AppDomain.CurrentDomain.BaseDirectory
        ' support_a is removed and support_b gets content that cannot match the hash of "b",
        ' covering both missing and changed files.
        File.Delete(Path.Combine(here, "support_a.dat"))
        File.WriteAllText(Path.Combine(here, "support_b.dat"), "old")
        Serve("http://files.launcherfiles.example/support/support_a.dat", "a")
        Serve("http://files.launcherfiles.example/support/support_b.dat", "b")

        ' support_c has no hash in the list, so only its absence can cause the fetch.
        File.Delete(Path.Combine(here, "support_c.dat"))
        Serve("http://files.launcherfiles.example/support/support_c.dat", "c")

        ' A name with no hash is fetched when missing; the list may end with a newline.
        Dim console As String = RunUpdater(launcher, "support_a.dat," & Md5({AscW("a"c)}) & vbLf & "support_b.dat," & Md5({AscW("b"c)}) & vbLf & "support_c.dat" & vbLf)

        Assert.That(console, Does.Not.StartWith("Error"))
        Assert.That(File.ReadAllBytes(launcher), [Is].EqualTo(game))
        Assert.That(File.ReadAllText(Path.Combine(here, "support_a.dat")), [Is].EqualTo("a"))
        Assert.That(File.ReadAllText(Path.Combine(here, "support_b.dat")), [Is].EqualTo("b"))
        Assert.That(File.ReadAllText(Path.Combine(here, "support_c.dat")), [Is].EqualTo("c"))
    End Sub

    <Test>
    Public Sub RefusesSupportNameOutsideItsFolder()
        Dim launcher As String = Path.Combine(TempFolder(), "Mortal Online Launcher.exe")
        File.WriteAllBytes(launcher, GameBytes())
        ' The served hash matches the local launcher, so the expected error comes from the support
        ' name alone.
        Serve(Base & "patchhash.txt", Md5(GameBytes()))

        Assert.That(RunUpdater(launcher, "../outside.dll,00"), [Is].EqualTo("Error: Invalid support file name: ../outside.dll"))
    End Sub

    <Test>
    Public Sub MissingLauncherIsAnError()
        ' The support list is empty, so only the nonexistent launcher path can cause the error.
        Assert.That(RunUpdater(Path.Combine(TempFolder(), "none.exe"), ""), [Is].EqualTo("Error: Unable to find launcher!"))
    End Sub
End Class
