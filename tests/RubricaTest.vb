' Issue 5: the InquiryADO lookups: "Pratica" in FrmSceltaPratica, new mail to a rubrica contact, and a
' rubrica contact added to To / CC of the mail being written.
Imports Ol = Microsoft.Office.Interop.Outlook

''' <summary>
''' Each test starts from the data PreparaDati writes: studi 1 and 2 sharing the rubrica, pratiche
''' 5, 6 and 7 of studio 1 (Stato 0, 1, 2) and the contacts Rossi and Bianchi.
''' </summary>
<TestFixture>
Public Class RubricaTest

    <SetUp>
    Public Sub Prepara()
        PreparaDati()
    End Sub

    ''' <summary>The user types a filter in the lookup and chooses the row left, or cancels.</summary>
    Private Shared Function Cerca(ByVal filtro As String) As Action(Of Form)
        ' The returned action fills TxtCerca and then clicks BtnScegli, or BtnAnnulla when the
        ' filter is empty, so "" plays a user who cancels the lookup.
        Return Sub(f)
                   CType(Campo(f, "TxtCerca"), TextBox).Text = filtro
                   Clic(f, If(filtro = "", "BtnAnnulla", "BtnScegli"))
               End Sub
    End Function

    <TestCase("002_BrataVia", "COLLEGA")>
    <TestCase("003_JaldeVio", "btnCollega")>
    Public Sub PraticaCercaTraLeAperteEPortaIlCodiceInNumPrat(ByVal nome As String, ByVal controllo As String)
        ' Pratica 8 is open (Stato 0) and its party is "Verdi Luigi", so the filter "Verdi" can
        ' pick it out from pratica 5, whose party is "Parte 5".
        Esegui("INSERT INTO AnaPrat (CodStudio, Codice, Stato) VALUES (1, 8, 0)")
        Esegui("INSERT INTO LinkerParti (CodStudio, CodPrat, IdRiga, CodParte) VALUES (1, 8, 1, 8)")
        Esegui("INSERT INTO Parti (CodStudio, Codice, Parte) VALUES (1, 8, 'Verdi Luigi')")
        Esegui("INSERT INTO LinkerControParti (CodStudio, CodPrat, IdRiga, CodControParte) VALUES (1, 8, 1, 1)")
        Dim righe = 0
        Dim scelte As New List(Of String)
        ' The grid is counted before the filter is typed; the expected 2 equals studio 1's
        ' pratiche with Stato 0, that is 5 and 8.
        Dim trova = Sub(f As Form)
                        righe = CType(Campo(f, "GrdRisultati"), DataGridView).Rows.Count
                        Cerca("Verdi")(f)
                    End Sub
        ' The first round chooses through "Verdi" and the second cancels; after BtnCerca the
        ' choice window's NumPrat is read, so the list should become "8" and then "".
        For Each azione In {trova, Cerca("")}
            Using d = New Dialoghi().Su("Ricerca pratiche", azione).Su(TitoloScelta, Sub(f)
                                                                                           Clic(f, "BtnCerca")
                                                                                           scelte.Add(CType(Campo(f, "NumPrat"), MaskedTextBox).Text)
                                                                                       End Sub)
                ' Each round links a new .eml file written by Mail, and any MsgBox text recorded
                ' by Dialoghi fails the test.
                Parte(nome).Esegui(controllo, Mail("Da collegare"))
                Assert.That(d.Messaggi, [Is].Empty)
            End Using
        Next
        Assert.That(righe, [Is].EqualTo(2))
        Assert.That(scelte, [Is].EqualTo({"8", ""}))
    End Sub

    <TestCase("001_WelvaRen", "btnRbGenNuovaMail")>
    <TestCase("002_BrataVia", "Invia nuova mail a contatto Rubrica")>
    <TestCase("003_JaldeVio", "btnRbGenNuovaMail")>
    Public Sub NuovaMailAlContattoScelto(ByVal nome As String, ByVal controllo As String)
        Dim mostrate As New List(Of String)
        For Each filtro In {"Bianchi", ""}
            Using d = New Dialoghi().Su("Ricerca mail in Rubrica", Cerca(filtro))
                Parte(nome).Esegui(controllo)
                Assert.That(d.Messaggi, [Is].Empty)
            End Using
            ' Only the To fields of the mails now displayed are joined, so the cancelled round is
            ' expected to give an empty string.
            mostrate.Add(String.Join("; ", Ol.Application.DisplayedItems.Select(Function(m) m.To)))
        Next
        Assert.That(mostrate, [Is].EqualTo({"anna@bianchi.it", ""}))
    End Sub

    <TestCase("001_WelvaRen", "btnAggA", "btnAggCC")>
    <TestCase("002_BrataVia", "INSEMAIL", "INSEMAIL2")>
    <TestCase("003_JaldeVio", "btnAggA", "btnAggCC")>
    Public Sub IlContattoSceltoVaInAOCCDopoQuelliGiaPresenti(ByVal nome As String, ByVal a As String, ByVal cc As String)
        Dim p = Parte(nome)
        Using d = New Dialoghi().Su("Ricerca mail in Rubrica", Cerca("Rossi"))
            ' Button a on no mail gives a new mail with only the contact in To.
            Dim nuova = p.Esegui(a)(0)
            ' The reply already has "Studio Legale" in To, from the .eml's To header, so the
            ' contact is appended after "; ".
            Dim risposta = p.Esegui(a, Mail("Risposta"))(0)
            ' The CC button leaves To as it was and puts the contact in CC.
            Dim copia = p.Esegui(cc, Mail("Copia"))(0)
            Assert.That({nuova.To, nuova.CC, risposta.To, copia.To, copia.CC},
                        [Is].EqualTo({"mario@rossi.it", "", "Studio Legale; mario@rossi.it", "Studio Legale", "mario@rossi.it"}))
            Assert.That(d.Messaggi, [Is].Empty)
        End Using
    End Sub

    <TestCase("002_BrataVia", "Invia nuova mail a contatto Rubrica", "INSEMAIL")>
    <TestCase("003_JaldeVio", "btnRbGenNuovaMail", "btnAggA")>
    Public Sub SenzaRubricaCondivisaDaTuttiGliStudiNessunaRicerca(ByVal nome As String, ByVal nuova As String, ByVal a As String)
        ' Only studio 2 loses the shared rubrica, yet both buttons are expected to refuse: the
        ' same message twice, nothing displayed and To left empty.
        Esegui("UPDATE ParaGenerali SET CondividiRubrica = NULL WHERE CodStudio = 2")
        Using d = New Dialoghi().Su("Ricerca mail in Rubrica", Cerca("Rossi"))
            Parte(nome).Esegui(nuova)
            Dim scritta = Parte(nome).Esegui(a)(0)
            Assert.That(scritta.To, [Is].EqualTo(""))
            Assert.That(Ol.Application.DisplayedItems, [Is].Empty)
            Assert.That(d.Messaggi, [Is].EqualTo(Enumerable.Repeat("Per poter utilizzare questa funzione è obbligatorio avere accesso alla rubrica di tutti gli studi. " &
                "Attivare l'opzione 'Condividi rubrica con altri studi' nei parametri generali di tutti gli studi presenti in VelvirexLex", 2)))
        End Using
    End Sub
End Class
