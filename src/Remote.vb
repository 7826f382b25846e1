' Handles the ribbon's load and button clicks. One button toggles a listener whose state is kept
' on ThisAddin, and the others open forms. Update_btn_Enable reads
' ThisAddin.Status_Listener_Enabled and sets the toggle's icon and label from it. Load calls it so
' the ribbon starts out matching that flag.
Partial Public Class Remote
    Private Sub Remote_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load
        Update_btn_Enable()
    End Sub

    Private Sub btn_log_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btn_Log.Click
        ' Shown modeless, so the call returns at once and the log window can stay open beside the
        ' document.
        Dim newForm As New dlglog()
        newForm.Show()

    End Sub

    Public Sub Update_btn_Enable()
        If ThisAddin.Status_Listener_Enabled Then
            btn_Enable.OfficeImageId = "MediaPlayPreview"
            btn_Enable.Label = "Enabled"
        Else
            btn_Enable.OfficeImageId = "Media14PausePreview"
            btn_Enable.Label = "Disabled"
        End If
    End Sub

    ''' <summary>
    ''' This handler changes no button text; the label only changes when Update_btn_Enable runs.
    ''' </summary>
    Private Sub btn_Enable_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btn_Enable.Click
        If ThisAddin.Status_Listener_Enabled = True Then
            ThisAddin.StopListener()
        Else
            ThisAddin.StartListener()
        End If

    End Sub

    Private Sub btn_Network_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btn_Network.Click
        ' ShowDialog blocks until the dialog closes and leaves it undisposed, hence the explicit
        ' Dispose afterwards.
        Dim newForm As New dlgNetwork()
        newForm.ShowDialog()
        newForm.Dispose()

    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnAbout.Click
        Dim newForm As New AboutBox1()
        newForm.ShowDialog()
        newForm.Dispose()

    End Sub
End Class
