''' <summary>
''' Outlook add-in class on the older OutlookAddIn base that gives the host three ribbon designers
''' as OfficeRibbon objects.
''' </summary>
Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddIn

    Protected Overrides Function CreateRibbonObjects() As Microsoft.Office.Tools.Ribbon.OfficeRibbon()
        Return New Microsoft.Office.Tools.Ribbon.OfficeRibbon() {New RibbonGeneral(), New RibbonRead(), New RibbonWrite()}
    End Function
End Class
