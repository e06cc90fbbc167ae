' Issue 4: FrmSceltaPratica connects with the classic settings or the active configuration of the
' list; "Configura" edits the list (Salva, Test, Esporta, Importa) in FrmConfigurazione.
Imports Microsoft.Win32

<TestFixture>
Public Class ConnessioneTest

    <SetUp>
    Public Sub Prepara()
        PreparaDati()
    End Sub

    ''' <summary>The studi listed, whether "Collega" is enabled, and the configuration combo as shown.</summary>
    Private Shared Function Stato(ByVal f As Form) As String
        Dim studi = CType(Campo(f, "cmbStudi"), ComboBox)
        Dim conf = CType(Campo(f, "CmbConfigurazioni"), ToolStripComboBox)
        Return String.Join("|", studi.Items.Cast(Of String)()) & " scelto=" & studi.SelectedIndex & " collega=" & CType(Campo(f, "BtnSalva"), ToolStripItem).Enabled &
               " conf=" & If(conf.Available, CStr(conf.SelectedIndex), "no")
    End Function

    Private Shared Function Apri(ByVal nome As String, ByVal controllo As String, ByVal azione As Action(Of Form), Optional ByVal altre As Dialoghi = Nothing) As List(Of String)
        Using d = If(altre, New Dialoghi()).Su(TitoloScelta, azione)
            Parte(nome).Esegui(controllo, Mail("Da collegare"))
            Return d.Messaggi
        End Using
    End Function

    <TestCase("002_BrataVia", "COLLEGA")>
    <TestCase("003_JaldeVio", "btnCollega")>
    Public Sub IParametriClassiciCollegano_LaPasswordErrataDisabilita_UtenteDBSceglieIlLogin(ByVal nome As String, ByVal controllo As String)
        SaveSetting("VelvirexLex", "LogIN", "UltimoStudio", "2")
        Dim stati As New List(Of String)
        Assert.That(Apri(nome, controllo, Sub(f) stati.Add(Stato(f))), [Is].Empty)
        ImpostazioniClassiche("sbagliata")
        Dim messaggi = Apri(nome, controllo, Sub(f) stati.Add(Stato(f)))
        Esegui("CREATE OR REPLACE USER 'vlxutente'@'localhost' IDENTIFIED BY 'Utente2026', 'vlxutente'@'127.0.0.1' IDENTIFIED BY 'Utente2026'")
        Esegui("GRANT SELECT ON " & NomeDB & ".* TO 'vlxutente'@'localhost', 'vlxutente'@'127.0.0.1'")
        ImpostazioniClassiche("Utente2026")
        SaveSetting("VelvirexLex", "Percorsi", "UtenteDB", "vlxutente")
        Assert.That(Apri(nome, controllo, Sub(f) stati.Add(Stato(f))), [Is].Empty)
        Assert.That(stati, [Is].EqualTo({"01 - Studio 1|02 - Studio 2 scelto=1 collega=True conf=no", " scelto=-1 collega=False conf=no",
                                          "01 - Studio 1|02 - Studio 2 scelto=1 collega=True conf=no"}))
        Assert.That(messaggi.Single(), Does.Contain("Access denied for user 'sa'"))
    End Sub

    <TestCase("002_BrataVia", "COLLEGA")>
    <TestCase("003_JaldeVio", "btnCollega")>
    Public Sub LaConfigurazioneAttivaSiCambiaESiRiconnette(ByVal nome As String, ByVal controllo As String)
        Esegui("CREATE DATABASE IF NOT EXISTS VelvirexLexBis")
        Esegui("CREATE TABLE IF NOT EXISTS VelvirexLexBis.Studi (Codice INT, Descrizione VARCHAR(50))")
        Esegui("DELETE FROM VelvirexLexBis.Studi")
        Esegui("INSERT INTO VelvirexLexBis.Studi VALUES (1, ?)", "Studio Bis")
        Using k = Registry.CurrentUser.CreateSubKey(Percorsi)
            k.SetValue("ConfOutlook", {"Prima;" & Server & ";" & Password & ";" & NomeDB & ";", "Bis;" & Server & ";" & Password & ";VelvirexLexBis;"}, RegistryValueKind.MultiString)
            k.SetValue("ConfOutlookUltima", 1)
        End Using
        Dim stati As New List(Of String)
        Assert.That(Apri(nome, controllo, Sub(f)
                                              stati.Add(Stato(f))
                                              CType(Campo(f, "CmbConfigurazioni"), ToolStripComboBox).SelectedIndex = 0
                                              stati.Add(Stato(f))
                                              Clic(f, "BtnConnect")
                                              stati.Add(Stato(f))
                                          End Sub), [Is].Empty)
        Assert.That(stati, [Is].EqualTo({"01 - Studio Bis scelto=0 collega=True conf=1", "01 - Studio Bis scelto=0 collega=False conf=0",
                                          "01 - Studio 1|02 - Studio 2 scelto=0 collega=True conf=0"}))
        Assert.That(Registry.CurrentUser.OpenSubKey(Percorsi).GetValue("ConfOutlookUltima"), [Is].EqualTo(0))
    End Sub

    ''' <summary>The file name typed in Mono's file dialog, then Save / Open.</summary>
    Private Shared Function NomeFile(ByVal percorso As String) As Action(Of Form)
        Return Sub(f)
                   f.Controls.OfType(Of ComboBox)().Last(Function(c) c.GetType() Is GetType(ComboBox)).Text = percorso
                   f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
               End Sub
    End Function

    <TestCase("002_BrataVia", "COLLEGA")>
    <TestCase("003_JaldeVio", "btnCollega")>
    Public Sub ConfiguraSalvaProvaEsportaEImportaLeConfigurazioni(ByVal nome As String, ByVal controllo As String)
        Dim file = IO.Path.Combine(Cartella, "configurazioni.txt")
        Dim attese = {"Prima;" & Server & ";" & Password & ";" & NomeDB & ";", "Errata;" & Server & ";sbagliata;" & NomeDB & ";"}
        Dim importate As New List(Of String)
        Dim dopo As String = Nothing
        Dim configura = Sub(f As Form)
                            Dim griglia = CType(Campo(f, "GrdConfig"), DataGridView)
                            For Each riga In attese
                                griglia.Rows.Add(riga.Split(";"c))
                            Next
                            Clic(f, "SalvaToolStripButton")
                            For r = 0 To 1
                                GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                    Invoke(griglia, {New DataGridViewCellEventArgs(4, r)})
                            Next
                            Clic(f, "BtnEsporta")
                            griglia.Rows.Clear()
                            Clic(f, "BtnImporta")
                            importate.AddRange(griglia.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                        End Sub
        Dim altre = New Dialoghi().Su("Configurazione", configura).Su("Save As", NomeFile(file)).Su("Open", NomeFile(file))
        Dim messaggi = Apri(nome, controllo, Sub(f)
                                                 Clic(f, "BtnMostraConfig")
                                                 dopo = Stato(f)
                                             End Sub, altre)
        Assert.That(messaggi.Take(2), [Is].EqualTo({"Configurazione salvata", "Parametri di connessione corretti"}))
        Assert.That(messaggi(2), Does.Contain("Access denied for user 'sa'"))
        Assert.That(messaggi.Count, [Is].EqualTo(3))
        Dim salvate = CType(Registry.CurrentUser.OpenSubKey(Percorsi).GetValue("ConfOutlook"), String())
        Assert.That(salvate.Select(Function(r) r.Replace(r.Split(";"c)(2), "*")), [Is].EqualTo(attese.Select(Function(r) r.Replace(r.Split(";"c)(2), "*"))))
        Assert.That(String.Join("", salvate), Does.Not.Contain(Password).And.Not.Contain("sbagliata"))
        Assert.That(IO.File.ReadAllLines(file), [Is].EqualTo(attese))
        Assert.That(importate, [Is].EqualTo({"Prima", "Errata"}))
        Assert.That(dopo, [Is].EqualTo("01 - Studio 1|02 - Studio 2 scelto=0 collega=True conf=0"))
    End Sub
End Class
