' Stand-in for the VSTO ribbon types (Microsoft.Office.Tools.Ribbon): they hold what the ribbon
' designer sets, and the host window shows the buttons and raises their Click.
Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom
        Office
    End Enum

    Public Class RibbonUIEventArgs
        Inherits EventArgs
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' Makes the ribbon controls, and keeps every ribbon made with it.
    ''' </summary>
    Public Class RibbonFactory
        Friend ReadOnly Ribbons As New List(Of RibbonBase)

        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
    End Class

    Public Class RibbonComponent
        Inherits ComponentModel.Component

        Public Property Name As String
        Public Property Label As String

        ''' <summary>
        ''' SuspendLayout, ResumeLayout and PerformLayout do nothing in this stub, so anything set
        ''' between them takes effect at once.
        ''' </summary>
        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(performLayout As Boolean)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public MustInherit Class RibbonBase
        Inherits RibbonComponent

        Public Event Load(sender As Object, e As RibbonUIEventArgs)

        Public ReadOnly Property Factory As RibbonFactory
        Public Property RibbonType As String
        Public ReadOnly Property Tabs As New List(Of RibbonTab)

        Protected Sub New(factory As RibbonFactory)
            Me.Factory = factory
            factory.Ribbons.Add(Me)
        End Sub

        Friend Sub OnLoad()
            RaiseEvent Load(Me, New RibbonUIEventArgs)
        End Sub
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent

        Public ReadOnly Property ControlId As New RibbonControlId
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
        Public Property OfficeId As String
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent

        Public ReadOnly Property Items As New List(Of RibbonComponent)
    End Class

    Public Class RibbonButton
        Inherits RibbonComponent

        Public Event Click(sender As Object, e As RibbonControlEventArgs)

        ''' <summary>
        ''' ControlSize, OfficeImageId and ShowImage are only kept here; nothing reads them, so no
        ''' image or size reaches the host window.
        ''' </summary>
        Public Property ControlSize As RibbonControlSize
        Public Property OfficeImageId As String
        Public Property ShowImage As Boolean

        ''' <summary>
        ''' A press of the button: raises Click.
        ''' </summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs)
        End Sub
    End Class

    Public MustInherit Class RibbonCollectionBase
        Private ReadOnly factory As RibbonFactory

        Protected Sub New(factory As RibbonFactory)
            Me.factory = factory
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return factory.Ribbons.OfType(Of T).FirstOrDefault
        End Function
    End Class
End Namespace
