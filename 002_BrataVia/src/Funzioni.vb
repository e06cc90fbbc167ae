' Outlook add-in helpers that look up e-mail addresses in a SQL Server address book and fill them
' into mail items, plus small helpers that build SQL text. IniDati reads the connection settings
' from the registry and opens the shared ODBC connection Cn, so it must run before
' RubricaCondivisa and the inquiry object, which both use Cn. RubricaCondivisa decides whether the
' lookup is allowed at all. The picked address then goes into glbItem (To or CC) or into a new
' mail. Fc, Fo, Fn and Fd turn values into SQL literals, and SqlWrite joins such literals into
' INSERT, UPDATE or DELETE text.
Imports System.data.odbc
Imports ADODB
Module Funzioni
    Public Const NomeModulo As String = "VelvirexLex: componente aggiuntivo per outlook 2007"
    ''' <summary>
    ''' Shared by every lookup: ApriNuovaConnessione rebuilds and reopens it, and RubricaCondivisa
    ''' and the inquiry object read it.
    ''' </summary>
    Public Cn As New OdbcConnection
    ''' <summary>
    ''' Late-bound item whose To and CC properties InserisciIndirizzoA reads and writes, so the
    ''' caller must set it before that call.
    ''' </summary>
    Public glbItem As Object
    ''' <summary>
    ''' Holds one entry of the ConfOutlook list, split on ";". Index 0 is the display text, and
    ''' indexes 1 to 3 are server, password (as FrmConfigurazione.Decifra gives it back) and database.
    ''' </summary>
    Public Class Configurazione
        Public Valori() As String
        Public Sub New(ByVal NewValue As Object)
            Valori = NewValue
            ' Only index 2 is decoded in place. IniDati later reads index 3, so an entry needs at
            ' least four ";"-separated parts.
            Valori(2) = FrmConfigurazione.Decifra(Valori(2))
        End Sub
        ''' <summary>
        ''' The object shows as its display text wherever it is turned into a string.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Valori(0)
        End Function
    End Class

    ''' <summary>
    ''' Chooses which statement SqlWrite builds.
    ''' </summary>
    Public Enum SqlWriteOpe
        SqlInsert = 1
        SqlUpdate = 2
        SqlDelete = 3
    End Enum

    ''' <summary>
    ''' ShowDialog is modal, so this returns only after the form is closed.
    ''' </summary>
    Public Sub Collega()
        Dim F As New FrmSceltaPratica
        F.ShowDialog()
    End Sub
    ''' <summary>
    ''' Any Destinazione other than 0 or 1 runs the lookup but leaves the item unchanged. Errors
    ''' from settings, registration or late binding all end in the message box of the Catch.
    ''' </summary>
    Public Sub InserisciIndirizzoA(ByVal Destinazione As Integer)
        Try
            '0=A 1=CC
            IniDati()
            If Not RubricaCondivisa() Then
                MsgBox("Per poter utilizzare questa funzione è obbligatorio avere accesso " & _
                       "alla rubrica di tutti gli studi. Attivare l'opzione 'Condividi rubrica con altri studi' " & _
                       "nei parametri generali di tutti gli studi presenti in VelvirexLex", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' The inquiry object receives the same connection string, so it searches the database
            ' just opened.
            Dim CnString As String = Cn.ConnectionString
            Dim Input As Object = CreateObject("InquiryADO.InqAdoClass")
            Dim SQLinq As String
            Const ListaCampi As String = "[Ragione Sociale]"
            Dim NomiColonne As String
            Dim ValoreRicerca As String
            SQLinq = "SELECT CodStudio, Tipo_Cod, RagSoc AS [Ragione Sociale], Email, " & _
                     "DescrizioneMail, Comune, Provincia, Carica, Societa, Collaboratori, Avvocati"
            SQLinq = SQLinq & " FROM QueryOutlook"
            ' Column names are joined by "~~" in the same order as the SELECT list.
            NomiColonne = "CodStudio~~Tipo_Cod~~RagSoc~~Email~~DescrizioneMail~~Comune~~Provincia~~Carica~~Societa~~Collaboratori~~Avvocati" & ControlChars.Quote

            ValoreRicerca = Trim(Input.ApriInquiryPrat(SQLinq, NomiColonne, ListaCampi, "Ricerca mail in Rubrica", _
                                                  "RubricaOutlookNew", _
                                                  3, _
                                                  16758897, _
                                                  CnString))
            ' An empty result, for example when nothing was picked, leaves the item untouched.
            If ValoreRicerca <> "" Then
                Select Case Destinazione
                    Case 0 'a:
                        If glbItem.To = "" Then
                            glbItem.To = ValoreRicerca
                        Else
                            ' An existing list is kept and the pick is appended: To "A" plus pick
                            ' "B" gives "A; B".
                            glbItem.To = glbItem.To + "; " + ValoreRicerca
                        End If
                    Case 1 'a cc
                        If glbItem.CC = "" Then
                            glbItem.CC = ValoreRicerca
                        Else
                            glbItem.CC = glbItem.CC + "; " + ValoreRicerca
                        End If
                End Select
            End If
            Input = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Same lookup as InserisciIndirizzoA, but it replaces To and shows the mail only when an
    ''' address was picked. Otherwise the mail is never displayed.
    ''' </summary>
    Public Sub NuovaMail(ByVal NewMail As Microsoft.Office.Interop.Outlook.MailItem)
        Try
            IniDati()
            If Not RubricaCondivisa() Then
                MsgBox("Per poter utilizzare questa funzione è obbligatorio avere accesso " & _
                       "alla rubrica di tutti gli studi. Attivare l'opzione 'Condividi rubrica con altri studi' " & _
                       "nei parametri generali di tutti gli studi presenti in VelvirexLex", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim CnString As String = Cn.ConnectionString
            Dim Input As Object = CreateObject("InquiryADO.InqAdoClass")
            Dim SQLinq As String
            Const ListaCampi As String = "[Ragione Sociale]"
            Dim NomiColonne As String
            Dim ValoreRicerca As String
            SQLinq = "SELECT CodStudio, Tipo_Cod, RagSoc AS [Ragione Sociale], Email, " & _
                     "DescrizioneMail, Comune, Provincia, Carica, Societa, Collaboratori, Avvocati"
            SQLinq = SQLinq & " FROM QueryOutlook"
            NomiColonne = "CodStudio~~Tipo_Cod~~RagSoc~~Email~~DescrizioneMail~~Comune~~Provincia~~Carica~~Societa~~Collaboratori~~Avvocati" & ControlChars.Quote

            ValoreRicerca = Trim(Input.ApriInquiryPrat(SQLinq, NomiColonne, ListaCampi, "Ricerca mail in Rubrica", _
                                                  "RubricaOutlookNew", _
                                                  3, _
                                                  16758897, _
                                                  CnString))
            If ValoreRicerca <> "" Then
                NewMail.To = ValoreRicerca
                NewMail.Display()
            End If
            Input = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the database either from the ConfOutlook list or, if that value is missing or empty,
    ''' from the single NomeSERVER, PasswordDB and NomeDB settings. Only list entries have their
    ''' password passed through Decifra.
    ''' </summary>
    Private Sub IniDati()
        Dim newConfigurazione As New Microsoft.VisualBasic.Collection
        Dim Configurazioni() As String
        Dim ii As Long
        ' GetValue returns Nothing when the value is absent. That case and an empty list both fall
        ' back to the single settings.
        Configurazioni = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & _
                                                       "VelvirexLex\Percorsi\", "ConfOutlook", Nothing)
        If Configurazioni Is Nothing Then
            ApriNuovaConnessione(GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), _
                                 GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), _
                                 GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))

        ElseIf Configurazioni.Length = 0 Then
            ApriNuovaConnessione(GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), _
                                 GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), _
                                 GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))
        Else
            For ii = LBound(Configurazioni) To UBound(Configurazioni) Step 1
                ' Each entry becomes one Configurazione. The Collection is 1-based, so entry ii of
                ' the array is item ii+1.
                newConfigurazione.Add(New Configurazione(Split(Configurazioni(ii), ";")))
            Next
            Try
                ' ConfOutlookUltima is a 0-based index into the list. A value that does not
                ' convert to a number becomes 0.
                ii = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\" & _
                                                   "VelvirexLex\Percorsi\", "ConfOutlookUltima", "0")
            Catch ex As Exception
                ii = 0
            End Try
            ' Shifts to the Collection's 1-based index. A stored "2" gives item 3, the third
            ' entry. An index past the end makes Item throw, and the caller's Catch reports it.
            ii = ii + 1
            ApriNuovaConnessione(newConfigurazione.Item(ii).Valori(1), _
                                 newConfigurazione.Item(ii).Valori(2), _
                                 newConfigurazione.Item(ii).Valori(3))
        End If
    End Sub
    Private Sub ApriNuovaConnessione(ByVal parServer As String, ByVal parPassword As String, ByVal parDatabase As String)
        Try
            ' The connection is closed first because its connection string cannot be changed while
            ' it is open.
            If Cn.State = ConnectionState.Open Then Cn.Close()
            Cn.ConnectionString = "Driver={SQL Server};Server=" & parServer & ";Database=" & parDatabase & ";" & _
                                  "Persist Security Info=True;PWD=" & parPassword & ";UID=" & GetSetting("VelvirexLex", "Percorsi", "UtenteDB", "sa")
            Cn.Open()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' True only if every ParaGenerali row has a non-blank CondividiRubrica. Null or blank text in
    ''' any row makes it False.
    ''' </summary>
    Private Function RubricaCondivisa() As Boolean
        Dim Com As New OdbcCommand
        Dim rs As OdbcDataReader
        Dim Sql As String
        Com.Connection = Cn
        Sql = "SELECT CondividiRubrica FROM ParaGenerali"
        Com.CommandText = Sql
        rs = Com.ExecuteReader
        Try
            rs.Read()
            RubricaCondivisa = True
            ' Do...Loop While checks the row already read and then advances, so the first row is
            ' checked once and not skipped.
            Do
                If Trim(Nn(rs("CondividiRubrica"))) = "" Then
                    RubricaCondivisa = False
                End If
            Loop While rs.Read
        Finally
            ' The reader is closed even on error, so Cn can run the next command.
            rs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Each character at 1-based position p becomes Chr(254 - p - code), and the result is
    ''' reversed. "AB" gives 188 and 186, reversed to Chr(186)&amp;Chr(188). A position plus code
    ''' above 254 gives a negative value, and Chr throws on it.
    ''' </summary>
    Public Function Cripta(ByVal Stringa As String) As String
        Dim Tot As String
        Dim StringaCriptata As String
        Dim Stringa1 As String
        Dim Ascii As Integer
        Dim Ctr As Integer

        Stringa1 = Trim(Stringa)
        StringaCriptata = Space(Len(Stringa1))

        For Ctr = 1 To Len(Stringa1)
            Ascii = 254 - Ctr - Asc(Mid(Stringa1, Ctr, 1))
            Mid(StringaCriptata, Ctr, 1) = Chr(Ascii)
        Next Ctr

        Tot = Space(Len(Stringa1))

        ' Copies the characters in reverse order into Tot.
        For Ctr = Len(StringaCriptata) To 1 Step -1
            Mid(Tot, Len(StringaCriptata) - Ctr + 1, 1) = Mid(StringaCriptata, Ctr, 1)
        Next Ctr

        Cripta = Tot
    End Function
    ''' <summary>
    ''' Undoes Cripta: reverse first, then apply the same 254 - p - code mapping, which is its own
    ''' inverse. Chr(186)&amp;Chr(188) reverses to 188, 186, which gives 65 and 66, so "AB". Trim
    ''' drops any leading or trailing spaces of the input first.
    ''' </summary>
    Public Function Decripta(ByVal Stringa As String) As String
        Dim DecriptaMappe As String
        Dim StringaCriptata As String
        Dim Tot As String
        Dim Ascii As Integer
        Dim Ctr As Integer

        Tot = Trim(Stringa)
        StringaCriptata = Space(Len(Tot))
        DecriptaMappe = Space(Len(Tot))

        For Ctr = Len(Tot) To 1 Step -1
            Mid(StringaCriptata, Len(StringaCriptata) - Ctr + 1, 1) = Mid(Tot, Ctr, 1)
        Next Ctr

        For Ctr = 1 To Len(StringaCriptata)
            Ascii = 254 - Ctr - Asc(Mid(StringaCriptata, Ctr, 1))
            Mid(DecriptaMappe, Ctr, 1) = Chr(Ascii)
        Next Ctr

        Decripta = DecriptaMappe
    End Function
    ''' <summary>
    ''' Doubles each single quote and wraps the text in quotes, so O'Neil becomes 'O''Neil'.
    ''' </summary>
    Public Function Fc(ByVal St As String) As String
        Dim rStr As String = St
        If InStr(St, "'") Then
            rStr = Replace(St, "'", "''")
        Else
            rStr = St
        End If
        Fc = "'" & rStr & "'"
    End Function
    ''' <summary>
    ''' DBNull becomes "". Any other value is converted to String by the assignment.
    ''' </summary>
    Public Function Nn(ByVal C As Object) As String
        If Not IsDBNull(C) Then
            Nn = C
        Else
            Nn = ""
        End If
    End Function

    ''' <summary>
    ''' Numeric literal: blank input gives Vuoto (the SQL word Null by default), otherwise the
    ''' Italian-style number after TogliPuntini.
    ''' </summary>
    Public Function Fn(ByVal Campo As String, Optional ByVal Vuoto As String = "Null") As String
        If Trim(Campo) = "" Then
            Fn = Vuoto
        Else
            Fn = TogliPuntini(Campo)
        End If
    End Function
    ''' <summary>
    ''' Text literal: blank input gives Vuoto, otherwise the text quoted by Fc.
    ''' </summary>
    Public Function Fo(ByVal Campo As String, Optional ByVal Vuoto As String = "Null") As String
        If Trim(Campo) = "" Then
            Fo = Vuoto
        Else
            Fo = Fc(Campo)
        End If
    End Function

    ''' <summary>
    ''' Date literal: CDate parses the text with the current culture, and the result is quoted as
    ''' month/day/year. Text that is not a date makes CDate throw.
    ''' </summary>
    Public Function Fd(ByVal Campo As String, Optional ByVal Vuoto As String = "Null") As String
        If Trim(Campo) = "" Then
            Fd = Vuoto
        Else
            Fd = Fc(Format(CDate(Campo), "MM/dd/yyyy"))
        End If
    End Function
    ''' <summary>
    ''' ADODB field to day/month/year text, or "" for DBNull.
    ''' </summary>
    Public Function Nd(ByVal Campo As Field) As String
        If IsDBNull(Campo.Value) Then
            Nd = ""
        Else
            Nd = Format(Campo.Value, "dd/MM/yyyy")
        End If
    End Function
    ''' <summary>
    ''' DBNull gives False, and other values are converted to Boolean.
    ''' </summary>
    Public Function NBool(ByVal Campo As Object) As Boolean
        If IsDBNull(Campo) Then
            NBool = False
        Else
            NBool = Campo
        End If
    End Function
    ''' <summary>
    ''' Valori must already be SQL literals, for example from Fo, Fn or Fd, and are matched by index
    ''' to campi. INSERT uses every index. UPDATE puts indexes Offset to UBound in SET and indexes
    ''' Offset-1 down to 1 in WHERE. Index 0 is never used by UPDATE or DELETE.
    ''' </summary>
    Public Function SqlWrite(ByVal TipoOpe As SqlWriteOpe, _
                             ByVal campi() As String, _
                             ByVal Valori() As String, _
                             ByVal Tabella As String, _
                             Optional ByVal Offset As Long = 1) As String
        Dim i As Long
        Dim Frase As String
        Dim Where As String
        Dim DaQua As Long
        DaQua = Offset

        Select Case TipoOpe
            Case SqlWriteOpe.SqlInsert
                Frase = "INSERT INTO " & Tabella & " ("
                For i = LBound(campi) To UBound(campi) - 1
                    Frase = Frase & campi(i) & ","
                Next
                Frase = Frase & campi(UBound(campi)) & ") VALUES ("
                For i = LBound(campi) To UBound(campi)
                    Frase = Frase & Valori(i) & ","
                Next
                ' Drops the comma left after the last value.
                If Right(Frase, 1) = "," Then Frase = Left(Frase, Len(Frase) - 1)
                Frase = Frase & ")"
            Case SqlWriteOpe.SqlUpdate
                Frase = "UPDATE " & Tabella & " SET "
                For i = DaQua To UBound(campi)
                    Frase = Frase & campi(i) & "=" & Valori(i) & ","
                Next
                If Right(Frase, 1) = "," Then Frase = Left(Frase, Len(Frase) - 1)
                Where = ""
                ' Walks down to index 1, so with Offset 3 and fields {x, Id, Anno, Nome} the
                ' result is SET Nome=... WHERE Anno = ... AND Id = .... With the default Offset of
                ' 1 no WHERE is added.
                For i = DaQua - 1 To 1 Step -1
                    If Where = "" Then
                        Where = " WHERE " & campi(i) & " = " & Valori(i)
                    Else
                        Where = Where & " AND " & campi(i) & " = " & Valori(i)
                    End If
                Next
                Frase = Frase & Where
            Case SqlWriteOpe.SqlDelete
                Frase = "DELETE FROM " & Tabella
                Where = ""
                ' Same key rule as UPDATE: with Offset 1 there is no WHERE, so every row of
                ' Tabella is targeted.
                For i = DaQua - 1 To 1 Step -1
                    If Where = "" Then
                        Where = " WHERE " & campi(i) & " = " & Valori(i)
                    Else
                        Where = Where & " AND " & campi(i) & " = " & Valori(i)
                    End If
                Next
                Frase = Frase & Where
        End Select
        SqlWrite = Frase
    End Function
    ''' <summary>
    ''' Dots are removed before commas become dots, so "1.234,5" becomes "1234.5". In the opposite
    ''' order the new decimal point would be removed too.
    ''' </summary>
    Public Function TogliPuntini(ByVal Campo As String) As String
        TogliPuntini = Replace(Replace(Campo, ".", ""), ",", ".")
    End Function
End Module
