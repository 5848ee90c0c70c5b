' Stand-in for Autodesk Inventor (a CAD host program that cannot run here). It is not a CAD kernel:
' it holds documents read from JSON files (see Documents.vb), box geometry, the ribbon and the
' commands, so that the add-in's own code runs on it. User actions (run a button, pick an entity,
' answer a pick, open the marking menu) are public methods that the window and the tests both call.
Imports System.Windows.Forms

''' <summary>The interface every add-in implements; Inventor calls it.</summary>
Public Interface ApplicationAddInServer
    Sub Activate(addInSiteObject As ApplicationAddInSite, firstTime As Boolean)
    Sub Deactivate()
    ReadOnly Property Automation As Object
    Sub ExecuteCommand(commandID As Integer)
End Interface

''' <summary>What the host hands to an add-in on Activate.</summary>
Public Class ApplicationAddInSite
    Public Sub New(app As Application)
        Application = app
    End Sub
    Public ReadOnly Property Application As Application
End Class

Public Class Application
    Public ReadOnly Property Documents As Documents
    Public ReadOnly Property TransientGeometry As New TransientGeometry
    Public ReadOnly Property TransientObjects As New TransientObjects
    Public ReadOnly Property MeasureTools As New MeasureTools
    Public ReadOnly Property CommandManager As CommandManager
    Public ReadOnly Property UserInterfaceManager As New UserInterfaceManager
    Public ReadOnly Property ApplicationEvents As New ApplicationEvents
    Public ReadOnly Property TransactionManager As TransactionManager
    Public ReadOnly Property FileManager As New FileManager
    Public Property SilentOperation As Boolean
    Public Property StatusBarText As String

    Public Sub New()
        Documents = New Documents(Me)
        CommandManager = New CommandManager(Me)
        TransactionManager = New TransactionManager(Me)
        UserInterfaceManager.Ribbons.Item("Part").RibbonTabs.Item("id_TabModel").RibbonPanels.Item("id_PanelP_ModelModify").CommandControls.AddButton(CommandManager.ControlDefinitions.Item("PartCombineCmd"))
    End Sub

    Private _active As Document

    ''' <summary>Late-bound, as in Inventor: the add-in reads ComponentDefinition and the like from it.</summary>
    Public Property ActiveDocument As Object
        Get
            Return _active
        End Get
        Set(v As Object)
            _active = v
        End Set
    End Property

    Public ReadOnly Property ActiveEditDocument As Document
        Get
            Return ActiveDocument
        End Get
    End Property

    Public ReadOnly Property ActiveView As View
        Get
            If _active Is Nothing Then Return Nothing
            Return _active.View
        End Get
    End Property

    Private window As MainWindow

    ''' <summary>The stand-in's main window; created on first use.</summary>
    Public ReadOnly Property MainWindow As Form
        Get
            If window Is Nothing OrElse window.IsDisposed Then window = New MainWindow(Me)
            Return window
        End Get
    End Property

    ''' <summary>Whether the window is up for a user (the host), not only made for its handle.</summary>
    Friend ReadOnly Property WindowShown As Boolean
        Get
            Return window IsNot Nothing AndAlso Not window.IsDisposed AndAlso window.Visible
        End Get
    End Property

    Public ReadOnly Property MainFrameHWND As Integer
        Get
            Return MainWindow.Handle.ToInt32()
        End Get
    End Property

    ''' <summary>Raised when the active document changes, so the window can show its ribbon.</summary>
    Public Event ActiveDocumentChanged()

    ''' <summary>The documents in the order they were last made active.</summary>
    Friend ReadOnly Activated As New List(Of Document)

    Friend Sub SetActive(doc As Document)
        Activated.Remove(doc)
        If doc IsNot Nothing Then Activated.Add(doc)
        ActiveDocument = doc
        RaiseEvent ActiveDocumentChanged()
    End Sub

    ''' <summary>A user pick: the running SelectEvents receive the entity and the model point.</summary>
    Public Sub SelectEntity(entity As Object, Optional modelPoint As Point = Nothing)
        CommandManager.Select(entity, modelPoint)
    End Sub

    ''' <summary>A right-click on the given entities: raises OnLinearMarkingMenu with the menu.</summary>
    Public Function RaiseLinearMarkingMenu(ParamArray entities() As Object) As CommandControls
        Return CommandManager.UserInputEvents.Raise(Me, entities)
    End Function
End Class

''' <summary>The ribbon-free part of Inventor's command system.</summary>
Public Class CommandManager
    Private ReadOnly app As Application
    Public ReadOnly Property ControlDefinitions As ControlDefinitions
    Public ReadOnly Property UserInputEvents As New UserInputEvents
    ''' <summary>The interactions started and not stopped; the newest receives picks.</summary>
    Friend ReadOnly Running As New List(Of InteractionEvents)
    ''' <summary>The answer the next Pick returns (Nothing: the user pressed Esc).</summary>
    Public Property PickAnswer As Object
    ''' <summary>While set, Pick waits for the window: a click on an entity of this kind in its tree, or Esc.</summary>
    Friend PickFilter As SelectionFilterEnum?

    Public Sub New(app As Application)
        Me.app = app
        ControlDefinitions = New ControlDefinitions(app)
    End Sub

    Public Function CreateInteractionEvents() As InteractionEvents
        Return New InteractionEvents(Me, app)
    End Function

    Public Function Pick(filter As SelectionFilterEnum, prompt As String) As Object
        app.StatusBarText = prompt
        If PickAnswer Is Nothing AndAlso app.WindowShown Then
            PickFilter = filter
            While PickFilter.HasValue
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
            End While
        End If
        Dim answer = PickAnswer
        PickAnswer = Nothing
        Return answer
    End Function

    Public Sub StopActiveCommand()
        For Each ie In Running.ToArray()
            ie.Stop()
        Next
    End Sub

    ''' <summary>Selects an entity as a user pick would: the running selection receives it, else the active document's SelectSet.</summary>
    Public Sub DoSelect(Entity As Object)
        If Running.Count > 0 Then
            [Select](Entity, Nothing)
        ElseIf app.ActiveDocument IsNot Nothing Then
            app.ActiveDocument.SelectSet.Select(Entity)
        End If
    End Sub

    ''' <summary>True when the running selection takes faces and nothing else.</summary>
    Friend Function PicksOnlyFaces() As Boolean
        If Running.Count = 0 Then Return False
        Dim f = Running(Running.Count - 1).SelectEvents.Filters
        Return f.Count > 0 AndAlso f.TrueForAll(Function(x) x.ToString().StartsWith("kPartFace"))
    End Function

    Friend Sub [Select](entity As Object, modelPoint As Point)
        If Running.Count = 0 Then Throw New InvalidOperationException("No selection is running.")
        Running(Running.Count - 1).SelectEvents.Fire(entity, modelPoint, app)
    End Sub
End Class

Public Class InteractionEvents
    Private ReadOnly manager As CommandManager
    Private ReadOnly app As Application
    Public ReadOnly Property SelectEvents As SelectEvents
    Public ReadOnly Property InteractionGraphics As New InteractionGraphics
    Public Property StatusBarText As String
    Public Property Name As String
    Public Event OnTerminate()

    Friend Sub New(manager As CommandManager, app As Application)
        Me.manager = manager
        Me.app = app
        SelectEvents = New SelectEvents(app)
    End Sub

    Public Sub Start()
        If Not manager.Running.Contains(Me) Then manager.Running.Add(Me)
    End Sub

    Public Sub [Stop]()
        If manager.Running.Remove(Me) Then RaiseEvent OnTerminate()
    End Sub
End Class

Public Class InteractionGraphics
End Class

Public Class SelectEvents
    Private ReadOnly app As Application
    Friend ReadOnly Filters As New List(Of SelectionFilterEnum)
    Public Property SingleSelectEnabled As Boolean
    Public Property Enabled As Boolean = True
    Public ReadOnly Property SelectedEntities As New ObjectCollection

    Public Event OnSelect(JustSelectedEntities As ObjectsEnumerator, SelectionDevice As SelectionDeviceEnum, ModelPosition As Point, ViewPosition As Point2d, View As View)
    Public Event OnUnSelect(UnSelectedEntities As ObjectsEnumerator, SelectionDevice As SelectionDeviceEnum, ModelPosition As Point, ViewPosition As Point2d, View As View)

    Friend Sub New(app As Application)
        Me.app = app
    End Sub

    Public Sub AddSelectionFilter(filter As SelectionFilterEnum)
        Filters.Add(filter)
    End Sub

    Public Sub ClearSelectionFilter()
        Filters.Clear()
    End Sub

    Public Sub ResetSelections()
        SelectedEntities.Clear()
    End Sub

    Public Sub AddToSelectedEntities(entity As Object)
        SelectedEntities.Add(entity)
    End Sub

    Friend Sub Fire(entity As Object, modelPoint As Point, app As Application)
        If SingleSelectEnabled Then SelectedEntities.Clear()
        SelectedEntities.Add(entity)
        If modelPoint Is Nothing Then modelPoint = New Point(0, 0, 0)
        RaiseEvent OnSelect(New ObjectsEnumerator({entity}), SelectionDeviceEnum.kGraphicsWindowSelection, modelPoint, New Point2d(0, 0), app.ActiveView)
    End Sub
End Class

''' <summary>Inventor's document events; the add-in listens to OnExecute of commands.</summary>
Public Class ApplicationEvents
    Public Event OnExecute(DocumentObject As _Document, BeforeOrAfter As EventTimingEnum, Context As NameValueMap, ByRef HandlingCode As HandlingCodeEnum)
End Class

Public Class UserInputEvents
    Public Event OnLinearMarkingMenu(SelectedEntities As ObjectsEnumerator, SelectionDevice As SelectionDeviceEnum, LinearMenu As CommandControls, AdditionalInfo As NameValueMap)

    ''' <summary>The marking menu of a right-click: Inventor's own entries, then the add-ins'.</summary>
    Friend Function Raise(app As Application, entities() As Object) As CommandControls
        Dim menu As New CommandControls()
        For Each builtIn In {"AppDeleteCmd", "AppZoomallCmd"}
            Dim def As ButtonDefinition
            Try
                def = app.CommandManager.ControlDefinitions.Item(builtIn)
            Catch ex As ArgumentException
                def = app.CommandManager.ControlDefinitions.AddButtonDefinition(builtIn, builtIn, CommandTypesEnum.kQueryOnlyCmdType)
            End Try
            menu.AddButton(def)
        Next
        RaiseEvent OnLinearMarkingMenu(New ObjectsEnumerator(entities), SelectionDeviceEnum.kGraphicsWindowSelection, menu, New NameValueMap)
        Return menu
    End Function
End Class

Public Class UserInterfaceEvents
    Public Event OnResetRibbonInterface(Context As NameValueMap)
End Class

Public Class TransactionManager
    Private ReadOnly app As Application
    Friend Sub New(app As Application)
        Me.app = app
    End Sub
    ''' <summary>Transactions the add-in started, in order (recorded; the stand-in has no undo).</summary>
    Public ReadOnly Property Transactions As New List(Of Transaction)

    Public Function StartTransaction(doc As Object, name As String) As Transaction
        Dim t As New Transaction With {.DisplayName = name}
        Transactions.Add(t)
        Return t
    End Function
End Class

Public Class Transaction
    Public Property DisplayName As String
    Public Property State As String = "open"
    Public Sub [End]()
        State = "ended"
    End Sub
    Public Sub Abort()
        State = "aborted"
    End Sub
End Class

Public Class FileManager
    ''' <summary>The default template of a document type: an empty document of that type.</summary>
    Public Function GetTemplateFile(docType As DocumentTypeEnum, Optional systemOfMeasure As Object = Nothing, Optional draftingStandard As Object = Nothing, Optional subType As Object = Nothing) As String
        Select Case docType
            Case DocumentTypeEnum.kPartDocumentObject : Return "Standard.ipt"
            Case DocumentTypeEnum.kAssemblyDocumentObject : Return "Standard.iam"
            Case Else : Return "Standard.idw"
        End Select
    End Function
End Class
