' Ribbon for windows that open a received mail or a delivery report, adding a custom tab with a
' single link button. A click takes the item open in the active inspector, stores it in the shared
' glbItem and then calls Funzioni.Collega. The item type is not checked here; the RibbonType
' string limits where this ribbon appears.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon

Public Class RibbonRead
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
        ' Globals.Factory must be set before this ribbon is constructed, since its controls come
        ' from that factory.
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
        Me.Tab1 = Me.Factory.CreateRibbonTab
        Me.TabVelvirexLex = Me.Factory.CreateRibbonTab
        Me.Group1 = Me.Factory.CreateRibbonGroup
        Me.btnCollega = Me.Factory.CreateRibbonButton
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
        Me.Group1.Items.Add(Me.btnCollega)
        Me.Group1.Label = "Azioni"
        Me.Group1.Name = "Group1"
        '
        'btnCollega
        '
        Me.btnCollega.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnCollega.Image = My.Resources.Resources.Collega
        Me.btnCollega.Label = "Collega con pratica"
        Me.btnCollega.Name = "btnCollega"
        Me.btnCollega.ShowImage = True
        '
        'RibbonRead
        '
        Me.Name = "RibbonRead"
        Me.RibbonType = "Microsoft.Outlook.Mail.Read, Microsoft.Outlook.Report"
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
    Friend WithEvents btnCollega As Microsoft.Office.Tools.Ribbon.RibbonButton

    Private Sub RibbonRead_Load(ByVal sender As System.Object, ByVal e As Microsoft.Office.Tools.Ribbon.RibbonUIEventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnCollega_Click(sender As Object, e As RibbonControlEventArgs) Handles btnCollega.Click

        Dim AppOutlook As Outlook.Application = New Outlook.Application()

        ' ActiveInspector is the inspector window with focus, normally the one whose button was
        ' clicked. glbItem must be set before Collega, which takes no arguments.
        glbItem = AppOutlook.ActiveInspector.CurrentItem
        Funzioni.Collega()

    End Sub
End Class
