' Handles button clicks on three Outlook ribbons: a general one, one for reading an item and one
' for writing it. Each handler gets an Outlook.Application and picks the item to act on, either
' from the active explorer selection or from the active inspector. It stores that item in the
' shared glbItem before calling Collega or InserisciIndirizzoA, so those routines read their input
' from glbItem rather than from a parameter. The new-mail button instead creates a fresh mail item
' and passes it straight to NuovaMail.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Interop.Outlook
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Outlook = Microsoft.Office.Interop.Outlook

Partial Public Class RibbonGeneral

    Private Sub RibbonGeneral_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnRbGenNuovaMail_Click(ByVal sender As Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRbGenNuovaMail.Click
        Dim objApp As New Outlook.Application
        Dim objMail As Outlook.MailItem
        ' The new item is handed to NuovaMail unsaved, and anything further done with it happens
        ' there.
        objMail = objApp.CreateItem(OlItemType.olMailItem)
        NuovaMail(objMail)
    End Sub

    Private Sub btnRbGenCollega_Click(ByVal sender As Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRbGenCollega.Click

        Dim objApp As New Outlook.Application
        Dim objExp As Outlook.Explorer
        objExp = objApp.ActiveExplorer
        Dim objItem As Object

        Try
            Select Case objExp.Selection.Count     'Processo la Mail solo se ne è selezionata 1
                Case 0
                    ' message if no items are selected
                    objItem = Nothing
                    MsgBox("Nessun oggetto da collegare selezionato", vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")

                Case 1
                    ' Outlook collections are 1-based, so Item(1) is the single selected object.
                    objItem = objExp.Selection.Item(1)
                    ' Only mail and appointment items are accepted, and both reach the same
                    ' Collega call, so Collega receives either class through glbItem. For any
                    ' other type, glbItem keeps whatever value it held before.
                    Select Case objItem.Class
                        Case OlObjectClass.olMail
                            glbItem = objItem
                            Collega()
                        Case OlObjectClass.olAppointment
                            glbItem = objItem
                            Collega()
                        Case Else
                            ' message if invalid item type is selected
                            MsgBox("L'oggetto selezionato non è di un tipo collegabile con VelvirexLex", vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")
                            objItem = Nothing
                    End Select

                Case Else
                    ' message if more than one item is selected
                    objItem = Nothing
                    MsgBox("Selezionare 1 solo oggetto da collegare", vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")

            End Select
        Catch ex As Exception
            ' Any exception in this block ends up here with its own message. That includes one
            ' from a Nothing ActiveExplorer or one thrown inside Collega.
            MsgBox("ERRORE! " & ex.Message, vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")
        End Try
    End Sub
End Class

Partial Public Class RibbonRead

    Private Sub RibbonRead_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnCollega_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnCollega.Click
        Dim objApp As New Outlook.Application
        ' The item shown in the active inspector is taken whatever its class, with no type check
        ' like the one in the general ribbon.
        glbItem = objApp.ActiveInspector.CurrentItem
        Collega()
    End Sub
End Class

Partial Public Class RibbonWrite

    Private Sub btnAggA_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnAggA.Click
        Dim objApp As New Outlook.Application
        ' btnAggA and btnAggCC differ only in the argument, 0 here and 1 below, which
        ' InserisciIndirizzoA receives to tell the two buttons apart.
        glbItem = objApp.ActiveInspector.CurrentItem
        InserisciIndirizzoA(0)
    End Sub

    Private Sub btnAggCC_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnAggCC.Click
        Dim objApp As New Outlook.Application
        glbItem = objApp.ActiveInspector.CurrentItem
        InserisciIndirizzoA(1)
    End Sub
End Class
