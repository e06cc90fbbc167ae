' Stand-in for Outlook's items (Microsoft.Office.Interop.Outlook MailItem, ReportItem, AppointmentItem,
' Attachments, Attachment). SaveAs writes a real file: olHTML an .htm of the item, olMSG a .msg made
' with MsgKit, any other type the text; Attachment.SaveAsFile writes the attachment's bytes; Display() is
' recorded in Application.DisplayedItems.
Namespace Microsoft.Office.Interop.Outlook

    Public MustInherit Class OutlookItem
        Public MustOverride ReadOnly Property [Class] As OlObjectClass
        Public Property Subject As String = ""
        ''' <summary>
        ''' In this stub Body and HTMLBody are separate strings; in Outlook, setting HTMLBody also
        ''' rewrites Body and switches BodyFormat to olFormatHTML.
        ''' </summary>
        Public Property Body As String = ""
        Public Property HTMLBody As String = ""
        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatPlain
        Public Property CreationTime As Date = Now
        Public ReadOnly Property Attachments As New Attachments

        ''' <summary>
        ''' Modal is ignored and no window opens: the item is only appended to
        ''' Application.DisplayedItems, whereas Outlook shows it in an inspector.
        ''' </summary>
        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            Application.DisplayedItems.Add(Me)
        End Sub

        Public Sub SaveAs(ByVal Path As String, Optional ByVal Type As Object = OlSaveAsType.olMSG)
            Select Case CType(Type, OlSaveAsType)
                Case OlSaveAsType.olHTML
                    IO.File.WriteAllText(Path, Html(), Text.Encoding.UTF8)
                Case OlSaveAsType.olMSG
                    Using msg As New MsgKit.Email(New MsgKit.Sender(Mittente(1), Mittente(0)), Subject)
                        Dim m = TryCast(Me, MailItem)
                        If m IsNot Nothing Then
                            For Each a In Split(m.To, ";") : If Trim(a) <> "" Then msg.Recipients.AddTo(Trim(a), Trim(a))
                            Next
                            For Each a In Split(m.CC, ";") : If Trim(a) <> "" Then msg.Recipients.AddCc(Trim(a), Trim(a))
                            Next
                            msg.SentOn = m.ReceivedTime.ToUniversalTime()
                        End If
                        msg.BodyText = Body
                        If HTMLBody <> "" Then msg.BodyHtml = HTMLBody
                        For Each a As Attachment In Attachments
                            msg.Attachments.Add(New IO.MemoryStream(a.Content), a.FileName)
                        Next
                        msg.Save(Path)
                    End Using
                ' Any other type, such as olRTF, gets the header lines and Body as plain text
                ' here, where Outlook writes that format.
                Case Else
                    IO.File.WriteAllText(Path, Intestazione() & vbCrLf & Body)
            End Select
        End Sub

        ''' <summary>Name and address of the sender.</summary>
        Protected Overridable Function Mittente() As String()
            Return {"n.d.", "n.d."}
        End Function

        ''' <summary>The header lines Outlook puts above the body of a saved item.</summary>
        Protected Overridable Function Intestazione() As String
            Return "Oggetto: " & Subject
        End Function

        Private Function Html() As String
            If BodyFormat = OlBodyFormat.olFormatHTML AndAlso HTMLBody <> "" Then Return HTMLBody
            Dim e = Function(s As String) Net.WebUtility.HtmlEncode(s)
            Return "<html><head><meta charset=""utf-8""><title>" & e(Subject) & "</title></head><body><pre>" &
                   e(Intestazione()) & "</pre><hr><pre>" & e(Body) & "</pre></body></html>"
        End Function
    End Class

    Public Class MailItem
        Inherits OutlookItem
        Public Property [To] As String = ""
        Public Property CC As String = ""
        Public Property SenderName As String = ""
        Public Property SenderEmailAddress As String = ""
        ''' <summary>A mail never received (a new one) has Outlook's "none" date.</summary>
        Public Property ReceivedTime As Date = #1/1/4501#
        Public Property Sent As Boolean

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olMail
            End Get
        End Property

        Protected Overrides Function Mittente() As String()
            Return {If(SenderName = "", "n.d.", SenderName), If(SenderEmailAddress = "", "n.d.", SenderEmailAddress)}
        End Function

        Protected Overrides Function Intestazione() As String
            Return "Da: " & SenderName & vbCrLf & "Inviato: " & ReceivedTime.ToString() & vbCrLf & "A: " & [To] & vbCrLf &
                   "Cc: " & CC & vbCrLf & "Oggetto: " & Subject
        End Function
    End Class

    Public Class ReportItem
        Inherits OutlookItem

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olReport
            End Get
        End Property
    End Class

    Public Class AppointmentItem
        Inherits OutlookItem
        Public Property Start As Date
        Public Property [End] As Date
        Public Property Location As String = ""

        Public Overrides ReadOnly Property [Class] As OlObjectClass
            Get
                Return OlObjectClass.olAppointment
            End Get
        End Property

        Protected Overrides Function Intestazione() As String
            Return "Oggetto: " & Subject & vbCrLf & "Luogo: " & Location & vbCrLf & "Inizio: " & Start.ToString() & vbCrLf & "Fine: " & [End].ToString()
        End Function
    End Class

    ''' <summary>
    ''' Only enumeration and a name-and-bytes Add exist here; Outlook's collection also has Count, a
    ''' 1-based Item, and an Add taking a file path or item.
    ''' </summary>
    Public Class Attachments
        Implements IEnumerable

        Private ReadOnly Lista As New List(Of Attachment)

        ''' <summary>Host: adds an attachment with its name and bytes.</summary>
        Public Function Add(ByVal FileName As String, ByVal Content As Byte()) As Attachment
            Dim a As New Attachment With {.FileName = FileName, .Content = Content}
            Lista.Add(a)
            Return a
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Lista.GetEnumerator()
        End Function
    End Class

    Public Class Attachment
        Public Property FileName As String = ""
        Public Property Content As Byte() = {}

        ''' <summary>
        ''' Always FileName here; in Outlook DisplayName is settable and can differ from it.
        ''' </summary>
        Public ReadOnly Property DisplayName As String
            Get
                Return FileName
            End Get
        End Property

        Public Sub SaveAsFile(ByVal Path As String)
            IO.File.WriteAllBytes(Path, Content)
        End Sub
    End Class

End Namespace
