Imports System.Data.Odbc
Imports Microsoft.Office.Interop
''' <summary>
''' Form that links the Outlook item held in glbItem to a case (pratica) of a chosen studio: it
''' connects to the database, lets the user pick studio and case, saves the item to disk and records
''' it together with its attachments.
''' </summary>
Public Class FrmSceltaPratica

    ''' <summary>
    ''' Runs the whole link in a fixed order: validate the inputs, check that the case exists and is
    ''' open, read the studio parameters, prepare the folder, save the item, call the stored
    ''' procedure that returns IDMail, then insert one row per attachment. Rs is declared outside
    ''' the Try so the Catch can close it. Any exception shows its message and leaves the form open.
    ''' </summary>
    Private Sub Collega()
        Dim Rs As OdbcDataReader
        Try
            Dim Cmd As New OdbcCommand

            Dim Sql As String
            Dim IDMail As String
            Dim GuidMail As Guid
            Dim DirMail As String

            ' Generated once per link: the same GUID names the saved file and is passed to the
            ' stored procedure, which ties the database row to the file on disk.
            GuidMail = Guid.NewGuid
            ' SelectedIndex is -1 when no studio is chosen. Everywhere below, the studio code is
            ' the combo position plus one, so index 2 gives CodStudio 3.
            If cmbStudi.SelectedIndex = -1 Then
                MsgBox("Scegliere lo studio a cui fare riferimento!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            ' An empty masked text means no case was typed or returned by the search.
            If NumPrat.Text = "" Then
                MsgBox("Scegliere una pratica!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            'Deve controllare se la pratica selezionata è aperta
            Sql = "SELECT Stato FROM AnaPrat WHERE CodStudio=" & cmbStudi.SelectedIndex + 1 & " AND Codice=" & Fn(NumPrat.ValidateText().ToString(), "Null")
            ' The same command object is reused for every query in this method, with its
            ' CommandText replaced each time.
            Cmd.Connection = Cn
            Cmd.CommandText = Sql
            Rs = Cmd.ExecuteReader()

            ' Read is called before HasRows is tested. HasRows reports whether the query produced
            ' any row at all.
            Rs.Read()

            ' Every early exit closes the reader first, so no reader stays open on the connection
            ' when the method returns.
            If Not Rs.HasRows Then
                MsgBox("Impossibile collegare la mail, pratica inesistente!", MsgBoxStyle.Exclamation, "Collegamento mail a VelvirexLex")
                Rs.Close()
                Exit Sub
            End If

            ' Stato is late bound and compared as a number. 1 and 2 block the link; the search in
            ' CercaPratica lists only cases with stato 0.
            Dim Stato As Object

            Stato = Rs("Stato")

            If Stato = 1 Then
                MsgBox("Impossibile collegare la mail, pratica chiusa!", MsgBoxStyle.Exclamation, "Collegamento mail a VelvirexLex")
                Rs.Close()
                Exit Sub
            End If

            If Stato = 2 Then
                MsgBox("Impossibile collegare la mail, pratica storicizzata!", MsgBoxStyle.Exclamation, "Collegamento mail a VelvirexLex")
                Rs.Close()
                Exit Sub
            End If

            Rs.Close()


            ' This reader stays open until just before saving, because DirGestDoc and
            ' GestMailSoloOutlook are both read from it in the steps that follow.
            Sql = "SELECT DirGestDoc, GestMailSoloOutlook FROM ParaGenerali WHERE CodStudio=" & cmbStudi.SelectedIndex + 1
            Cmd.Connection = Cn
            Cmd.CommandText = Sql
            Rs = Cmd.ExecuteReader()

            Rs.Read()


            'Occorre controllare se è attivato il parametro che specifica che le mail vanno salvate solo a livello di Outlook
            Dim GestMailSoloOutlook As Boolean

            'Controlla se è specificata la directory di salvataggio degli allegati
            If Trim(Nn(Rs("DirGestDoc"))) = "" Then
                MsgBox("Impossibile collegare la mail! Specificare nei parametri generali dello studio il percorso dove salvare le E-Mail", MsgBoxStyle.Exclamation, "Collegamento mail a VelvirexLex")
                Rs.Close()
                Exit Sub
            End If

            'Controlla se la directory di salvataggio degli allegati è configurata correttamente
            If Not IO.Directory.Exists(Rs("DirGestDoc")) Then
                MsgBox("Impossibile collegare la mail! La directory specificata nei parametri generali dello studio è errata", MsgBoxStyle.Exclamation, "Collegamento mail a VelvirexLex")
                Rs.Close()
                Exit Sub
            End If

            ' Paths containing a space are refused before anything is written.
            If InStr(Rs("DirGestDoc"), " ") > 0 Then
                MsgBox("Impossibile collegare la mail! La directory specificata nei parametri generali contiene uno carattere 'spazio'. Eliminarlo e procedere nuovamente col collegamento", MsgBoxStyle.Exclamation, "Collegamento mail a VelvirexLex")
                Rs.Close()
                Exit Sub
            End If

            'Crea la directory, se necessario 
            If Strings.Right(Rs("DirGestDoc"), 1) = "\" Then
                DirMail = Rs("DirGestDoc") & Format(cmbStudi.SelectedIndex + 1, "00") & "-" & Format(NumPrat.ValidateText, "000000") & "\"
            Else
                DirMail = Rs("DirGestDoc") & "\" & Format(cmbStudi.SelectedIndex + 1, "00") & "-" & Format(NumPrat.ValidateText, "000000") & "\"
            End If

            ' CreateDirectory is skipped if the case folder already exists, so links made earlier
            ' for the same case share it.
            If Not IO.Directory.Exists(DirMail) Then
                IO.Directory.CreateDirectory(DirMail)
            End If

            ' Read before the reader is closed, since the value is needed after Rs.Close.
            GestMailSoloOutlook = NBool(Rs("GestMailSoloOutlook"))

            'Salva la mail sul file system
            Rs.Close()

            ' Two storage modes. Outlook-only saves the whole item as <guid>.msg. Otherwise it is
            ' saved as <guid>.htm, and DirMail keeps the path without extension so attachments can
            ' use it as a prefix.
            If GestMailSoloOutlook Then
                DirMail = DirMail & GuidMail.ToString & ".msg"
                glbItem.SaveAs(DirMail, Outlook.OlSaveAsType.olMSG)
            Else
                DirMail = DirMail & GuidMail.ToString
                Try
                    ' If the HTML save throws, the item's body format is switched to HTML and the
                    ' save is tried once more. A second failure goes to the outer Catch.
                    glbItem.SaveAs(DirMail & ".htm", Outlook.OlSaveAsType.olHTML)
                Catch ex As Exception
                    glbItem.BodyFormat = Outlook.OlBodyFormat.olFormatHTML
                    glbItem.SaveAs(DirMail & ".htm", Outlook.OlSaveAsType.olHTML)
                End Try
            End If

            ' The item class selects the values passed to the procedure. A mail passes To,
            ' SenderName and ReceivedTime; a report or an appointment passes "n.d." for both names
            ' and uses CreationTime. The trailing flag is 1 in Outlook-only mode and 0 otherwise.
            Select Case glbItem.[Class]
                Case Outlook.OlObjectClass.olMail
                    Sql = "EXECUTE InserisciCorrispondenzaMail " & cmbStudi.SelectedIndex + 1 & ", " & _
                        Fn(NumPrat.ValidateText().ToString(), "Null") & ", " & _
                        Fc(GuidMail.ToString()) & ", " & _
                        Fc(glbItem.To) & ", " & _
                        Fc(glbItem.SenderName) & ", " & _
                        Fc(glbItem.Subject) & ", " & _
                        Fd(glbItem.ReceivedTime, "Null") & ", " & _
                        Fc(TxtCommento.Text)
                    If GestMailSoloOutlook Then
                        Sql = Sql & ",1"
                    Else
                        Sql = Sql & ",0"
                    End If
                Case Outlook.OlObjectClass.olReport, Outlook.OlObjectClass.olAppointment
                    Sql = "EXECUTE InserisciCorrispondenzaMail " & cmbStudi.SelectedIndex + 1 & ", " & _
                        Fn(NumPrat.ValidateText().ToString(), "Null") & ", " & _
                        Fc(GuidMail.ToString()) & ", " & _
                        Fc("n.d.") & ", " & _
                        Fc("n.d.") & ", " & _
                        Fc(glbItem.Subject) & ", " & _
                        Fd(glbItem.CreationTime, "Null") & ", " & _
                        Fc(TxtCommento.Text)
                    If GestMailSoloOutlook Then
                        Sql = Sql & ",1"
                    Else
                        Sql = Sql & ",0"
                    End If
            End Select

            ' Cmd still points at the same connection. The procedure is expected to return a row
            ' whose IDMail column identifies the new record, and each attachment row below refers
            ' to that ID.
            Cmd.CommandText = Sql
            Rs = Cmd.ExecuteReader()

            Rs.Read()
            IDMail = Rs("IDMail")

            Rs.Close()

            ' Each attachment gets its own row. Files are written only when not in Outlook-only
            ' mode, into "<DirMail>_file\". Example: "...\01-000042\<guid>_file\report.pdf".
            For Each ObjAllegatoMail As Microsoft.Office.Interop.Outlook.Attachment In glbItem.Attachments
                If Not GestMailSoloOutlook Then
                    ' GetFileName drops any folder part of the attachment name. Comparing the
                    ' resolved full path with the attachment folder rejects names that would still
                    ' resolve outside it. The exception reaches the outer Catch after the mail row
                    ' and any earlier attachments have already been recorded.
                    Dim DirAllegati As String = IO.Path.GetFullPath(DirMail + "_file\")
                    Dim FileAllegato As String = IO.Path.GetFullPath(IO.Path.Combine(DirAllegati, IO.Path.GetFileName(ObjAllegatoMail.FileName)))
                    If Not FileAllegato.StartsWith(DirAllegati, StringComparison.OrdinalIgnoreCase) Then
                        Throw New IO.IOException("Nome allegato non valido: " & ObjAllegatoMail.FileName)
                    End If
                    IO.Directory.CreateDirectory(DirAllegati)
                    ObjAllegatoMail.SaveAsFile(FileAllegato)
                End If

                ' FileSalvato is 1 when the file was written to disk, which is the inverse of the
                ' Outlook-only flag passed to the procedure.
                Sql = "INSERT INTO CorrispondenzaMailAllegati (CodStudio, CodPrat, IDMail, NomeAllegato, FileSalvato) VALUES "
                Sql = Sql & "(" & cmbStudi.SelectedIndex + 1 & ", " & Fn(NumPrat.ValidateText().ToString(), "Null") & ", " & Fn(IDMail, "Null") & ", " & Fc(ObjAllegatoMail.FileName)
                If Not GestMailSoloOutlook Then
                    Sql = Sql & ",1)"
                Else
                    Sql = Sql & ",0)"
                End If

                Cmd.CommandText = Sql
                Cmd.ExecuteNonQuery()

            Next

            MsgBox("Mail collegata correttamente", MsgBoxStyle.Information)

            ' Closing the form raises FormClosed, which closes the database connection.
            Me.Close()

            Exit Sub

        Catch ex As Exception
            ' Closes the reader only if an exception left one open.
            If Rs IsNot Nothing AndAlso Not Rs.IsClosed Then Rs.Close()
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Closes Cn only when it is open.
    ''' </summary>
    Private Sub FrmSceltaPratica_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If Cn.State = ConnectionState.Open Then
            Cn.Close()
        End If
    End Sub

    Private Sub FrmSceltaPratica_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' With Integer as validating type, NumPrat.ValidateText yields an Integer value, which
        ' Collega formats as six digits and passes as the case code.
        NumPrat.ValidatingType = GetType(Integer)

        IniDati()

    End Sub

    ''' <summary>
    ''' Shows the add-in version, then chooses how to connect. If no saved configurations exist, the
    ''' configuration controls are hidden and the single stored server, password and database are
    ''' used. Otherwise the combo is filled and the last used entry is reopened. Also called again
    ''' after the configuration dialog closes.
    ''' </summary>
    Private Sub IniDati()

        Dim i As Long
        StLbl1.Text = "Versione add-in: " & FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).ProductVersion
        Dim CnfAttuale As String()
        'Carica il combo delle configurazioni
        '==========================================================================================
        CnfAttuale = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlook", Nothing)

        If CnfAttuale Is Nothing Then
            ToolStripLabel1.Visible = False
            CmbConfigurazioni.Visible = False
            BtnConnect.Visible = False
            ApriNuovaConnessione(GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))
        ElseIf CnfAttuale.Length = 0 Then
            ToolStripLabel1.Visible = False
            CmbConfigurazioni.Visible = False
            BtnConnect.Visible = False
            ApriNuovaConnessione(GetSetting("VelvirexLex", "Percorsi", "NomeSERVER", ""), GetSetting("VelvirexLex", "Percorsi", "PasswordDB", ""), GetSetting("VelvirexLex", "Percorsi", "NomeDB", ""))
        Else
            ToolStripLabel1.Visible = True
            CmbConfigurazioni.Visible = True
            BtnConnect.Visible = True
            CmbConfigurazioni.BeginUpdate()
            CmbConfigurazioni.Items.Clear()
            For i = LBound(CnfAttuale) To UBound(CnfAttuale)
                ' Each registry entry is split on ";" and wrapped in a Funzioni.Configurazione, so
                ' combo item positions follow the stored order.
                CmbConfigurazioni.Items.Add(New Funzioni.Configurazione(Split(CnfAttuale(i), ";")))
            Next
            CmbConfigurazioni.EndUpdate()
            'Carica l'ultima configurazione usata
            '---------------------------------------------------
            Try
                ' Setting SelectedIndex raises SelectedIndexChanged, which closes the connection,
                ' disables the inputs and saves the index. The ApriNuovaConnessione call below
                ' then reopens the connection. A missing value defaults to "0"; an unusable or
                ' out-of-range value throws and falls back to the first entry.
                CmbConfigurazioni.SelectedIndex = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlookUltima", "0")
            Catch ex As Exception
                CmbConfigurazioni.SelectedIndex = 0
            End Try
            ' Valori positions 1, 2 and 3 are passed as server, password and database, following
            ' the parameter order of ApriNuovaConnessione.
            ApriNuovaConnessione(CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(1), CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(2), CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(3))
        End If

    End Sub

    ''' <summary>
    ''' Fills both ByRef strings for the search. Sql gets the case query and Campi gets the matching
    ''' field list. Campi is appended to, not replaced, so the caller must pass it empty.
    ''' </summary>
    Private Sub CercaPratica(ByRef Sql As String, ByRef Campi As String)

        'Inserisce i campi del SELECT
        '=====================================================================================================================================================================================================================================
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

        'Inserisce la lista delle tabelle collegate
        '=====================================================================================================================================================================================================================================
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

        Sql = Sql & " AND LinkerParti.IdRiga = 1"
        Sql = Sql & " AND LinkerControParti.IdRiga = 1"

        'Inserisce la clausola WHERE nel SELECT
        '=================================================================================================================================================================================================================================
        Sql = Sql & " WHERE AnaPrat.CodStudio=" & cmbStudi.SelectedIndex + 1
        Sql = Sql & " AND LinkerControParti.IdRiga = 1"
        Sql = Sql & " AND LinkerParti.IdRiga = 1"
        Sql = Sql & " AND AnaPrat.stato=0"

        'Definisco i campi da utilizzare come parametri di posizionamento
        '================================================================================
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
    ''' Creates the search component late bound by its ProgID and hands it the query, the field list
    ''' and the current connection string. Whatever it returns is written straight into NumPrat, so
    ''' an empty result clears the field.
    ''' </summary>
    Private Sub Cerca()
        Try

            Dim objLookUp As Object
            Dim Sql As String
            Dim Campi As String
            Dim Connessione As String

            Connessione = Cn.ConnectionString
            objLookUp = CreateObject("InquiryADO.InqAdoClass")
            ' Sql and Campi are passed uninitialised; CercaPratica builds Sql from scratch and
            ' appends to Campi.
            CercaPratica(Sql, Campi)

            NumPrat.Text = objLookUp.ApriInquiryPrat(Sql, Campi, "Parte", "Ricerca pratiche", "PratOutlook", 0, 16758897, Connessione)
            objLookUp = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub BtnSalva_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSalva.Click
        Collega()
    End Sub

    Private Sub BtnCerca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCerca.Click
        Cerca()
    End Sub

    Private Sub BtnMostraConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnMostraConfig.Click

        ' IniDati runs again after the dialog closes, so configurations changed in it are reloaded
        ' and reconnected.
        Dim frm As New FrmConfigurazione
        frm.ShowDialog()

        IniDati()

    End Sub

    ''' <summary>
    ''' Enables or disables the inputs as a group. BtnConnect always takes the opposite state, so it
    ''' can be pressed only while the inputs are disabled.
    ''' </summary>
    Private Sub Abilita(ByVal Valore As Boolean)

        Me.BtnSalva.Enabled = Valore
        Me.BtnCerca.Enabled = Valore

        Me.Label1.Enabled = Valore
        Me.Label2.Enabled = Valore
        Me.Label3.Enabled = Valore
        Me.cmbStudi.Enabled = Valore
        Me.NumPrat.Enabled = Valore
        Me.TxtCommento.Enabled = Valore

        Me.BtnConnect.Enabled = Not Valore

    End Sub

    ''' <summary>
    ''' Switching configuration drops the current connection and disables the inputs until
    ''' BtnConnect is pressed. Errors while closing are ignored.
    ''' </summary>
    Private Sub CmbConfigurazioni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbConfigurazioni.SelectedIndexChanged

        'Chiude l'attuale connessione
        '--------------------------------------------------------------
        Try
            If Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If
        Catch ex As Exception
            'Non fa nulla
        End Try

        Abilita(False)

        'Salva la configurazione usata
        '---------------------------------------------------
        My.Computer.Registry.SetValue("HKEY_CURRENT_USER\Software\VB and VBA Program Settings\VelvirexLex\Percorsi\", "ConfOutlookUltima", CmbConfigurazioni.SelectedIndex)

    End Sub

    Private Sub BtnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnConnect.Click
        ' Connects with the configuration currently selected in the combo, reading the same Valori
        ' positions as IniDati.
        ApriNuovaConnessione(CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(1), CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(2), CmbConfigurazioni.Items(CmbConfigurazioni.SelectedIndex).Valori(3))

    End Sub

    ''' <summary>
    ''' Rebuilds the connection string for the SQL Server ODBC driver, opens it and fills the studio
    ''' combo. The user name comes from the UtenteDB setting, defaulting to "sa". On success the
    ''' inputs are enabled; any failure shows the full exception and leaves them disabled.
    ''' </summary>
    Private Sub ApriNuovaConnessione(ByVal parServer As String, ByVal parPassword As String, ByVal parDatabase As String)

        Dim Cmd As New OdbcCommand
        Dim Rs As OdbcDataReader

        Dim Sql As String
        Dim studio As String

        Try

            'Chiude la connessione se è attiva
            '-----------------------------------------
            If Cn.State = ConnectionState.Open Then
                Cn.Close()
            End If

            Cn.ConnectionString = "Driver={SQL Server};Server=" & parServer & ";Database=" & parDatabase & ";Persist Security Info=True;PWD=" & parPassword & ";UID=" & GetSetting("VelvirexLex", "Percorsi", "UtenteDB", "sa")
            Cn.Open()

            Cmd.Connection = Cn

            Sql = "SELECT Codice, Descrizione FROM Studi ORDER BY Codice"
            Cmd.CommandText = Sql
            Rs = Cmd.ExecuteReader()

            ' The first Read comes before the Do loop, so the body runs once before Loop While
            ' tests the next Read. With no studios, reading Codice throws and the outer Catch
            ' disables the form.
            Rs.Read()

            cmbStudi.Items.Clear()
            Do
                ' Example: Codice 3 with description "Roma" becomes "03 - Roma". Rows are ordered
                ' by Codice, which is what Collega relies on when it adds one to the combo index.
                studio = Format(Rs("Codice"), "00") & " - " & Rs("Descrizione")
                cmbStudi.Items.Add(studio)
            Loop While Rs.Read()
            Rs.Close()

            Abilita(True)
            'Visualizzo l'ultimo studio utilizzato
            '--------------------------------------------
            Try
                ' UltimoStudio stores the studio code, so "1" selects index 0. A missing,
                ' non-numeric or out-of-range value falls back to the first studio.
                cmbStudi.SelectedIndex = GetSetting("VelvirexLex", "LogIN", "UltimoStudio", "1") - 1
            Catch ex As Exception
                cmbStudi.SelectedIndex = 0
            End Try

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
            Abilita(False)
        End Try

    End Sub


End Class
