' Stand-in for the VSTO runtime (Microsoft.Office.Tools): it runs an add-in's life in the order the
' runtime does, with only the members that the add-in's generated code calls.
Namespace Microsoft.Office.Tools

    Public MustInherit Class AddInBase
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Friend ReadOnly Factory As Factory
        Private ReadOnly serviceProvider As IServiceProvider

        Protected Sub New(factory As Factory, serviceProvider As IServiceProvider, primaryCookie As String, identifier As String)
            Me.Factory = factory
            Me.serviceProvider = serviceProvider
        End Sub

        ''' <summary>
        ''' An add-in keeps no cached data here, so there is no data host.
        ''' </summary>
        Protected ReadOnly Property DataHost As DataHost

        Protected Function GetHostItem(Of T)(type As Type, primaryCookie As String) As T
            Return CType(serviceProvider.GetService(type), T)
        End Function

        Protected Overridable Sub Initialize()
        End Sub

        Protected Overridable Sub InitializeDataBindings()
        End Sub

        Protected Overridable Sub FinishInitialization()
        End Sub

        Protected Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Protected Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        ''' <summary>
        ''' Initializes the add-in, makes every ribbon of its assembly and raises their Load, then
        ''' finishes the initialization, which raises Startup.
        ''' </summary>
        Friend Sub Start()
            Initialize()
            InitializeDataBindings()
            For Each ribbonType In [GetType]().Assembly.GetTypes().Where(Function(type) type.IsSubclassOf(GetType(Ribbon.RibbonBase)) AndAlso Not type.IsAbstract)
                CType(Activator.CreateInstance(ribbonType), Ribbon.RibbonBase).OnLoad()
            Next
            FinishInitialization()
        End Sub

        Friend Sub Close()
            OnShutdown()
        End Sub
    End Class

    Public Interface DataHost
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(hostItem As Object)
        Sub StartCaching(hostItem As Object, memberName As String)
        Sub StopCaching(hostItem As Object, memberName As String)
        Function IsCached(hostItem As Object, memberName As String) As Boolean
        Function NeedsFill(hostItem As Object, memberName As String) As Boolean
    End Interface

    Public Class Factory
        Private ReadOnly ribbonFactory As New Ribbon.RibbonFactory

        Public Function GetRibbonFactory() As Ribbon.RibbonFactory
            Return ribbonFactory
        End Function

        Public Function CreateCustomTaskPaneCollection(host As Object, hostItem As Object, primaryCookie As String, identifier As String, containerComponent As Object) As CustomTaskPaneCollection
            Return New CustomTaskPaneCollection
        End Function
    End Class

    ''' <summary>
    ''' The add-in makes no task panes, so the collection stays empty.
    ''' </summary>
    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
