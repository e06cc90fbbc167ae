''' <summary>
''' Provides a set of public variables and properties that are available 
''' to all of the objects in the assembly.
''' </summary>
<System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class Globals

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> Public Sub New()
    End Sub

    Private Shared _ThisAddIn As ThisAddIn

    ''' <summary>
    ''' Returns Nothing until ThisAddIn.Initialize sets it. The setter allows a single
    ''' assignment, and any later one throws NotSupportedException.
    ''' </summary>
    Friend Shared Property ThisAddIn() As ThisAddIn
        Get
            Return Globals._ThisAddIn
        End Get
        Set(ByVal value As ThisAddIn)
            If Globals._ThisAddIn Is Nothing Then
                Globals._ThisAddIn = value
            Else
                Throw New NotSupportedException()
            End If
        End Set
    End Property

End Class
