' Stand-in for the game executable (not rebuilt): records the arguments it was started with in
' NowGame.args in its base directory and exits.
Module NowGame
    Sub Main(ByVal args() As String)
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NowGame.args"), String.Join(" ", args))
    End Sub
End Module
