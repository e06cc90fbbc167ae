' Ribbon for mail-compose windows, adding a custom tab with two buttons that add a recipient. Each
' click stores the mail being composed in the shared glbItem, then calls InserisciIndirizzoA. The
' call passes 0 for the To button and 1 for the CC button, and that number is the only thing that
' tells the two buttons apart. Construction needs Globals.Factory to be set, like the other
' ribbons.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon

Public Class RibbonWrite
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Globals.Factory must already be assigned, or GetRibbonFactory is called on Nothing.
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Owned components are disposed only on an explicit dispose, and the base dispose
            ' still runs in Finally.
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
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.btnAggA = Me.Factory.CreateRibbonButton
        Me.btnAggCC = Me.Factory.CreateRibbonButton
        Me.Tab1.SuspendLayout()
        Me.TabVelvirexLex.SuspendLayout()
        Me.Group1.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'TabVelvirexLex
        '
        Me.TabVelvirexLex.Groups.Add(Me.Group1)
        Me.TabVelvirexLex.Label = "TECNOLEX"
        Me.TabVelvirexLex.Name = "TabVelvirexLex"
        '
        'Group1
        '
        Me.Group1.Items.Add(Me.btnAggA)
        Me.Group1.Items.Add(Me.btnAggCC)
        Me.Group1.Label = "Azioni"
        Me.Group1.Name = "Group1"
        '
        'btnAggA
        '
        Me.btnAggA.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnAggA.Image = My.Resources.Resources.MailA
        Me.btnAggA.Label = "Aggiugi destinatario da Tecnolex (A...)"
        Me.btnAggA.Name = "btnAggA"
        Me.btnAggA.ShowImage = True
        '
        'btnAggCC
        '
        Me.btnAggCC.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnAggCC.Image = My.Resources.Resources.MailA
        Me.btnAggCC.Label = "Aggiugi destinatario da Tecnolex (CC...)"
        Me.btnAggCC.Name = "btnAggCC"
        Me.btnAggCC.ShowImage = True
        '
        'RibbonWrite
        '
        Me.Name = "RibbonWrite"
        Me.RibbonType = "Microsoft.Outlook.Mail.Compose"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.TabVelvirexLex)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.TabVelvirexLex.ResumeLayout(False)
        Me.TabVelvirexLex.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents TabVelvirexLex As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnAggA As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAggCC As Microsoft.Office.Tools.Ribbon.RibbonButton

    Private Sub RibbonWrite_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnAggA_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAggA.Click
        Dim AppOutlook As Outlook.Application = New Outlook.Application()

        ' InserisciIndirizzoA receives only a number, so the mail being edited reaches it through
        ' glbItem, which must be set first.
        glbItem = AppOutlook.ActiveInspector.CurrentItem
        InserisciIndirizzoA(0)
    End Sub

    Private Sub btnAggCC_Click(sender As Object, e As RibbonControlEventArgs) Handles btnAggCC.Click
        Dim AppOutlook As Outlook.Application = New Outlook.Application()

        glbItem = AppOutlook.ActiveInspector.CurrentItem
        ' The argument 1 selects the CC case, against 0 from btnAggA; the rest of the handler is
        ' identical.
        InserisciIndirizzoA(1)
    End Sub
End Class
