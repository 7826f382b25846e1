''' <summary>
''' What VSTO generates for an add-in: the add-in, its factory and its ribbons, reachable from the
''' whole project.
''' </summary>
Friend NotInheritable Class Globals
    Private Shared _Factory As Global.Microsoft.Office.Tools.Factory
    Private Shared _Ribbons As ThisRibbonCollection

    Friend Shared Property ThisAddin As ThisAddin

    ''' <summary>
    ''' Set by ThisAddin's constructor. The ribbons belong to the factory, so a new one gets them anew.
    ''' </summary>
    Friend Shared Property Factory As Global.Microsoft.Office.Tools.Factory
        Get
            Return _Factory
        End Get
        Set(value As Global.Microsoft.Office.Tools.Factory)
            _Factory = value
            _Ribbons = Nothing
        End Set
    End Property

    Friend Shared ReadOnly Property Ribbons As ThisRibbonCollection
        Get
            If _Ribbons Is Nothing Then _Ribbons = New ThisRibbonCollection(_Factory.GetRibbonFactory())
            Return _Ribbons
        End Get
    End Property
End Class
