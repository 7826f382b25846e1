''' <summary>
''' The thread's COM message filter: calls into PowerPoint that it rejects while busy are retried
''' instead of failing.
''' </summary>
Friend Class OleMessageFilter
    Implements IOleMessageFilter

    ''' <summary>
    ''' CoRegisterMessageFilter returns an HRESULT, and both Register and Revoke ignore it; COM
    ''' consults a message filter only on a single-threaded apartment thread, and only on the thread
    ''' that registered it.
    ''' </summary>
    <Runtime.InteropServices.DllImport("ole32.dll")>
    Private Shared Function CoRegisterMessageFilter(newFilter As IOleMessageFilter, ByRef oldFilter As IOleMessageFilter) As Integer
    End Function

    Public Shared Sub Register()
        Dim oldFilter As IOleMessageFilter = Nothing
        CoRegisterMessageFilter(New OleMessageFilter, oldFilter)
    End Sub

    Public Shared Sub Revoke()
        Dim oldFilter As IOleMessageFilter = Nothing
        ' Passing Nothing removes the calling thread's filter.
        CoRegisterMessageFilter(Nothing, oldFilter)
    End Sub

    Private Function HandleInComingCall(dwCallType As Integer, hTaskCaller As IntPtr, dwTickCount As Integer, lpInterfaceInfo As IntPtr) As Integer Implements IOleMessageFilter.HandleInComingCall
        ' Every incoming call to this thread is accepted.
        Return SERVERCALL.SERVERCALL_ISHANDLED
    End Function

    ''' <summary>
    ''' 0 retries at once; -1 cancels the call.
    ''' </summary>
    Private Function RetryRejectedCall(hTaskCallee As IntPtr, dwTickCount As Integer, dwRejectType As Integer) As Integer Implements IOleMessageFilter.RetryRejectedCall
        ' A return value below 100 makes COM retry at once, so a busy PowerPoint is retried until
        ' it accepts; a call rejected for any other reason is cancelled and fails.
        If dwRejectType = SERVERCALL.SERVERCALL_RETRYLATER Then Return 0
        Return -1
    End Function

    Private Function MessagePending(hTaskCallee As IntPtr, dwTickCount As Integer, dwPendingType As Integer) As Integer Implements IOleMessageFilter.MessagePending
        ' Keeps waiting for the reply while COM gives pending messages its default processing.
        Return PENDINGMSG.PENDINGMSG_WAITDEFPROCESS
    End Function
End Class
