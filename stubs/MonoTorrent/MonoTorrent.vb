' Stand-in for the BitTorrent library (not served by NuGet): only the types and members that the
' launcher calls. The torrent manager really downloads the torrent's files, but only from the HTTP
' web seeds in Torrent.GetRightHttpSeeds, into its save folder; there is no peer protocol and no
' DHT traffic. State, progress, rates and open connections are reported from that download.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading

Namespace MonoTorrent.Common
    Public Enum TorrentState
        Stopped
        Paused
        Downloading
        Seeding
        Hashing
        Stopping
        [Error]
    End Enum

    Public Class TorrentFile
        Public Property Path As String
        Public Property Length As Long
        Public Property BytesDownloaded As Long
    End Class

    Public Class Torrent
        Public Property Name As String
        Public ReadOnly Property Files As New List(Of TorrentFile)
        ''' <summary>
        ''' Load leaves this list empty in this stub, unlike MonoTorrent, which fills it from the
        ''' torrent's url-list key, so web seeds must be added by the caller.
        ''' </summary>
        Public ReadOnly Property GetRightHttpSeeds As New List(Of String)

        ' Reads the name and the files (with their lengths) from the .torrent's bencoded info dictionary.
        Public Shared Function Load(ByVal path As String) As Torrent
            Dim data() As Byte = File.ReadAllBytes(path)
            Dim pos As Integer = 0
            Dim root As Dictionary(Of String, Object) = Decode(data, pos)
            Dim info As Dictionary(Of String, Object) = root("info")
            Dim t As New Torrent With {.Name = Encoding.UTF8.GetString(info("name"))}
            If info.ContainsKey("files") Then
                For Each f As Dictionary(Of String, Object) In info("files")
                    Dim parts As New List(Of String)
                    For Each p As Byte() In f("path")
                        parts.Add(Encoding.UTF8.GetString(p))
                    Next
                    t.Files.Add(New TorrentFile With {.Path = String.Join("/", parts), .Length = f("length")})
                Next
            Else
                t.Files.Add(New TorrentFile With {.Path = t.Name, .Length = info("length")})
            End If
            Return t
        End Function

        Private Shared Function Decode(ByVal data() As Byte, ByRef pos As Integer) As Object
            Select Case ChrW(data(pos))
                Case "i"c
                    Dim stop1 As Integer = Array.IndexOf(data, CByte(AscW("e"c)), pos)
                    Dim value As Long = Long.Parse(Encoding.ASCII.GetString(data, pos + 1, stop1 - pos - 1))
                    pos = stop1 + 1
                    Return value
                Case "l"c
                    Dim list As New List(Of Object)
                    pos += 1
                    While data(pos) <> AscW("e"c)
                        list.Add(Decode(data, pos))
                    End While
                    pos += 1
                    Return list
                Case "d"c
                    Dim dict As New Dictionary(Of String, Object)
                    pos += 1
                    While data(pos) <> AscW("e"c)
                        Dim key As String = Encoding.UTF8.GetString(Decode(data, pos))
                        dict(key) = Decode(data, pos)
                    End While
                    pos += 1
                    Return dict
                Case Else
                    Dim colon As Integer = Array.IndexOf(data, CByte(AscW(":"c)), pos)
                    Dim length As Integer = Integer.Parse(Encoding.ASCII.GetString(data, pos, colon - pos))
                    Dim bytes(length - 1) As Byte
                    Array.Copy(data, colon + 1, bytes, 0, length)
                    pos = colon + 1 + length
                    Return bytes
            End Select
        End Function
    End Class
End Namespace

Namespace MonoTorrent.Client.Encryption
    Public Enum EncryptionTypes
        None = 0
        PlainText = 1
        RC4Header = 2
        RC4Full = 4
        All = 7
    End Enum
End Namespace

Namespace MonoTorrent.Client
    ''' <summary>
    ''' The stub stores these settings but never reads them: no port is opened, and the global speed
    ''' limits set no cap, unlike MonoTorrent, which applies them.
    ''' </summary>
    Public Class EngineSettings
        Public Property SavePath As String
        Public Property ListenPort As Integer
        Public Property PreferEncryption As Boolean
        Public Property AllowedEncryption As Encryption.EncryptionTypes
        Public Property GlobalMaxUploadSpeed As Integer
        Public Property GlobalMaxDownloadSpeed As Integer

        Public Sub New(ByVal defaultSavePath As String, ByVal listenPort As Integer)
            SavePath = defaultSavePath
            Me.ListenPort = listenPort
        End Sub
    End Class

    ''' <summary>
    ''' Only MaxDownloadSpeed is read in this stub, in Fetch; the other settings have no effect,
    ''' unlike MonoTorrent.
    ''' </summary>
    Public Class TorrentSettings
        Public Property UploadSlots As Integer
        Public Property MaxConnections As Integer
        Public Property MaxDownloadSpeed As Integer
        Public Property MaxUploadSpeed As Integer
        Public Property EnablePeerExchange As Boolean
        Public Property UseDht As Boolean
        Public Property ConnectionRetentionFactor As Integer

        Public Sub New(ByVal uploadSlots As Integer, ByVal maxConnections As Integer, ByVal maxDownloadSpeed As Integer, ByVal maxUploadSpeed As Integer)
            Me.UploadSlots = uploadSlots
            Me.MaxConnections = maxConnections
            Me.MaxDownloadSpeed = maxDownloadSpeed
            Me.MaxUploadSpeed = maxUploadSpeed
        End Sub
    End Class

    Public Class TorrentStateChangedEventArgs
        Inherits EventArgs
        Public Property OldState As Common.TorrentState
        Public Property NewState As Common.TorrentState
    End Class

    ' A web seed that the manager is fetching from.
    Public Class PeerId
        Public Property Uri As Uri
    End Class

    Public Class ConnectionManager
        Friend Managers As New List(Of TorrentManager)

        ''' <summary>
        ''' Counts the web-seed fetches under way at this moment, since the stub has no peer
        ''' connections.
        ''' </summary>
        Public ReadOnly Property OpenConnections As Integer
            Get
                Return Managers.Sum(Function(m) m.GetPeers.Count)
            End Get
        End Property
    End Class

    Public Class ClientEngine
        Implements IDisposable
        Public ReadOnly Property Settings As EngineSettings
        Public ReadOnly Property ConnectionManager As New ConnectionManager

        Public Sub New(ByVal settings As EngineSettings)
            Me.Settings = settings
        End Sub

        Public ReadOnly Property TotalDownloadSpeed As Integer
            Get
                Return ConnectionManager.Managers.Sum(Function(m) m.DownloadSpeed)
            End Get
        End Property

        ' Nothing is uploaded without a peer protocol.
        Public ReadOnly Property TotalUploadSpeed As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' This body is empty in the stub, so the DHT engine is never attached to the client,
        ''' unlike MonoTorrent.
        ''' </summary>
        Public Sub RegisterDht(ByVal dht As Dht.DhtEngine)
        End Sub

        Public Sub Register(ByVal manager As TorrentManager)
            ConnectionManager.Managers.Add(manager)
        End Sub

        Public Sub Unregister(ByVal manager As TorrentManager)
            ConnectionManager.Managers.Remove(manager)
        End Sub

        Public Sub StartAll()
            For Each m As TorrentManager In ConnectionManager.Managers.ToArray
                m.Start()
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ConnectionManager.Managers.Clear()
        End Sub
    End Class

    Public Class TorrentManager
        Implements IDisposable
        Public ReadOnly Property Torrent As Common.Torrent
        Public ReadOnly Property SavePath As String
        Public ReadOnly Property Settings As TorrentSettings
        Public Property State As Common.TorrentState = Common.TorrentState.Stopped
        Public Event TorrentStateChanged As EventHandler(Of TorrentStateChangedEventArgs)

        Private peers As New List(Of PeerId)
        Private speed As Integer
        Private worker As Thread

        Public Sub New(ByVal torrent As Common.Torrent, ByVal savePath As String, ByVal settings As TorrentSettings)
            Me.Torrent = torrent
            Me.SavePath = savePath
            Me.Settings = settings
        End Sub

        Public ReadOnly Property Progress As Double
            Get
                Dim total As Long = Torrent.Files.Sum(Function(f) f.Length)
                If total = 0 Then Return 100
                Return Torrent.Files.Sum(Function(f) f.BytesDownloaded) * 100.0 / total
            End Get
        End Property

        Public ReadOnly Property DownloadSpeed As Integer
            Get
                Return speed
            End Get
        End Property

        Public Function GetPeers() As List(Of PeerId)
            SyncLock peers
                Return New List(Of PeerId)(peers)
            End SyncLock
        End Function

        Public Sub Start()
            SetState(Common.TorrentState.Hashing)
            worker = New Thread(AddressOf Download) With {.IsBackground = True}
            worker.Start()
        End Sub

        Public Sub [Stop]()
            If State = Common.TorrentState.Stopped Then Return
            SetState(Common.TorrentState.Stopping)
            SetState(Common.TorrentState.Stopped)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

        Private Sub SetState(ByVal newState As Common.TorrentState)
            Dim old As Common.TorrentState = State
            State = newState
            RaiseEvent TorrentStateChanged(Me, New TorrentStateChangedEventArgs With {.OldState = old, .NewState = newState})
        End Sub

        ' Fetches each file from a web seed whose URL ends with the file's path, retrying while no
        ' seed is listed or a fetch fails, and turns to Seeding once every file is complete.
        Private Sub Download()
            ' The hashing step here only compares each existing file's length with the torrent's,
            ' so a file of the right length counts as complete; MonoTorrent checks the piece
            ' hashes instead.
            For Each f As Common.TorrentFile In Torrent.Files
                Dim target As String = Path.Combine(SavePath, f.Path)
                f.BytesDownloaded = If(File.Exists(target) AndAlso New FileInfo(target).Length = f.Length, f.Length, 0)
            Next
            SetState(Common.TorrentState.Downloading)
            For Each f As Common.TorrentFile In Torrent.Files
                While f.BytesDownloaded < f.Length And State = Common.TorrentState.Downloading
                    Dim seed As String = Torrent.GetRightHttpSeeds.ToArray.FirstOrDefault(Function(s) s.EndsWith(f.Path))
                    If seed Is Nothing Then
                        Thread.Sleep(200)
                    Else
                        Try
                            Fetch(f, seed)
                        Catch ex As WebException
                            Thread.Sleep(1000)
                        End Try
                    End If
                End While
            Next
            speed = 0
            If State = Common.TorrentState.Downloading Then SetState(Common.TorrentState.Seeding)
        End Sub

        Private Sub Fetch(ByVal f As Common.TorrentFile, ByVal seed As String)
            Dim peer As New PeerId With {.Uri = New Uri(seed)}
            SyncLock peers
                peers.Add(peer)
            End SyncLock
            Try
                Dim target As String = Path.Combine(SavePath, f.Path)
                Directory.CreateDirectory(Path.GetDirectoryName(target))
                f.BytesDownloaded = 0
                Using response As WebResponse = WebRequest.Create(seed).GetResponse(), input As Stream = response.GetResponseStream(), output As New FileStream(target, FileMode.Create)
                    Dim buffer(16383) As Byte
                    Dim read As Integer
                    Dim started As DateTime = DateTime.Now
                    Dim count As Long = 0
                    Do
                        read = input.Read(buffer, 0, If(Settings.MaxDownloadSpeed > 0, Math.Min(buffer.Length, Settings.MaxDownloadSpeed), buffer.Length))
                        output.Write(buffer, 0, read)
                        f.BytesDownloaded += read
                        count += read
                        Dim seconds As Double = Math.Max((DateTime.Now - started).TotalSeconds, 0.001)
                        speed = CInt(count / seconds)
                        If Settings.MaxDownloadSpeed > 0 AndAlso count / seconds > Settings.MaxDownloadSpeed Then Thread.Sleep(CInt(1000 * (count / Settings.MaxDownloadSpeed - seconds)))
                    Loop Until read = 0 Or State <> Common.TorrentState.Downloading
                End Using
                If f.BytesDownloaded <> f.Length Then f.BytesDownloaded = 0
            Finally
                SyncLock peers
                    peers.Remove(peer)
                End SyncLock
            End Try
        End Sub
    End Class
End Namespace

Namespace MonoTorrent.Dht.Listeners
    ' No DHT traffic: the listener opens no socket.
    Public Class DhtListener
        Public ReadOnly Property Endpoint As System.Net.IPEndPoint

        Public Sub New(ByVal endpoint As System.Net.IPEndPoint)
            Me.Endpoint = endpoint
        End Sub

        Public Sub Start()
        End Sub
    End Class
End Namespace

Namespace MonoTorrent.Dht
    ' Keeps the node list it was started with and hands it back, so the launcher's nodes file survives.
    Public Class DhtEngine
        Private nodes() As Byte = New Byte() {}

        Public Sub New(ByVal listener As Listeners.DhtListener)
        End Sub

        Public Sub Start(ByVal initialNodes() As Byte)
            nodes = initialNodes
        End Sub

        Public Function SaveNodes() As Byte()
            Return nodes
        End Function
    End Class
End Namespace
