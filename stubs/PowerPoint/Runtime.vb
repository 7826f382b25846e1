' Stand-in for the VSTO runtime's loader and for PowerPoint as the host program: a window that loads
' the add-in, opens the decks named after it, shows the add-in's ribbon buttons and the running shows.
Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    ''' <summary>
    ''' Marks the add-in's class that the runtime starts.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class StartupObjectAttribute
        Inherits Attribute

        Public Sub New(number As Integer)
        End Sub
    End Class

    Public Module AddInLoader
        ''' <summary>
        ''' Loads the add-in as the runtime does: the class of its DLL marked StartupObject is made with
        ''' a Factory and a service provider that hands out the host's Application, then started.
        ''' </summary>
        Public Function Load(addInPath As String, host As Global.Microsoft.Office.Interop.PowerPoint.Application) As AddInBase
            Dim startupType = System.Reflection.Assembly.LoadFrom(addInPath).GetTypes().First(Function(type) type.IsDefined(GetType(StartupObjectAttribute), False))
            Dim services As New ComponentModel.Design.ServiceContainer
            services.AddService(GetType(Global.Microsoft.Office.Interop.PowerPoint.Application), host)
            Dim addIn = CType(Activator.CreateInstance(startupType, New Factory, services), AddInBase)
            addIn.Start()
            Return addIn
        End Function

        ''' <summary>
        ''' The host closes: the add-in shuts down.
        ''' </summary>
        Public Sub Unload(addIn As AddInBase)
            addIn.Close()
        End Sub
    End Module

    ''' <summary>
    ''' PowerPoint.exe add-in.dll [deck.pptx ...]
    ''' </summary>
    Public Class HostWindow
        Inherits Windows.Forms.Form

        Private ReadOnly host As New Global.Microsoft.Office.Interop.PowerPoint.Application
        Private ReadOnly args As String()
        Private addIn As AddInBase
        Private ReadOnly ribbon As New Windows.Forms.FlowLayoutPanel With {.Dock = Windows.Forms.DockStyle.Top, .AutoSize = True}
        Private ReadOnly shows As New Windows.Forms.ListBox With {.Dock = Windows.Forms.DockStyle.Fill}
        Private WithEvents Refresher As New Windows.Forms.Timer With {.Interval = 500}

        ''' <summary>
        ''' As with the VSTO runtime, the add-in runs in an application domain of its own, which has no
        ''' entry assembly.
        ''' </summary>
        <STAThread>
        Public Shared Sub Main(args As String())
            Dim domain = AppDomain.CreateDomain("PowerPoint", Nothing, AppDomain.CurrentDomain.SetupInformation)
            domain.SetData("args", args)
            domain.DoCallBack(AddressOf Run)
        End Sub

        Private Shared Sub Run()
            Windows.Forms.Application.Run(New HostWindow(CType(AppDomain.CurrentDomain.GetData("args"), String())))
        End Sub

        Public Sub New(args As String())
            Me.args = args
            Text = "PowerPoint (stand-in)"
            Controls.Add(shows)
            Controls.Add(ribbon)
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            addIn = AddInLoader.Load(args(0), host)
            For Each group In addIn.Factory.GetRibbonFactory().Ribbons.SelectMany(Function(r) r.Tabs).SelectMany(Function(t) t.Groups)
                ribbon.Controls.Add(New Windows.Forms.Label With {.Text = group.Label, .AutoSize = True})
                For Each item In group.Items.OfType(Of RibbonButton)
                    Dim button As New Windows.Forms.Button With {.AutoSize = True, .Tag = item}
                    AddHandler button.Click, Sub() item.PerformClick()
                    ribbon.Controls.Add(button)
                Next
            Next
            For Each deck In args.Skip(1)
                host.Presentations.Open(deck)
            Next
            Refresher_Tick()
            Refresher.Start()
        End Sub

        ''' <summary>
        ''' Keeps the button labels and the list of presentations and shows current.
        ''' </summary>
        Private Sub Refresher_Tick() Handles Refresher.Tick
            For Each button In ribbon.Controls.OfType(Of Windows.Forms.Button)
                button.Text = CType(button.Tag, RibbonButton).Label
            Next
            shows.Items.Clear()
            For Each pres As Global.Microsoft.Office.Interop.PowerPoint.Presentation In host.Presentations
                Dim show = pres.SlideShowWindow
                shows.Items.Add(pres.FullName & If(show Is Nothing, "", "  - slide show at " & show.View.CurrentShowPosition))
            Next
        End Sub

        Protected Overrides Sub OnFormClosed(e As Windows.Forms.FormClosedEventArgs)
            AddInLoader.Unload(addIn)
            MyBase.OnFormClosed(e)
        End Sub
    End Class
End Namespace
