' Supplies the ribbon markup from an embedded resource and handles the ribbon's callbacks for an
' open item window. Each button callback takes the item shown in the active inspector and stores
' it in the shared glbItem before calling Collega or InserisciIndirizzoA, so glbItem must be set
' before either of those runs. OnLoad keeps the ribbon interface that the host passes in. GetImage
' picks a bitmap by the control's Tag.
Imports System.IO
Imports System.Reflection
Imports Office = Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class MsgRibbon
    Implements Office.IRibbonExtensibility

    Private myRibbon As Office.IRibbonUI

#Region "Costruttore e implementazione metodo IRibbonExtensibility"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The same markup is returned whatever ribbonID is asked for; if no embedded resource matches
    ''' the name, Office gets Nothing.
    ''' </summary>
    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        Return GetResourceText("BrataVia.MsgRibbon.xml")
    End Function

#End Region

#Region "Callback invocati dal ribbon xml"

    Public Sub OnLoad(ByVal ribbonUI As Office.IRibbonUI)
        Me.myRibbon = ribbonUI
    End Sub

    Public Sub CollegaClick(ByVal control As Office.IRibbonControl)
        Dim objApp As New Outlook.Application
        Dim Insp As Outlook.Inspector = objApp.ActiveInspector
        ' glbItem is replaced here before the class check, so it holds the inspector's item even
        ' when the item is then rejected.
        glbItem = Insp.CurrentItem
        ' As from the explorer menu, only a mail or a delivery report is linked.
        Select Case glbItem.Class
            ' Only mail items and delivery reports reach Collega; every other class gets a warning
            ' box instead.
            Case Outlook.OlObjectClass.olMail, Outlook.OlObjectClass.olReport
                Collega()
            Case Else
                MsgBox("L'oggetto selezionato non è di un tipo collegabile con VelvirexLex", MsgBoxStyle.Exclamation, "VelvirexLex: componente aggiuntivo per outlook 2007")
        End Select
    End Sub

    Public Sub InsMailAddress(ByVal control As Office.IRibbonControl)
        Dim objApp As New Outlook.Application
        Dim Insp As Outlook.Inspector = objApp.ActiveInspector
        glbItem = Insp.CurrentItem
        ' The id is upper-cased, so "InsEmail" and "insemail2" still match: INSEMAIL passes 0,
        ' INSEMAIL2 passes 1, and any other id does nothing beyond setting glbItem.
        Select Case control.Id.ToUpper
            Case "INSEMAIL"
                InserisciIndirizzoA(0)
            Case "INSEMAIL2"
                InserisciIndirizzoA(1)
        End Select
    End Sub

    Public Function GetImage(ByVal control As Office.IRibbonControl) As System.Drawing.Bitmap
        ' The Tag comparison is case-sensitive; any tag other than these two returns Nothing, and
        ' the control shows no custom image.
        Select Case control.Tag
            Case "Collega"
                Return New System.Drawing.Bitmap(My.Resources.Collega)
            Case "MailA"
                Return New System.Drawing.Bitmap(My.Resources.MailA)
        End Select
        Return Nothing
    End Function

#End Region

#Region "Private Functions"

    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        ' Load the embedded XML from the file
        Dim asm As Assembly = Assembly.GetExecutingAssembly
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim i As Int32
        For i = 0 To resourceNames.Length - 1
            ' Names are compared ordinally ignoring case, so "brataVia.msgribbon.xml" matches
            ' "BrataVia.MsgRibbon.xml"; the first match is read to the end, and the Using closes
            ' the stream.
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As StreamReader = New StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If resourceReader IsNot Nothing Then
                        Return resourceReader.ReadToEnd
                    End If
                End Using
            End If
        Next
        ' Reached only when no manifest resource name matches.
        Return Nothing
    End Function

#End Region

End Class
