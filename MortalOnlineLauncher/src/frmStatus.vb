' The advanced status dialog: shows the running download's details from the shared manager and
' engine, refreshed while open. It closes itself once the launcher clears blStatusOpen at the end
' of the download.
Imports MonoTorrent.Client

Public Class frmStatus

    Private Sub frmStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        RefreshStatus()
    End Sub

    Private Sub tmrRefresh_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefresh.Tick
        If blStatusOpen = False Then
            Me.Close()
        Else
            RefreshStatus()
        End If
    End Sub

    Private Sub RefreshStatus()
        If manager Is Nothing Or engine Is Nothing Then Exit Sub

        lblStatus.Text = "Torrent:    " & manager.Torrent.Name & vbCrLf & _
            "State:    " & manager.State.ToString & vbCrLf & _
            "Progress:    " & manager.Progress.ToString("0.00") & "%" & vbCrLf & vbCrLf & _
            "Download Rate:    " & (engine.TotalDownloadSpeed / 1024).ToString(",0.00") & " KB/s" & vbCrLf & _
            "Upload Rate:    " & (engine.TotalUploadSpeed / 1024).ToString(",0.00") & " KB/s" & vbCrLf & _
            "Connections:    " & engine.ConnectionManager.OpenConnections.ToString
    End Sub

    Private Sub frmStatus_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        blStatusOpen = False
    End Sub

End Class
