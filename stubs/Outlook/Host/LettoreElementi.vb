' Part of the Outlook stand-in: reads item files into Outlook items, as Outlook shows a received mail,
' a delivery report or a calendar entry. .eml through MimeKit; .ics by its few VEVENT lines.
Imports Ol = Microsoft.Office.Interop.Outlook

Friend Module LettoreElementi

    Function Mail(ByVal percorso As String) As Object
        Dim m = MimeKit.MimeMessage.Load(percorso)
        Dim data = If(m.Date = DateTimeOffset.MinValue, Now, m.Date.LocalDateTime)
        Dim rapporto = TryCast(m.Body, MimeKit.MultipartReport)
        If rapporto IsNot Nothing AndAlso String.Equals(rapporto.ReportType, "delivery-status", StringComparison.OrdinalIgnoreCase) Then
            Return New Ol.ReportItem With {.Subject = m.Subject, .Body = If(m.TextBody, ""), .CreationTime = data}
        End If
        Dim nome = Function(x As MimeKit.MailboxAddress) If(String.IsNullOrEmpty(x.Name), x.Address, x.Name)
        Dim nomi = Function(l As MimeKit.InternetAddressList) String.Join("; ", l.Mailboxes.Select(nome))
        Dim da = m.From.Mailboxes.FirstOrDefault()
        Dim r As New Ol.MailItem With {.Subject = If(m.Subject, ""), .To = nomi(m.To), .CC = nomi(m.Cc), .Sent = True,
            .SenderName = If(da Is Nothing, "", nome(da)), .SenderEmailAddress = If(da Is Nothing, "", da.Address),
            .ReceivedTime = data, .CreationTime = data, .Body = If(m.TextBody, ""), .HTMLBody = If(m.HtmlBody, ""),
            .BodyFormat = If(m.HtmlBody Is Nothing, Ol.OlBodyFormat.olFormatPlain, Ol.OlBodyFormat.olFormatHTML)}
        For Each a In m.Attachments.OfType(Of MimeKit.MimePart)()
            Using s As New IO.MemoryStream
                a.Content.DecodeTo(s)
                r.Attachments.Add(a.FileName, s.ToArray())
            End Using
        Next
        Return r
    End Function

    Function Appuntamento(ByVal percorso As String) As Object
        Dim r As New Ol.AppointmentItem
        Dim testo = IO.File.ReadAllText(percorso).Replace(vbCrLf, vbLf).Replace(vbLf & " ", "").Replace(vbLf & vbTab, "")
        For Each riga In testo.Split(ControlChars.Lf)
            Dim i = riga.IndexOf(":"c)
            If i < 0 Then Continue For
            ' Parameters after ';' are dropped, so a TZID on DTSTART or DTEND is ignored and Data
            ' reads such a time as local, whereas Outlook converts it from the named time zone.
            Dim nome = riga.Substring(0, i).Split(";"c)(0).ToUpperInvariant()
            Dim valore = riga.Substring(i + 1).Replace("\n", vbCrLf).Replace("\N", vbCrLf).Replace("\,", ",").Replace("\;", ";").Replace("\\", "\")
            Select Case nome
                Case "SUMMARY" : r.Subject = valore
                Case "LOCATION" : r.Location = valore
                Case "DESCRIPTION" : r.Body = valore
                Case "DTSTART" : r.Start = Data(valore)
                Case "DTEND" : r.End = Data(valore)
                Case "CREATED" : r.CreationTime = Data(valore)
            End Select
        Next
        Return r
    End Function

    Private Function Data(ByVal v As String) As Date
        Dim d = Date.ParseExact(v.TrimEnd("Z"c), {"yyyyMMdd'T'HHmmss", "yyyyMMdd"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None)
        Return If(v.EndsWith("Z"), DateTime.SpecifyKind(d, DateTimeKind.Utc).ToLocalTime(), d)
    End Function

End Module
