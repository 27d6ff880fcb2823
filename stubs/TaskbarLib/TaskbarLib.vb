' Stand-in for the Windows taskbar interop (TaskbarLib): the members that the launcher calls.
' There is no Windows taskbar here, so each call only records the state it was given.
Namespace TaskbarLib
    Public Enum TBPFLAG
        TBPF_NOPROGRESS = 0
        TBPF_INDETERMINATE = 1
        TBPF_NORMAL = 2
        TBPF_ERROR = 4
        TBPF_PAUSED = 8
    End Enum

    Public Class TaskbarList
        Public State As TBPFLAG = TBPFLAG.TBPF_NOPROGRESS
        Public Completed As ULong
        Public Total As ULong

        Public Sub HrInit()
        End Sub

        Public Sub SetProgressState(ByVal hwnd As IntPtr, ByVal tbpFlags As TBPFLAG)
            State = tbpFlags
        End Sub

        Public Sub SetProgressValue(ByVal hwnd As IntPtr, ByVal ullCompleted As ULong, ByVal ullTotal As ULong)
            Completed = ullCompleted
            Total = ullTotal
        End Sub
    End Class
End Namespace
