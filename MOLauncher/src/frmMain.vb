' Keeps the main launcher executable and its support files current before starting it. A worker
' thread waits until the launcher file can be opened exclusively. It then compares the file's MD5
' with a hash read from the server and, when they differ, replaces the file through a .temp
' download. Next it reads a support list of "name,hash" lines and downloads each file that is
' missing or whose hash differs, and once everything is in place it starts the launcher and exits.
' Progress and errors travel through the shared stConsole string, which tmrConsole_Tick copies to
' the label; a message starting with "Error" grows the window, shows the Close button and stops
' the timer.
Imports System.Net
Imports System.IO
Imports System.Threading
Imports System.Security.Cryptography

Public Class frmMain
#Region "Variables to change"
    Private stHashURL As String = "http://www.launcherfiles.example/patchhash.txt"
    Private stSupportHashURL As String = "http://www.launcherfiles.example/supporthash.txt"
    Private stSupportURL As String = "http://files.launcherfiles.example/support/"
    Private stPatcherURL As String = "http://files.launcherfiles.example/launcher.exe"
    Private stLauncherExe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Mortal Online Launcher.exe")
    ''' <summary>
    ''' Form height while only the status line shows; tmrConsole_Tick switches to inMaxHeight on an
    ''' error so butClose becomes reachable.
    ''' </summary>
    Private inDefaultHeight As Integer = 35
    Private inMaxHeight As Integer = 62
#End Region
#Region "Variables you really don't want to change"
    ''' <summary>
    ''' Written by the worker thread and read by tmrConsole_Tick; any text starting with "Error"
    ''' stops the polling, so only the worker's catch block uses that prefix.
    ''' </summary>
    Private stConsole As String = "Initializing..."

    ''' <summary>
    ''' Returns the file's MD5 as 32 uppercase hex digits, two per byte through {0:X2}; the file is
    ''' opened with FileShare.Read, so other readers may keep it open.
    ''' </summary>
    Private Function MD5CalcFile(ByVal filepath As String) As String

        'Uses ComputeHash - returns byte array  
        Dim MD5 As New MD5CryptoServiceProvider
        Dim fsIn As New FileStream(filepath, FileMode.Open, FileAccess.Read, FileShare.Read, 8192)
        MD5.ComputeHash(fsIn)
        fsIn.Close()

        'Returns byte array  
        Dim hashByte() As Byte = MD5.Hash

        'Output as String  - converts from byte array to string.  '  
        Dim sOutput As New System.Text.StringBuilder
        Dim i As Byte
        For Each i In hashByte
            sOutput.Append(String.Format("{0:X2}", i))
        Next

        ' Return the MD5 hash.  
        Return sOutput.ToString()

    End Function

#End Region

    Private Sub butClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butClose.Click
        Application.Exit()
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Height = inDefaultHeight
        ' The update work runs off the UI thread and reports back only through stConsole, which
        ' the timer polls.
        Dim thControlThread As New Thread(AddressOf ThreadedStuff)
        thControlThread.Start()
    End Sub

    Private Sub ThreadedStuff()
        Try
            If File.Exists(stLauncherExe) = False Then
                Throw New Exception("Unable to find launcher!")
            End If

            While FileAvailable(stLauncherExe) = False
                Application.DoEvents()
                stConsole = "Waiting for launcher to close..."
            End While

            Dim stCurHash As String = MD5CalcFile(stLauncherExe)

            stConsole = "Checking for updates..."

            Dim wbClient As New WebClient
            Dim stmWeb As Stream = wbClient.OpenRead(stHashURL)
            Dim stDownHash As String
            Using objReader As New StreamReader(stmWeb)
                stDownHash = objReader.ReadToEnd
            End Using

            ' The server hash is trimmed and compared case-insensitively, so a trailing newline or
            ' lowercase hex still matches.
            If String.Compare(stDownHash.Trim, stCurHash, True) <> 0 Then
                stConsole = "Downloading new launcher..."
                Dim wbClientToDown As New WebClient
                ' Downloading to a .temp name first leaves the current launcher untouched if the
                ' download throws.
                wbClientToDown.DownloadFile(stPatcherURL, stLauncherExe & ".temp")
                If File.Exists(stLauncherExe) Then File.Delete(stLauncherExe)
                File.Move(stLauncherExe & ".temp", stLauncherExe)
            End If

            stConsole = "Checking for support updates..."
            Dim stmSupport As Stream = wbClient.OpenRead(stSupportHashURL)
            Dim stSupHashStore As String
            Using objSupReader As New StreamReader(stmSupport)
                stSupHashStore = objSupReader.ReadToEnd
            End Using
            Dim stFiles() As String
            Dim stIndividual As String
            Dim stAddFiles() As String
            Dim stPath As String
            ' Each line is "relative name,hash"; blank lines are skipped, and a line without a
            ' hash triggers a download only when the file is missing.
            stFiles = stSupHashStore.Split(vbLf)
            For Each stIndividual In stFiles
                stAddFiles = stIndividual.Trim.Split(",")
                If stAddFiles(0) = "" Then Continue For
                stPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, stAddFiles(0))
                ' Names that resolve outside the base directory, such as "..\x.dll", abort the
                ' whole run with an error.
                If IsInsideFolder(AppDomain.CurrentDomain.BaseDirectory, stPath) = False Then
                    Throw New Exception("Invalid support file name: " & stAddFiles(0))
                End If
                If File.Exists(stPath) = False Then
                    DownloadSupport(stAddFiles(0), stPath)
                ElseIf stAddFiles.Length > 1 AndAlso String.Compare(stAddFiles(1), MD5CalcFile(stPath), True) <> 0 Then
                    DownloadSupport(stAddFiles(0), stPath)
                End If
            Next

            Process.Start(stLauncherExe)
            Application.Exit()
        Catch ex As Exception
            stConsole = "Error: " & ex.Message
        End Try
    End Sub

    Private Sub DownloadSupport(ByVal stFilename As String, ByVal stSupportFile As String)
        stConsole = "Downloading " & stFilename & "..."
        Dim wbClientSupport As New WebClient
        wbClientSupport.DownloadFile(stSupportURL & stFilename, stSupportFile & ".temp")
        If File.Exists(stSupportFile) Then File.Delete(stSupportFile)
        File.Move(stSupportFile & ".temp", stSupportFile)
    End Sub

#Region "File stuff"
    ''' <summary>
    ''' The separator is appended before the prefix test so that a base of C:\Game does not accept
    ''' C:\GameOld\a.dll.
    ''' </summary>
    Private Function IsInsideFolder(ByVal stFolder As String, ByVal stCandidate As String) As Boolean
        Dim stBase As String = Path.GetFullPath(stFolder)
        If Not stBase.EndsWith(Path.DirectorySeparatorChar.ToString()) Then stBase &= Path.DirectorySeparatorChar
        Return Path.GetFullPath(stCandidate).StartsWith(stBase, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Opening with FileShare.None fails with an IOException while any other process holds the file
    ''' open; other exception types are not caught here.
    ''' </summary>
    Private Function FileAvailable(ByVal fileName As String) As Boolean
        Try
            Using File.Open(fileName, FileMode.Open, FileAccess.Read, FileShare.None)
                Return True
            End Using
        Catch ex As IOException
            Return False
        End Try
    End Function
#End Region

    Private Sub tmrConsole_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrConsole.Tick
        lblStatus.Text = stConsole
        ' Substring(0, 5) needs at least five characters; every status text set in this class is
        ' longer.
        If stConsole.Substring(0, 5) = "Error" Then
            Me.Height = inMaxHeight
            butClose.Visible = True
            tmrConsole.Enabled = False
        End If
    End Sub
End Class
