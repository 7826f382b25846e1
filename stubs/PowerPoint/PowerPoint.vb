' Stand-in for PowerPoint's object model (Microsoft.Office.Interop.PowerPoint), with only the
' members the add-in calls. Presentations are read from real .pptx files with DocumentFormat.OpenXml;
' a slide show is a position in its deck, and nothing is rendered.
Namespace Microsoft.Office.Interop.PowerPoint

    ''' <summary>
    ''' A COM collection: 1-based, and For Each walks a copy, so closing or stopping its items while
    ''' walking it is safe.
    ''' </summary>
    Public Class ComCollection(Of T)
        Implements IEnumerable

        Private ReadOnly items As New List(Of T)

        Public ReadOnly Property Count As Integer
            Get
                SyncLock items
                    Return items.Count
                End SyncLock
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                SyncLock items
                    ' An index outside 1 to Count throws ArgumentOutOfRangeException from the list
                    ' here, where a PowerPoint collection throws a COMException.
                    Return items(index - 1)
                End SyncLock
            End Get
        End Property

        Friend Sub Add(value As T)
            SyncLock items
                items.Add(value)
            End SyncLock
        End Sub

        Friend Sub Remove(value As T)
            SyncLock items
                items.Remove(value)
            End SyncLock
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            SyncLock items
                Return items.ToArray().GetEnumerator()
            End SyncLock
        End Function
    End Class

    Public Class Application
        ''' <summary>
        ''' Both slide show events are raised on the thread that started the show or changed its slide.
        ''' </summary>
        Public Event SlideShowBegin(Wn As SlideShowWindow)
        Public Event SlideShowNextSlide(Wn As SlideShowWindow)

        Public ReadOnly Property Presentations As New Presentations(Me)
        Public ReadOnly Property SlideShowWindows As New ComCollection(Of SlideShowWindow)
        Public Property ActiveWindow As DocumentWindow

        ''' <summary>
        ''' PowerPoint 2016 (version 16), 64-bit.
        ''' </summary>
        Public ReadOnly Property ProductCode As String = "{90160000-0011-0000-1000-0000000FF1CE}"

        Friend Sub OnSlideShowBegin(Wn As SlideShowWindow)
            RaiseEvent SlideShowBegin(Wn)
        End Sub

        Friend Sub OnSlideShowNextSlide(Wn As SlideShowWindow)
            RaiseEvent SlideShowNextSlide(Wn)
        End Sub
    End Class

    Public Class Presentations
        Inherits ComCollection(Of Presentation)

        Private ReadOnly app As Application

        Friend Sub New(app As Application)
            Me.app = app
        End Sub

        Public Function Open(FileName As String, Optional [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional Untitled As MsoTriState = MsoTriState.msoFalse, Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim pres As New Presentation(app, FileName)
            Add(pres)
            ' ReadOnly and Untitled are ignored in this stub, unlike PowerPoint, which opens the
            ' deck read-only or as an untitled copy when they are msoTrue.
            If WithWindow = MsoTriState.msoTrue Then
                pres.Window = New DocumentWindow With {.Presentation = pres}
                ' A deck with no slides throws here because Slides(1) does not exist, while
                ' PowerPoint opens such a deck.
                pres.Window.View.Slide = pres.Slides(1)
                app.ActiveWindow = pres.Window
            End If
            Return pres
        End Function
    End Class

    Public Class Presentation
        Friend ReadOnly App As Application
        Friend Window As DocumentWindow

        Public ReadOnly Property FullName As String
        Public ReadOnly Property Name As String
        Public ReadOnly Property Slides As New ComCollection(Of Slide)
        Public ReadOnly Property SectionProperties As New SectionProperties
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property SlideShowSettings As New SlideShowSettings With {.Presentation = Me}
        Public Property SlideShowWindow As SlideShowWindow
        Public Property Saved As MsoTriState = MsoTriState.msoTrue

        Friend Sub New(app As Application, fileName As String)
            Me.App = app
            FullName = fileName
            Name = IO.Path.GetFileName(fileName)
            ' Only Open XML packages can be read, so a binary .ppt file that PowerPoint opens
            ' throws here.
            Using document = DocumentFormat.OpenXml.Packaging.PresentationDocument.Open(fileName, False)
                Dim part = document.PresentationPart
                Dim slideIds As New List(Of UInteger)
                For Each slideId As P.SlideId In part.Presentation.SlideIdList.Elements(Of P.SlideId)
                    slideIds.Add(slideId.Id.Value)
                    Dim slide As New Slide With {.SlideIndex = slideIds.Count}
                    Dim notes = CType(part.GetPartById(slideId.RelationshipId.Value), DocumentFormat.OpenXml.Packaging.SlidePart).NotesSlidePart
                    If notes IsNot Nothing Then
                        For Each shape As P.Shape In notes.NotesSlide.Descendants(Of P.Shape)
                            Dim text = If(shape.TextBody Is Nothing, "", String.Join(vbCr, shape.TextBody.Elements(Of DocumentFormat.OpenXml.Drawing.Paragraph).Select(Function(paragraph) paragraph.InnerText)))
                            Dim placeholder = shape.NonVisualShapeProperties.ApplicationNonVisualDrawingProperties.PlaceholderShape
                            Dim slideImage = placeholder IsNot Nothing AndAlso placeholder.Type IsNot Nothing AndAlso placeholder.Type.Value = P.PlaceholderValues.SlideImage
                            slide.NotesPage.Shapes.Add(New Shape With {.Frame = If(slideImage, Nothing, New TextFrame With {.TextRange = New TextRange With {.Text = text}})})
                        Next
                    End If
                    Slides.Add(slide)
                Next
                For Each section As P14.Section In part.Presentation.Descendants(Of P14.Section)
                    Dim first = section.Descendants(Of P14.SectionSlideIdListEntry).FirstOrDefault
                    SectionProperties.Sections.Add(New KeyValuePair(Of String, Integer)(section.Name.Value, If(first Is Nothing, 0, slideIds.IndexOf(first.Id.Value) + 1)))
                Next
                ' 12700 EMU to the point.
                PageSetup.SlideWidth = part.Presentation.SlideSize.Cx.Value / 12700.0F
                PageSetup.SlideHeight = part.Presentation.SlideSize.Cy.Value / 12700.0F
            End Using
        End Sub

        Public Sub Close()
            SlideShowWindow?.View.Exit()
            App.Presentations.Remove(Me)
            If App.ActiveWindow Is Window Then
                App.ActiveWindow = (From pres As Presentation In App.Presentations Where pres.Window IsNot Nothing Select pres.Window).LastOrDefault
            End If
        End Sub
    End Class

    Public Class SectionProperties
        Friend ReadOnly Sections As New List(Of KeyValuePair(Of String, Integer))

        Public ReadOnly Property Count As Integer
            Get
                Return Sections.Count
            End Get
        End Property

        Public Function Name(sectionIndex As Integer) As String
            Return Sections(sectionIndex - 1).Key
        End Function

        Public Function FirstSlide(sectionIndex As Integer) As Integer
            Return Sections(sectionIndex - 1).Value
        End Function
    End Class

    Public Class PageSetup
        Public Property SlideWidth As Single
        Public Property SlideHeight As Single
    End Class

    Public Class Slide
        Public Property SlideIndex As Integer
        Public ReadOnly Property NotesPage As New SlideRange

        ''' <summary>
        ''' A renderer is not rebuilt: the image is blank, of the size and in the format asked for.
        ''' </summary>
        Public Sub Export(FileName As String, FilterName As String, ScaleWidth As Integer, ScaleHeight As Integer)
            ' FilterName must be the name of an ImageFormat property in any case, such as "png" or
            ' "Jpeg"; "JPG", which PowerPoint accepts, matches no property, so GetProperty gives
            ' Nothing and GetValue throws NullReferenceException.
            Dim format = GetType(Drawing.Imaging.ImageFormat).GetProperty(FilterName, System.Reflection.BindingFlags.IgnoreCase Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Static).GetValue(Nothing)
            Using image As New Drawing.Bitmap(ScaleWidth, ScaleHeight)
                image.Save(FileName, CType(format, Drawing.Imaging.ImageFormat))
            End Using
        End Sub
    End Class

    Public Class SlideRange
        Public ReadOnly Property Shapes As New ComCollection(Of Shape)
    End Class

    Public Class Shape
        Friend Frame As TextFrame

        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return If(Frame Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property

        ''' <summary>
        ''' Throws for a shape with no text frame, such as the notes page's slide image.
        ''' </summary>
        Public ReadOnly Property TextFrame As TextFrame
            Get
                If Frame Is Nothing Then Throw New InvalidOperationException("This shape does not have a text frame.")
                Return Frame
            End Get
        End Property
    End Class

    Public Class TextFrame
        Public Property TextRange As TextRange

        Public ReadOnly Property HasText As MsoTriState
            Get
                Return If(TextRange.Text = "", MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
    End Class

    Public Class TextRange
        Public Property Text As String
    End Class

    Public Class DocumentWindow
        Public Property Presentation As Presentation
        Public ReadOnly Property View As New View
    End Class

    Public Class View
        Public Property Slide As Slide
    End Class

    Public Class SlideShowSettings
        Friend Presentation As Presentation

        ''' <summary>
        ''' Starts the show at slide 1 and raises SlideShowBegin.
        ''' </summary>
        Public Function Run() As SlideShowWindow
            Dim window As New SlideShowWindow With {.Presentation = Presentation}
            window.View = New SlideShowView With {.Window = window}
            Presentation.SlideShowWindow = window
            Presentation.App.SlideShowWindows.Add(window)
            Presentation.App.OnSlideShowBegin(window)
            Return window
        End Function
    End Class

    Public Class SlideShowWindow
        Public Property Presentation As Presentation
        Public Property View As SlideShowView
    End Class

    Public Class SlideShowView
        Friend Window As SlideShowWindow

        ''' <summary>
        ''' From 1 to the deck's slide count, or one past it at the end of the show.
        ''' </summary>
        Public Property CurrentShowPosition As Integer = 1

        Public ReadOnly Property Slide As Slide
            Get
                Return Window.Presentation.Slides(CurrentShowPosition)
            End Get
        End Property

        Public Sub [Next]()
            If CurrentShowPosition <= Window.Presentation.Slides.Count Then GotoSlide(CurrentShowPosition + 1)
        End Sub

        Public Sub Previous()
            If CurrentShowPosition > 1 Then GotoSlide(CurrentShowPosition - 1)
        End Sub

        ''' <summary>
        ''' Raises SlideShowNextSlide on every change to a slide; the end of the show is no slide.
        ''' </summary>
        Public Sub GotoSlide(Index As Integer)
            CurrentShowPosition = Index
            ' The index is stored unchecked, so 0 or a number beyond Count + 1 is kept here, where
            ' PowerPoint rejects an out-of-range slide index with an error.
            If Index <= Window.Presentation.Slides.Count Then Window.Presentation.App.OnSlideShowNextSlide(Window)
        End Sub

        Public Sub [Exit]()
            ' Ends the show without raising any event, whereas PowerPoint raises SlideShowEnd.
            Window.Presentation.App.SlideShowWindows.Remove(Window)
            Window.Presentation.SlideShowWindow = Nothing
        End Sub
    End Class
End Namespace
