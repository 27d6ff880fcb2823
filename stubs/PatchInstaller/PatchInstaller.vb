' Stand-in for a patch installer, the payload of a patch torrent: it brings the game file beside
' it (UnrealEngine3\Binaries\Win32\NowGame.exe under its own folder) to the next revision by
' appending one revision line, and exits with the code in PATCH_EXIT_CODE (0 when unset). A
' non-zero code leaves the game file as it was.
Module PatchInstaller
    Function Main() As Integer
        Dim code As Integer = 0
        Integer.TryParse(Environment.GetEnvironmentVariable("PATCH_EXIT_CODE"), code)
        If code <> 0 Then Return code
        Dim game As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UnrealEngine3", "Binaries", "Win32", "NowGame.exe")
        File.AppendAllText(game, "revision" & vbLf)
        Return 0
    End Function
End Module
