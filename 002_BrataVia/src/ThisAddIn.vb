' Hosts the add-in inside Outlook. Initialize resolves the host services and the Application
' object, registers this instance in Globals, creates the task pane collection and opens
' initialization. InitializeDataBindings closes it, and FinishInitialization calls OnStartup,
' which raises Startup so ThisAddIn_Startup builds a popup menu on the active explorer.
' RequestService gives Office one shared MsgRibbon for the ribbon. Clicks on either menu button go
' to Messages_Click, which routes by caption: it either checks the explorer selection, sets
' glbItem and calls Collega, or creates a new mail and passes it to NuovaMail.
Imports Microsoft.VisualStudio.Tools.Applications.Runtime
Imports Office = Microsoft.Office.Core
Imports Outlook = Microsoft.Office.Interop.Outlook

<System.Runtime.InteropServices.ComVisible(False), _
 StartupObjectAttribute(0), _
 System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
Public NotInheritable Class ThisAddIn
    Inherits Microsoft.Office.Tools.AddIn
    Implements IStartup

    Private myRibbon As MsgRibbon

    ''' <summary>
    ''' Office asks for services by GUID, and only the ribbon extensibility GUID is answered here.
    ''' The MsgRibbon is created on first request and reused, so the IRibbonUI stored by its OnLoad
    ''' stays on the same instance. Every other GUID goes to the base class.
    ''' </summary>
    Protected Overrides Function RequestService(ByVal serviceGuid As System.Guid) As Object
        ' Return custom ribbon extensibility object
        If serviceGuid = GetType(Office.IRibbonExtensibility).GUID Then
            If myRibbon Is Nothing Then
                myRibbon = New MsgRibbon
            End If
            Return myRibbon
        End If


        Return MyBase.RequestService(serviceGuid)
    End Function

    ''' <summary>
    ''' Created in InitializeControls, bracketed by BeginInitialization and EndInitialization, and
    ''' disposed in OnShutdown.
    ''' </summary>
    Friend WithEvents CustomTaskPanes As Microsoft.Office.Tools.CustomTaskPaneCollection

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private RuntimeCallback As IRuntimeServiceProvider

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private HostItemHost As IHostItemProvider

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private DataHost As ICachedDataProvider

    ''' <summary>
    ''' Set from the host object in Initialize; Messages_Click uses it to create new mail items.
    ''' </summary>
    Friend WithEvents Application As Outlook.Application

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal RuntimeCallback As IRuntimeServiceProvider)
        ' The base constructor must run first, so the host item provider is fetched straight from
        ' the callback argument; the callback is stored afterwards for Initialize to use.
        MyBase.New(CType(RuntimeCallback.GetService(GetType(IHostItemProvider)), IHostItemProvider), RuntimeCallback, "AddIn", Nothing, "ThisAddIn")
        Me.RuntimeCallback = RuntimeCallback
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub Initialize() Implements IStartup.Initialize
        Me.HostItemHost = CType(Me.RuntimeCallback.GetService(GetType(IHostItemProvider)), IHostItemProvider)
        Me.DataHost = CType(Me.RuntimeCallback.GetService(GetType(ICachedDataProvider)), ICachedDataProvider)
        Dim hostObject As Object = Nothing
        ' GetHostObject fills hostObject through its ByRef argument with the Outlook Application
        ' object.
        Me.HostItemHost.GetHostObject("Microsoft.Office.Interop.Outlook.Application", "Application", hostObject)
        Me.Application = CType(hostObject, Outlook.Application)
        ' The Globals setter throws NotSupportedException once a value is set, so a second call to
        ' Initialize on any instance fails at this line.
        Globals.ThisAddIn = Me
        Global.System.Windows.Forms.Application.EnableVisualStyles()
        ' Order matters here: InitializeControls must create CustomTaskPanes before
        ' BeginInitialization calls BeginInit on it.
        Me.InitializeCachedData()
        Me.InitializeControls()
        Me.InitializeComponents()
        Me.InitializeData()
        Me.BeginInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Sub FinishInitialization() Implements IStartup.FinishInitialization
        ' OnStartup raises the Startup event, so the menu is built only at this step.
        Me.OnStartup()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub InitializeDataBindings() Implements IStartup.InitializeDataBindings
        Me.BindToData()
        ' Closes what BeginInitialization opened, in reverse order.
        Me.EndInitialization()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Public Overrides Sub OnShutdown()
        ' The task panes are disposed before the base class shuts down.
        Me.CustomTaskPanes.Dispose()
        MyBase.OnShutdown()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeCachedData()
        ' Without a cached data service, or with an uninitialized cache, no members are filled.
        If Me.DataHost Is Nothing Then
            Return
        End If
        If Me.DataHost.IsCacheInitialized Then
            Me.DataHost.FillCachedData(Me)
        End If
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Sub BindToData()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode(), _
     System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Sub StartCaching(ByVal MemberName As String)
        ' This method, StopCaching, IsCached and NeedsFill all call DataHost directly and, unlike
        ' InitializeCachedData, do not allow for it being Nothing.
        Me.DataHost.StartCaching(Me, MemberName)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub StopCaching(ByVal MemberName As String)
        Me.DataHost.StopCaching(Me, MemberName)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Function IsCached(ByVal MemberName As String) As Boolean
        Return Me.DataHost.IsCached(Me, MemberName)
    End Function

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub BeginInitialization()
        Me.BeginInit()
        ' The base object starts initializing before the collection; EndInitialization ends the
        ' collection first.
        Me.CustomTaskPanes.BeginInit()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub EndInitialization()
        Me.CustomTaskPanes.EndInit()
        Me.EndInit()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeControls()
        Me.CustomTaskPanes = New Microsoft.Office.Tools.CustomTaskPaneCollection(Me.HostItemHost, Me.RuntimeCallback, "CustomTaskPanes", Me, "CustomTaskPanes")
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponents()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), _
     System.Diagnostics.DebuggerNonUserCode()> _
    Private Function NeedsFill(ByVal MemberName As String) As Boolean
        Return Me.DataHost.NeedsFill(Me, MemberName)
    End Function

    ''' <summary>
    ''' These buttons are held in WithEvents fields so their Click events reach Messages_Click
    ''' through its Handles clause.
    ''' </summary>
    Private WithEvents MnuCollegaConPrat As Office.CommandBarButton
    Private WithEvents MnuInviaNuovaMail As Office.CommandBarButton

    ''' <summary>
    ''' Runs once the Startup event is raised from FinishInitialization.
    ''' </summary>
    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Startup
        BuildTopMenu()
    End Sub

    Private Sub ThisAddIn_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown

    End Sub

    ''' <summary>
    ''' Adds a popup with two buttons at the end of the active explorer's menu bar. If
    ''' ActiveExplorer returns Nothing, no menu is added.
    ''' </summary>
    Private Sub BuildTopMenu()
        Dim objApp As New Outlook.Application
        Dim objExp As Outlook.Explorer = objApp.ActiveExplorer
        ' With no explorer window, for example when Outlook opens with no main window, no menu is
        ' added.
        If objExp Is Nothing Then Exit Sub
        Dim objNspc As Outlook.NameSpace = objApp.ActiveExplorer.Session
        Dim objSessionFolder As Outlook.MAPIFolder = objNspc.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderTasks)

        Dim SubMenu1 As Office.CommandBarPopup
        Dim IndexTopMenu As Object
        Dim MnuBar As Office.CommandBar = objApp.ActiveExplorer.CommandBars.ActiveMenuBar

        'creo un menu
        IndexTopMenu = MnuBar.Controls.Count + 1
        ' The last argument, Temporary, makes Office remove the popup when Outlook closes, so it
        ' is added again at each startup and does not pile up.
        SubMenu1 = MnuBar.Controls.Add(Office.MsoControlType.msoControlPopup, , , IndexTopMenu, True)
        SubMenu1.Caption = "VelvirexLex"
        SubMenu1.Visible = True

        ' Both buttons are temporary too, and they appear in the order they are added.
        MnuCollegaConPrat = DirectCast(SubMenu1.Controls.Add(Office.MsoControlType.msoControlButton, , , , True), Office.CommandBarButton)
        MnuCollegaConPrat.Caption = "Collega con Pratica"
        MnuCollegaConPrat.Visible = True
        MnuCollegaConPrat.Enabled = True

        MnuInviaNuovaMail = DirectCast(SubMenu1.Controls.Add(Office.MsoControlType.msoControlButton, , , , True), Office.CommandBarButton)
        MnuInviaNuovaMail.Caption = "Invia nuova mail a contatto Rubrica"
        MnuInviaNuovaMail.Visible = True
        MnuInviaNuovaMail.Enabled = True

    End Sub

    Private Sub Messages_Click(ByVal Ctrl As Office.CommandBarButton, ByRef CancelDefault As Boolean) Handles MnuCollegaConPrat.Click, MnuInviaNuovaMail.Click

        ' Routing is by caption, so these strings must match the captions set in BuildTopMenu
        ' exactly; if one side changes alone, the click does nothing.
        Select Case Ctrl.Caption()
            Case "Collega con Pratica"
                Dim objApp As New Outlook.Application
                Dim objExp As Outlook.Explorer = objApp.ActiveExplorer
                Dim obj
                Try
                    ' With 0 items selected a message is shown; with exactly 1 the class is
                    ' checked; with more than 1 a message is shown and the method exits.
                    Select Case objExp.Selection.Count
                        Case 0
                            obj = Nothing
                            MsgBox("Nessun oggetto da collegare selezionato", MsgBoxStyle.Exclamation, "VelvirexLex: componente aggiuntivo per outlook 2007")
                        Case 1
                            ' Outlook collections are 1-based, so Item(1) is the single selected
                            ' item.
                            obj = objExp.Selection.Item(1)
                            ' obj is untyped, so Class is read late-bound; mail items and reports
                            ' both set glbItem before Collega runs.
                            Select Case obj.Class
                                Case Outlook.OlObjectClass.olMail
                                    ' Mail
                                    glbItem = obj
                                    Collega()
                                Case Outlook.OlObjectClass.olReport
                                    ' Report
                                    glbItem = obj
                                    Collega()
                                Case Else
                                    MsgBox("L'oggetto selezionato non è di un tipo collegabile con VelvirexLex", MsgBoxStyle.Exclamation, "VelvirexLex: componente aggiuntivo per outlook 2007")
                                    obj = Nothing
                            End Select
                        Case Else
                            obj = Nothing
                            MsgBox("Selezionare 1 solo oggetto da collegare", MsgBoxStyle.Exclamation, "VelvirexLex: componente aggiuntivo per outlook 2007")
                            Exit Sub
                    End Select
                Catch ex As Exception
                    ' Any exception from the selection or from Collega is shown with its own
                    ' message.
                    MsgBox("ERRORE! " & ex.Message, MsgBoxStyle.Exclamation, "VelvirexLex: componente aggiuntivo per outlook 2007")
                End Try
            Case "Invia nuova mail a contatto Rubrica"
                ' The new mail is created through the Application received in Initialize and
                ' handed to NuovaMail.
                Dim mi As Microsoft.Office.Interop.Outlook.MailItem = Me.Application.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
                NuovaMail(mi)
        End Select

    End Sub


End Class
