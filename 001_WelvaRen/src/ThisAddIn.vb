''' <summary>
''' Outlook add-in entry class: the constructor records the factory and the instance in Globals, the
''' host gets three ribbon designers, and no form regions are offered.
''' </summary>
Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Public Sub New(ByVal factory As Microsoft.Office.Tools.Outlook.Factory)
        MyBase.New(factory)
        Globals.Factory = factory
        Globals.ThisAddIn = Me
    End Sub

    Protected Overrides Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.RibbonBase()
        Return New Microsoft.Office.Tools.Ribbon.RibbonBase() {New RibbonGeneral(), New RibbonRead(), New RibbonWrite()}
    End Function

    Friend Function GetFormRegions() As IList(Of Microsoft.Office.Tools.Outlook.IFormRegion)
        Return New List(Of Microsoft.Office.Tools.Outlook.IFormRegion)
    End Function

    ''' <summary>
    ''' Builds the given collection type by reflection around an empty list, so type needs a
    ''' constructor taking that IList; window is not used.
    ''' </summary>
    Friend Function GetFormRegions(ByVal window As Object, ByVal type As Type) As Microsoft.Office.Tools.Outlook.FormRegionCollectionBase
        Return CType(Activator.CreateInstance(type, GetFormRegions()), Microsoft.Office.Tools.Outlook.FormRegionCollectionBase)
    End Function
End Class
