' The download that frmMain runs and frmStatus shows.
Imports MonoTorrent.Client
Imports MonoTorrent.Common

Module modTorrent
    Public engine As ClientEngine
    Public manager As TorrentManager
    Public torrent As Torrent
    Public blStatusOpen As Boolean = False
End Module
