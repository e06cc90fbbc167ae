' Shared access points for the add-in. The add-in instance and the Outlook factory are each
' assigned once, and the ribbon and form-region collections are built lazily from them the first
' time they are read. Factory must be set before Ribbons is read, and ThisAddIn before
' FormRegions, because each lazy getter calls straight into the stored object.
' ThisRibbonCollection exposes the three ribbons by type and a per-window view through its
' Inspector and Explorer indexers. The two form-region collections wrap lists handed back by the
' add-in.
Option Strict On
Option Explicit On

<System.Diagnostics.DebuggerNonUserCode(), _
 System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")> _
Friend NotInheritable Class Globals

    ''' <summary>
    ''' Written once through Factory. Ribbons and every ribbon constructor read it through
    ''' Globals.Factory, so it has to be in place before any ribbon is built.
    ''' </summary>
    Private Shared _factory As Microsoft.Office.Tools.Outlook.Factory

    Private Shared _ThisAddIn As ThisAddIn

    ''' <summary>
    ''' Private constructor, so no instances can be created; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return _ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            ' Write-once rule: a set succeeds only while the field is still Nothing. Once a real
            ' instance is stored, any later assignment throws NotSupportedException instead of
            ' replacing it.
            If (_ThisAddIn Is Nothing) Then
                _ThisAddIn = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

    Private Shared _ThisRibbonCollection As ThisRibbonCollection

    Friend Shared ReadOnly Property Ribbons() As ThisRibbonCollection
        Get
            ' Built on first read and reused afterwards. If _factory has not been set yet,
            ' GetRibbonFactory is called on Nothing and a NullReferenceException is thrown.
            If Globals._ThisRibbonCollection Is Nothing Then
                Globals._ThisRibbonCollection = New ThisRibbonCollection(Globals._factory.GetRibbonFactory())
            End If
            Return Globals._ThisRibbonCollection
        End Get
    End Property

    Private Shared _ThisFormRegionCollection As ThisFormRegionCollection

    Friend Shared ReadOnly Property FormRegions() As ThisFormRegionCollection
        Get
            ' Built on first read from the add-in's form-region list. ThisAddIn must already be
            ' assigned, or the call is made on Nothing.
            If Globals._ThisFormRegionCollection Is Nothing Then
                Globals._ThisFormRegionCollection = New ThisFormRegionCollection(Globals.ThisAddIn.GetFormRegions())
            End If
            Return Globals._ThisFormRegionCollection
        End Get
    End Property

    Friend Shared Property Factory() As Microsoft.Office.Tools.Outlook.Factory
        Get
            Return _factory
        End Get
        Set(ByVal value As Microsoft.Office.Tools.Outlook.Factory)
            ' Same write-once rule as ThisAddIn: a second non-Nothing factory is rejected with
            ' NotSupportedException.
            If (_factory Is Nothing) Then
                _factory = value
            Else
                Throw New System.NotSupportedException()
            End If
        End Set
    End Property

End Class

<System.Diagnostics.DebuggerNonUserCode(), _
 System.CodeDom.Compiler.GeneratedCode("Microsoft.VisualStudio.Tools.Office.ProgrammingModel.dll", "11.0.0.0")> _
Friend NotInheritable Class ThisRibbonCollection
    Inherits Microsoft.Office.Tools.Ribbon.RibbonCollectionBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Friend ReadOnly Property RibbonGeneral() As RibbonGeneral
        Get
            ' Typed accessor that delegates to the base class lookup by ribbon type. RibbonRead
            ' and RibbonWrite below follow the same pattern.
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

    Friend Sub New(ByVal factory As Microsoft.Office.Tools.Ribbon.RibbonFactory)
        MyBase.New(factory)
    End Sub

    ''' <summary>
    ''' Both indexers return a collection narrowed to the ribbons of one Inspector or Explorer
    ''' window, resolved by the base class from the window object passed in.
    ''' </summary>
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

<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class ThisFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

    Default Friend ReadOnly Property Item(ByVal explorer As Microsoft.Office.Interop.Outlook.Explorer) As WindowFormRegionCollection
        Get
            ' Per-window regions are requested from the add-in by window and by result type, then
            ' cast. CType throws InvalidCastException if the returned object is not a
            ' WindowFormRegionCollection.
            Return CType(Globals.ThisAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection)), WindowFormRegionCollection)
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal inspector As Microsoft.Office.Interop.Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return CType(Globals.ThisAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection)), WindowFormRegionCollection)
        End Get
    End Property
End Class

<System.Diagnostics.DebuggerNonUserCode()> _
Friend NotInheritable Class WindowFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    ''' <summary>
    ''' Adds nothing to the base class. It exists as the concrete type that the per-window indexers
    ''' ask GetFormRegions to produce.
    ''' </summary>
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

End Class
