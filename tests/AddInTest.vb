''' <summary>
''' Starts the add-in through the stand-in's loader, as the host does, and sends it the remote's
''' commands. The decks sit in /SHOWS: commands upper-case file names, and Linux paths are not
''' case-blind.
''' </summary>
Public MustInherit Class AddInTest
    Implements IDisposable

    Protected Const Deck As String = "/SHOWS/DECK.PPTX"
    Protected Const OtherDeck As String = "/SHOWS/OTHER.PPTX"

    Protected ReadOnly Host As New Microsoft.Office.Interop.PowerPoint.Application
    Protected AddIn As ThisAddin

    Protected Sub New()
        IO.Directory.CreateDirectory("/SHOWS")
        IO.File.Copy("DECK.PPTX", Deck, True)
        IO.File.Copy("DECK.PPTX", OtherDeck, True)
    End Sub

    Protected Sub Start(Optional listening As Boolean = True)
        ThisAddin.Status_Listener_Enabled = listening
        AddIn = CType(AddInLoader.Load(GetType(ThisAddin).Assembly.Location, Host), ThisAddin)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If AddIn IsNot Nothing Then AddInLoader.Unload(AddIn)
    End Sub

    Protected ReadOnly Property Messages As List(Of String)
        Get
            Return AddIn.Log.Items.ToArray().Select(Function(entry) entry.Message).ToList
        End Get
    End Property

    ''' <summary>
    ''' Sends a command over UDP and returns the add-in's answer in its log.
    ''' </summary>
    Protected Function Send(command As String) As String
        Return Assert.Single(Send(command, 1))
    End Function

    Protected Function Send(command As String, answerCount As Integer) As List(Of String)
        Dim logged = Messages.Count
        Using udp As New Net.Sockets.UdpClient
            Dim datagram = Text.Encoding.UTF8.GetBytes(command)
            udp.Send(datagram, datagram.Length, "127.0.0.1", networkListener.UdpPort)
        End Using
        Return Answers(logged, answerCount)
    End Function

    ''' <summary>
    ''' Waits for the next answers to commands logged after the first entries.
    ''' </summary>
    Protected Function Answers(logged As Integer, count As Integer) As List(Of String)
        Dim answered = Messages.Skip(logged).Where(Function(m) m.StartsWith("127.0.0.1 Command")).ToList
        Dim deadline = Now.AddSeconds(10)
        Do While answered.Count < count AndAlso Now < deadline
            Threading.Thread.Sleep(10)
            answered = Messages.Skip(logged).Where(Function(m) m.StartsWith("127.0.0.1 Command")).ToList
        Loop
        Return answered
    End Function

    Protected Function Show(pres As Microsoft.Office.Interop.PowerPoint.Presentation) As Integer
        Return pres.SlideShowWindow.View.CurrentShowPosition
    End Function

    ''' <summary>
    ''' True while either port is taken.
    ''' </summary>
    Protected Shared Function Listening() As Boolean
        Try
            Dim tcp As New Net.Sockets.TcpListener(Net.IPAddress.Any, networkListener.TcpPort)
            tcp.Start()
            tcp.Stop()
            Using New Net.Sockets.UdpClient(networkListener.UdpPort)
            End Using
            Return False
        Catch ex As Net.Sockets.SocketException
            Return True
        End Try
    End Function
End Class
