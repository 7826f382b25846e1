' Gives typed access to the add-in's ribbons. The Remote property fetches the Remote ribbon
' instance through the base class's GetRibbon, and the constructor only passes the ribbon factory
' on to the base class.
Option Strict On
Option Explicit On


<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
 Global.System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "14.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend ReadOnly Property Remote() As Remote
        Get
            Return Me.GetRibbon(Of Remote)()
        End Get
    End Property

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub
End Class
