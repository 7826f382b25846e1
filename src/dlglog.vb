''' <summary>
''' Displays the add-in's shared log in a text box and keeps it current while the window is open. On
''' load it subscribes to the Logger's LogChanged event and fills the box with every stored entry.
''' Each later entry is appended by the handler, marshalled through Invoke when raised off the UI
''' thread, and ignored once the text box is disposed. Escape is routed to the close button, and
''' both the close button and FormClosed remove the handler. Initial lines separate time and message
''' with a tab, while appended lines use a space.
''' </summary>
Public Class dlglog
    ''' <summary>
    ''' Handles ESC is same as close button
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        If ((msg.Msg = &H100) Or (msg.Msg = &H104)) Then

            Select Case (keyData)
                Case Keys.Escape : btn_Close.PerformClick() : Return (True) 'True to say we have handled this Key

                Case Else

            End Select
        End If
        Return (MyBase.ProcessCmdKey(msg, keyData))

    End Function

    Private Sub PopulateTextbox()
        Dim sb As New System.Text.StringBuilder
        For Each tEntry As LogEntry In Globals.ThisAddin.Log.Items
            sb.AppendLine(tEntry.Time.ToShortDateString & " " & tEntry.Time.ToShortTimeString & vbTab & tEntry.Message)
        Next
        TextBox1.Text = sb.ToString
    End Sub

    Private Sub LogChanged(sender As Object, e As Logger.LogChangedEventArgs)
        Dim newText As String
        If TextBox1.IsDisposed = False Then
            newText = e.NewLogEntry.Time.ToShortDateString & " " & e.NewLogEntry.Time.ToShortTimeString & " " & e.NewLogEntry.Message & vbNewLine
            If InvokeRequired Then
                Invoke(Sub() TextBox1.AppendText(newText))
            Else
                TextBox1.AppendText(newText)
            End If

        End If
    End Sub

    Private Sub dlgLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The subscription lasts until the window closes, by any means.
        AddHandler Globals.ThisAddin.Log.LogChanged, AddressOf LogChanged
        PopulateTextbox()
    End Sub
    Private Sub btn_Close_Click(sender As Object, e As EventArgs) Handles btn_Close.Click
        RemoveHandler Globals.ThisAddin.Log.LogChanged, AddressOf LogChanged
        Me.Close()
    End Sub
    Private Sub dlgLog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        RemoveHandler Globals.ThisAddin.Log.LogChanged, AddressOf LogChanged
    End Sub
End Class
