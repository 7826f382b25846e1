Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Forms.Screen
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Net.Http
''' <summary>
''' Runs inside PowerPoint and turns text commands received by a network listener into actions on
''' presentations and slide shows: opening, closing, starting and stopping shows, moving between
''' slides or sections, and exporting the current show slide as the desktop wallpaper. Startup
''' registers the OLE message filter, logs the machine's IPv4 interfaces and creates the listener,
''' starting it only if the saved setting asks for it; shutdown stops it and revokes the filter.
''' Each command arrives through the listener's remoteCommand event in ProcessCommand, which first
''' resolves the named file against open and running presentations and then dispatches on the
''' command type, logging each outcome. Separately, whenever a show begins or advances, bracketed
''' http or https addresses in the current slide's notes are requested in the background. The
''' host-initialization region wires up the application object, the Globals reference used by the
''' shared methods, and the task-pane collection.
''' </summary>
<Global.Microsoft.VisualStudio.Tools.Applications.Runtime.StartupObjectAttribute(0), Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")>
Public NotInheritable Class ThisAddin
    Inherits Global.Microsoft.Office.Tools.AddInBase

    ''' <summary>
    ''' Read once from the saved setting when the type is initialised. StartListener and
    ''' StopListener keep this flag and the setting in step, so the next startup follows the last
    ''' choice.
    ''' </summary>
    Public Shared Status_Listener_Enabled As Boolean = My.Settings.enableAtStartup

    ''' <summary>
    ''' All status and error text reaches this logger through AddLogEntry.
    ''' </summary>
    Public WithEvents Log As New Logger

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on ProcessCommand follows whatever instance is
    ''' assigned here. It stays Nothing until the startup handler creates it.
    ''' </summary>
    Private WithEvents networkListen As networkListener 'handles server events

    Friend WithEvents CustomTaskPanes As Global.Microsoft.Office.Tools.CustomTaskPaneCollection

    ''' <summary>
    ''' Set in Initialize from the host. WithEvents lets the slide show handlers below bind to it.
    ''' </summary>
    Friend WithEvents Application As Global.Microsoft.Office.Interop.PowerPoint.Application

#Region "Addin control"


    ''' <summary>
    ''' Runs from the Startup event, which FinishInitialization raises after Initialize has set
    ''' Application and Globals.ThisAddin.
    ''' </summary>
    Private Sub ThisAddIn_Startup() Handles Me.Startup


        ' Registered before any other work and revoked in the shutdown handler, so the filter is
        ' in place for the whole session.
        OleMessageFilter.Register()


        AddLogEntry("Remote Show Control by Lanriria v" & My.Application.Info.Version.ToString)
        AddLogEntry("http://www.lanriria.co.uk")
        AddLogEntry("Supported commands: NEXT PREV GO OPEN CLOSE RUN RUNCURRENT FIND STOP SETBG")
        AddLogEntry("Network sockets: UDP 61000 TCP 61001")

        ' Writes one log line per IPv4 interface reported by dlgNetwork, giving its name, address
        ' and subnet mask.
        For Each interfaceNetwork As dlgNetwork.IPProperties In dlgNetwork.GetIPV4
            AddLogEntry("Network found: " & interfaceNetwork.Name & " " & interfaceNetwork.IP.ToString & " (" & interfaceNetwork.SubnetMask.ToString & ")")
        Next

        ' Created before the enabled check because StartListener reaches this field through
        ' Globals.ThisAddin. The shutdown handler also relies on it being set.
        networkListen = New networkListener

        If Status_Listener_Enabled Then
            StartListener()
        Else
            AddLogEntry("Server not started")

        End If
    End Sub


    ''' <summary>
    ''' Stops the listener before revoking the message filter, which is the reverse of the startup
    ''' order.
    ''' </summary>
    Private Sub ThisAddIn_Shutdown() Handles Me.Shutdown
        networkListen.StopListener()
        OleMessageFilter.Revoke()

    End Sub
    ''' <summary>
    ''' Shared, so callers need no instance; it works through Globals.ThisAddin, which Initialize
    ''' sets. The listener is started before the flag and setting change, so if starting throws,
    ''' neither is updated. The setting is saved at once and the ribbon button is refreshed to
    ''' match.
    ''' </summary>
    Public Shared Sub StartListener()
        Globals.ThisAddin.networkListen.StartListener()
        Status_Listener_Enabled = True
        My.Settings.enableAtStartup = True
        My.Settings.Save()
        Globals.Ribbons.Remote.Update_btn_Enable()

    End Sub

    ''' <summary>
    ''' Mirrors StartListener. It stops the listener, clears the flag, saves False so the next
    ''' startup leaves the server off, and refreshes the ribbon button.
    ''' </summary>
    Public Shared Sub StopListener()
        Globals.ThisAddin.networkListen.StopListener()
        Status_Listener_Enabled = False
        My.Settings.enableAtStartup = False
        My.Settings.Save()
        Globals.Ribbons.Remote.Update_btn_Enable()
    End Sub
#End Region

#Region "Command processing"

    ''' <summary>
    ''' Handles each parsed command from the listener. It first resolves e.Filename: a relative name
    ''' is joined to the Documents folder, then matched against open presentations (pres,
    ''' Presentation_Flag) and running shows (running_pres, Presentation_running). ConfirmationFlag
    ''' records that a case has already logged an outcome. When it is still False after a case's own
    ''' checks, that case logs a failure and leaves.
    ''' </summary>
    Private Sub ProcessCommand(ByVal sender As Object, ByVal e As networkListener.remoteCommandEventArgs) Handles networkListen.remoteCommand

        Dim ConfirmationFlag As Boolean = False
        Dim Presentation_Flag As Boolean = False
        Dim pres As Presentation = Nothing 'used for to reference presentation object if found

        If e.Filename <> "" Then 'as there is a filename in the command go attempt to open the presentation

            Dim rooted As Boolean
            Try
                rooted = Path.IsPathRooted(e.Filename)

            Catch ArgEx As ArgumentException
                ' When IsPathRooted rejects the name, rooted stays False, so the name is still
                ' prefixed below. Setting the flag here means the "not found" lines of CLOSE, STOP
                ' and RUN are not logged for this command.
                ConfirmationFlag = True

                'constructor is given unusable string as path (path that contains characters that are invalid as part of a filename Ie %@)
                AddLogEntry("[" & e.IP & "] Argument exception - [" & e.Filename & "] contains invalid characters")


            End Try

            If Not rooted Then
                ' The comparisons below use FullName.ToUpper, so a match needs e.Filename in upper
                ' case as well, and the Documents prefix is upper-cased to fit. Example: a
                ' relative "DECK.PPTX" becomes "<DOCUMENTS>\DECK.PPTX" and matches an open deck
                ' stored at that path, whatever the case of its real name.
                e.Filename = My.Computer.FileSystem.SpecialDirectories.MyDocuments.ToUpper & "\" & e.Filename
            End If

            'Test to see if we have already opened and reference object if we have
            For Each onPres As Presentation In Application.Presentations
                ' If several open presentations match, the last one visited is kept.
                If onPres.FullName.ToUpper = e.Filename Then
                    Presentation_Flag = True
                    pres = onPres
                End If
            Next

        End If

        Dim Presentation_running As Boolean = False
        Dim running_pres As Presentation = Nothing
        'see if this presentation is already running given the name included in the command
        For Each runningShow As SlideShowWindow In Application.SlideShowWindows
            ' Uses the same upper-case comparison over slide show windows, so a deck that is open
            ' but not showing sets only Presentation_Flag.
            If runningShow.Presentation.FullName.ToUpper = e.Filename Then
                Presentation_running = True
                running_pres = runningShow.Presentation
            End If

        Next

        Select Case e.Command

            ' e.Raw carries the text as received, so the log shows exactly what failed to parse.
            Case networkListener.commandType.None

                AddLogEntry(e.IP & " Command failed - Unrecognized syntax: " & e.Raw)

            Case networkListener.commandType.PresCLOSE 'add in - if no filename then close znd if saved
                'lets see if we can close

                If e.Filename = "" Then
                    'no filename was given so close all
                    For CloseAll As Integer = Application.Presentations.Count To 1 Step -1
                        ' The loop counts down from the last index, so closing one presentation
                        ' does not shift the indexes still to be visited. The flag is set on every
                        ' pass, so with at least one open presentation the "nothing to close" line
                        ' never follows.
                        ConfirmationFlag = True

                        ' Any value other than msoFalse counts as saved here, so only a
                        ' presentation with unsaved changes is skipped.
                        If Application.Presentations(CloseAll).Saved <> MsoTriState.msoFalse Then
                            AddLogEntry(e.IP & " Command: CLOSE - done [" & Application.Presentations(CloseAll).FullName & "]")
                            Application.Presentations(CloseAll).Close()
                        Else
                            AddLogEntry(e.IP & " Command: CLOSE - ignored [" & Application.Presentations(CloseAll).FullName & "] has not been saved")
                        End If

                    Next

                    If Not ConfirmationFlag Then
                        AddLogEntry(e.IP & " Command: CLOSE - failed - nothing to close")
                        Exit Sub
                    End If

                Else 'we are after a filename

                    If Presentation_Flag Then
                        ' Unlike close-all, the named form requires exactly msoTrue. An unsaved
                        ' named deck is reported and left open, and the flag is set either way, so
                        ' only an unknown name reaches the "not found" branch.
                        If pres.Saved = MsoTriState.msoTrue Then

                            pres.Close()
                            AddLogEntry(e.IP & " Command: CLOSE - done [" & e.Filename & "]")
                            ConfirmationFlag = True

                        Else
                            AddLogEntry(e.IP & " Command: CLOSE - ignored [" & e.Filename & "] has not been saved")
                            ConfirmationFlag = True

                        End If
                    End If

                    If Not ConfirmationFlag Then
                        AddLogEntry(e.IP & " Command: CLOSE - failed [" & e.Filename & "] not found")
                        Exit Sub
                    End If

                End If
                'worst case - can't save - possibly saved to record and close without saving? Could be an option but can cause issues if not on auto save.

            Case networkListener.commandType.ShowSTOP

                If e.Filename = "" Then 'Kill all presentations
                    ' Ends every running show, logging each by its Name before its view exits.
                    For Each showObject As SlideShowWindow In Application.SlideShowWindows
                        AddLogEntry(e.IP & " Command: STOP - done - [" & showObject.Presentation.Name & "]")
                        showObject.View.Exit()
                        ConfirmationFlag = True
                    Next

                    If Not ConfirmationFlag Then
                        ConfirmationFlag = True 'can't think of any drawabcks to this

                        AddLogEntry(e.IP & " Command: STOP - failed - nothing to stop")
                        Exit Sub
                    End If

                Else 'and specified filename

                    ' Relies on running_pres from the window scan at the top, so a deck that is
                    ' open but not in a show is reported as not running.
                    If Presentation_running Then 'the presentation has been named in the command and is running
                        running_pres.SlideShowWindow.View.Exit() 'stop the presentation
                        AddLogEntry(e.IP & " Command: STOP - done - [" & e.Filename & "]")
                        ConfirmationFlag = True
                    End If

                    If Not ConfirmationFlag Then

                        AddLogEntry(e.IP & " Command: STOP - failed - [" & e.Filename & "] not running")
                        Exit Sub
                    End If

                End If

            Case networkListener.commandType.PresRUN

                ' With no filename, the presentation of the active document window is shown, but
                ' only when no show is running. Every outcome on this path sets the flag, so the
                ' trailing "not found" check never fires here.
                If e.Filename = "" Then 'No file specified - run current presentation start slideshow
                    If Application.Presentations.Count > 0 Then 'make we have something to work with + set confirmation flag = TRUE
                        If Application.SlideShowWindows.Count = 0 Then ' and we not already running anything  - can be NONE else will already be running
                            Application.ActiveWindow.Presentation.SlideShowSettings.Run()
                            AddLogEntry(e.IP & " Command: RUN - done - lone")

                            ConfirmationFlag = True
                        Else
                            AddLogEntry(e.IP & " Command: RUN - ignored - a presentation is already running")
                            ConfirmationFlag = True
                        End If
                    Else
                        AddLogEntry(e.IP & " Command: RUN - failed - no presentations open")
                        ConfirmationFlag = True
                    End If


                Else 'We have a filename
                    ' The checks run in order. A running deck is left alone, an open one is
                    ' started, and only a file that is neither open nor running is loaded from
                    ' disk, and then only while no other show is running.
                    If Presentation_running Then 'is it already running?
                        ConfirmationFlag = True
                        AddLogEntry(e.IP & " Command: RUN - ignored - [" & e.Filename & "] already running")
                    ElseIf Presentation_Flag Then 'the presentation has been named in the command 
                        'if it exists go ahead and run it ignoring if we are shwing something else new in chk too
                        Try
                            pres.SlideShowSettings.Run()
                            ConfirmationFlag = True
                            AddLogEntry(e.IP & " Command: RUN - done - running [" & e.Filename & "]")
                        Catch ex As Exception
                            ConfirmationFlag = True
                            AddLogEntry(e.IP & " Command: RUN - failed - [" & e.Filename & "]" & ex.Message)
                        End Try

                    Else 'try and run - open and run it
                        If Application.SlideShowWindows.Count = 0 Then 'but only if no presentation is running or lets not go opening stuff in the background hopefully cuz this was not intended
                            'wow - here we go
                            If My.Computer.FileSystem.FileExists(e.Filename) Then
                                Try
                                    ConfirmationFlag = True
                                    ' Opens the file read-write, as a titled file and with a
                                    ' window, then runs its show straight away. An exception from
                                    ' either step is logged with its message.
                                    Application.Presentations.Open(e.Filename, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue).SlideShowSettings.Run()
                                    AddLogEntry(e.IP & " Command: RUN - done - running [" & e.Filename & "]")
                                Catch ex As Exception
                                    ConfirmationFlag = True
                                    AddLogEntry(e.IP & " Command: RUN - failed - [" & e.Filename & "] " & ex.Message)
                                End Try

                            End If
                        Else
                            AddLogEntry(e.IP & " Command: RUN - ignored - a presentation is already running")
                            ConfirmationFlag = True
                        End If

                    End If

                End If

                ' The flag is still False here only when the file was neither open nor running, no
                ' show was running, and the file does not exist on disk.
                If Not ConfirmationFlag Then
                    AddLogEntry(e.IP & " Command: RUN - failed - [" & e.Filename & "] not found")
                    Exit Sub
                End If

            Case networkListener.commandType.PresRUNCurrent 'run current presentation from current slide

                ' Starts the active window's show at the slide currently selected in the editor.
                ' The slide index is read before Run, then GotoSlide moves the new show there,
                ' since Run begins at the start slide set in SlideShowSettings. Example: with
                ' slide 7 selected, the show opens and jumps to 7. If nothing is open, the failure
                ' is logged and no trailing check follows.
                If Application.Presentations.Count > 0 Then 'we have a presentation
                    If Application.SlideShowWindows.Count = 0 Then ' and we not already running anything  - can be NONE else will already be running

                        'get local handles
                        Dim currentSlide As Slide = Application.ActiveWindow.View.Slide
                        Dim currentPresentation As Presentation = Application.ActiveWindow.Presentation

                        'get number of slide as int 
                        Dim Oldshow_position As Integer = currentSlide.SlideIndex

                        'run the presentation
                        currentPresentation.SlideShowSettings.Run()
                        'switch to the specific slide
                        currentPresentation.SlideShowWindow.View.GotoSlide(Oldshow_position)

                        AddLogEntry(e.IP & " Command: RUNCURRENT - done")


                        ConfirmationFlag = True
                    Else
                        AddLogEntry(e.IP & " Command: RUNCURRENT - ignored - a presentation is already running")
                        ConfirmationFlag = True
                    End If
                Else
                    AddLogEntry(e.IP & " Command: RUNCURRENT - failed - no presentations open")
                End If
                ' ----
                ' Open a presentation
                ' ----
            Case networkListener.commandType.PresOPEN 'open presentation

                ' An already open deck is only reported; it is neither reloaded nor shown.
                If Presentation_Flag Then 'the presentation has been named in the command and is already open
                    ConfirmationFlag = True 'stop error in case the follow on code fails
                    AddLogEntry(e.IP & " Command: OPEN - ignored - [" & e.Filename & "] already open") 'would like this to be a RUN command

                ElseIf My.Computer.FileSystem.FileExists(e.Filename) Then '1st - requested file exists?

                    Try
                        ConfirmationFlag = True 'stop error in case the follow on code fails
                        AddLogEntry(e.IP & " Command: OPEN - done - opening [" & e.Filename & "]")

                        ' Uses the same Open arguments as RUN (read-write, titled, with a window),
                        ' but no show is started.
                        Application.Presentations.Open(e.Filename, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)

                    Catch ex As Exception
                        AddLogEntry(e.IP & " Command: OPEN - failed - [" & e.Filename & "] " & ex.Message)
                        ConfirmationFlag = True 'change so no failed msg prints on screen too   
                    End Try


                Else
                    AddLogEntry(e.IP & " Command: OPEN - failed - not found - [" & e.Filename & "] ")
                    Exit Sub
                End If

            Case networkListener.commandType.SlideNEXT 'next slide

                For Each showObject As SlideShowWindow In Application.SlideShowWindows
                    ConfirmationFlag = True

                    ' Applies to every running show. A show already on its last slide is skipped
                    ' rather than advanced. For example, a 12-slide deck at position 12 logs "at
                    ' end of deck" while another at position 5 moves to 6.
                    If showObject.View.CurrentShowPosition < showObject.Presentation.Slides.Count Then
                        showObject.View.Next()
                        AddLogEntry(e.IP & " Command: NEXT - done")
                    Else
                        AddLogEntry(e.IP & " Command: NEXT - ignored - [" & showObject.Presentation.FullName & "] at end of deck")
                    End If

                Next

                If Not ConfirmationFlag Then
                    AddLogEntry(e.IP & " Command: NEXT - failed - no show running")
                    Exit Sub
                End If

            Case networkListener.commandType.SlidePREV 'previous slide

                ' Steps every running show back one position, and each window logs its own "done"
                ' line.
                For Each showObject As SlideShowWindow In Application.SlideShowWindows
                    ConfirmationFlag = True
                    showObject.View.Previous()
                    AddLogEntry(e.IP & " Command: PREV - done")
                Next

                If Not ConfirmationFlag Then
                    AddLogEntry(e.IP & " Command: PREV - failed - no show running")
                    Exit Sub
                End If

            Case networkListener.commandType.SlideGOx  'slide x go to slide

                For Each presObj As SlideShowWindow In Application.SlideShowWindows
                    ' Each running show is checked on its own. A deck with at least e.SlideNumber
                    ' slides jumps there, and a shorter one is logged and left alone, so GO 15
                    ' moves a 20-slide show but skips a 10-slide one. Either outcome sets the
                    ' flag, so only the absence of any show reaches the failure line.
                    If presObj.Presentation.Slides.Count >= e.SlideNumber Then
                        ConfirmationFlag = True
                        presObj.View.GotoSlide(e.SlideNumber)
                        AddLogEntry(e.IP & " Command: GOx " & e.SlideNumber & " - done")
                    Else
                        ConfirmationFlag = True
                        AddLogEntry(e.IP & " Command: GOx - ignored - " & e.SlideNumber & " is out of bounds")
                    End If
                Next

                If Not ConfirmationFlag Then
                    AddLogEntry(e.IP & " Command: GOx - failed - no show running")
                    Exit Sub
                End If

            Case networkListener.commandType.SlideGosection ' goto section

                For Each showWindow As SlideShowWindow In Application.SlideShowWindows
                    Dim slideNumber As Integer
                    Dim slideShowPres As Presentation = showWindow.Presentation

                    ' The section is looked up separately in each running show, so decks sharing a
                    ' section name each jump to their own first slide of that section.
                    If TryGetFirstSlideIndexofSection(slideShowPres, e.Section, slideNumber) Then
                        showWindow.View.GotoSlide(slideNumber)
                        ConfirmationFlag = True
                        AddLogEntry(e.IP & " Command: GOsection " & e.Section & " - done")
                    Else
                        ConfirmationFlag = True
                        AddLogEntry(e.IP & " Command: GOsection - ignored - " & e.Section & " section not found")
                    End If
                Next

                If Not ConfirmationFlag Then
                    AddLogEntry(e.IP & " Command: GOsection - failed - no show running")
                    Exit Sub
                End If

            ' Uses only the first slide show window found. Its current slide is exported as a
            ' bitmap beside the presentation file and handed to WallPaper. Each failing stage sets
            ' the flag and logs which stage stopped the command.
            Case networkListener.commandType.SetBG

                Dim GrabSlideOK As Boolean = False
                Dim gSlidePresentation As Presentation = Nothing

                For Each showWindow As SlideShowWindow In Application.SlideShowWindows
                    GrabSlideOK = True
                    gSlidePresentation = showWindow.Presentation
                    Exit For
                Next

                If GrabSlideOK Then
                    Dim currentSlide As Integer = gSlidePresentation.SlideShowWindow.View.CurrentShowPosition
                    ' The file name joins the deck's FullName with the show position, so position
                    ' 3 gives "<FullName>_slide[3]_export.bmp" in the deck's folder.
                    Dim ImageName As String = gSlidePresentation.FullName & "_slide[" & currentSlide & "]_export.bmp"

                    Dim showDisplay As String = ""
                    If GetShowDisplay(showDisplay) Then

                        Dim DisplayWidth As Integer = 0

                        If GetDisplayWidth(showDisplay, DisplayWidth) Then

                            ' The export height follows the slide's aspect ratio at the target
                            ' display's width. For a 960×540 slide, ar is about 1.778, so a
                            ' 1920-pixel display gives CInt(1920 / 1.778) = 1080.
                            Dim ar As Single = gSlidePresentation.PageSetup.SlideWidth / gSlidePresentation.PageSetup.SlideHeight
                            gSlidePresentation.Slides(currentSlide).Export(ImageName, "bmp", DisplayWidth, CInt(DisplayWidth / ar))

                            Dim wallpaperSetter As New WallPaper

                            If wallpaperSetter.SetNew(ImageName) Then
                                ConfirmationFlag = True
                                AddLogEntry(e.IP & " Command: SETBG  - done")
                            Else
                                ConfirmationFlag = True
                                AddLogEntry(e.IP & " Command: SETBG  - failed to set Wallpaper")
                            End If

                        Else
                            ConfirmationFlag = True
                            AddLogEntry(e.IP & " Command: SETBG  - failed to get display dimensions")
                        End If

                    Else
                        ConfirmationFlag = True
                        AddLogEntry(e.IP & " Command: SETBG  - failed to get display info")
                    End If

                Else
                    ConfirmationFlag = True
                    AddLogEntry(e.IP & " Command: SETBG  - failed  - no show running - command uses current slide in slideshow")
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Scans sections in order from 1 and returns the first slide of the first section whose
    ''' upper-cased name equals section, so the caller must pass an upper-case name. On no match it
    ''' returns False and leaves index as it was.
    ''' </summary>
    Private Function TryGetFirstSlideIndexofSection(ByVal pres As Presentation, ByVal section As String, ByRef index As Integer) As Boolean
        For i As Integer = 1 To pres.SectionProperties.Count
            If pres.SectionProperties.Name(i).ToUpper = section Then
                index = pres.SectionProperties.FirstSlide(i)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Both the start of a show and every later slide change pass the slide now showing to
    ''' ProcessNotes, so addresses in the first slide's notes are requested too.
    ''' </summary>
    Private Sub Application_SlideShowNextSlide(Wn As SlideShowWindow) Handles Application.SlideShowNextSlide
        ProcessNotes(Wn.View.Slide)
    End Sub

    Private Sub Application_SlideShowBegin(Wn As SlideShowWindow) Handles Application.SlideShowBegin
        ProcessNotes(Wn.View.Slide)
    End Sub

#End Region

    ''' <summary>
    ''' Each extracted address gets its own Task, so the slide show event handler returns without
    ''' waiting on any network call.
    ''' </summary>
    Private Sub ProcessNotes(ByVal currentSlide As Slide)
        Dim notesStr As String = GetNotesText(currentSlide)
        Dim urls As List(Of String) = GetUrls(notesStr)

        For Each url As String In urls
            Dim newTask As Task = New Task(Sub() GetHttp(url))
            newTask.Start()
        Next
    End Sub

    ''' <summary>
    ''' Creates a fresh HttpClient per call and awaits a GET, then the response body. Exceptions are
    ''' caught here, so none propagate to the Task or the slide show.
    ''' </summary>
    Public Async Sub GetHttp(ByVal url As String)
        Try
            Using client As New HttpClient()
                Using response As HttpResponseMessage = Await client.GetAsync(url)
                    Using content As HttpContent = response.Content
                        Dim result As String = Await content.ReadAsStringAsync()
                    End Using
                End Using
            End Using
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Joins the text of every notes-page shape that has text, adding CRLF after each so text from
    ''' separate shapes never runs together. A slide with no such shapes gives an empty string.
    ''' </summary>
    Private Function GetNotesText(ByVal slide As Slide) As String
        Dim notesStr As String = ""

        For Each shape As Shape In slide.NotesPage.Shapes
            If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then notesStr += shape.TextFrame.TextRange.Text & vbCrLf
        Next

        Return notesStr
    End Function

    ''' <summary>
    ''' Takes each shortest run between a "[" and the next "]", brackets excluded, and keeps it only
    ''' if it parses as an absolute http or https URI. Because "." does not match a newline, a
    ''' bracket pair split across lines is not matched. Example: notes containing "[cue 1]" yield
    ''' the candidate "cue 1", which is dropped because it is not an absolute URI.
    ''' </summary>
    Private Function GetUrls(ByVal text As String) As List(Of String)
        Dim urls As List(Of String) = New List(Of String)()
        Dim mc As MatchCollection = Regex.Matches(text, "(?<=\[).+?(?=\])")

        For Each m As Match In mc
            Dim uri As Uri = Nothing

            If Uri.TryCreate(m.Value, UriKind.Absolute, uri) Then
                If uri.Scheme = Uri.UriSchemeHttp OrElse uri.Scheme = Uri.UriSchemeHttps Then
                    urls.Add(m.Value)
                End If
            End If
        Next

        Return urls
    End Function

    ''' <summary>
    ''' The single path for log text, used by every command branch and by GetDisplayWidth.
    ''' </summary>
    Public Sub AddLogEntry(ByVal s As String)
        Log.Add(s)
    End Sub

    ''' <summary>
    ''' Resolves the name of the monitor the show uses. PowerPoint's DisplayMonitor option is read
    ''' from the per-user registry key for the running version. If that value is absent or cannot be
    ''' read, the first non-primary screen is used instead. Returns True whenever a non-empty name
    ''' results.
    ''' </summary>
    Private Function GetShowDisplay(ByRef display As String) As Boolean

        display = ""

        'get PowerPoint version
        Dim PPTversion As Integer = Integer.Parse(Application.ProductCode.Substring(3, 2))

        Try
            ' GetValue returns Nothing when the value is absent, and the Catch covers other read
            ' errors. Either way display stays empty, which leads to the fallback.
            If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & PPTversion & ".0\PowerPoint\Options", "DisplayMonitor", Nothing) Is Nothing Then
            Else
                display = CStr(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Microsoft\Office\" & PPTversion & ".0\PowerPoint\Options", "DisplayMonitor", Nothing))
            End If
        Catch ex As Exception

        End Try

        If display = "" Then 'No display set
            display = GetFirstNonPrimaryDisplay()
        End If

        If display = "" Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Starts from the primary screen's name and replaces it with the first non-primary screen in
    ''' AllScreens order, so on a single-monitor system the primary's name comes back.
    ''' </summary>
    Private Function GetFirstNonPrimaryDisplay() As String

        Dim firstNonPrimaryDisplay As String = PrimaryScreen.DeviceName

        For Each display As System.Windows.Forms.Screen In AllScreens
            If Not display.Primary Then
                firstNonPrimaryDisplay = display.DeviceName
                Exit For

            End If
        Next
        Return firstNonPrimaryDisplay

    End Function

    ''' <summary>
    ''' Compares display with each screen's DeviceName, logging every name it checks, and keeps the
    ''' width of the last match. A width still at 0 means no screen matched, so the function returns
    ''' False.
    ''' </summary>
    Private Function GetDisplayWidth(ByVal display As String, ByRef display_width As Integer) As Boolean

        display_width = 0

        For Each Screen As System.Windows.Forms.Screen In AllScreens
            AddLogEntry("screen:" & Screen.DeviceName)
            If Screen.DeviceName = display Then
                display_width = Screen.Bounds.Width
            End If
        Next

        If display_width = 0 Then
            Return False
        Else
            Return True
        End If

    End Function

#Region "Add-in host initialization"

    ''' <summary>
    ''' The factory passed in by the add-in runtime is stored in Globals.Factory, which
    ''' InitializeControls uses to create the task-pane collection.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Public Sub New(ByVal factory As Global.Microsoft.Office.Tools.Factory, ByVal serviceProvider As Global.System.IServiceProvider)
        MyBase.New(factory, serviceProvider, "AddIn", "ThisAddIn")
        Globals.Factory = factory
    End Sub

    ''' <summary>
    ''' Sets Application and Globals.ThisAddin before the other steps; the shared StartListener and
    ''' StopListener reach the add-in through Globals.ThisAddin. InitializeControls creates
    ''' CustomTaskPanes, which BeginInitialization, EndInitialization and OnShutdown all use.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub Initialize()
        MyBase.Initialize()
        Me.Application = Me.GetHostItem(Of Global.Microsoft.Office.Interop.PowerPoint.Application)(GetType(Global.Microsoft.Office.Interop.PowerPoint.Application), "Application")
        Globals.ThisAddin = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
    End Sub

    ''' <summary>
    ''' Raises the Startup event, which runs ThisAddIn_Startup.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub FinishInitialization()
        Me.OnStartup()
    End Sub

    ''' <summary>
    ''' Brackets data binding with BeginInit and EndInit on the add-in and the task-pane collection.
    ''' EndInitialization closes them in the reverse order.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub InitializeDataBindings()
        Me.BeginInitialization()
        Me.BindToData()
        Me.EndInitialization()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeCachedData()
        ' Fills cached data only when a data host exists and its cache is already initialised.
        If (Not (Me.DataHost) Is Nothing) AndAlso Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeData()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub BindToData()
    End Sub

    ''' <summary>
    ''' This helper and the other caching helpers below forward to DataHost with this instance as
    ''' the owner, so they need a data host to be present.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Sub StartCaching(ByVal MemberName As String)
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub BeginInitialization()
        Me.BeginInit()
        Me.CustomTaskPanes.BeginInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub EndInitialization()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeControls()
        Me.CustomTaskPanes = Globals.Factory.CreateCustomTaskPaneCollection(Nothing, Nothing, "CustomTaskPanes", "CustomTaskPanes", Me)
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Private Sub InitializeComponents()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    ''' <summary>
    ''' Disposes the task panes before the base shutdown runs.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0"), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never)>
    Protected Overrides Sub OnShutdown()
        Me.CustomTaskPanes.Dispose()
        MyBase.OnShutdown()
    End Sub

#End Region

End Class
