''' <summary>
''' The ribbon's Log, Network and About buttons, pressed as in the host, under Xvfb.
''' </summary>
Public Class RibbonTests
    Inherits AddInTest

    Public Sub New()
        ' The listener stays off, so the log holds the "Server not started" line that the Log test
        ' looks for.
        Start(listening:=False)
    End Sub

    Private ReadOnly Property Ribbon As Remote
        Get
            Return Remote_Show_Control.Globals.Ribbons.Remote
        End Get
    End Property

    ''' <summary>
    ''' Presses a button whose dialog is modal; the dialog is read once it shows, then closed.
    ''' </summary>
    Private Shared Function ClickForDialog(Of T As Windows.Forms.Form, R)(button As Microsoft.Office.Tools.Ribbon.RibbonButton, read As Func(Of T, R)) As R
        Dim result As R = Nothing
        ' A WinForms timer ticks through the message loop that the modal dialog runs. That lets
        ' Tick find the dialog and close it, after which PerformClick returns.
        Using timer As New Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim shown = Windows.Forms.Application.OpenForms.OfType(Of T).FirstOrDefault
                                       ' A tick that comes before the dialog shows does nothing,
                                       ' and the timer tries again 50 ms later.
                                       If shown Is Nothing Then Return
                                       result = read(shown)
                                       shown.Close()
                                   End Sub
            timer.Start()
            button.PerformClick()
        End Using
        Return result
    End Function

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim version = ClickForDialog(Ribbon.btnAbout, Function(about As AboutBox1) about.LabelVersion.Text)

        Assert.Equal("Version " & GetType(ThisAddin).Assembly.GetName.Version.ToString, version)
    End Sub

    <Fact>
    Public Sub LogListsTheEntriesAndFollowsNewOnes()
        Ribbon.btn_Log.PerformClick()
        ' The log window is not modal, since PerformClick has already returned and Single finds it
        ' open.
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
        ' Each tab's fourth control holds the address text. The tabs are compared, in order, with
        ' GetIPV4's names and addresses.
        Dim pages = ClickForDialog(Ribbon.btn_Network, Function(network As dlgNetwork) network.Panel1.Controls.OfType(Of Windows.Forms.TabControl).Single.TabPages.Cast(Of Windows.Forms.TabPage).Select(Function(page) page.Text & " " & page.Controls(3).Text).ToArray)

        Assert.Equal(dlgNetwork.GetIPV4.Select(Function(ip) ip.Name & " " & ip.IP.ToString), pages)
    End Sub
End Class
