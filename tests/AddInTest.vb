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
    Private ReadOnly commandAnswers As New Concurrent.BlockingCollection(Of String)

    Protected Sub New()
        IO.Directory.CreateDirectory("/SHOWS")
        IO.File.Copy("DECK.PPTX", Deck, True)
        IO.File.Copy("DECK.PPTX", OtherDeck, True)
    End Sub

    Protected Sub Start(Optional listening As Boolean = True)
        ThisAddin.Status_Listener_Enabled = listening
        AddIn = CType(AddInLoader.Load(GetType(ThisAddin).Assembly.Location, Host), ThisAddin)
        AddHandler AddIn.Log.LogChanged, Sub(sender, e)
                                             If e.NewLogEntry.Message.StartsWith("127.0.0.1 Command") Then commandAnswers.Add(e.NewLogEntry.Message)
                                         End Sub
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If AddIn IsNot Nothing Then AddInLoader.Unload(AddIn)
    End Sub

    Protected ReadOnly Property Messages As List(Of String)
        Get
            Return AddIn.Log.Items.Select(Function(entry) entry.Message).ToList
        End Get
    End Property

    ''' <summary>
    ''' Sends a command over UDP and returns the add-in's answer in its log.
    ''' </summary>
    Protected Function Send(command As String) As String
        Return Assert.Single(Send(command, 1))
    End Function

    Protected Function Send(command As String, answerCount As Integer) As List(Of String)
        Using udp As New Net.Sockets.UdpClient
            Dim datagram = Text.Encoding.UTF8.GetBytes(command)
            udp.Send(datagram, datagram.Length, "127.0.0.1", networkListener.UdpPort)
        End Using
        Return Answers(answerCount)
    End Function

    ''' <summary>
    ''' Waits for the next answers to commands, as the log window follows the log.
    ''' </summary>
    Protected Function Answers(count As Integer) As List(Of String)
        Dim result As New List(Of String)
        Dim answer As String = Nothing
        Do While result.Count < count AndAlso commandAnswers.TryTake(answer, 10000)
            result.Add(answer)
        Loop
        Return result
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
