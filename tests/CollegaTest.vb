' Issue 6: "Collega" links a mail, a delivery report or (003) an appointment to a pratica: the item is
' saved under the studio's DirGestDoc and recorded with its attachments, or refused with a message.
<TestFixture>
Public Class CollegaTest

    <SetUp>
    Public Sub Prepara()
        PreparaDati()
    End Sub

    ''' <summary>What a user does in FrmSceltaPratica: studio, pratica number, comment, "Collega".</summary>
    Private Shared Function Compila(ByVal pratica As String, Optional ByVal commento As String = "", Optional ByVal studio As Integer = 0) As Action(Of Form)
        Return Sub(f)
                   CType(Campo(f, "cmbStudi"), ComboBox).SelectedIndex = studio
                   CType(Campo(f, "NumPrat"), MaskedTextBox).Text = pratica
                   CType(Campo(f, "TxtCommento"), TextBox).Text = commento
                   CType(Campo(f, "BtnSalva"), ToolStripItem).PerformClick()
               End Sub
    End Function

    Private Shared Function Collega(ByVal nome As String, ByVal controllo As String, ByVal azione As Action(Of Form), ByVal file As String) As List(Of String)
        Using d = New Dialoghi().Su(TitoloScelta, azione)
            Parte(nome).Esegui(controllo, file)
            Return d.Messaggi
        End Using
    End Function

    Private Shared Function Registrata() As DataRow
        Dim r = Righe("SELECT IDMail, CodStudio, CodPrat, GUID, Destinatari, Mittente, Oggetto, DataMail, Commento FROM CorrispondenzaMail").Rows
        Assert.That(r.Count, [Is].EqualTo(1))
        Return r(0)
    End Function

    <TestCase("001_WelvaRen", "btnRbGenCollega")>
    <TestCase("001_WelvaRen", "btnCollega")>
    <TestCase("002_BrataVia", "Collega con Pratica")>
    <TestCase("002_BrataVia", "COLLEGA")>
    <TestCase("003_JaldeVio", "btnRbGenCollega")>
    <TestCase("003_JaldeVio", "btnCollega")>
    Public Sub UnaMailConAllegatiVaNellaCartellaDellaPraticaEInArchivio(ByVal nome As String, ByVal controllo As String)
        Assert.That(Collega(nome, controllo, Compila("5", "l'avvocato"), Mail("Ricorso", {"atto.pdf", "nota.txt"})), [Is].EqualTo({"Mail collegata correttamente"}))
        Dim m = Registrata()
        Assert.That(m.ItemArray.Skip(1), [Is].EqualTo({1, 5, m("GUID"), "Studio Legale", "Mario Rossi", "Ricorso", #12/15/2026#, "l'avvocato"}))
        Dim cartella = IO.Path.Combine(DirGestDoc(1), "01-000005")
        Assert.That(IO.File.Exists(IO.Path.Combine(cartella, m("GUID") & ".htm")))
        Assert.That(IO.Directory.GetFiles(IO.Path.Combine(cartella, m("GUID") & "_file")).Select(Function(f) IO.File.ReadAllText(f)), [Is].EquivalentTo({"atto.pdf", "nota.txt"}))
        Dim a = Righe("SELECT IDMail, CodStudio, CodPrat, NomeAllegato, FileSalvato FROM CorrispondenzaMailAllegati ORDER BY NomeAllegato").Rows
        Assert.That(a.Cast(Of DataRow).Select(Function(r) String.Join(" ", r.ItemArray)), [Is].EqualTo({m("IDMail") & " 1 5 atto.pdf True", m("IDMail") & " 1 5 nota.txt True"}))
    End Sub

    <TestCase("002_BrataVia")>
    <TestCase("003_JaldeVio")>
    Public Sub ConGestMailSoloOutlookSiSalvaUnMsgSenzaAllegatiSuDisco(ByVal nome As String)
        Assert.That(Collega(nome, "btnRbGenCollega COLLEGA".Split(" "c)(If(nome = "002_BrataVia", 1, 0)), Compila("5", studio:=1), Mail("Parere", {"parere.doc"})),
                    [Is].EqualTo({"Mail collegata correttamente"}))
        Dim m = Registrata()
        Assert.That(IO.Directory.GetFileSystemEntries(IO.Path.Combine(DirGestDoc(2), "02-000005")).Select(AddressOf IO.Path.GetFileName), [Is].EqualTo({m("GUID") & ".msg"}))
        Assert.That(Righe("SELECT FileSalvato FROM CorrispondenzaMailAllegati WHERE NomeAllegato = 'parere.doc'").Rows(0)(0), [Is].False)
    End Sub

    <TestCase("002_BrataVia", "Collega con Pratica", ".eml", "Non recapitata", "2026-12-15")>
    <TestCase("003_JaldeVio", "btnCollega", ".eml", "Non recapitata", "2026-12-15")>
    <TestCase("003_JaldeVio", "btnRbGenCollega", ".ics", "Udienza", "2026-12-14")>
    Public Sub RapportiEAppuntamentiSiRegistranoSenzaMittenteNeDestinatari(ByVal nome As String, ByVal controllo As String, ByVal tipo As String, ByVal oggetto As String, ByVal data As String)
        Dim file = If(tipo = ".ics", Appuntamento(oggetto), Mail(oggetto, rapporto:=True))
        Assert.That(Collega(nome, controllo, Compila("5"), file), [Is].EqualTo({"Mail collegata correttamente"}))
        Dim m = Registrata()
        Assert.That(m.ItemArray.Skip(4), [Is].EqualTo({"n.d.", "n.d.", oggetto, Date.Parse(data), ""}))
        Assert.That(IO.File.Exists(IO.Path.Combine(DirGestDoc(1), "01-000005", m("GUID") & ".htm")))
    End Sub

    <TestCase("002_BrataVia", "COLLEGA")>
    <TestCase("003_JaldeVio", "btnCollega")>
    Public Sub OgniRifiutoHaIlSuoMessaggioENonScriveNulla(ByVal nome As String, ByVal controllo As String)
        Dim elemento = Mail("Rifiutata")
        Dim messaggi As New List(Of String)
        For Each prova In {Compila("5", studio:=-1), Compila(""), Compila("99"), Compila("6"), Compila("7")}
            messaggi.AddRange(Collega(nome, controllo, prova, elemento))
        Next
        Dim spazio = IO.Path.Combine(Cartella, "con spazio")
        IO.Directory.CreateDirectory(spazio)
        For Each percorso In {"", IO.Path.Combine(Cartella, "inesistente"), spazio}
            Esegui("UPDATE ParaGenerali SET DirGestDoc = ? WHERE CodStudio = 1", percorso)
            messaggi.AddRange(Collega(nome, controllo, Compila("5"), elemento))
        Next
        Assert.That(messaggi, [Is].EqualTo({"Scegliere lo studio a cui fare riferimento!", "Scegliere una pratica!",
            "Impossibile collegare la mail, pratica inesistente!", "Impossibile collegare la mail, pratica chiusa!",
            "Impossibile collegare la mail, pratica storicizzata!",
            "Impossibile collegare la mail! Specificare nei parametri generali dello studio il percorso dove salvare le E-Mail",
            "Impossibile collegare la mail! La directory specificata nei parametri generali dello studio è errata",
            "Impossibile collegare la mail! La directory specificata nei parametri generali contiene uno carattere 'spazio'. Eliminarlo e procedere nuovamente col collegamento"}))
        Assert.That(Righe("SELECT IDMail FROM CorrispondenzaMail").Rows.Count, [Is].EqualTo(0))
        Assert.That(IO.Directory.GetFileSystemEntries(DirGestDoc(1)), [Is].Empty)
    End Sub
End Class
