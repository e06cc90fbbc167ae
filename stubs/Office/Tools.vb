' Stand-in for the VSTO runtime the add-ins are built on: Microsoft.Office.Tools (AddIn of VSTO 2005 SE,
' CustomTaskPaneCollection), Microsoft.Office.Tools.Outlook (Factory, form regions, the add-in bases of
' VSTO 3 and VSTO 4) and Microsoft.VisualStudio.Tools.Applications.Runtime (the loader's interfaces).
' QueryService and GetRibbons are the host's way in; OnStartup/OnShutdown start and end an add-in.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime

Namespace Microsoft.Office.Tools

    Public Class AddIn
        Public Event Startup As EventHandler
        Public Event Shutdown As EventHandler

        Protected Sub New()
        End Sub

        Public Sub New(ByVal hostItemProvider As IHostItemProvider, ByVal runtimeCallback As IRuntimeServiceProvider,
                       ByVal primaryCookie As String, ByVal container As Object, ByVal identifier As String)
        End Sub

        Private ribbons As RibbonBase()

        Protected Overridable Function RequestService(ByVal serviceGuid As Guid) As Object
            Return Nothing
        End Function

        ''' <summary>Host: asks the add-in for a service by GUID, as Office does (IRibbonExtensibility).</summary>
        Public Function QueryService(ByVal serviceGuid As Guid) As Object
            Return RequestService(serviceGuid)
        End Function

        ''' <summary>The ribbon designer classes of a VSTO 3 or VSTO 4 add-in (none for VSTO 2005 SE).</summary>
        Protected Overridable Function CreateRibbons() As RibbonBase()
            Return New RibbonBase() {}
        End Function

        ''' <summary>Host: the add-in's ribbons, created once and made known to the ribbon collections.</summary>
        Public Function GetRibbons() As RibbonBase()
            If ribbons Is Nothing Then ribbons = CreateRibbons() : RibbonCollectionBase.Aperti.AddRange(ribbons)
            Return ribbons
        End Function

        Public Overridable Sub OnStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Overridable Sub OnShutdown()
            RaiseEvent Shutdown(Me, EventArgs.Empty)
        End Sub

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub
    End Class

    Public Class CustomTaskPaneCollection
        Implements IDisposable

        Public Sub New(ByVal hostItemProvider As IHostItemProvider, ByVal runtimeCallback As IRuntimeServiceProvider,
                       ByVal primaryCookie As String, ByVal container As Object, ByVal identifier As String)
        End Sub

        Public Sub BeginInit()
        End Sub

        Public Sub EndInit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Microsoft.Office.Tools.Outlook

    Public Interface Factory
        Function GetRibbonFactory() As RibbonFactory
    End Interface

    Public Interface IFormRegion
    End Interface

    Public Class FormRegionCollectionBase
        Inherits ObjectModel.ReadOnlyCollection(Of IFormRegion)

        Public Sub New(ByVal list As IList(Of IFormRegion))
            MyBase.New(list)
        End Sub
    End Class

    ''' <summary>VSTO 4 add-in base: the host creates ThisAddIn with its Factory.</summary>
    Public Class OutlookAddInBase
        Inherits AddIn

        Protected Sub New(ByVal factory As Factory)
        End Sub

        Protected Overridable Function CreateRibbonObjects() As RibbonBase()
            Return New RibbonBase() {}
        End Function

        Protected NotOverridable Overrides Function CreateRibbons() As RibbonBase()
            Return CreateRibbonObjects()
        End Function
    End Class

    ''' <summary>VSTO 3 add-in base: the host creates ThisAddIn with no argument.</summary>
    Public Class OutlookAddIn
        Inherits AddIn

        Protected Overridable Function CreateRibbonObjects() As OfficeRibbon()
            Return New OfficeRibbon() {}
        End Function

        Protected NotOverridable Overrides Function CreateRibbons() As RibbonBase()
            Return CreateRibbonObjects()
        End Function
    End Class

End Namespace

Namespace Microsoft.VisualStudio.Tools.Applications.Runtime

    Public Interface IStartup
        Sub Initialize()
        Sub FinishInitialization()
        Sub InitializeDataBindings()
    End Interface

    Public Interface IRuntimeServiceProvider
        Function GetService(ByVal serviceType As Type) As Object
    End Interface

    Public Interface IHostItemProvider
        Sub GetHostObject(ByVal primaryType As String, ByVal primaryCookie As String, ByRef hostObject As Object)
    End Interface

    Public Interface ICachedDataProvider
        ReadOnly Property IsCacheInitialized As Boolean
        Sub FillCachedData(ByVal hostItem As Object)
        Sub StartCaching(ByVal hostItem As Object, ByVal memberName As String)
        Sub StopCaching(ByVal hostItem As Object, ByVal memberName As String)
        Function IsCached(ByVal hostItem As Object, ByVal memberName As String) As Boolean
        Function NeedsFill(ByVal hostItem As Object, ByVal memberName As String) As Boolean
    End Interface

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class StartupObjectAttribute
        Inherits Attribute

        Public ReadOnly Property Index As Integer

        Public Sub New(ByVal index As Integer)
            Me.Index = index
        End Sub
    End Class

End Namespace
