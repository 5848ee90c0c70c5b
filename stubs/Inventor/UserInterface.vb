' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): command definitions and
' the ribbons. The Part and Drawing ribbons start with the built-in tabs and panels the add-in looks
' for; Item of a missing name throws, as in Inventor.

Public Class ControlDefinition
    Friend Owner As ControlDefinitions
    Public Property DisplayName As String
    Public Property InternalName As String
    Public Property Enabled As Boolean = True
    Public Property Description As String
    Public Property ToolTipText As String
    Public Property ClientId As String
    Public Property Classification As CommandTypesEnum
    Public Property StandardIcon As Object
    Public Property LargeIcon As Object

    Public Sub Delete()
        Owner.List.Remove(Me)
    End Sub
End Class

Public Class ButtonDefinition
    Inherits ControlDefinition
    Public Event OnExecute(Context As NameValueMap)

    ''' <summary>A click on the button: raises OnExecute.</summary>
    Public Sub Execute()
        RaiseEvent OnExecute(New NameValueMap)
    End Sub
End Class

Public Class ControlDefinitions
    Inherits InvList(Of ControlDefinition)

    ''' <summary>
    ''' The app argument is ignored, and the collection starts with only this one built-in
    ''' definition. Inventor's collection also holds all of its own commands, so looking up any
    ''' other built-in internal name fails in this stub.
    ''' </summary>
    Friend Sub New(app As Application)
        ' Inventor's own command that the add-in reuses on its part panel.
        AddButtonDefinition("合并", "PartCombineCmd", CommandTypesEnum.kShapeEditCmdType)
    End Sub

    Protected Overrides Function KeyOf(value As ControlDefinition) As String
        Return value.InternalName
    End Function

    Public Function AddButtonDefinition(DisplayName As String, InternalName As String, Classification As CommandTypesEnum,
                                        Optional ClientId As Object = Nothing, Optional DescriptionText As String = "",
                                        Optional ToolTipText As String = "", Optional StandardIcon As Object = Nothing,
                                        Optional LargeIcon As Object = Nothing,
                                        Optional ButtonDisplay As ButtonDisplayEnum = ButtonDisplayEnum.kDisplayTextInLearningMode) As ButtonDefinition
        For Each d In List
            If d.InternalName = InternalName Then Throw New ArgumentException("A control definition named " & InternalName & " exists already.")
        Next
        ' ButtonDisplay is accepted but not stored, whereas Inventor keeps it on the new
        ' definition.
        Dim b As New ButtonDefinition With {.Owner = Me, .DisplayName = DisplayName, .InternalName = InternalName,
            .Classification = Classification, .ClientId = CStr(ClientId), .Description = DescriptionText,
            .ToolTipText = ToolTipText, .StandardIcon = StandardIcon, .LargeIcon = LargeIcon}
        List.Add(b)
        Return b
    End Function
End Class

Public Class CommandControl
    Friend Owner As CommandControls
    Public Property ControlDefinition As ControlDefinition
    Public Property UseLargeIcon As Boolean
    Public Property ShowText As Boolean
    Public Property Visible As Boolean = True

    Public ReadOnly Property InternalName As String
        Get
            Return ControlDefinition.InternalName
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Return ControlDefinition.DisplayName
        End Get
    End Property

    Public Sub Delete()
        Owner.List.Remove(Me)
    End Sub
End Class

Public Class CommandControls
    Inherits InvList(Of CommandControl)

    Protected Overrides Function KeyOf(value As CommandControl) As String
        Return value.InternalName
    End Function

    Public Function AddButton(ButtonDefinition As ButtonDefinition, Optional UseLargeIcon As Boolean = False, Optional ShowText As Boolean = True,
                              Optional TargetControlInternalName As String = "", Optional InsertBeforeTargetControl As Boolean = False) As CommandControl
        For Each c In List
            If c.ControlDefinition Is ButtonDefinition Then Throw New ArgumentException("The control exists already.")
        Next
        Dim ctl As New CommandControl With {.Owner = Me, .ControlDefinition = ButtonDefinition, .UseLargeIcon = UseLargeIcon, .ShowText = ShowText}
        Dim at = List.Count
        If TargetControlInternalName <> "" Then
            at = List.FindIndex(Function(c) c.InternalName = TargetControlInternalName)
            If at < 0 Then Throw New ArgumentException("No control named " & TargetControlInternalName)
            If Not InsertBeforeTargetControl Then at += 1
        End If
        List.Insert(at, ctl)
        Return ctl
    End Function
End Class

Public Class UserInterfaceManager
    Public ReadOnly Property Ribbons As New Ribbons
    Public ReadOnly Property UserInterfaceEvents As New UserInterfaceEvents
End Class

Public Class Ribbons
    Inherits InvList(Of Ribbon)

    Public Sub New()
        For Each name In {"ZeroDoc", "Part", "Assembly", "Drawing"}
            List.Add(New Ribbon With {.InternalName = name})
        Next
        Item("Part").RibbonTabs.Add("三维模型", "id_TabModel", "")
        Item("Part").RibbonTabs.Item("id_TabModel").RibbonPanels.Add("修改", "id_PanelP_ModelModify", "")
        Item("Part").RibbonTabs.Item("id_TabModel").RibbonPanels.Add("转换", "id_PanelP_ConvertSheetMetal", "")
        Item("Assembly").RibbonTabs.Add("装配", "id_TabAssemble", "")
        Item("Drawing").RibbonTabs.Add("放置视图", "id_TabPlaceViews", "")
    End Sub

    Protected Overrides Function KeyOf(value As Ribbon) As String
        Return value.InternalName
    End Function
End Class

Public Class Ribbon
    Public Property InternalName As String
    Public ReadOnly Property RibbonTabs As New RibbonTabs
End Class

Public Class RibbonTabs
    Inherits InvList(Of RibbonTab)

    Protected Overrides Function KeyOf(value As RibbonTab) As String
        Return value.InternalName
    End Function

    Public Function Add(DisplayName As String, InternalName As String, ClientId As String, Optional TargetTabInternalName As String = "",
                        Optional InsertBeforeTargetTab As Boolean = False, Optional Contextual As Boolean = False) As RibbonTab
        ' ClientId, TargetTabInternalName, InsertBeforeTargetTab and Contextual are ignored, and
        ' the tab is always appended at the end. Inventor instead places the tab next to the named
        ' target tab and can make it contextual.
        If List.Exists(Function(t) t.InternalName = InternalName) Then Throw New ArgumentException("A tab named " & InternalName & " exists already.")
        Dim tab As New RibbonTab With {.DisplayName = DisplayName, .InternalName = InternalName}
        List.Add(tab)
        Return tab
    End Function
End Class

Public Class RibbonTab
    Public Property DisplayName As String
    Public Property InternalName As String
    Public Property Visible As Boolean = True
    Public ReadOnly Property RibbonPanels As New RibbonPanels
End Class

Public Class RibbonPanels
    Inherits InvList(Of RibbonPanel)

    Protected Overrides Function KeyOf(value As RibbonPanel) As String
        Return value.InternalName
    End Function

    Public Function Add(DisplayName As String, InternalName As String, ClientId As String, Optional TargetPanelInternalName As String = "",
                        Optional InsertBeforeTargetPanel As Boolean = False) As RibbonPanel
        If List.Exists(Function(p) p.InternalName = InternalName) Then Throw New ArgumentException("A panel named " & InternalName & " exists already.")
        Dim panel As New RibbonPanel With {.DisplayName = DisplayName, .InternalName = InternalName}
        Dim at = List.Count
        If TargetPanelInternalName <> "" Then
            at = List.FindIndex(Function(p) p.InternalName = TargetPanelInternalName)
            If at < 0 Then Throw New ArgumentException("No panel named " & TargetPanelInternalName)
            If Not InsertBeforeTargetPanel Then at += 1
        End If
        List.Insert(at, panel)
        Return panel
    End Function
End Class

Public Class RibbonPanel
    Public Property DisplayName As String
    Public Property InternalName As String
    Public Property Visible As Boolean = True
    Public ReadOnly Property CommandControls As New CommandControls

    Public Sub New()
    End Sub
End Class
