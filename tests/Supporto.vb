' Test helpers: each part started once through the Outlook stand-in's loader, the data of the running
' SQL Server stand-in, the VelvirexLex settings in the (Mono) registry, item files, and a timer that
' answers the modal windows the jobs open, as a user would.
Imports System.Data.Odbc
Imports System.Reflection
Imports Microsoft.Win32

<Assembly: Apartment(Threading.ApartmentState.STA)>

Public Module Supporto
    Public ReadOnly Radice As String = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Supporto).Assembly.Location), "..", "..", ".."))
    Public ReadOnly Password As String = If(Environment.GetEnvironmentVariable("VLX_SQL_PASSWORD"), "VlxSa2025")
    Public ReadOnly NomeDB As String = If(Environment.GetEnvironmentVariable("VLX_SQL_DB"), "VelvirexLex")
    Public Const Server As String = "localhost"
    Public Const TitoloScelta As String = "Scegliere la pratica alla quale collegarsi"
    Public Const Percorsi As String = "Software\VB and VBA Program Settings\VelvirexLex\Percorsi"
    Public ReadOnly Cartella As String = IO.Path.Combine(IO.Path.GetTempPath(), "vlx-test-" & Process.GetCurrentProcess().Id)

    Private ReadOnly Avviate As New Dictionary(Of String, Caricatore)

    ''' <summary>The part ("001_WelvaRen", ...) started in the Outlook stand-in, once per process.</summary>
    Public Function Parte(ByVal nome As String) As Caricatore
        If Not Avviate.ContainsKey(nome) Then
            Dim c As New Caricatore(IO.Path.Combine(Radice, nome, "src", "bin", "Debug", nome.Substring(4) & ".dll"))
            c.Avvia()
            Avviate(nome) = c
        End If
        Return Avviate(nome)
    End Function

    Public Function Connessione(Optional ByVal db As String = Nothing) As OdbcConnection
        Dim cn As New OdbcConnection("Driver={SQL Server};Server=" & Server & ";Database=" & If(db, NomeDB) & ";PWD=" & Password & ";UID=sa")
        cn.Open()
        Return cn
    End Function

    ''' <summary>The command with its ? parameters set in order.</summary>
    Private Function Comando(ByVal cn As OdbcConnection, ByVal sql As String, ByVal valori() As Object) As OdbcCommand
        Dim cmd As New OdbcCommand(sql, cn)
        For Each v In valori
            cmd.Parameters.AddWithValue("p", v)
        Next
        Return cmd
    End Function

    Public Sub Esegui(ByVal sql As String, ParamArray ByVal valori() As Object)
        Using cn = Connessione(), cmd = Comando(cn, sql, valori)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Righe(ByVal sql As String, ParamArray ByVal valori() As Object) As DataTable
        Using cn = Connessione(), cmd = Comando(cn, sql, valori), da As New OdbcDataAdapter(cmd)
            Dim t As New DataTable
            da.Fill(t)
            Return t
        End Using
    End Function

    ''' <summary>Two studi (1 saves .htm, 2 saves .msg) sharing the rubrica, pratiche 5 aperta, 6 chiusa,
    ''' 7 storicizzata of studio 1, two rubrica contacts; the DirGestDoc folders are new and empty.</summary>
    Public Sub PreparaDati()
        For Each t In {"Studi", "ParaGenerali", "AnaPrat", "LinkerParti", "Parti", "LinkerControParti", "ControParti",
                       "QueryOutlook", "CorrispondenzaMail", "CorrispondenzaMailAllegati"}
            Esegui("DELETE FROM " & t)
        Next
        If IO.Directory.Exists(Cartella) Then IO.Directory.Delete(Cartella, True)
        For Each s In {1, 2}
            IO.Directory.CreateDirectory(DirGestDoc(s))
            Esegui("INSERT INTO Studi (Codice, Descrizione) VALUES (?, ?)", s, "Studio " & s)
            Esegui("INSERT INTO ParaGenerali (CodStudio, CondividiRubrica, DirGestDoc, GestMailSoloOutlook) VALUES (?, 'S', ?, ?)", s, DirGestDoc(s), s = 2)
        Next
        For Each p In {5, 6, 7}
            Esegui("INSERT INTO AnaPrat (CodStudio, Codice, Stato) VALUES (1, ?, ?)", p, p - 5)
            Esegui("INSERT INTO LinkerParti (CodStudio, CodPrat, IdRiga, CodParte) VALUES (1, ?, 1, ?)", p, p)
            Esegui("INSERT INTO Parti (CodStudio, Codice, Parte) VALUES (1, ?, ?)", p, "Parte " & p)
            Esegui("INSERT INTO LinkerControParti (CodStudio, CodPrat, IdRiga, CodControParte) VALUES (1, ?, 1, 1)", p)
        Next
        Esegui("INSERT INTO AnaPrat (CodStudio, Codice, Stato) VALUES (2, 5, 0)")
        Esegui("INSERT INTO QueryOutlook (CodStudio, RagSoc, Email) VALUES (1, 'Rossi Mario', 'mario@rossi.it'), (1, 'Bianchi Anna', 'anna@bianchi.it')")
        ImpostazioniClassiche(Password)
        SaveSetting("VelvirexLex", "LogIN", "UltimoStudio", "1")
    End Sub

    Public Function DirGestDoc(ByVal studio As Integer) As String
        Return IO.Path.Combine(Cartella, "Studio" & studio)
    End Function

    ''' <summary>The classic VelvirexLex settings (GetSetting NomeSERVER/PasswordDB/NomeDB), no configuration list.</summary>
    Public Sub ImpostazioniClassiche(ByVal pw As String)
        SaveSetting("VelvirexLex", "Percorsi", "NomeSERVER", Server)
        SaveSetting("VelvirexLex", "Percorsi", "PasswordDB", pw)
        SaveSetting("VelvirexLex", "Percorsi", "NomeDB", NomeDB)
        Using k = Registry.CurrentUser.CreateSubKey(Percorsi)
            k.DeleteValue("ConfOutlook", False)
            k.DeleteValue("ConfOutlookUltima", False)
            k.DeleteValue("UtenteDB", False)
        End Using
    End Sub

    ''' <summary>An .eml file: a mail, with the attachments named (their text is their name), or a delivery report.</summary>
    Public Function Mail(ByVal oggetto As String, Optional ByVal allegati() As String = Nothing, Optional ByVal rapporto As Boolean = False) As String
        Dim f = IO.Path.Combine(Cartella, Guid.NewGuid.ToString() & ".eml")
        Dim parti = If(rapporto, "Content-Type: text/plain" & vbCrLf & vbCrLf & "Recapito non riuscito" & vbCrLf & "--b" & vbCrLf &
                                 "Content-Type: message/delivery-status" & vbCrLf & vbCrLf & "Status: 5.0.0" & vbCrLf,
                       "Content-Type: text/plain" & vbCrLf & vbCrLf & "Testo della mail" & vbCrLf)
        For Each a In If(allegati, {})
            parti &= "--b" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & "Content-Disposition: attachment; filename=""" & a & """" &
                     vbCrLf & vbCrLf & a & vbCrLf
        Next
        IO.Directory.CreateDirectory(Cartella)
        IO.File.WriteAllText(f, "From: Mario Rossi <mario@rossi.it>" & vbCrLf & "To: Studio Legale <studio@legale.it>" & vbCrLf &
                             "Subject: " & oggetto & vbCrLf & "Date: Tue, 15 Dec 2026 10:00:00 +0000" & vbCrLf & "MIME-Version: 1.0" & vbCrLf &
                             "Content-Type: " & If(rapporto, "multipart/report; report-type=delivery-status", "multipart/mixed") & "; boundary=""b""" &
                             vbCrLf & vbCrLf & "--b" & vbCrLf & parti & "--b--" & vbCrLf)
        Return f
    End Function

    ''' <summary>An .ics file holding one appointment.</summary>
    Public Function Appuntamento(ByVal oggetto As String) As String
        Dim f = IO.Path.Combine(Cartella, Guid.NewGuid.ToString() & ".ics")
        IO.Directory.CreateDirectory(Cartella)
        IO.File.WriteAllText(f, "BEGIN:VCALENDAR" & vbCrLf & "BEGIN:VEVENT" & vbCrLf & "SUMMARY:" & oggetto & vbCrLf &
                             "DTSTART:20261216T090000" & vbCrLf & "CREATED:20261214T080000" & vbCrLf & "END:VEVENT" & vbCrLf & "END:VCALENDAR" & vbCrLf)
        Return f
    End Function

    ''' <summary>Clicks a button or tool-strip button of a form.</summary>
    Public Sub Clic(ByVal f As Form, ByVal nome As String)
        CallByName(Campo(f, nome), "PerformClick", CallType.Method)
    End Sub

    ''' <summary>A control of a form by name: a control, or an item of one of its tool strips.</summary>
    Public Function Campo(ByVal f As Form, ByVal nome As String) As Object
        Dim c = f.Controls.Find(nome, True)
        If c.Length > 0 Then Return c(0)
        Return f.Controls.OfType(Of ToolStrip)().Select(Function(s) s.Items(nome)).First(Function(i) i IsNot Nothing)
    End Function
End Module

''' <summary>Answers the modal windows while a job runs: records each MsgBox text and closes it; runs the
''' action given for a window title (posted to the window, so the timer goes on); closes any other window.</summary>
Public Class Dialoghi
    Implements IDisposable

    Public ReadOnly Messaggi As New List(Of String)
    Private ReadOnly Azioni As New Dictionary(Of String, Action(Of Form))
    Private ReadOnly Visti As New HashSet(Of Form)
    Private WithEvents Orologio As New Timer With {.Interval = 100}
    Private Scatti As Integer

    Public Sub New()
        Orologio.Start()
    End Sub

    Public Function Su(ByVal titolo As String, ByVal azione As Action(Of Form)) As Dialoghi
        Azioni(titolo) = azione
        Return Me
    End Function

    Private Sub Orologio_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Orologio.Tick
        Dim aperti = Application.OpenForms.Cast(Of Form)().ToList()
        Scatti += 1
        If Scatti > 600 Then
            Messaggi.Add("TEMPO SCADUTO")
            aperti.ForEach(Sub(f) f.Close())
            Return
        End If
        If aperti.Count = 0 OrElse Visti.Contains(aperti.Last()) Then Return
        Dim finestra = aperti.Last()
        Visti.Add(finestra)
        Dim testo = finestra.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If testo IsNot Nothing Then
            Messaggi.Add(CStr(testo.GetValue(finestra)))
            finestra.Close()
        ElseIf Azioni.ContainsKey(finestra.Text) Then
            Dim azione = Azioni(finestra.Text)
            finestra.BeginInvoke(Sub()
                                     azione(finestra)
                                     If finestra.Visible Then finestra.Close()
                                 End Sub)
        Else
            finestra.Close()
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Orologio.Dispose()
    End Sub
End Class
