''' <summary>
''' Takes the remote's plain-text commands: one per UDP datagram on port 61000, one per line on TCP
''' port 61001, and raises remoteCommand for each.
''' </summary>
Public Class networkListener
    Public Const UdpPort As Integer = 61000
    Public Const TcpPort As Integer = 61001

    Public Enum commandType
        None
        SlideNEXT
        SlidePREV
        SlideGOx
        SlideGosection
        PresOPEN
        PresCLOSE
        PresRUN
        PresRUNCurrent
        ShowSTOP
        SetBG
    End Enum

    Public Class remoteCommandEventArgs
        Inherits EventArgs
        Public Command As commandType
        ''' <summary>
        ''' Upper case, as are Section and the compared names: Windows paths are case-blind.
        ''' </summary>
        Public Filename As String = ""
        Public Section As String = ""
        Public SlideNumber As Integer
        ''' <summary>
        ''' The sender's address.
        ''' </summary>
        Public IP As String
        ''' <summary>
        ''' The command as it came.
        ''' </summary>
        Public Raw As String
    End Class

    Public Event remoteCommand(ByVal sender As Object, ByVal e As remoteCommandEventArgs)

    Private udpListener As Net.Sockets.UdpClient
    Private tcpListener As Net.Sockets.TcpListener

    Public Sub StartListener()
        udpListener = New Net.Sockets.UdpClient(New Net.IPEndPoint(Net.IPAddress.Any, UdpPort))
        tcpListener = New Net.Sockets.TcpListener(Net.IPAddress.Any, TcpPort)
        tcpListener.Start()
        Dim udp = udpListener, tcp = tcpListener
        StartThread(Sub() ReceiveUdp(udp))
        StartThread(Sub() AcceptTcp(tcp))
        Globals.ThisAddin.AddLogEntry("Server started - listening on UDP " & UdpPort & " TCP " & TcpPort)
    End Sub

    Public Sub StopListener()
        If udpListener Is Nothing Then Return
        udpListener.Close()
        tcpListener.Stop()
        udpListener = Nothing
        tcpListener = Nothing
        Globals.ThisAddin.AddLogEntry("Server stopped")
    End Sub

    Private Shared Sub StartThread(work As Threading.ThreadStart)
        Dim thread As New Threading.Thread(work)
        thread.IsBackground = True
        thread.Start()
    End Sub

    ''' <summary>
    ''' Runs until the socket is closed.
    ''' </summary>
    Private Sub ReceiveUdp(udp As Net.Sockets.UdpClient)
        Dim sender As New Net.IPEndPoint(Net.IPAddress.Any, 0)
        Try
            Do
                Dim datagram As Byte() = udp.Receive(sender)
                OnCommand(Text.Encoding.UTF8.GetString(datagram), sender.Address.ToString)
            Loop
        Catch ex As Exception When TypeOf ex Is Net.Sockets.SocketException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    Private Sub AcceptTcp(tcp As Net.Sockets.TcpListener)
        Try
            Do
                Dim client As Net.Sockets.TcpClient = tcp.AcceptTcpClient()
                StartThread(Sub() ReceiveTcp(client))
            Loop
        Catch ex As Exception When TypeOf ex Is Net.Sockets.SocketException OrElse TypeOf ex Is ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' One connection may send several commands, a line each.
    ''' </summary>
    Private Sub ReceiveTcp(client As Net.Sockets.TcpClient)
        Dim address As String = CType(client.Client.RemoteEndPoint, Net.IPEndPoint).Address.ToString
        Try
            Using client
                Using reader As New IO.StreamReader(client.GetStream(), Text.Encoding.UTF8)
                    Dim line As String = reader.ReadLine()
                    Do While line IsNot Nothing
                        OnCommand(line, address)
                        line = reader.ReadLine()
                    Loop
                End Using
            End Using
        Catch ex As IO.IOException
        End Try
    End Sub

    ''' <summary>
    ''' A command that fails is logged, and the listener goes on.
    ''' </summary>
    Private Sub OnCommand(ByVal raw As String, ByVal ip As String)
        Dim e As remoteCommandEventArgs = Parse(raw)
        e.IP = ip
        Try
            RaiseEvent remoteCommand(Me, e)
        Catch ex As Exception
            Globals.ThisAddin.AddLogEntry(ip & " Command failed - " & raw & " - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The first word is the command and the rest its argument. Unknown commands, GO without a slide
    ''' number from 1, and FIND or OPEN without a name give None.
    ''' </summary>
    Public Shared Function Parse(ByVal raw As String) As remoteCommandEventArgs
        Dim e As New remoteCommandEventArgs With {.Raw = raw}
        Dim words As String() = raw.Trim.ToUpper.Split(New Char() {" "c}, 2)
        Dim argument As String = If(words.Length > 1, words(1).Trim, "")

        Select Case words(0)
            Case "NEXT"
                e.Command = commandType.SlideNEXT
            Case "PREV"
                e.Command = commandType.SlidePREV
            Case "GO"
                If Integer.TryParse(argument, e.SlideNumber) AndAlso e.SlideNumber >= 1 Then e.Command = commandType.SlideGOx
            Case "FIND"
                e.Section = argument
                If argument <> "" Then e.Command = commandType.SlideGosection
            Case "OPEN"
                e.Filename = argument
                If argument <> "" Then e.Command = commandType.PresOPEN
            Case "CLOSE"
                e.Filename = argument
                e.Command = commandType.PresCLOSE
            Case "RUN"
                e.Filename = argument
                e.Command = commandType.PresRUN
            Case "RUNCURRENT"
                e.Command = commandType.PresRUNCurrent
            Case "STOP"
                e.Filename = argument
                e.Command = commandType.ShowSTOP
            Case "SETBG"
                e.Command = commandType.SetBG
        End Select
        Return e
    End Function
End Class
