' Stand-in for Outlook's add-in loader (the part of Outlook.exe that starts VSTO add-ins): loads an
' add-in dll, creates and starts its ThisAddIn as that generation's loader would, lists the controls it
' offers, places items in the explorer's selection or an open inspector, clicks a control, ends the add-in.
Imports System.Reflection
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Ol = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core

''' <summary>One control the add-in offers: a ribbon button, a ribbon XML button or a menu entry.</summary>
Public Class Controllo
    ''' <summary>"ribbon", "xml" or "menu".</summary>
    Public Property Tipo As String
    ''' <summary>The window type: a RibbonType entry, "Inspector" (ribbon XML) or "Microsoft.Outlook.Explorer" (menu).</summary>
    Public Property Finestra As String
    ''' <summary>What clicks it: RibbonButton.Name, ribbon XML id, menu caption.</summary>
    Public Property Nome As String
    Public Property Etichetta As String
    Public Property Immagine As Image
    ''' <summary>The object clicked: RibbonButton, CommandBarButton, or the XML button's onAction name.</summary>
    Public Property Bersaglio As Object
    Public Property Tag As String

    ''' <summary>True when it acts on the explorer's selection, False on the open inspector.</summary>
    Public ReadOnly Property DiEsploratore As Boolean
        Get
            Return Finestra.EndsWith("Explorer")
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return "controllo " & Tipo & " " & Finestra & " " & Nome & " """ & Etichetta & """ immagine=" & If(Immagine Is Nothing, "no", "si")
    End Function
End Class

Public Class Caricatore
    Public ReadOnly Property Parte As [Assembly]
    ''' <summary>"VSTO 2005 SE", "VSTO 3" or "VSTO 4".</summary>
    Public Property Generazione As String
    Public Property AddIn As Microsoft.Office.Tools.AddIn
    Public Property Ribbons As RibbonBase() = {}
    ''' <summary>The IRibbonExtensibility object the add-in hands (VSTO 2005 SE), and its customUI.</summary>
    Public Property EstensioneRibbon As Office.IRibbonExtensibility
    Public Property RibbonXml As String
    Public ReadOnly Property Controlli As New List(Of Controllo)
    ''' <summary>The items placed by the last Posiziona.</summary>
    Public ReadOnly Property Elementi As New List(Of Object)

    Public Sub New(ByVal percorsoDll As String)
        Parte = [Assembly].LoadFrom(IO.Path.GetFullPath(percorsoDll))
    End Sub

    ''' <summary>Creates and starts ThisAddIn, raises the ribbons' Load, lists the controls.</summary>
    Public Sub Avvia()
        Dim tipo = Parte.GetTypes().First(Function(t) t.Name = "ThisAddIn")
        Dim barra = (New Ol.Application).ActiveExplorer().CommandBars.ActiveMenuBar.Controls
        Dim menuPrima = barra.Count
        If GetType(IStartup).IsAssignableFrom(tipo) Then
            Generazione = "VSTO 2005 SE"
            AddIn = CType(Activator.CreateInstance(tipo, New Servizi), Microsoft.Office.Tools.AddIn)
            Dim s = CType(AddIn, IStartup)
            s.Initialize()
            s.InitializeDataBindings()
            s.FinishInitialization()
            EstensioneRibbon = CType(AddIn.QueryService(GetType(Office.IRibbonExtensibility).GUID), Office.IRibbonExtensibility)
        Else
            If GetType(Microsoft.Office.Tools.Outlook.OutlookAddInBase).IsAssignableFrom(tipo) Then
                Generazione = "VSTO 4"
                AddIn = CType(Activator.CreateInstance(tipo, New Fabbrica), Microsoft.Office.Tools.AddIn)
            Else
                Generazione = "VSTO 3"
                AddIn = CType(Activator.CreateInstance(tipo), Microsoft.Office.Tools.AddIn)
            End If
            Ribbons = AddIn.GetRibbons()
            AddIn.OnStartup()
        End If
        For Each r In Ribbons
            r.PerformLoad(New InterfacciaRibbon)
            For Each finestra In r.RibbonType.Split(","c)
                For Each b In From t In r.Tabs, g In t.Groups, c In g.Items Where TypeOf c Is RibbonButton Select CType(c, RibbonButton)
                    Controlli.Add(New Controllo With {.Tipo = "ribbon", .Finestra = finestra.Trim(), .Nome = b.Name, .Etichetta = b.Label,
                                                       .Immagine = If(b.ShowImage, b.Image, Nothing), .Bersaglio = b})
                Next
            Next
        Next
        If EstensioneRibbon IsNot Nothing Then
            RibbonXml = EstensioneRibbon.GetCustomUI("Microsoft.Outlook.Mail.Read")
            Dim x = XDocument.Parse(RibbonXml).Root
            If x.Attribute("onLoad") IsNot Nothing Then Chiama(x.Attribute("onLoad").Value, New InterfacciaRibbon)
            For Each b In x.Descendants().Where(Function(e) e.Name.LocalName = "button")
                Dim c As New Controllo With {.Tipo = "xml", .Finestra = "Inspector", .Nome = CStr(b.Attribute("id")), .Etichetta = CStr(b.Attribute("label")),
                                             .Tag = CStr(b.Attribute("tag")), .Bersaglio = CStr(b.Attribute("onAction"))}
                If b.Attribute("getImage") IsNot Nothing Then c.Immagine = CType(Chiama(b.Attribute("getImage").Value, New ControlloRibbon(c)), Image)
                Controlli.Add(c)
            Next
        End If
        For Each popup In barra.Skip(menuPrima).OfType(Of Office.CommandBarPopup)()
            For Each b In popup.Controls.OfType(Of Office.CommandBarButton)()
                Controlli.Add(New Controllo With {.Tipo = "menu", .Finestra = "Microsoft.Outlook.Explorer", .Nome = b.Caption,
                                                   .Etichetta = popup.Caption & " > " & b.Caption, .Bersaglio = b})
            Next
        Next
    End Sub

    ''' <summary>The control named so (case-insensitive), Nothing if none.</summary>
    Public Function Trova(ByVal nome As String) As Controllo
        Return Controlli.FirstOrDefault(Function(c) String.Equals(c.Nome, nome, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>Explorer control: the items become the explorer's selection (no inspector open).
    ''' Inspector control: the first item (a new compose mail when none) is the open inspector's.</summary>
    Public Sub Posiziona(ByVal controllo As Controllo, ByVal elementi As IEnumerable(Of Object))
        Me.Elementi.Clear()
        Me.Elementi.AddRange(elementi)
        Dim esploratore = Ol.Application.CurrentExplorer
        esploratore.Selection.Clear()
        Ol.Application.CurrentInspector = Nothing
        If controllo.DiEsploratore Then
            For Each e In Me.Elementi
                esploratore.Selection.Add(e)
            Next
        Else
            If Me.Elementi.Count = 0 Then Me.Elementi.Add(New Ol.MailItem)
            Ol.Application.CurrentInspector = New Ol.Inspector(Me.Elementi(0))
        End If
    End Sub

    ''' <summary>Clicks the control as a user would; what the handler throws comes out here.</summary>
    Public Sub Clicca(ByVal controllo As Controllo)
        Select Case controllo.Tipo
            Case "ribbon"
                CType(controllo.Bersaglio, RibbonButton).PerformClick()
            Case "xml"
                Chiama(CStr(controllo.Bersaglio), New ControlloRibbon(controllo))
            Case "menu"
                CType(controllo.Bersaglio, Office.CommandBarButton).Execute()
        End Select
    End Sub

    ''' <summary>Reads the item files, places them for the named control, forgets earlier Display()
    ''' calls and clicks it. Returns the items.</summary>
    Public Function Esegui(ByVal nomeControllo As String, ParamArray ByVal fileElementi() As String) As List(Of Object)
        Dim c = Trova(nomeControllo)
        If c Is Nothing Then Throw New ArgumentException("Controllo inesistente: " & nomeControllo)
        Posiziona(c, fileElementi.Select(Function(f) LeggiElemento(f)).ToList())
        Ol.Application.DisplayedItems.Clear()
        Clicca(c)
        Return Elementi
    End Function

    ''' <summary>Ends the add-in as Outlook does on exit.</summary>
    Public Sub Chiudi()
        AddIn.OnShutdown()
    End Sub

    ''' <summary>One plain line: class, To, CC, subject.</summary>
    Public Shared Function Descrivi(ByVal elemento As Object) As String
        Dim m = TryCast(elemento, Ol.MailItem)
        Return CType(elemento.Class, Ol.OlObjectClass).ToString() & " To=""" & If(m Is Nothing, "", m.To) & """ CC=""" &
               If(m Is Nothing, "", m.CC) & """ Oggetto=""" & elemento.Subject & """"
    End Function

    ''' <summary>An item file: .eml (mail, or delivery report when multipart/report delivery-status), .ics (appointment).</summary>
    Public Shared Function LeggiElemento(ByVal percorso As String) As Object
        If percorso.EndsWith(".ics", StringComparison.OrdinalIgnoreCase) Then Return LettoreElementi.Appuntamento(percorso)
        Return LettoreElementi.Mail(percorso)
    End Function

    Private Function Chiama(ByVal metodo As String, ByVal argomento As Object) As Object
        Try
            Return CallByName(EstensioneRibbon, metodo, CallType.Method, argomento)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
    End Function

    Private Class Servizi
        Implements IRuntimeServiceProvider, IHostItemProvider

        Public Function GetService(ByVal serviceType As Type) As Object Implements IRuntimeServiceProvider.GetService
            If serviceType Is GetType(IHostItemProvider) Then Return Me
            Return Nothing
        End Function

        Public Sub GetHostObject(ByVal primaryType As String, ByVal primaryCookie As String, ByRef hostObject As Object) Implements IHostItemProvider.GetHostObject
            hostObject = New Ol.Application
        End Sub
    End Class

    Private Class Fabbrica
        Implements Microsoft.Office.Tools.Outlook.Factory

        Public Function GetRibbonFactory() As RibbonFactory Implements Microsoft.Office.Tools.Outlook.Factory.GetRibbonFactory
            Return New RibbonFactory
        End Function
    End Class

    Private Class InterfacciaRibbon
        Implements Office.IRibbonUI

        Public Sub Invalidate() Implements Office.IRibbonUI.Invalidate
        End Sub
    End Class

    Private Class ControlloRibbon
        Implements Office.IRibbonControl

        Private ReadOnly c As Controllo

        Public Sub New(ByVal c As Controllo)
            Me.c = c
        End Sub

        Public ReadOnly Property Id As String Implements Office.IRibbonControl.Id
            Get
                Return c.Nome
            End Get
        End Property

        Public ReadOnly Property Tag As String Implements Office.IRibbonControl.Tag
            Get
                Return c.Tag
            End Get
        End Property

        Public ReadOnly Property Context As Object Implements Office.IRibbonControl.Context
            Get
                Return Ol.Application.CurrentInspector
            End Get
        End Property
    End Class
End Class
