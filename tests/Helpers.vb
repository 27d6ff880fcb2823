' Reaches the forms' private members, and puts files on the stand-in server that test.sh runs
' (its folder is in TEST_WWW, one folder per host name).
Imports System.Reflection
Imports System.Security.Cryptography

Module Helpers
    Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public

    Function GetField(ByVal target As Object, ByVal name As String) As Object
        Dim field As FieldInfo = target.GetType.GetField(name, Flags)
        If field Is Nothing Then Return target.GetType.GetProperty(name, Flags).GetValue(target)
        Return field.GetValue(target)
    End Function

    Sub SetField(ByVal target As Object, ByVal name As String, ByVal value As Object)
        target.GetType.GetField(name, Flags).SetValue(target, value)
    End Sub

    Function CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, Flags).Invoke(target, args)
    End Function

    Sub Serve(ByVal url As String, ByVal data() As Byte)
        Dim uri As New Uri(url)
        Dim target As String = Path.Combine(Environment.GetEnvironmentVariable("TEST_WWW"), uri.Host & uri.AbsolutePath)
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.WriteAllBytes(target, data)
    End Sub

    Sub Serve(ByVal url As String, ByVal text As String)
        Serve(url, System.Text.Encoding.ASCII.GetBytes(text))
    End Sub

    Sub Unserve(ByVal url As String)
        Dim uri As New Uri(url)
        File.Delete(Path.Combine(Environment.GetEnvironmentVariable("TEST_WWW"), uri.Host & uri.AbsolutePath))
    End Sub

    Function Md5(ByVal data() As Byte) As String
        Return BitConverter.ToString(System.Security.Cryptography.MD5.Create.ComputeHash(data)).Replace("-", "")
    End Function

    Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath, Path.GetRandomFileName)
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ' Waits up to 30 s for a file that a started program writes and returns its text.
    Function WaitForFile(ByVal name As String) As String
        For i As Integer = 1 To 300
            If File.Exists(name) Then Return File.ReadAllText(name)
            Threading.Thread.Sleep(100)
        Next
        Return Nothing
    End Function

    ' The game stand-in: a small program that can be started.
    Function GameBytes() As Byte()
        Return File.ReadAllBytes(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "NowGame.exe"))
    End Function
End Module
