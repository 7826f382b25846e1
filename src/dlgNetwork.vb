' A dialog that shows the IPv4 settings of the machine's active network adapters. On load, GetIPV4
' returns one IPProperties record per IPv4 unicast address on each interface that is up and not
' loopback. The load handler then builds one tab per record, with caption and value labels for
' address, mask and gateway. If the list is empty, a single message label is shown instead of
' tabs. Escape and the close button both close the dialog with DialogResult OK.
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

Public Class dlgNetwork
    ''' <summary>
    ''' Handles ESC is same as close button
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' These are the Windows key-down and system-key-down messages, so Escape is caught whether
        ' or not Alt is held.
        If ((msg.Msg = &H100) Or (msg.Msg = &H104)) Then

            Select Case (keyData)
                ' Routing Escape through PerformClick keeps a single close path.
                Case Keys.Escape : btn_Close.PerformClick() : Return (True) 'True to say we have handled this Key

                Case Else

            End Select
        End If
        Return (MyBase.ProcessCmdKey(msg, keyData))

    End Function

    Private Sub btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Close.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub dlgNetwork_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim networks As List(Of IPProperties) = GetIPV4()
        ' An empty list comes either from no qualifying adapter or from an exception that GetIPV4
        ' swallowed.
        If networks.Count = 0 Then
            Dim tlabel As New Label
            tlabel.Width = 1000
            tlabel.Top = 60
            tlabel.Left = 70
            Panel1.Controls.Add(tlabel)
            tlabel.Text = "No networks found - please check your configuration"
            Return
        End If

        Dim tabcontrol As New TabControl
        Panel1.Controls.Add(tabcontrol)
        tabcontrol.Dock = DockStyle.Fill
        ' Tabs are per address, not per adapter, so an adapter with two IPv4 addresses produces
        ' two tabs with the same caption.
        For Each ip As IPProperties In networks
            Dim tpage As New TabPage
            tpage.Text = ip.Name
            tabcontrol.Controls.Add(tpage)

            Dim tLabelIPCaption As New Label
            tLabelIPCaption.Text = "IP Address:"
            tLabelIPCaption.Left = 10
            tLabelIPCaption.Top = 30
            tLabelIPCaption.Width = 100
            tLabelIPCaption.TextAlign = ContentAlignment.MiddleRight
            tpage.Controls.Add(tLabelIPCaption)

            Dim tLabelMaskCaption As New Label
            tLabelMaskCaption.Text = "Subnet Mask:"
            tLabelMaskCaption.Left = 10
            tLabelMaskCaption.Top = 60
            tLabelMaskCaption.Width = 100
            tLabelMaskCaption.TextAlign = ContentAlignment.MiddleRight
            tpage.Controls.Add(tLabelMaskCaption)

            Dim tLabelGatewayCaption As New Label
            tLabelGatewayCaption.Text = "Gateway:"
            tLabelGatewayCaption.Left = 10
            tLabelGatewayCaption.Top = 90
            tLabelGatewayCaption.Width = 100
            tLabelGatewayCaption.TextAlign = ContentAlignment.MiddleRight
            tpage.Controls.Add(tLabelGatewayCaption)

            ' Value labels start at Left 110, directly after the 100-wide caption labels placed at
            ' Left 10, and share their Top so each row lines up.
            Dim tLabelIP As New Label
            tLabelIP.Text = ip.IP.ToString
            tLabelIP.Left = 110
            tLabelIP.Top = 30
            tLabelIP.TextAlign = ContentAlignment.MiddleLeft
            tLabelIP.BorderStyle = BorderStyle.FixedSingle
            tpage.Controls.Add(tLabelIP)

            Dim tLabelMask As New Label
            Dim tLabelGateway As Label
            With tLabelMask
                If ip.SubnetMask IsNot Nothing Then .Text = ip.SubnetMask.ToString Else .Text = String.Empty
                .Left = 110
                .Top = 60
                .BorderStyle = BorderStyle.FixedSingle
                .TextAlign = ContentAlignment.MiddleLeft
            End With
            tpage.Controls.Add(tLabelMask)

            tLabelGateway = New Label
            With tLabelGateway
                ' Gateway is Nothing when the adapter lists no gateway, which leaves the label
                ' empty.
                If ip.Gateway IsNot Nothing Then .Text = ip.Gateway.ToString Else .Text = String.Empty
                .Left = 110
                .Top = 90
                .BorderStyle = BorderStyle.FixedSingle
                .TextAlign = ContentAlignment.MiddleLeft
            End With
            tpage.Controls.Add(tLabelGateway)

        Next
    End Sub
    ''' <summary>
    ''' Used to tansport IP information 
    ''' </summary>
    Public Class IPProperties
        Public IP As IPAddress
        Public SubnetMask As IPAddress
        Public Gateway As IPAddress
        Public Name As String
    End Class

    ''' <summary>
    ''' Retreives active network adapters
    ''' </summary>
    Public Shared Function GetIPV4() As List(Of IPProperties)
        Dim result As New List(Of IPProperties)

        Try
            ' When no network is available, enumeration is skipped and an empty list is returned.
            If (NetworkInterface.GetIsNetworkAvailable) Then
                Dim tempList = From nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces _
                            Where nic.OperationalStatus = OperationalStatus.Up And nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback _
                            Select nic
                For Each adapter As NetworkInterface In tempList

                    For Each ip As UnicastIPAddressInformation In adapter.GetIPProperties.UnicastAddresses
                        ' Only InterNetwork (IPv4) addresses are kept; IPv6 unicast addresses are
                        ' skipped.
                        If ip.Address.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                            Dim tRec As New IPProperties
                            tRec.Name = adapter.Name
                            tRec.IP = ip.Address
                            ' Only the first listed gateway is used, and every record for the same
                            ' adapter receives that same gateway.
                            If adapter.GetIPProperties.GatewayAddresses.Count > 0 Then
                                tRec.Gateway = adapter.GetIPProperties.GatewayAddresses(0).Address
                            End If
                            tRec.SubnetMask = ip.IPv4Mask

                            result.Add(tRec)
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
        End Try

        ' Because exceptions are swallowed, the caller gets whatever records were collected before
        ' the failure.
        Return (result)
    End Function
End Class
