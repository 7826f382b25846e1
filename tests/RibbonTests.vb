''' <summary>
''' The ribbon's Log, Network and About buttons, pressed as in the host, under Xvfb.
''' </summary>
Public Class RibbonTests
    Inherits AddInTest

    Public Sub New()
        Start(listening:=False)
    End Sub

    Private ReadOnly Property Ribbon As Remote
        Get
            Return Remote_Show_Control.Globals.Ribbons.Ribbon1
        End Get
    End Property

    ''' <summary>
    ''' Presses a button whose dialog is modal; the dialog is closed once it shows, and returned.
    ''' </summary>
    Private Shared Function ClickForDialog(Of T As Windows.Forms.Form)(button As Microsoft.Office.Tools.Ribbon.RibbonButton) As T
        Dim shown As T = Nothing
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       shown = Windows.Forms.Application.OpenForms.OfType(Of T).FirstOrDefault
                                       shown?.Close()
                                   End Sub
            timer.Start()
            button.PerformClick()
        End Using
        Return shown
    End Function

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim about = ClickForDialog(Of AboutBox1)(Ribbon.btnAbout)

        Assert.Equal("Version " & GetType(ThisAddin).Assembly.GetName.Version.ToString, about.LabelVersion.Text)
    End Sub

    <Fact>
    Public Sub LogListsTheEntriesAndFollowsNewOnes()
        Ribbon.btn_Log.PerformClick()
        Dim log = Windows.Forms.Application.OpenForms.OfType(Of dlglog).Single
        Try
            Assert.Contains(vbTab & "Server not started", log.TextBox1.Text)
            AddIn.AddLogEntry("A new entry")
            Assert.EndsWith(" A new entry" & vbNewLine, log.TextBox1.Text)
        Finally
            log.btn_Close.PerformClick()
        End Try
    End Sub

    <Fact>
    Public Sub NetworkShowsATabPerAddress()
        Dim network = ClickForDialog(Of dlgNetwork)(Ribbon.btn_Network)
        Dim pages = network.Panel1.Controls.OfType(Of Windows.Forms.TabControl).Single.TabPages.Cast(Of Windows.Forms.TabPage)

        Assert.Equal(dlgNetwork.GetIPV4.Select(Function(ip) ip.Name & " " & ip.IP.ToString), pages.Select(Function(page) page.Text & " " & page.Controls(3).Text))
    End Sub
End Class
