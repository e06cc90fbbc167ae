' Stand-in for Microsoft.Office.Core (office.dll): the ribbon XML interfaces and the CommandBar menus
' that the add-ins use. CommandBarButton.Execute lets the host click a menu entry.
Namespace Microsoft.Office.Core

    <System.Runtime.InteropServices.Guid("000C0396-0000-0000-C000-000000000046")>
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonUI
        Sub Invalidate()
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Tag As String
        ReadOnly Property Context As Object
    End Interface

    Public Enum MsoControlType
        msoControlButton = 1
        msoControlPopup = 10
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeRegular = 0
        RibbonControlSizeLarge = 1
    End Enum

    Public Class CommandBars
        Public ReadOnly Property ActiveMenuBar As New CommandBar
    End Class

    Public Class CommandBar
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Class CommandBarControls
        Implements IEnumerable(Of CommandBarControl)

        Private ReadOnly Lista As New List(Of CommandBarControl)

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As CommandBarControl
            Get
                ' Only a 1-based number works here, because a caption string fails the CInt
                ' conversion; Office's CommandBarControls.Item also accepts a control's caption.
                Return Lista(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>Before is 1-based; missing or past the end appends.</summary>
        Public Function Add(Optional ByVal Type As Object = Nothing, Optional ByVal Id As Object = Nothing, Optional ByVal Parameter As Object = Nothing,
                            Optional ByVal Before As Object = Nothing, Optional ByVal Temporary As Object = Nothing) As CommandBarControl
            Dim c As CommandBarControl
            ' Every type except msoControlPopup gives a button, and Id, Parameter and Temporary
            ' are ignored; Office also builds edit boxes, drop-downs and combo boxes, and uses Id
            ' to add built-in controls.
            If Type IsNot Nothing AndAlso CInt(Type) = MsoControlType.msoControlPopup Then c = New CommandBarPopup Else c = New CommandBarButton
            If Before Is Nothing OrElse CInt(Before) > Lista.Count Then Lista.Add(c) Else Lista.Insert(CInt(Before) - 1, c)
            Return c
        End Function

        Public Function GetEnumerator() As IEnumerator(Of CommandBarControl) Implements IEnumerable(Of CommandBarControl).GetEnumerator
            Return Lista.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class

    Public Class CommandBarControl
        Public Property Caption As String = ""
        Public Property Visible As Boolean = True
        Public Property Enabled As Boolean = True
    End Class

    Public Class CommandBarPopup
        Inherits CommandBarControl
        Public ReadOnly Property Controls As New CommandBarControls
    End Class

    Public Delegate Sub _CommandBarButtonEvents_ClickEventHandler(ByVal Ctrl As CommandBarButton, ByRef CancelDefault As Boolean)

    Public Class CommandBarButton
        Inherits CommandBarControl

        Public Event Click As _CommandBarButtonEvents_ClickEventHandler

        ''' <summary>Clicks the entry as a user would: raises Click.</summary>
        Public Sub Execute()
            Dim annulla As Boolean = False
            RaiseEvent Click(Me, annulla)
        End Sub
    End Class

End Namespace
