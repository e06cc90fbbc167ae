' Ribbon for the Outlook main window that adds a custom tab with two large buttons. Both
' Globals.Factory and InitializeComponent must be ready at construction, since the controls are
' built from that factory. One button creates a new mail item and passes it to Funzioni.NuovaMail.
' The other inspects the current selection and, only for exactly one mail or report item, stores
' it in the shared glbItem before calling Funzioni.Collega, so that assignment must stay ahead of
' the call.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon

Public Class RibbonGeneral
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' MyClass.New runs this class's own parameterless constructor, so the controls already
        ' exist before the ribbon is added to the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Globals.Factory must already be assigned; otherwise GetRibbonFactory is called on
        ' Nothing.
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are released only on an explicit dispose. The Finally block makes
            ' the base dispose run even if that step throws.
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
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.TabVelvirexLex = Me.Factory.CreateRibbonTab
        Me.GroupTecnGen = Me.Factory.CreateRibbonGroup
        Me.btnRbGenCollega = Me.Factory.CreateRibbonButton
        Me.btnRbGenNuovaMail = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.TabVelvirexLex.SuspendLayout()
        Me.GroupTecnGen.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'TabVelvirexLex
        '
        Me.TabVelvirexLex.Groups.Add(Me.GroupTecnGen)
        Me.TabVelvirexLex.Label = "TECNOLEX"
        Me.TabVelvirexLex.Name = "TabVelvirexLex"
        '
        'GroupTecnGen
        '
        Me.GroupTecnGen.Items.Add(Me.btnRbGenCollega)
        Me.GroupTecnGen.Items.Add(Me.btnRbGenNuovaMail)
        Me.GroupTecnGen.Label = "Azioni - Generale"
        Me.GroupTecnGen.Name = "GroupTecnGen"
        '
        'btnRbGenCollega
        '
        Me.btnRbGenCollega.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnRbGenCollega.Image = My.Resources.Resources.Collega
        Me.btnRbGenCollega.Label = "Collega con pratica"
        Me.btnRbGenCollega.Name = "btnRbGenCollega"
        Me.btnRbGenCollega.ShowImage = True
        '
        'btnRbGenNuovaMail
        '
        Me.btnRbGenNuovaMail.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnRbGenNuovaMail.Image = My.Resources.Resources.MailA
        Me.btnRbGenNuovaMail.Label = "Nuova mail a contatto rubrica"
        Me.btnRbGenNuovaMail.Name = "btnRbGenNuovaMail"
        Me.btnRbGenNuovaMail.ShowImage = True
        '
        'RibbonGeneral
        '
        Me.Name = "RibbonGeneral"
        Me.RibbonType = "Microsoft.Outlook.Explorer"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.TabVelvirexLex)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.TabVelvirexLex.ResumeLayout(False)
        Me.TabVelvirexLex.PerformLayout()
        Me.GroupTecnGen.ResumeLayout(False)
        Me.GroupTecnGen.PerformLayout()

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents TabVelvirexLex As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GroupTecnGen As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnRbGenCollega As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnRbGenNuovaMail As Microsoft.Office.Tools.Ribbon.RibbonButton

    Private Sub RibbonGeneral_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    'Nuova mail
    Private Sub btnRbGenNuovaMail_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRbGenNuovaMail.Click

        ' The created mail is not displayed or saved here. It is handed unsent to NuovaMail, which
        ' receives it as its only input.
        Dim AppOutlook As Outlook.Application = New Outlook.Application()

        Dim mailItem As Outlook.MailItem = AppOutlook.CreateItem(Outlook.OlItemType.olMailItem)

        'Nuova mail a contatto rubrica
        Funzioni.NuovaMail(mailItem)
    End Sub

    'collega
    Private Sub btnRbGenCollega_Click(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles btnRbGenCollega.Click

        Dim AppOutlook As Outlook.Application = New Outlook.Application()
        Dim ae As Outlook.Explorer
        Dim selectedItem As Object

        ' ActiveExplorer is read outside the Try, but its Selection is first used inside it, so an
        ' absent explorer surfaces through the error message box below.
        ae = AppOutlook.ActiveExplorer

        Try

            ' The count decides the outcome: 0 gives a warning, 1 gets a type check, and anything
            ' more is refused. Item(1) is used because the Selection collection is 1-based.
            Select Case ae.Selection.Count
                Case 0
                    selectedItem = Nothing
                    MsgBox("Nessun oggetto da collegare selezionato", vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")
                Case 1
                    selectedItem = ae.Selection.Item(1)
                    ' selectedItem is Object, so Class is read late-bound. Only mails and
                    ' delivery reports are linked; any other item class is refused.
                    Select Case selectedItem.Class
                        Case Outlook.OlObjectClass.olMail
                            ' glbItem is assigned before Collega because Collega takes no
                            ' arguments; the shared field is how the selected item reaches it.
                            glbItem = selectedItem
                            Funzioni.Collega()
                        Case Outlook.OlObjectClass.olReport
                            glbItem = selectedItem
                            Funzioni.Collega()
                        Case Else
                            MsgBox("L'oggetto selezionato non è di un tipo collegabile con VelvirexLex", vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")
                            selectedItem = Nothing
                    End Select


                ' For example, with three messages selected nothing is linked and the user is
                ' asked to select exactly one.
                Case Else
                    selectedItem = Nothing
                    MsgBox("Selezionare 1 solo oggetto da collegare", vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")

            End Select

        Catch ex As Exception
            ' Any exception inside the Try, including one raised by Collega itself, is shown
            ' with its own message.
            MsgBox("ERRORE! " & ex.Message, vbExclamation, "VelvirexLex: componente aggiuntivo per outlook 2013")
        End Try


    End Sub


End Class
