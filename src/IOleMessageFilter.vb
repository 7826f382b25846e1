' Declares the standard OLE message filter COM interface, matched by its fixed IID and deriving
' only from IUnknown, plus the enum values its methods return, so managed code can implement it.
Imports System
Imports System.Runtime.InteropServices

#Region "IOleMessageFilter"

Friend Enum SERVERCALL
    SERVERCALL_ISHANDLED = 0
    SERVERCALL_REJECTED = 1
    SERVERCALL_RETRYLATER = 2
End Enum

Friend Enum PENDINGMSG
    PENDINGMSG_CANCELCALL = 0
    PENDINGMSG_WAITNOPROCESS = 1
    PENDINGMSG_WAITDEFPROCESS = 2
End Enum

<ComImport(),
 Guid("00000016-0000-0000-C000-000000000046"),
 InterfaceType(ComInterfaceType.InterfaceIsIUnknown)>
Friend Interface IOleMessageFilter

    ''' <summary>
    ''' PreserveSig makes the raw Integer the return value instead of turning failure codes into
    ''' exceptions.
    ''' </summary>
    <PreserveSig()>
    Function HandleInComingCall(
        <[In]>
        dwCallType As Integer,
        <[In]>
        hTaskCaller As IntPtr,
        <[In]>
        dwTickCount As Integer,
        <[In]>
        lpInterfaceInfo As IntPtr) _
        As Integer

    ''' <summary>
    ''' Under the OLE contract, returning -1 cancels the rejected call, and zero or more gives a
    ''' retry delay in milliseconds.
    ''' </summary>
    <PreserveSig()>
    Function RetryRejectedCall(
        <[In]>
        hTaskCallee As IntPtr,
        <[In]>
        dwTickCount As Integer,
        <[In]>
        dwRejectType As Integer) _
        As Integer

    <PreserveSig()>
    Function MessagePending(
        <[In]>
        hTaskCallee As IntPtr,
        <[In]>
        dwTickCount As Integer,
        <[In]>
        dwPendingType As Integer) _
        As Integer
End Interface
#End Region
