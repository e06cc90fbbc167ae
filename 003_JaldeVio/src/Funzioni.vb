' Lets an Outlook add-in pick e-mail addresses from the VelvirexLex address book on SQL Server and
' put them into a message. Each address action first calls IniDati, which reads the connection
' settings from the registry and reopens the shared ODBC connection Cn. RubricaCondivisa then
' checks on that connection that address-book sharing is enabled, and only after that is an
' InquiryADO COM search window opened with Cn's connection string. The chosen text goes to the To
' or CC of glbItem, or to a new mail. The remaining functions scramble and unscramble strings and
' turn values into SQL literals and statements.
Imports System.Data.Odbc
Imports Microsoft.Office.Interop

Module Funzioni

    ''' <summary>
    ''' Late-bound mail item whose To and CC InserisciIndirizzoA edits; it must hold an item
    ''' exposing those properties before that call.
    ''' </summary>
    Public glbItem As Object
    Public Const NomeModulo As String = "VelvirexLex: componente aggiuntivo per outlook 2013"


    'Gestione database
    Public Cn As New OdbcConnection


    Public Sub Collega()

        ' Shown modally, so Collega returns only after the form closes.
        Dim frmElenco As New FrmSceltaPratica
        frmElenco.ShowDialog()
    End Sub


    ''' <summary>
    ''' Appends the search result to the To (Destinazione 0) or CC (1) of glbItem; any other value
    ''' discards the result. A new address is joined with "; " to what is already there, e.g. To
    ''' "a@x" plus "b@y" gives "a@x; b@y".
    ''' </summary>
    Public Sub InserisciIndirizzoA(ByVal Destinazione As Integer) 'destinazione 0 = A, 1 = CC


        Dim Connstr, Campi, StrSQL, Ritorno As String
        Dim frmSQL As Object

        Try

            'Carica o mi connetto
            IniDati()
            'Controllo prima di avviare ricerca se la rubrica è condivisa
            If RubricaCondivisa() = False Then

                MsgBox("Per poter utilizzare questa funzione è obbligatorio avere accesso alla rubrica di tutti gli studi. " & _
                       "Attivare l'opzione 'Condividi rubrica con altri studi' nei parametri generali di tutti gli studi presenti in VelvirexLex", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The search component gets the same server and database that IniDati has just chosen.
            Connstr = Cn.ConnectionString

            '------------------------------

            frmSQL = CreateObject("InquiryADO.InqAdoClass")

            StrSQL = "SELECT CodStudio, Tipo_Cod, RagSoc AS [Ragione Sociale], Email, DescrizioneMail, Comune, Provincia, Carica, Societa, Collaboratori, Avvocati"
            StrSQL = StrSQL & " FROM QueryOutlook"

            Campi = "CodStudio~~Tipo_Cod~~RagSoc~~Email~~DescrizioneMail~~Comune~~Provincia~~Carica~~Societa~~Collaboratori~~Avvocati"""
            Ritorno = frmSQL.ApriInquiryPrat(StrSQL, Campi, "[Ragione Sociale]", "Ricerca mail in Rubrica", "RubricaOutlookNew", 3, RGB(113, 184, 255), Connstr)


            Ritorno = Trim(Ritorno)


            ' A blank return leaves the item untouched.
            If Ritorno <> "" Then

                Select Case Destinazione

                    Case Is = 0
                        If glbItem.To = "" Then
                            glbItem.To = Ritorno
                        Else
                            glbItem.To = glbItem.To + "; " + Ritorno
                        End If

                    Case Is = 1
                        If glbItem.CC = "" Then
                            glbItem.CC = Ritorno
                        Else
                            glbItem.CC = glbItem.CC + "; " + Ritorno
                        End If

                End Select

            End If

            frmSQL = Nothing

        Catch ex As Exception

            ' Any failure ends here as a message box, including the query RubricaCondivisa runs on
            ' a connection that did not open.
            MsgBox(ex.Message, MsgBoxStyle.Critical)

        End Try

    End Sub

    ''' <summary>
    ''' Same search as InserisciIndirizzoA, but the result replaces the To of the given mail, and
    ''' the mail is shown only when something was returned.
    ''' </summary>
    Public Sub NuovaMail(ByVal NewMail As Outlook.MailItem)

        Dim Connstr, Campi, StrSQL, Ritorno As String
        Dim frmSQL As Object

        Try

            IniDati()

            'Controllo prima di avviare ricerca se la rubrica è condivisa
            If RubricaCondivisa() = False Then

                MsgBox("Per poter utilizzare questa funzione è obbligatorio avere accesso alla rubrica di tutti gli studi. " & _
                       "Attivare l'opzione 'Condividi rubrica con altri studi' nei parametri generali di tutti gli studi presenti in VelvirexLex", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Connstr = Cn.ConnectionString

            '------------------------------

            frmSQL = CreateObject("InquiryADO.InqAdoClass")

            StrSQL = "SELECT CodStudio, Tipo_Cod, RagSoc AS [Ragione Sociale], Email, DescrizioneMail, Comune, Provincia, Carica, Societa, Collaboratori, Avvocati"
            StrSQL = StrSQL & " FROM QueryOutlook"

            Campi = "CodStudio~~Tipo_Cod~~RagSoc~~Email~~DescrizioneMail~~Comune~~Provincia~~Carica~~Societa~~Collaboratori~~Avvocati"""
            Ritorno = frmSQL.ApriInquiryPrat(StrSQL, Campi, "[Ragione Sociale]", "Ricerca mail in Rubrica", "RubricaOutlookNew", 3, RGB(113, 184, 255), Connstr)


            Ritorno = Trim(Ritorno)


            If Ritorno <> "" Then
                NewMail.To = Ritorno
                NewMail.Display()
            End If

            frmSQL = Nothing

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical)

        End Try

    End Sub

    ''' <summary>
    ''' Picks the connection settings and opens Cn. ConfOutlook is read as a string array with one
    ''' entry per configuration, fields separated by ";": field 1 is the server, 2 the password, 3
    ''' the database. Without that value, or with an empty array, the single VelvirexLex/Percorsi
    ''' settings are used instead.
    ''' </summary>
    Private Sub IniDati()
        Dim col As Collection = New Collection
        Dim i As Long
        Dim MioReg() As String
        Dim parServer As String
        Dim parDatabase As String
        Dim parPassword As String


        MioReg = My.Computer.Registry.GetValue(("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & "VelvirexLex" & "\" & "Percorsi" & "\"), "ConfOutlook", Nothing)

        If MioReg Is Nothing Then

            'PRIMO UTILIZZO SUL PC perchè non trova una chiave di registro (OPPURE L'UTENTE L'HA CANCELLATA)
            'LEGGO I PARAMETRI PER LA PRIMA VOLTA DALLE IMPOSTAZIONI DI WORD


            ApriNuovaConnessione(GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))

            Exit Sub

        ElseIf MioReg.Length = 0 Then

            'PRIMO UTILIZZO SUL PC perchè sono stati trovati dati errati (OPPURE L'UTENTE L'HA CANCELLATA)

            ApriNuovaConnessione(GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))
            Exit Sub

        End If


        For i = LBound(MioReg) To UBound(MioReg)
            col.Add(New Configurazione(Split(MioReg(i), ";")))
        Next


        Try
            ' ConfOutlookUltima holds the zero-based index of the configuration to use; "0" is the
            ' default when the value is absent, and a read failure also falls back to 0.
            i = My.Computer.Registry.GetValue(("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & "VelvirexLex" & "\" & "Percorsi" & "\"), "ConfOutlookUltima", "0")
        Catch ex As Exception
            i = 0
        End Try

        ' Collection items are one-based, so a stored 0 selects the first entry; an index beyond
        ' the list throws out to the caller's handler.
        i = i + 1
        parServer = col.Item(i).Valori(1)
        parPassword = col.Item(i).Valori(2)
        parDatabase = col.Item(i).Valori(3)

        ApriNuovaConnessione(parServer, parPassword, parDatabase)

    End Sub

    Private Sub ApriNuovaConnessione(ByVal parServer As String, ByVal parPassword As String, ByVal parDatabase As String)

        Try
            ' Closing first lets the connection string be replaced, since it cannot be changed
            ' while the connection is open.
            If Cn.State = ConnectionState.Open Then Cn.Close()

            ' The user name comes from the UtenteDB setting, defaulting to sa.
            Cn.ConnectionString = "Driver={SQL Server};Server=" & parServer & ";Database=" & parDatabase & ";Persist Security Info=True;PWD=" & parPassword & ";UID=" & GetSetting("VelvirexLex", "Percorsi", "UtenteDB", "sa")


            Cn.Open()

        Catch ex As Exception
            ' An open failure is only reported; Cn stays closed and the next command on it throws.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only if every row of ParaGenerali has a non-blank CondividiRubrica; NULL counts
    ''' as blank through Nn, and any other text counts as enabled.
    ''' </summary>
    Private Function RubricaCondivisa() As Boolean

        Dim Cmd As New OdbcCommand
        Dim Rec As OdbcDataReader

        Cmd.Connection = Cn
        Cmd.CommandText = "SELECT CondividiRubrica FROM ParaGenerali"
        Rec = Cmd.ExecuteReader
        Try
            ' The first row is read before the loop so the Do body can examine it before calling
            ' Read again.
            Rec.Read()

            RubricaCondivisa = True
            Do
                If Trim(Nn(Rec("CondividiRubrica"))) = "" Then
                    RubricaCondivisa = False
                End If
            Loop While Rec.Read = True

        Finally
            Rec.Close()
        End Try

    End Function

    ''' <summary>
    ''' Scrambles the trimmed string: the character at position i (from 1) becomes Chr(254 - i -
    ''' code), then the result is reversed. Example: "AB" gives codes 188 and 186, reversed to 186,
    ''' 188.
    ''' </summary>
    Public Function Cripta(ByVal Stringa As String) As String
        Dim Stra As String
        Dim i, NewAsc As Integer


        Stra = Trim(Stringa)
        Cripta = Space(Len(Stra))
        For i = 1 To Len(Stra)
            NewAsc = 254 - i - Asc(Mid(Stra, i, 1))
            Mid(Cripta, i, 1) = Chr(NewAsc)
        Next i


        Stringa = Cripta
        Cripta = Space(Len(Stringa))
        For i = Len(Stringa) To 1 Step -1
            Mid(Cripta, Len(Stringa) - i + 1, 1) = Mid(Stringa, i, 1)
        Next i

    End Function

    ''' <summary>
    ''' Inverse of Cripta: reverse first, then apply the same per-position map, which undoes itself.
    ''' Example: codes 186, 188 reverse to 188, 186, and 254 - 1 - 188 = 65 and 254 - 2 - 186 = 66
    ''' give back "AB".
    ''' </summary>
    Public Function Decripta(ByVal Stringa As String) As String
        Dim Stra, Strb As String
        Dim i, j, NewAsc As Integer


        Stra = Trim(Stringa)
        Strb = Space(Len(Stra))
        Decripta = Space(Len(Stra))

        For j = Len(Stra) To 1 Step -1
            Mid(Strb, Len(Strb) - j + 1, 1) = Mid(Stra, j, 1)
        Next

        For i = 1 To Len(Strb)
            NewAsc = 254 - i - Asc(Mid(Strb, i, 1))
            Mid(Decripta, i, 1) = Chr(NewAsc)
        Next i


    End Function


    Public Enum SqlWriteOpe
        SqlInsert = 1
        SqlUpdate = 2
        SqlDelete = 3
    End Enum


    ''' <summary>
    ''' Makes a quoted SQL string literal, doubling each single quote: O'Neil becomes 'O''Neil'.
    ''' </summary>
    Public Function Fc(ByVal St As String) As String
        Dim pStr As String
        pStr = St
        If InStr(St, "'") <> 0 Then
            pStr = Replace(St, "'", "''")
        Else
            pStr = St
        End If
        Return "'" & pStr & "'"

    End Function

    ''' <summary>
    ''' Turns a database NULL into an empty string so callers can trim and compare it.
    ''' </summary>
    Public Function Nn(ByVal C As Object) As String
        If IsDBNull(C) Then
            Return ""
        Else
            Return CStr(C)
        End If
    End Function

    ''' <summary>
    ''' Numeric literal from Italian-style text: "1.234,56" becomes 1234.56; blank input gives
    ''' Vuoto, by default the unquoted SQL keyword Null.
    ''' </summary>
    Public Function Fn(ByVal Campo As String, Optional ByVal Vuoto As String = "Null") As String
        If Trim(Campo) = "" Then
            Return Vuoto
        Else
            Return TogliPuntini(Campo)
        End If
    End Function

    ''' <summary>
    ''' Quoted text literal, or Vuoto for blank input.
    ''' </summary>
    Public Function Fo(ByVal Campo As String, Optional ByVal Vuoto As String = "Null") As String
        If Trim(Campo) = "" Then
            Return Vuoto
        Else
            Return Fc(Campo)
        End If
    End Function

    ''' <summary>
    ''' Parses the text with CDate under the current culture and emits it quoted as month/day/year;
    ''' blank input gives Vuoto.
    ''' </summary>
    Public Function Fd(ByVal Campo As String, Optional ByVal Vuoto As String = "Null") As String
        If Trim(Campo) = "" Then
            Return Vuoto
        Else
            Return Fc(Format(CDate(Campo), "MM/dd/yyyy"))
        End If
    End Function


    ''' <summary>
    ''' Formats an ADODB field as day/month/year text, or empty for NULL.
    ''' </summary>
    Public Function Nd(ByVal Campo As ADODB.Field) As String
        If IsDBNull(Campo.Value) Then
            Return ""
        Else
            Return Format(Campo.Value, "dd/MM/yyyy")
        End If
    End Function

    ''' <summary>
    ''' NULL reads as False; anything else goes through CType, which throws on values not
    ''' convertible to Boolean.
    ''' </summary>
    Public Function NBool(ByVal Campo As Object) As Boolean
        If IsDBNull(Campo) Then
            Return False
        Else
            Return CType(Campo, Boolean)
        End If
    End Function

    ''' <summary>
    ''' Builds an INSERT, UPDATE or DELETE statement by plain concatenation, so each Valori entry
    ''' must already be a SQL literal such as those from Fc, Fo, Fn or Fd; Valori(i) pairs with
    ''' campi(i).
    ''' </summary>
    Public Function SqlWrite(ByVal TipoOpe As SqlWriteOpe, ByVal campi() As String, ByVal Valori() As String, ByVal Tabella As String, Optional ByVal Offset As Long = 1) As String
        Dim i As Long
        Dim df As String
        Select Case TipoOpe

            Case SqlWriteOpe.SqlInsert
                SqlWrite = "INSERT INTO " & Tabella & " ("
                ' INSERT uses every element of campi and Valori from LBound to UBound.
                For i = LBound(campi) To UBound(campi) - 1
                    SqlWrite = SqlWrite & campi(i) & ","
                Next i
                SqlWrite = SqlWrite & campi(UBound(campi)) & ") VALUES ("

                For i = LBound(campi) To UBound(campi)
                    SqlWrite = SqlWrite & Valori(i) & ","
                Next i

                ' Drops the comma left after the last value.
                If Right(SqlWrite, 1) = "," Then SqlWrite = Left(SqlWrite, Len(SqlWrite) - 1)
                SqlWrite = SqlWrite & ")"

            ' For UPDATE the SET list covers elements Offset to UBound; for UPDATE and DELETE,
            ' elements 1 to Offset - 1 are key columns joined with AND in reverse order, and
            ' element 0 is never read. Example: campi {x, Id, Nome} with Offset 2 gives UPDATE T
            ' SET Nome=v2 WHERE Id = v1.
            Case SqlWriteOpe.SqlUpdate
                SqlWrite = "UPDATE " & Tabella & " SET "
                For i = Offset To UBound(campi)
                    SqlWrite = SqlWrite & campi(i) & "=" & Valori(i) & ","
                Next i

                If Right(SqlWrite, 1) = "," Then SqlWrite = Left(SqlWrite, Len(SqlWrite) - 1)

                df = ""
                For i = Offset - 1 To 1 Step -1
                    If df = "" Then
                        df = " WHERE " & campi(i) & " = " & Valori(i)
                    Else
                        df = df & " AND " & campi(i) & " = " & Valori(i)
                    End If
                Next i
                SqlWrite = SqlWrite & df

                Exit Select

            Case SqlWriteOpe.SqlDelete
                SqlWrite = "DELETE FROM " & Tabella
                df = ""
                For i = Offset - 1 To 1 Step -1
                    If df = "" Then
                        df = " WHERE " & campi(i) & " = " & Valori(i)
                    Else
                        df = df & " AND " & campi(i) & " = " & Valori(i)
                    End If
                Next i
                SqlWrite = SqlWrite & df
        End Select


    End Function

    ''' <summary>
    ''' Removes thousands dots and turns the decimal comma into a dot.
    ''' </summary>
    Public Function TogliPuntini(ByVal Campo As String) As String
        TogliPuntini = Replace(Replace(Campo, ".", ""), ",", ".")
    End Function


    ''' <summary>
    ''' One configuration entry from ConfOutlook, with its fields kept in Valori.
    ''' </summary>
    Class Configurazione


        ''' <summary>
        ''' The first field is the entry's text form.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Valori(0)
        End Function
        Public Valori() As String
        ''' <summary>
        ''' NewValue must be Split output with at least three fields; field 2 is decrypted in place,
        ''' so after construction Valori holds the plain password that IniDati passes on.
        ''' </summary>
        Public Sub New(ByVal NewValue As Object)
            Valori = NewValue
            ' The password is stored protected by FrmConfigurazione.Cifra.
            Valori(2) = FrmConfigurazione.Decifra(Valori(2))
        End Sub

    End Class


End Module
