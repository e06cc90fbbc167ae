Partial Class RibbonGeneral
    Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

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
        MyBase.New()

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
        Me.Tab1 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.TabVelvirexLexGen = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.GroupTecnGen = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.btnRbGenCollega = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.btnRbGenNuovaMail = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Tab1.SuspendLayout()
        Me.TabVelvirexLexGen.SuspendLayout()
        Me.GroupTecnGen.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'TabVelvirexLexGen
        '
        Me.TabVelvirexLexGen.Groups.Add(Me.GroupTecnGen)
        Me.TabVelvirexLexGen.Label = "VelvirexLex"
        Me.TabVelvirexLexGen.Name = "TabVelvirexLexGen"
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
        Me.Tabs.Add(Me.TabVelvirexLexGen)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.TabVelvirexLexGen.ResumeLayout(False)
        Me.TabVelvirexLexGen.PerformLayout()
        Me.GroupTecnGen.ResumeLayout(False)
        Me.GroupTecnGen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents TabVelvirexLexGen As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GroupTecnGen As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnRbGenCollega As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnRbGenNuovaMail As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

<System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "10.0.0.0")> _
<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonReadOnlyCollection

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property RibbonGeneral() As RibbonGeneral
        Get
            Return Me.GetRibbon(Of RibbonGeneral)()
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property RibbonRead() As RibbonRead
        Get
            Return Me.GetRibbon(Of RibbonRead)()
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property RibbonWrite() As RibbonWrite
        Get
            Return Me.GetRibbon(Of RibbonWrite)()
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(inspector)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As ThisRibbonCollection
        Get
            Return Me.GetRibbonContextCollection(Of ThisRibbonCollection)(explorer)
        End Get
    End Property
End Class

Partial Class RibbonRead
    Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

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
        MyBase.New()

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
        Me.Tab1 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Tab2 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Group1 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.btnCollega = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Tab1.SuspendLayout()
        Me.Tab2.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'Tab2
        '
        Me.Tab2.Groups.Add(Me.Group1)
        Me.Tab2.Label = "VelvirexLex"
        Me.Tab2.Name = "Tab2"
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
        Me.btnCollega.Label = "Collega con VelvirexLex"
        Me.btnCollega.Name = "btnCollega"
        Me.btnCollega.ShowImage = True
        '
        'RibbonRead
        '
        Me.Name = "RibbonRead"
        Me.RibbonType = "Microsoft.Outlook.Mail.Read, Microsoft.Outlook.Report"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.Tab2)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Tab2.ResumeLayout(False)
        Me.Tab2.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Tab2 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnCollega As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class

Partial Class RibbonWrite
    Inherits Microsoft.Office.Tools.Ribbon.OfficeRibbon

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
        MyBase.New()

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
        Me.Tab1 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Tab2 = New Microsoft.Office.Tools.Ribbon.RibbonTab
        Me.Group1 = New Microsoft.Office.Tools.Ribbon.RibbonGroup
        Me.btnAggA = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.btnAggCC = New Microsoft.Office.Tools.Ribbon.RibbonButton
        Me.Tab1.SuspendLayout()
        Me.Tab2.SuspendLayout()
        Me.Group1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tab1
        '
        Me.Tab1.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.Office
        Me.Tab1.Label = "TabAddIns"
        Me.Tab1.Name = "Tab1"
        '
        'Tab2
        '
        Me.Tab2.Groups.Add(Me.Group1)
        Me.Tab2.Label = "VelvirexLex"
        Me.Tab2.Name = "Tab2"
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
        Me.btnAggA.Label = "Aggiungi destinatario da VelvirexLex (A...)"
        Me.btnAggA.Name = "btnAggA"
        Me.btnAggA.ShowImage = True
        '
        'btnAggCC
        '
        Me.btnAggCC.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnAggCC.Image = My.Resources.Resources.MailA
        Me.btnAggCC.Label = "Aggiungi destinatario da VelvirexLex (CC...)"
        Me.btnAggCC.Name = "btnAggCC"
        Me.btnAggCC.ShowImage = True
        '
        'RibbonWrite
        '
        Me.Name = "RibbonWrite"
        Me.RibbonType = "Microsoft.Outlook.Mail.Compose"
        Me.Tabs.Add(Me.Tab1)
        Me.Tabs.Add(Me.Tab2)
        Me.Tab1.ResumeLayout(False)
        Me.Tab1.PerformLayout()
        Me.Tab2.ResumeLayout(False)
        Me.Tab2.PerformLayout()
        Me.Group1.ResumeLayout(False)
        Me.Group1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Tab1 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Tab2 As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents Group1 As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnAggA As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnAggCC As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
