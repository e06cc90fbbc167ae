Imports System.Data.Odbc

Public Class FrmSceltaPratica

    ''' <summary>
    ''' Links the item in glbItem to a practice. It checks the studio and the practice, then reads
    ''' the storage folder and the save mode for the studio. It saves the item to disk and registers
    ''' it through a stored procedure. Finally it inserts one row for each attachment. The steps
    ''' must run in this order, because the attachment rows need the IDMail that the stored
    ''' procedure returns. Any exception ends the whole sequence in the outer Catch.
    ''' </summary>
    Private Sub Collega()
        Dim Sql As String
        Dim Cmd As OdbcCommand
        Dim RN As OdbcDataReader
        Dim DirMail As String
        Dim GestMailSoloOutlook As Boolean
        Dim GuidMail As Guid
        Dim IDMail As String
        Dim ObjAllegatoMail As Microsoft.Office.Interop.Outlook.Attachment
        Dim NomeAllegato As String

        Try
            Cmd = New OdbcCommand
            ' One GUID serves as the saved file's base name and as the value passed to the stored
            ' procedure, so the database row and the file on disk can be matched.
            GuidMail = System.Guid.NewGuid

            ' A SelectedIndex of -1 means no studio is chosen. Everywhere below, the studio code
            ' is the list index plus one (index 0 gives CodStudio 1). This only holds while the
            ' codes loaded by ApriNuovaConnessione run 1, 2, 3… in order.
            If cmbStudi.SelectedIndex = -1 Then
                MsgBox("Scegliere lo studio a cui fare riferimento!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            If NumPrat.Text = "" Then
                MsgBox("Scegliere una pratica!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            'Occorre innanzitutto verificare che la pratica sia presente e abbia stato 0
            Sql = "SELECT Stato FROM AnaPrat WHERE CodStudio=" & (cmbStudi.SelectedIndex + 1) & " AND Codice=" & Fn(NumPrat.ValidateText.ToString, "Null")
            Cmd.Connection = Cn
            Cmd.CommandText = Sql
            RN = Cmd.ExecuteReader
            ' HasRows is tested after Read because a missing practice must be reported before
            ' RN.Item is touched.
            RN.Read()

            If Not RN.HasRows Then
                MsgBox("Impossibile collegare la mail, pratica inesistente!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Collegamento mail a VelvirexLex")
                RN.Close()
                Exit Sub
            End If

            ' There is no Case Else, so any Stato other than 1 or 2 continues to the linking
            ' steps, including 0.
            Select Case RN.Item("Stato")
                Case 1
                    MsgBox("Impossibile collegare la mail, pratica chiusa!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Collegamento mail a VelvirexLex")
                    RN.Close()
                    Exit Sub
                Case 2
                    MsgBox("Impossibile collegare la mail, pratica storicizzata!", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Collegamento mail a VelvirexLex")
                    RN.Close()
                    Exit Sub
            End Select

            RN.Close()

            'Mi occorre recuperare la directory dove salvare la mail
            'Letta la Directory verifico che esista e che possa scriverle.
            'Verifico che manchi il backslash, se mancasse lo devo aggiungere
            'Se la Directory non esiste, la creo.

            'Mi occorre anche recuperare il parametro che imposta una mail archiviata solo col client di posta

            Sql = "SELECT DirGestDoc, GestMailSoloOutlook FROM ParaGenerali WHERE CodStudio=" & (cmbStudi.SelectedIndex + 1)
            Cmd.Connection = Cn
            Cmd.CommandText = Sql
            ' If ParaGenerali has no row for the studio, Read returns False and the first RN.Item
            ' throws. The outer Catch then shows the error.
            RN = Cmd.ExecuteReader
            RN.Read()

            ' The three checks run in order: empty path, folder not found, path containing a
            ' space. Each check stops the link with its own message and closes the reader first.
            If Trim(Nn(RN.Item("DirGestDoc"))) = "" Then
                MsgBox("Impossibile collegare la mail! Specificare nei parametri generali dello studio il percorso dove salvare le E-Mail", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, _
                        "Collegamento mail a VelvirexLex")
                RN.Close()
                Exit Sub
            ElseIf Not System.IO.Directory.Exists(RN.Item("DirGestDoc")) Then
                MsgBox("Impossibile collegare la mail! La directory specificata nei parametri generali dello studio è errata", _
                        MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Collegamento mail a VelvirexLex")
                RN.Close()
                Exit Sub
            ElseIf InStr(RN.Item("DirGestDoc"), " ") > 0 Then
                MsgBox("Impossibile collegare la mail! La directory specificata nei parametri generali contiene uno carattere 'spazio'. " _
                       & "Eliminarlo e procedere nuovamente col collegamento", _
                        MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Collegamento mail a VelvirexLex")
                RN.Close()
                Exit Sub
            Else
                ' This builds a subfolder for each practice, named as a two-digit studio and a
                ' six-digit practice number. For example, DirGestDoc "D:\Mail" with studio index 1
                ' and practice 345 gives "D:\Mail\02-000345\". A trailing backslash in the setting
                ' is not doubled.
                If Microsoft.VisualBasic.Right(RN.Item("DirGestDoc"), 1) = "\" Then
                    DirMail = RN.Item("DirGestDoc") & Format(cmbStudi.SelectedIndex + 1, "00") & "-" & Format(NumPrat.ValidateText(), "000000") & "\"
                Else
                    DirMail = RN.Item("DirGestDoc") & "\" & Format(cmbStudi.SelectedIndex + 1, "00") & "-" & Format(NumPrat.ValidateText(), "000000") & "\"
                End If

            End If

            ' DirMail is only assigned in the Else branch above, because every other branch has
            ' already exited. The subfolder is created the first time a mail is linked to that
            ' practice.
            If Not System.IO.Directory.Exists(DirMail) Then
                System.IO.Directory.CreateDirectory(DirMail)
            End If

            ' The flag is read before the reader is closed, because the field cannot be read
            ' afterwards.
            GestMailSoloOutlook = NBool(RN.Item("GestMailSoloOutlook"))
            RN.Close()

            ' With the flag on, the item is stored as a single GUID.msg file. With it off, it is
            ' stored as GUID.htm and its attachments are extracted later into GUID_file\. That is
            ' why DirMail keeps the GUID without an extension in this branch.
            If GestMailSoloOutlook Then
                'Apppendo al Percorso il nome della mail
                DirMail = DirMail & GuidMail.ToString & ".msg"

                'Salvo la mail
                glbItem.SaveAs(DirMail, Microsoft.Office.Interop.Outlook.OlSaveAsType.olMSG)
            Else
                'Apppendo al Percorso il nome della mail
                DirMail = DirMail & GuidMail.ToString

                'Salvo la mail
                Try
                    ' If the HTML save throws, the body format is switched to HTML and the save is
                    ' tried once more. A second failure goes to the outer Catch.
                    glbItem.SaveAs(DirMail & ".htm", Microsoft.Office.Interop.Outlook.OlSaveAsType.olHTML)
                Catch ex As Exception
                    'Imposto il formato HTML e salvo di nuovo
                    glbItem.BodyFormat = Microsoft.Office.Interop.Outlook.OlBodyFormat.olFormatHTML
                    glbItem.SaveAs(DirMail & ".htm", Microsoft.Office.Interop.Outlook.OlSaveAsType.olHTML)
                End Try
            End If

            ' Only mail and report items build the registration call. A report item has no
            ' recipient or sender, so "n.d." is passed for both, and CreationTime replaces
            ' ReceivedTime. The final argument repeats the save mode as 1 or 0.
            Select Case glbItem.Class
                Case Microsoft.Office.Interop.Outlook.OlObjectClass.olMail
                    Sql = "EXECUTE InserisciCorrispondenzaMail " & (cmbStudi.SelectedIndex + 1) & ", " & _
                           Fn(NumPrat.ValidateText.ToString, "Null") & ", " & Fc(GuidMail.ToString) & ", " & _
                           Fc(glbItem.To) & ", " & _
                           Fc(glbItem.SenderName) & ", " & Fc(glbItem.Subject) & ", " & _
                           Fd(glbItem.ReceivedTime, "Null") & ", " & Fc(TxtCommento.Text)

                    If GestMailSoloOutlook Then
                        Sql = Sql & ",1"
                    Else
                        Sql = Sql & ",0"
                    End If

                Case Microsoft.Office.Interop.Outlook.OlObjectClass.olReport
                    Sql = "EXECUTE InserisciCorrispondenzaMail " & (cmbStudi.SelectedIndex + 1) & ", " & _
                           Fn(NumPrat.ValidateText.ToString, "Null") & ", " & Fc(GuidMail.ToString) & ", " & _
                           Fc("n.d.") & ", " & _
                           Fc("n.d.") & ", " & Fc(glbItem.Subject) & ", " & _
                           Fd(glbItem.CreationTime, "Null") & ", " & Fc(TxtCommento.Text)

                    If GestMailSoloOutlook Then
                        Sql = Sql & ",1"
                    Else
                        Sql = Sql & ",0"
                    End If
            End Select

            Cmd.CommandText = Sql
            RN = Cmd.ExecuteReader
            RN.Read()
            ' The stored procedure must return a row with an IDMail column. That value ties each
            ' attachment row below to this mail.
            IDMail = RN.Item("IDMail")
            RN.Close()

            'Per ciascun allegato faccio l'inserimento nella tabella degli allegati alle mail
            'e lo salvo nella directory prevista (opzionale)

            For Each ObjAllegatoMail In glbItem.Attachments
                ' GetFileName keeps only the name part of the attachment's FileName. This name is
                ' used both for the saved copy and for the NomeAllegato column.
                NomeAllegato = System.IO.Path.GetFileName(ObjAllegatoMail.FileName)

                ' Attachments are written to disk only in HTML mode, into "<folder>\<GUID>_file\".
                ' CreateDirectory does nothing when the folder already exists, so calling it for
                ' every attachment is harmless.
                If Not GestMailSoloOutlook Then
                    System.IO.Directory.CreateDirectory(DirMail & "_file\")
                    ObjAllegatoMail.SaveAsFile(DirMail & "_file\" & NomeAllegato)
                End If

                Sql = "INSERT INTO CorrispondenzaMailAllegati (CodStudio, CodPrat, IDMail, NomeAllegato, FileSalvato) VALUES "
                Sql = Sql & "(" & (cmbStudi.SelectedIndex + 1) & ", " & _
                                Fn(NumPrat.ValidateText.ToString, "Null") & ", " & _
                                Fn(IDMail, "Null") & ", " & _
                                Fc(NomeAllegato)

                ' FileSalvato is the inverse of the save-mode flag. It is 1 when the attachment
                ' was extracted to disk and 0 when it lives only inside the .msg file.
                If Not GestMailSoloOutlook Then
                    Sql = Sql & ",1)"
                Else
                    Sql = Sql & ",0)"
                End If

                Cmd.CommandText = Sql
                Cmd.ExecuteNonQuery()
            Next

            MsgBox("Mail collegata correttamente", MsgBoxStyle.Information)
            ' Closing the form raises FormClosed, which closes the shared connection.
            Me.Close()
        Catch Ex As Exception
            ' If the failure happened while a reader was open, it is closed here so that Cn can
            ' run further commands.
            If RN IsNot Nothing AndAlso Not RN.IsClosed Then RN.Close()
            MsgBox(Ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub FrmSceltaPratica_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The connection is closed only if it is open, so closing the form after a failed connect
        ' does not throw.
        If Cn.State = ConnectionState.Open Then
            Cn.Close()
        End If
    End Sub

    Private Sub FrmSceltaPratica_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With Int32 as the validating type, ValidateText returns the mask text parsed as an
        ' integer. Collega and CercaPratica rely on this when they format and send the practice
        ' number.
        NumPrat.ValidatingType = GetType(System.Int32)
        IniDati()
    End Sub

    ''' <summary>
    ''' Shows the add-in version, then chooses how to connect. If the ConfOutlook registry value is
    ''' missing or empty, it uses the single server, password and database settings and hides the
    ''' configuration picker. Otherwise it fills the picker with one entry per stored string,
    ''' restores the last choice and connects with it. BtnMostraConfig_Click calls it again after
    ''' the configuration dialog closes.
    ''' </summary>
    Private Sub IniDati()
        Dim Counter As Long
        Dim v() As String

        StLbl1.Text = "Versione add-in: " & System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion

        'Recupero le configurazioni dal registro
        v = My.Computer.Registry.GetValue _
         ("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlook", Nothing)

        ' A missing value and an empty array take the same single-configuration path. In both
        ' cases the settings default to empty strings.
        If v Is Nothing Then
            'Se non sono impostati nel registry procedo con metodo classico e imposto un'unica configurazione

            ToolStripLabel1.Visible = False
            CmbConfigurazioni.Visible = False
            BtnConnect.Visible = False

            ApriNuovaConnessione( _
                GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), _
                GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), _
                GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))

        ElseIf v.Length = 0 Then
            'Se non sono impostati nel registry procedo con metodo classico e imposto un'unica configurazione

            ToolStripLabel1.Visible = False
            CmbConfigurazioni.Visible = False
            BtnConnect.Visible = False

            ApriNuovaConnessione( _
                GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), _
                GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), _
                GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))
        Else

            ToolStripLabel1.Visible = True
            CmbConfigurazioni.Visible = True
            BtnConnect.Visible = True

            CmbConfigurazioni.BeginUpdate()
            CmbConfigurazioni.Items.Clear()

            ' Each stored string is split on ";". Elements 1, 2 and 3 of the result are later read
            ' as server, password and database.
            For Counter = LBound(v) To UBound(v)
                'Carico l'elenco delle configurazioni caricando l'array con gli elementi SERVER, PASSWORD e DATABASE
                CmbConfigurazioni.Items.Add(New Funzioni.Configurazione(Split(v(Counter), ";")))
            Next

            CmbConfigurazioni.EndUpdate()

            Try
                'Imposto l'ultimo indice utilizzato
                CmbConfigurazioni.SelectedIndex = My.Computer.Registry.GetValue _
                    ("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlookUltima", "0")

            Catch ex As Exception
                CmbConfigurazioni.SelectedIndex = 0
            End Try

            ' This reconnects after the change handler has disabled everything. On success,
            ' ApriNuovaConnessione enables the controls again.
            ApriNuovaConnessione(CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(1), _
                                    CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(2), _
                                    CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(3))
        End If
    End Sub

    ''' <summary>
    ''' Builds the practice search query and, in parallel, Campi, a list of fields separated by
    ''' "~~". Campi names the source expressions in the same order as the SELECT columns, not their
    ''' aliases. Campi is appended to rather than assigned, so the caller must pass it empty or
    ''' Nothing.
    ''' </summary>
    Private Sub CercaPratica(ByRef Sql As String, ByRef Campi As String)
        Sql = "SELECT TOP 100 PERCENT AnaPrat.Codice,"
        Sql = Sql & " Parti.Parte, ControParti.ControParte, "
        Sql = Sql & " AnaPrat.Cliente, Clienti.RagSoc1 AS [Rag Soc Cliente], "
        Sql = Sql & " LEFT(TipoPrat.Tipo, 1) AS Tipo, OggettiPrat.Oggetto, AnaPrat.Grado,"
        Sql = Sql & " Stati.Stato, "
        Sql = Sql & " Cancellerie.Organo AS Cancelleria, AnaPrat.DataInizio, AnaPrat.DataChiusura, AnaPrat.DataRiapertura,"
        Sql = Sql & " AnaPrat.DataStor, AnaPrat.Commento, AnaPrat.DataRicFondoSpese, AnaPrat.DataEmUltimaNotaProv,"
        Sql = Sql & " AnaPrat.DataEmUltimaFattura, AnaPrat.NumeroUltimaFatturaEm, AnaPrat.Valore, AnaPrat.PercOno, AnaPrat.Corrispondente, AnaPrat.Libero1,"
        Sql = Sql & " AnaPrat.Libero2, StatiUdienza.Stato AS [Stato Ud.], OrganiGiud.Organo, Giudice.Giudice, AnaPrat.NumeroRG, AnaPrat.NumeroGIP, AnaPrat.AvvContro1,"
        Sql = Sql & " AnaPrat.AvvContro2, AnaPrat.ImpegnoDiSpesa, AnaPrat.ImpegnoDel, AnaPrat.ImpegnoNumero, AnaPrat.ModAttivita,"
        Sql = Sql & " AnaPrat.Aree , AnaPrat.Specializzazione, AnaPrat.FatturazioneOraria"
        Sql = Sql & ", AnaPrat.Fatturata"
        Sql = Sql & " FROM AnaPrat LEFT OUTER JOIN"
        Sql = Sql & " Clienti ON AnaPrat.Cliente = Clienti.Codice AND AnaPrat.CodStudio = Clienti.CodStudio LEFT OUTER JOIN"
        Sql = Sql & " OrganiGiud Cancellerie ON AnaPrat.Cancelleria = Cancellerie.Codice LEFT OUTER JOIN"
        Sql = Sql & " OrganiGiud ON AnaPrat.OrganoGiud = OrganiGiud.Codice LEFT OUTER JOIN"
        Sql = Sql & " StatiUdienza ON AnaPrat.StatoUdienza = StatiUdienza.Codice LEFT OUTER JOIN"
        Sql = Sql & " LinkerParti ON AnaPrat.Codice = LinkerParti.CodPrat AND AnaPrat.CodStudio = LinkerParti.CodStudio LEFT OUTER JOIN"
        Sql = Sql & " Parti ON LinkerParti.CodStudio = Parti.CodStudio AND LinkerParti.CodParte = Parti.Codice LEFT OUTER JOIN"
        Sql = Sql & " LinkerControParti ON AnaPrat.Codice = LinkerControParti.CodPrat AND"
        Sql = Sql & " AnaPrat.CodStudio = LinkerControParti.CodStudio LEFT OUTER JOIN"
        Sql = Sql & " ControParti ON LinkerControParti.CodStudio = ControParti.CodStudio AND"
        Sql = Sql & " LinkerControParti.CodControParte = ControParti.Codice LEFT OUTER JOIN"
        Sql = Sql & " AnaTipoPrat ON AnaPrat.Tipo = AnaTipoPrat.Codice LEFT OUTER JOIN"
        Sql = Sql & " TipoPrat ON AnaTipoPrat.Tipo = TipoPrat.Codice LEFT OUTER JOIN"
        Sql = Sql & " OggettiPrat ON AnaPrat.Oggetto = OggettiPrat.Codice LEFT OUTER JOIN"
        Sql = Sql & " Giudice ON AnaPrat.Giudice=Giudice.Codice LEFT OUTER JOIN"
        Sql = Sql & " Stati ON AnaPrat.Stato=Stati.Codice "
        ' These two IdRiga tests end up in the ON clause of the last join, Stati.
        Sql = Sql & " AND LinkerParti.IdRiga = 1"
        Sql = Sql & " AND LinkerControParti.IdRiga = 1"
        Sql = Sql & " WHERE AnaPrat.CodStudio=" & (cmbStudi.SelectedIndex + 1)
        ' Repeating the IdRiga tests in WHERE keeps only practices that have a first party and a
        ' first counterparty row, because the NULLs from an unmatched outer join fail the
        ' comparison.
        Sql = Sql & " AND LinkerControParti.IdRiga = 1"
        Sql = Sql & " AND LinkerParti.IdRiga = 1"
        ' Only practices with state 0 are offered, which is the same state that Collega accepts.
        Sql = Sql & " AND AnaPrat.stato=0"

        Campi = Campi & " AnaPrat.Codice~~"
        Campi = Campi & " Parti.Parte~~ControParti.ControParte~~"
        Campi = Campi & " AnaPrat.Cliente~~Clienti.RagSoc1~~"
        Campi = Campi & " LEFT(TipoPrat.Tipo, 1)~~OggettiPrat.Oggetto~~AnaPrat.Grado~~"
        Campi = Campi & " Stati.Stato~~"
        Campi = Campi & " Cancellerie.Organo~~AnaPrat.DataInizio~~AnaPrat.DataChiusura~~AnaPrat.DataRiapertura~~"
        Campi = Campi & " AnaPrat.DataStor~~AnaPrat.Commento~~AnaPrat.DataRicFondoSpese~~AnaPrat.DataEmUltimaNotaProv~~"
        Campi = Campi & " AnaPrat.DataEmUltimaFattura~~AnaPrat.NumeroUltimaFatturaEm~~AnaPrat.Valore~~AnaPrat.PercOno~~AnaPrat.Corrispondente~~AnaPrat.Libero1~~"
        Campi = Campi & " AnaPrat.Libero2~~StatiUdienza.Stato ~~OrganiGiud.Organo~~Giudice.Giudice~~AnaPrat.NumeroRG~~AnaPrat.NumeroGIP~~AnaPrat.AvvContro1~~"
        Campi = Campi & " AnaPrat.AvvContro2~~AnaPrat.ImpegnoDiSpesa~~AnaPrat.ImpegnoDel~~AnaPrat.ImpegnoNumero~~AnaPrat.ModAttivita~~"
        Campi = Campi & " AnaPrat.Aree~~AnaPrat.Specializzazione~~AnaPrat.FatturazioneOraria"
        Campi = Campi & "~~AnaPrat.Fatturata"
    End Sub

    ''' <summary>
    ''' Opens the practice search through a late-bound COM object. It passes the query and field
    ''' list from CercaPratica together with the current connection string. Whatever the search
    ''' returns is written into NumPrat.
    ''' </summary>
    Private Sub Cerca()
        Try
            Dim Campi As String
            Dim DaEseguire As String
            Dim Obj As Object
            Dim strConnection As String

            'Prendo stringa connessione
            strConnection = Cn.ConnectionString

            'Creo oggetto inquiry
            Obj = CreateObject("InquiryADO.InqAdoClass")

            ' DaEseguire and Campi start as Nothing, which CercaPratica's concatenation treats as
            ' an empty string.
            CercaPratica(DaEseguire, Campi)

            'Apro inquiry
            NumPrat.Text = Obj.ApriInquiryPrat(DaEseguire, Campi, "Parte", "Ricerca pratiche", _
                                    "PratOutlook", 0, 16758897, strConnection)

            ' Dropping the reference releases the COM object once the search has returned.
            Obj = Nothing
        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub BtnSalva_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSalva.Click
        Collega()
    End Sub

    Private Sub BtnCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCerca.Click
        Cerca()
    End Sub

    Private Sub BtnMostraConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMostraConfig.Click
        Dim FrmConfig As FrmConfigurazione
        FrmConfig = New FrmConfigurazione()
        FrmConfig.ShowDialog()
        ' The dialog may have changed the stored configurations, so the picker is rebuilt and the
        ' connection reopened.
        IniDati()
    End Sub

    ''' <summary>
    ''' Enables the practice controls and the Connect button in opposite states. When a connection
    ''' is open, work is possible and Connect is disabled. When there is no connection, only Connect
    ''' is usable.
    ''' </summary>
    Private Sub Abilita(ByVal Valore As Boolean)
        BtnSalva.Enabled = Valore
        BtnCerca.Enabled = Valore
        Label1.Enabled = Valore
        Label2.Enabled = Valore
        Label3.Enabled = Valore
        cmbStudi.Enabled = Valore
        NumPrat.Enabled = Valore
        TxtCommento.Enabled = Valore

        BtnConnect.Enabled = Not Valore
    End Sub

    ''' <summary>
    ''' Switching configuration drops the current connection and locks the form until Connect is
    ''' pressed. The chosen index is saved so that IniDati can restore it next time. Any error while
    ''' closing the connection is ignored.
    ''' </summary>
    Private Sub CmbConfigurazioni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbConfigurazioni.SelectedIndexChanged
        Try
            'Chiudo la connessione precedente, infatti mi basta qualche click sulla combo per andare in errore
            If Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If
        Catch ex As Exception

        End Try

        Abilita(False)

        'Memorizzo nel registro l'ultima connessione impostata
        My.Computer.Registry.SetValue _
          ("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlookUltima", CmbConfigurazioni.SelectedIndex)
    End Sub

    Private Sub BtnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConnect.Click
        ' Elements 1 to 3 of the selected configuration are the server, password and database, as
        ' in IniDati.
        ApriNuovaConnessione(CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(1), _
                        CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(2), _
                        CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(3))
    End Sub

    ''' <summary>
    ''' Closes any open connection, then points Cn at the given server through the SQL Server ODBC
    ''' driver. The user name comes from the UtenteDB setting, with "sa" as the default. It then
    ''' fills cmbStudi from the Studi table and enables the form. Any failure shows the full
    ''' exception text and leaves the form disabled.
    ''' </summary>
    Private Sub ApriNuovaConnessione(ByVal parServer As String, ByVal parPassword As String, ByVal parDatabase As String)
        Dim Sql As String
        Dim RN As OdbcDataReader
        Dim Cmd As New OdbcCommand
        Dim el As String

        Try
            If Cn.State = ConnectionState.Open Then
                'Chiudo eventuali connessioni
                Cn.Close()
            End If

            Cn.ConnectionString = "Driver={SQL Server};Server=" & parServer & ";" & _
                    "Database=" & parDatabase & ";" & _
                    "Persist Security Info=True;PWD=" & parPassword & ";UID=" & GetSetting("VelvirexLex", "Percorsi", "UtenteDB", "sa")

            'Apro la connessione ODBC
            Cn.Open()

            Cmd.Connection = Cn
            Sql = "SELECT Codice, Descrizione FROM Studi ORDER BY Codice"
            Cmd.CommandText = Sql
            RN = Cmd.ExecuteReader
            ' The first Read happens before the loop, so the Do…Loop While needs at least one
            ' studio row. With an empty table, RN.Item throws and the outer Catch disables the
            ' form.
            RN.Read()

            cmbStudi.Items.Clear()
            Do
                ' Each entry shows the code with two digits, for example code 3 becomes "03 - "
                ' followed by the description. Items are added in Codice order, which the
                ' index-plus-one studio code in Collega depends on.
                el = Format(RN.Item("Codice"), "00") & " - " & RN.Item("Descrizione")
                Me.cmbStudi.Items.Add(el)
            Loop While RN.Read()
            RN.Close()

            Abilita(True)

            Try
                ' UltimoStudio is stored as a 1-based number, so the default "1" selects index 0.
                ' A value that is out of range or not numeric throws, and the first studio is
                ' selected instead.
                cmbStudi.SelectedIndex = GetSetting("VelvirexLex", "LogIN", "UltimoStudio", "1") - 1
            Catch ex As Exception
                cmbStudi.SelectedIndex = 0
            End Try

        Catch Ex As Exception
            MsgBox(Ex.ToString, MsgBoxStyle.Exclamation)
            Abilita(False)
        End Try
    End Sub
End Class
