' Issues 2 and 3: the parts build, load together and start in the Outlook stand-in with their controls.
Imports System.Reflection

<TestFixture>
Public Class AvvioTest

    <TestCase("001_WelvaRen", "Explorer:btnRbGenCollega Explorer:btnRbGenNuovaMail Mail.Read:btnCollega Report:btnCollega Mail.Compose:btnAggA Mail.Compose:btnAggCC")>
    <TestCase("002_BrataVia", "Inspector:COLLEGA Inspector:INSEMAIL Inspector:INSEMAIL2 Explorer:Collega_con_Pratica Explorer:Invia_nuova_mail_a_contatto_Rubrica")>
    <TestCase("003_JaldeVio", "Explorer:btnRbGenCollega Explorer:btnRbGenNuovaMail Mail.Read:btnCollega Report:btnCollega Mail.Compose:btnAggA Mail.Compose:btnAggCC")>
    Public Sub OgniParteAvviataOffreISuoiControlli(ByVal nome As String, ByVal attesi As String)
        Dim controlli = Parte(nome).Controlli
        Assert.That(controlli.Select(Function(c) c.Finestra.Replace("Microsoft.Outlook.", "") & ":" & c.Nome.Replace(" ", "_")), [Is].EqualTo(attesi.Split(" "c)))
        Assert.That(controlli.Where(Function(c) c.Tipo <> "menu").Select(Function(c) c.Immagine), Has.None.Null)
    End Sub

    <TestCase("BrataVia", "BrataVia.FrmSceltaPratica", "BtnSalva")>
    <TestCase("BrataVia", "BrataVia.FrmConfigurazione", "SalvaToolStripButton")>
    <TestCase("JaldeVio", "JaldeVio.FrmSceltaPratica", "BtnCerca")>
    Public Sub LeFormeDeiTreAssemblyInUnaCartellaHannoIconaEImmagini(ByVal libreria As String, ByVal classe As String, ByVal pulsante As String)
        Dim cartella = IO.Path.Combine(Radice, "001_WelvaRen", "src", "bin", "Debug")
        Using f = CType([Assembly].LoadFrom(IO.Path.Combine(cartella, libreria & ".dll")).CreateInstance(classe), Form)
            Assert.That(f.Icon, [Is].Not.Null)
            Assert.That(CType(Campo(f, pulsante), ToolStripItem).Image, [Is].Not.Null)
        End Using
    End Sub

    <TestCase("001_WelvaRen", "btnRbGenCollega", ".ics")>
    <TestCase("002_BrataVia", "Collega con Pratica", ".ics")>
    <TestCase("003_JaldeVio", "btnRbGenCollega", ".eml")>
    Public Sub CollegaDallEsploratoreVuoleUnSoloElementoCollegabile(ByVal nome As String, ByVal controllo As String, ByVal altro As String)
        Dim p = Parte(nome)
        Using d As New Dialoghi()
            p.Esegui(controllo)
            p.Esegui(controllo, Mail("Uno"), Mail("Due"))
            p.Esegui(controllo, If(altro = ".ics", Appuntamento("Riunione"), Mail("Non recapitata", rapporto:=True)))
            Assert.That(d.Messaggi, [Is].EqualTo({"Nessun oggetto da collegare selezionato", "Selezionare 1 solo oggetto da collegare",
                                                "L'oggetto selezionato non è di un tipo collegabile con VelvirexLex"}))
        End Using
    End Sub
End Class
