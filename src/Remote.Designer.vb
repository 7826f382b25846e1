Partial Class Remote
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Show = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.btn_Enable = Me.Factory.CreateRibbonButton
        Me.btn_Log = Me.Factory.CreateRibbonButton
        Me.btn_Network = Me.Factory.CreateRibbonButton
        Me.btnAbout = Me.Factory.CreateRibbonButton
        Me.Show.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Show
        '
        Me.Show.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.[Office]
        Me.Show.ControlId.OfficeId = "TabSlideShow"
        Me.Show.Groups.Add(Me.Group1)
        Me.Show.Label = "TabSlideShow"
        Me.Show.Name = "Show"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.btn_Enable)
        Me.Group1.Items.Add(Me.btn_Log)
        Me.Group1.Items.Add(Me.btn_Network)
        Me.Group1.Items.Add(Me.btnAbout)
        Me.Group1.Label = "Remote Show Control"
        Me.Group1.Name = "Group1"
        '
        'btn_Enable
        '
        Me.btn_Enable.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btn_Enable.Label = "Enabled"
        Me.btn_Enable.Name = "btn_Enable"
        Me.btn_Enable.ShowImage = True
        '
        'btn_Log
        '
        Me.btn_Log.Label = "Log"
        Me.btn_Log.Name = "btn_Log"
        Me.btn_Log.OfficeImageId = "NewJournalEntryCompact"
        Me.btn_Log.ShowImage = True
        '
        'btn_Network
        '
        Me.btn_Network.Label = "Network"
        Me.btn_Network.Name = "btn_Network"
        Me.btn_Network.OfficeImageId = "GroupPivotDiagramLayout"
        Me.btn_Network.ShowImage = True
        '
        'btnAbout
        '
        Me.btnAbout.Label = "About"
        Me.btnAbout.Name = "btnAbout"
        Me.btnAbout.OfficeImageId = "Info"
        Me.btnAbout.ShowImage = True
        '
        'Remote
        '
        Me.Name = "Remote"
        Me.RibbonType = "Microsoft.PowerPoint.Presentation"
        Me.Tabs.Add(Me.Show)
        Me.Show.ResumeLayout(False)
        Me.Show.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Show As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents btn_Log As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btn_Enable As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btn_Network As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAbout As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
