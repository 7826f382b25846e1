''' <summary>
''' Starts the add-in, opens the deck and steps through it with remote commands while a local HTTP
''' listener records each request path, so the test can check which slides' notes caused a request.
''' </summary>
Public Class NotesTests
    Inherits AddInTest

    ''' <summary>
    ''' The deck's first two slides name addresses on this machine in their notes; the third holds a
    ''' bracketed text that is no address.
    ''' </summary>
    <Fact>
    Public Sub ShownSlidesSendTheRequestsInTheirNotes()
        Dim requests As New Concurrent.BlockingCollection(Of String)
        Using server As New Net.HttpListener
            server.Prefixes.Add("http://127.0.0.1:61080/cue/")
            server.Start()
            Task.Run(Sub()
                         Try
                             Do
                                 Dim context = server.GetContext()
                                 requests.Add(context.Request.Url.AbsolutePath)
                                 context.Response.Close()
                             Loop
                         Catch ex As Exception
                         End Try
                     End Sub)
            ' The HTTP listener is already accepting before the add-in starts, so a request sent
            ' as soon as slide 1 shows has somewhere to land.
            Start()
            Host.Presentations.Open(Deck)

            Send("RUN")
            Send("NEXT")
            Send("NEXT")

            Dim first As String = Nothing, second As String = Nothing, third As String = Nothing
            Assert.True(requests.TryTake(first, 5000) AndAlso requests.TryTake(second, 5000))
            ' The paths are sorted before comparing because the two requests may arrive in either
            ' order.
            Assert.Equal({"/cue/one", "/cue/two"}, {first, second}.OrderBy(Function(path) path))
            ' The third slide's bracketed text must cause no request within one second.
            Assert.False(requests.TryTake(third, 1000))
        End Using
    End Sub
End Class
