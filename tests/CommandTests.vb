''' <summary>
''' The remote's commands, sent as a remote sends them, checked in PowerPoint's state and in the line
''' that the add-in logs.
''' </summary>
Public Class CommandTests
    Inherits AddInTest

    ''' <summary>
    ''' Each test gets a new instance, so the decks are copied afresh and the add-in starts with its
    ''' listener on, ready for the commands below.
    ''' </summary>
    Public Sub New()
        Start()
    End Sub

    <Fact>
    Public Sub NextAndPrevMoveTheShowUpToItsEnd()
        Dim pres = Host.Presentations.Open(Deck)
        pres.SlideShowSettings.Run()

        ' The lower-case "next" is logged as NEXT, because commands are upper-cased before they
        ' are matched.
        Assert.Equal("127.0.0.1 Command: NEXT - done", Send("next"))
        Assert.Equal(2, Show(pres))
        Assert.Equal("127.0.0.1 Command: PREV - done", Send("PREV"))
        Assert.Equal(1, Show(pres))

        pres.SlideShowWindow.View.GotoSlide(4)
        ' The deck has four slides, as GO 5 below shows, so NEXT on slide 4 is refused and the
        ' position stays at 4.
        Assert.Equal("127.0.0.1 Command: NEXT - ignored - [/SHOWS/DECK.PPTX] at end of deck", Send("NEXT"))
        Assert.Equal(4, Show(pres))
    End Sub

    <Fact>
    Public Sub GoAndFindMoveToASlideOrSection()
        Dim pres = Host.Presentations.Open(Deck)
        pres.SlideShowSettings.Run()

        ' FIND is logged as GOsection with the name upper-cased, and the FINALE section starts on
        ' slide 3.
        Assert.Equal("127.0.0.1 Command: GOsection FINALE - done", Send("FIND finale"))
        Assert.Equal(3, Show(pres))
        ' A missing section is logged as ignored, not as failed.
        Assert.Equal("127.0.0.1 Command: GOsection - ignored - ENCORE section not found", Send("FIND Encore"))
        Assert.Equal("127.0.0.1 Command: GOx 2 - done", Send("GO 2"))
        Assert.Equal(2, Show(pres))
        ' Slide 5 is past the deck's end, so the show stays on slide 2.
        Assert.Equal("127.0.0.1 Command: GOx - ignored - 5 is out of bounds", Send("GO 5"))
        Assert.Equal(2, Show(pres))
    End Sub

    <Fact>
    Public Sub OpenOpensADeckOnce()
        ' The lower-case path is upper-cased to /SHOWS/DECK.PPTX, which is why the decks are
        ' copied under upper-case names.
        Assert.Equal("127.0.0.1 Command: OPEN - done - opening [/SHOWS/DECK.PPTX]", Send("OPEN /shows/deck.pptx"))
        Assert.Equal("127.0.0.1 Command: OPEN - ignored - [/SHOWS/DECK.PPTX] already open", Send("OPEN /SHOWS/DECK.PPTX"))
        ' The expected text ends with a space, and it must be kept for the comparison to pass.
        Assert.Equal("127.0.0.1 Command: OPEN - failed - not found - [/SHOWS/MISSING.PPTX] ", Send("OPEN /SHOWS/MISSING.PPTX"))

        ' Three OPEN commands leave only one presentation open.
        Assert.Equal(1, Host.Presentations.Count)
        Assert.Equal(Deck, Host.ActiveWindow.Presentation.FullName)
    End Sub

    <Fact>
    Public Sub CloseClosesOnlySavedDecks()
        ' Marking OTHER as unsaved makes CLOSE refuse it.
        Host.Presentations.Open(OtherDeck).Saved = Microsoft.Office.Core.MsoTriState.msoFalse
        Host.Presentations.Open(Deck)

        Assert.Equal("127.0.0.1 Command: CLOSE - ignored [/SHOWS/OTHER.PPTX] has not been saved", Send("CLOSE /SHOWS/OTHER.PPTX"))
        Assert.Equal("127.0.0.1 Command: CLOSE - done [/SHOWS/DECK.PPTX]", Send("CLOSE /SHOWS/DECK.PPTX"))
        Assert.Equal("127.0.0.1 Command: CLOSE - failed [/SHOWS/DECK.PPTX] not found", Send("CLOSE /SHOWS/DECK.PPTX"))

        Host.Presentations.Open(Deck).SlideShowSettings.Run()
        ' CLOSE with no name answers once for each open deck, DECK first, so two answers are
        ' awaited. Closing DECK also ends its running show.
        Assert.Equal({"127.0.0.1 Command: CLOSE - done [/SHOWS/DECK.PPTX]", "127.0.0.1 Command: CLOSE - ignored [/SHOWS/OTHER.PPTX] has not been saved"}, Send("CLOSE", 2))
        Assert.Equal(OtherDeck, Host.Presentations(1).FullName)
        Assert.Equal(0, Host.SlideShowWindows.Count)
    End Sub

    <Fact>
    Public Sub RunWithoutANameRunsTheActiveDeck()
        Assert.Equal("127.0.0.1 Command: RUN - failed - no presentations open", Send("RUN"))
        Dim pres = Host.Presentations.Open(Deck)

        Assert.Equal("127.0.0.1 Command: RUN - done - lone", Send("RUN"))
        Assert.Equal(1, Show(pres))
        Assert.Equal("127.0.0.1 Command: RUN - ignored - a presentation is already running", Send("RUN"))
    End Sub

    <Fact>
    Public Sub RunByNameOpensAndRunsTheDeck()
        Assert.Equal("127.0.0.1 Command: RUN - failed - [/SHOWS/MISSING.PPTX] not found", Send("RUN /SHOWS/MISSING.PPTX"))
        Assert.Equal("127.0.0.1 Command: RUN - done - running [/SHOWS/OTHER.PPTX]", Send("RUN /SHOWS/OTHER.PPTX"))
        ' OTHER is the only open presentation, so it is index 1, and its show starts on slide 1.
        Assert.Equal(1, Show(Host.Presentations(1)))
        Assert.Equal("127.0.0.1 Command: RUN - ignored - [/SHOWS/OTHER.PPTX] already running", Send("RUN /SHOWS/OTHER.PPTX"))
        ' A named deck that is not open is refused while any show runs.
        Assert.Equal("127.0.0.1 Command: RUN - ignored - a presentation is already running", Send("RUN /SHOWS/DECK.PPTX"))

        Dim pres = Host.Presentations.Open(Deck)
        ' Once DECK is already open, RUN starts it even though OTHER's show is still running,
        ' which leaves two show windows.
        Assert.Equal("127.0.0.1 Command: RUN - done - running [/SHOWS/DECK.PPTX]", Send("RUN /SHOWS/DECK.PPTX"))
        Assert.Equal(2, Host.SlideShowWindows.Count)
    End Sub

    <Fact>
    Public Sub RunCurrentStartsAtTheEditedSlide()
        Dim pres = Host.Presentations.Open(Deck)
        ' The editing view is put on slide 3, so RUNCURRENT must start the show there.
        Host.ActiveWindow.View.Slide = pres.Slides(3)

        Assert.Equal("127.0.0.1 Command: RUNCURRENT - done", Send("RUNCURRENT"))
        Assert.Equal(3, Show(pres))
        Assert.Equal("127.0.0.1 Command: RUNCURRENT - ignored - a presentation is already running", Send("RUNCURRENT"))
    End Sub

    <Fact>
    Public Sub StopEndsOneShowOrAll()
        Assert.Equal("127.0.0.1 Command: STOP - failed - nothing to stop", Send("STOP"))
        Dim pres = Host.Presentations.Open(Deck)
        Dim other = Host.Presentations.Open(OtherDeck)
        pres.SlideShowSettings.Run()
        other.SlideShowSettings.Run()

        ' A named STOP ends only that show, and its SlideShowWindow becomes Nothing.
        Assert.Equal("127.0.0.1 Command: STOP - done - [/SHOWS/OTHER.PPTX]", Send("STOP /SHOWS/OTHER.PPTX"))
        Assert.Null(other.SlideShowWindow)
        Assert.Equal("127.0.0.1 Command: STOP - failed - [/SHOWS/OTHER.PPTX] not running", Send("STOP /SHOWS/OTHER.PPTX"))

        other.SlideShowSettings.Run()
        ' STOP with no name ends every running show, one answer each, and logs the file name
        ' without its folder.
        Assert.Equal({"127.0.0.1 Command: STOP - done - [DECK.PPTX]", "127.0.0.1 Command: STOP - done - [OTHER.PPTX]"}, Send("STOP", 2))
        Assert.Equal(0, Host.SlideShowWindows.Count)
    End Sub

    <Fact>
    Public Sub UnrecognisedCommandsAreLogged()
        ' A misspelt verb, slide 0 and FIND without a name are all rejected as syntax, not as out
        ' of bounds.
        For Each raw As String In {"NEXTT", "GO 0", "FIND"}
            Assert.Equal("127.0.0.1 Command failed - Unrecognized syntax: " & raw, Send(raw))
        Next
    End Sub

    <Fact>
    Public Sub TcpTakesACommandPerLine()
        Dim pres = Host.Presentations.Open(Deck)
        pres.SlideShowSettings.Run()
        ' Over TCP, each line ending in LF is one command with its own answer. Send only uses UDP,
        ' so Answers is called directly.
        Using tcp As New Net.Sockets.TcpClient("127.0.0.1", networkListener.TcpPort)
            Dim lines = Text.Encoding.UTF8.GetBytes("NEXT" & vbLf & "GO 4" & vbLf)
            tcp.GetStream().Write(lines, 0, lines.Length)
            Assert.Equal({"127.0.0.1 Command: NEXT - done", "127.0.0.1 Command: GOx 4 - done"}, Answers(2))
        End Using
        Assert.Equal(4, Show(pres))
    End Sub

    <Fact>
    Public Sub SetBgMakesTheShownSlideTheWallpaper()
        ' The expected text has two spaces after SETBG and after failed, and both must be kept.
        Assert.Equal("127.0.0.1 Command: SETBG  - failed  - no show running - command uses current slide in slideshow", Send("SETBG"))
        Dim pres = Host.Presentations.Open(Deck)
        pres.SlideShowSettings.Run()
        pres.SlideShowWindow.View.GotoSlide(2)
        ' The old export is deleted, so the file read below must come from this command.
        IO.File.Delete("/SHOWS/DECK.PPTX_slide[2]_export.bmp")

        Assert.Equal("127.0.0.1 Command: SETBG  - done", Send("SETBG"))
        Using image = Drawing.Image.FromFile("/SHOWS/DECK.PPTX_slide[2]_export.bmp")
            Dim width = Windows.Forms.Screen.PrimaryScreen.Bounds.Width
            ' The height is the screen width divided by 960/540. For example, a width of 1366
            ' gives 768.375, which CInt rounds to 768.
            Assert.Equal({width, CInt(width / (960 / 540))}, {image.Width, image.Height})
        End Using
    End Sub
End Class
