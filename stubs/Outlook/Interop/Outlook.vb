' Stand-in for the Outlook object model (Microsoft.Office.Interop.Outlook): the running session seen by
' every New Application (CurrentExplorer, CurrentInspector, DisplayedItems are set and read by the host),
' Explorer with its Selection and menu bar, Inspector, NameSpace, MAPIFolder and the Ol* enums with
' Outlook's numeric values.
Namespace Microsoft.Office.Interop.Outlook

    Public Enum OlObjectClass
        olAppointment = 26
        olMail = 43
        olReport = 46
    End Enum

    Public Enum OlItemType
        olMailItem = 0
    End Enum

    Public Enum OlSaveAsType
        olMSG = 3
        olHTML = 5
    End Enum

    Public Enum OlBodyFormat
        olFormatUnspecified = 0
        olFormatPlain = 1
        olFormatHTML = 2
        olFormatRichText = 3
    End Enum

    Public Enum OlDefaultFolders
        olFolderTasks = 13
    End Enum

    Public Class Application
        ''' <summary>The one running session, shared by every New Application.</summary>
        Public Shared Property CurrentExplorer As New Explorer
        Public Shared Property CurrentInspector As Inspector
        ''' <summary>Every item whose Display() was called, in order.</summary>
        Public Shared ReadOnly Property DisplayedItems As New List(Of Object)

        Public Function ActiveExplorer() As Explorer
            Return CurrentExplorer
        End Function

        Public Function ActiveInspector() As Inspector
            Return CurrentInspector
        End Function

        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New MailItem
        End Function

        Public ReadOnly Property Session As [NameSpace]
            Get
                Return CurrentExplorer.Session
            End Get
        End Property

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            Return Session
        End Function
    End Class

    Public Class Explorer
        Public ReadOnly Property Selection As New Selection
        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property Session As New [NameSpace]
    End Class

    ''' <summary>The explorer's selected items, 1-based; Add and Clear are the host's.</summary>
    Public Class Selection
        Private ReadOnly Lista As New List(Of Object)

        Public ReadOnly Property Count As Integer
            Get
                Return Lista.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return Lista(CInt(Index) - 1)
            End Get
        End Property

        Public Sub Add(ByVal item As Object)
            Lista.Add(item)
        End Sub

        Public Sub Clear()
            Lista.Clear()
        End Sub
    End Class

    Public Class Inspector
        Public ReadOnly Property CurrentItem As Object

        Public Sub New(ByVal item As Object)
            CurrentItem = item
        End Sub
    End Class

    Public Class [NameSpace]
        Public Function GetDefaultFolder(ByVal FolderType As OlDefaultFolders) As MAPIFolder
            Return New MAPIFolder With {.Name = FolderType.ToString().Substring(8)}
        End Function
    End Class

    Public Class MAPIFolder
        Public Property Name As String = ""
    End Class

End Namespace
