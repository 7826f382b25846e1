''' <summary>
''' Starts the add-in with its listener on or off, then checks the banner and network lines it logs,
''' whether the TCP and UDP ports are taken, and how the enable button switches listening and the
''' saved startup setting.
''' </summary>
Public Class StartTests
    Inherits AddInTest

    <Fact>
    Public Sub StartLogsBannerAndNetworksAndListens()
        Start(listening:=True)

        Assert.Equal("Remote Show Control by Lanriria v" & GetType(ThisAddin).Assembly.GetName.Version.ToString, Messages(0))
        ' One "Network found: " line is expected for each IPv4 address that GetIPV4 returns.
        Assert.Equal(dlgNetwork.GetIPV4.Count, Messages.Where(Function(m) m.StartsWith("Network found: ")).Count)
        Assert.DoesNotContain("Server not started", Messages)
        Assert.True(Listening())
    End Sub

    <Fact>
    Public Sub StartWithListenerOffLogsServerNotStarted()
        Start(listening:=False)

        Assert.Contains("Server not started", Messages)
        Assert.False(Listening())
    End Sub

    <Fact>
    Public Sub EnableButtonTogglesListenerAndSavesSetting()
        Start(listening:=True)
        Dim button = Remote_Show_Control.Globals.Ribbons.Remote.btn_Enable

        button.PerformClick()
        ' Reload reads the settings back from storage, so the assertion checks the saved value,
        ' not only the value in memory.
        Remote_Show_Control.My.MySettings.Default.Reload()
        Assert.False(Listening())
        Assert.Equal({"Disabled", "Media14PausePreview"}, {button.Label, button.OfficeImageId})
        Assert.False(Remote_Show_Control.My.MySettings.Default.enableAtStartup)

        button.PerformClick()
        Remote_Show_Control.My.MySettings.Default.Reload()
        Assert.True(Listening())
        Assert.Equal({"Enabled", "MediaPlayPreview"}, {button.Label, button.OfficeImageId})
        Assert.True(Remote_Show_Control.My.MySettings.Default.enableAtStartup)
    End Sub

    <Fact>
    Public Sub ShutdownStopsListener()
        Start(listening:=True)

        AddInLoader.Unload(AddIn)
        ' AddIn is cleared so that Dispose does not unload the add-in a second time.
        AddIn = Nothing

        Assert.False(Listening())
    End Sub
End Class
