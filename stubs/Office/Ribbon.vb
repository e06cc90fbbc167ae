' Stand-in for Microsoft.Office.Tools.Ribbon, the ribbon designer classes of VSTO 3 (OfficeRibbon) and
' VSTO 4 (RibbonBase with a RibbonFactory). Layout calls do nothing. RibbonBase.PerformLoad and
' RibbonButton.PerformClick let the host raise Load and Click.
Namespace Microsoft.Office.Tools.Ribbon

    Public Enum RibbonControlIdType
        Custom = 0
        Office = 1
    End Enum

    Public Class RibbonControlId
        Public Property ControlIdType As RibbonControlIdType
    End Class

    Public Class RibbonUIEventArgs
        Inherits EventArgs
        Public ReadOnly Property RibbonUI As Microsoft.Office.Core.IRibbonUI

        Public Sub New(ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI)
            Me.RibbonUI = ribbonUI
        End Sub
    End Class

    Public Class RibbonControlEventArgs
        Inherits EventArgs
        Public ReadOnly Property Control As RibbonControl

        Public Sub New(ByVal control As RibbonControl)
            Me.Control = control
        End Sub
    End Class

    Public Delegate Sub RibbonUIEventHandler(ByVal sender As Object, ByVal e As RibbonUIEventArgs)
    Public Delegate Sub RibbonControlEventHandler(ByVal sender As Object, ByVal e As RibbonControlEventArgs)

    Public Class RibbonComponent
        Inherits ComponentModel.Component
        Public Property Name As String = ""
        Public Property Label As String = ""

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(Optional ByVal performLayout As Boolean = True)
        End Sub

        Public Sub PerformLayout()
        End Sub
    End Class

    Public Class RibbonControl
        Inherits RibbonComponent
    End Class

    Public Class RibbonTab
        Inherits RibbonComponent
        Public ReadOnly Property ControlId As New RibbonControlId
        Public ReadOnly Property Groups As New List(Of RibbonGroup)
    End Class

    Public Class RibbonGroup
        Inherits RibbonComponent
        Public ReadOnly Property Items As New List(Of RibbonControl)
    End Class

    Public Class RibbonButton
        Inherits RibbonControl
        Public Property ControlSize As Microsoft.Office.Core.RibbonControlSize
        Public Property Image As Image
        Public Property ShowImage As Boolean
        Public Event Click As RibbonControlEventHandler

        ''' <summary>Clicks the button as a user would: raises Click.</summary>
        Public Sub PerformClick()
            RaiseEvent Click(Me, New RibbonControlEventArgs(Me))
        End Sub
    End Class

    Public Class RibbonFactory
        Public Function CreateRibbonTab() As RibbonTab
            Return New RibbonTab
        End Function

        Public Function CreateRibbonGroup() As RibbonGroup
            Return New RibbonGroup
        End Function

        Public Function CreateRibbonButton() As RibbonButton
            Return New RibbonButton
        End Function
    End Class

    ''' <summary>VSTO 4 ribbon designer base. RibbonType lists the window types, comma-separated.</summary>
    Public Class RibbonBase
        Inherits ComponentModel.Component
        Public ReadOnly Property Factory As RibbonFactory
        Public Property Name As String = ""
        Public Property RibbonType As String = ""
        Public ReadOnly Property Tabs As New List(Of RibbonTab)
        Public Event Load As RibbonUIEventHandler

        Public Sub New(ByVal factory As RibbonFactory)
            Me.Factory = factory
        End Sub

        ''' <summary>Host: the ribbon's window opened; raises Load.</summary>
        Public Sub PerformLoad(Optional ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI = Nothing)
            RaiseEvent Load(Me, New RibbonUIEventArgs(ribbonUI))
        End Sub
    End Class

    ''' <summary>VSTO 3 ribbon designer base.</summary>
    Public Class OfficeRibbon
        Inherits RibbonBase

        Public Sub New()
            MyBase.New(New RibbonFactory)
        End Sub

        Public Sub SuspendLayout()
        End Sub

        Public Sub ResumeLayout(ByVal performLayout As Boolean)
        End Sub
    End Class

    ''' <summary>The ribbons of the running add-ins (filled by the add-in bases), looked up by type.</summary>
    Public Class RibbonCollectionBase
        Friend Shared ReadOnly Aperti As New List(Of RibbonBase)

        Public Sub New(ByVal factory As RibbonFactory)
        End Sub

        Protected Function GetRibbon(Of T As RibbonBase)() As T
            Return Aperti.OfType(Of T)().FirstOrDefault()
        End Function

        ''' <summary>
        ''' Ignores context and returns this same collection, so every window sees the one shared
        ''' list of ribbons; VSTO gives each Explorer or Inspector window its own ribbon instances.
        ''' </summary>
        Protected Function GetRibbonContextCollection(Of T)(ByVal context As Object) As T
            Return CType(CObj(Me), T)
        End Function
    End Class

    Public Class RibbonReadOnlyCollection
        Inherits RibbonCollectionBase

        Public Sub New()
            MyBase.New(Nothing)
        End Sub
    End Class

End Namespace
