' Hosts the Inventor add-in. Activate creates every command button definition and subscribes to
' user-interface, application and user-input events, and on a first-time load it also places the
' buttons on panels in the assembly, part and drawing ribbons. Each button's OnExecute handler
' then opens a tool form owned by Inventor's main window or runs a drawing routine. The placement,
' rename and edit handlers first close every tool form kept in shared variables, so the new one
' starts fresh. A marking-menu handler reacts to right-clicks on occurrences whose 对象类型 user
' property contains 铜排: it adds an EditTpCmd entry to the menu and loads that part's parameters,
' scaled by 10, into shared lists for later use.
Imports Inventor
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace GarririxSM
''' <summary>
''' This is the primary AddIn Server class that implements the ApplicationAddInServer interface
''' that all Inventor AddIns are required to implement. The communication between Inventor and
''' the AddIn is via the methods on this interface.
''' </summary>
<GuidAttribute("09f536a7-f127-403d-bfe8-09cfb29b154a"), ProgIdAttribute("EVVIFEN.StandardAddInServer")>
Public Class StandardAddInServer
    Implements Inventor.ApplicationAddInServer

#Region "Member variables"

    ' Buttons.
    Private WithEvents oUserInputEvents As UserInputEvents
    ''' <summary>
    ''' Event sources are held WithEvents, so their Handles procedures attach when Activate assigns
    ''' them and detach when Deactivate sets them to Nothing. oUserInputEvents on the line above
    ''' feeds the marking-menu handler.
    ''' </summary>
    Private WithEvents m_uiEvents As UserInterfaceEvents
    Private WithEvents DocumentEvent As ApplicationEvents

    ''' <summary>
    ''' Each definition is created once in Activate and reached through its Handles-bound OnExecute.
    ''' The ribbon panels only hold controls that point at these definitions.
    ''' </summary>
    Private WithEvents PlaceMX_Button As ButtonDefinition
    Private WithEvents PlaceTP_Button As ButtonDefinition
    Private WithEvents PlaceSupport_Button As ButtonDefinition
    Private WithEvents PlaceBreakTP_Button As ButtonDefinition
    Private WithEvents RenameFile_Button As ButtonDefinition
    Private WithEvents PlaceHole_Button As ButtonDefinition
    Private WithEvents PlaceHoleGD_Button As ButtonDefinition
    Private WithEvents CreateTPDrawing_Button As ButtonDefinition
    Private WithEvents ALLPara_Button As ButtonDefinition

    Private WithEvents AutoDrawing_Button As ButtonDefinition
    Private WithEvents SetDrawing_Button As ButtonDefinition

    Private WithEvents DsnCheckAssButton As ButtonDefinition
    Private WithEvents DsnCheckPartButton As ButtonDefinition

    ''' <summary>
    ''' btnEditTp is not created in Activate. The marking-menu handler replaces it with a fresh
    ''' definition on each qualifying right-click, and reassigning a WithEvents field moves its
    ''' OnExecute handler to the new object.
    ''' </summary>
    Private WithEvents btnEditTp As ButtonDefinition
    Private WithEvents SafeDisButton As ButtonDefinition
    Private WithEvents CombineBarButton As ButtonDefinition
    Private WithEvents Draw4BarsButton As ButtonDefinition
    Private WithEvents PlaceBreakMX_Button As ButtonDefinition

    ''' <summary>
    ''' Hold the last design-check forms opened, so each design-check handler can close the previous
    ''' form before creating a replacement.
    ''' </summary>
    Public DsnAss As DsnChkAss
    Public Dsnpart As DsnChkPart
#End Region

#Region "ApplicationAddInServer Members"

    ''' <summary>
    ''' Runs on every load. Button definitions are created each time, but ribbon tabs, panels and
    ''' controls are built only when firstTime is True, so a load with firstTime False adds no
    ''' ribbon controls.
    ''' </summary>
    Public Sub Activate(ByVal addInSiteObject As Inventor.ApplicationAddInSite, ByVal firstTime As Boolean) Implements Inventor.ApplicationAddInServer.Activate

        ' This function is called by Inventor when the AddIn is loaded. The AddIn will be loaded with
        ' either AutomationAddInSite or StandardAddInSite depending on the AddInType specified.

        ' Initialize AddIn members.
        g_inventorApplication = addInSiteObject.Application

        ' Create user interface commands.
        m_uiEvents = g_inventorApplication.UserInterfaceManager.UserInterfaceEvents

        DocumentEvent = g_inventorApplication.ApplicationEvents

        ' UserInputEvents is what drives the OnLinearMarkingMenu handler that inserts the
        ' EditTpCmd entry.
        oUserInputEvents = g_inventorApplication.CommandManager.UserInputEvents

        ' Each button gets a 16x16 image, passed as the standard icon, and a larger one, passed as
        ' the large icon. Both are converted from resource bitmaps to IPictureDisp, the picture
        ' type the COM API accepts.
        Dim btnPicPlaceMX As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.FZMX)
        Dim btnPicPlaceMX2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.FZMX_16X16)
        ' Internal names such as PlaceMXCmd identify each definition, and AddInClientID ties them
        ' to this add-in.
        Dim ctrlDefs As ControlDefinitions = g_inventorApplication.CommandManager.ControlDefinitions
        'create button-1
        PlaceMX_Button = ctrlDefs.AddButtonDefinition("放置母线", "PlaceMXCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "放置母线", "放置母线", btnPicPlaceMX2, btnPicPlaceMX, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceMX_Button.Enabled = True

        Dim btnPicPlaceTP As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.FZTP)
        Dim btnPicPlaceTP2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.FZTP_16X16)
        PlaceTP_Button = ctrlDefs.AddButtonDefinition("放置铜排", "PlaceTPCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "放置铜排", "放置铜排", btnPicPlaceTP2, btnPicPlaceTP, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceTP_Button.Enabled = True

        Dim btnPicFZZJ As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.FZFZZJ)
        Dim btnPicFZZJ2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.FZFZZJ_16X16)
        PlaceSupport_Button = ctrlDefs.AddButtonDefinition("放置辅助支架", "PlaceSupportCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "放置辅助支架", "放置辅助支架", btnPicFZZJ2, btnPicFZZJ, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceSupport_Button.Enabled = True

        Dim btnPicDDTP As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.DDTP)
        Dim btnPicDDTP2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.DDTP_16X16)
        PlaceBreakTP_Button = ctrlDefs.AddButtonDefinition("打断铜排", "PlaceBreakTPCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "打断铜排", "打断铜排", btnPicDDTP2, btnPicDDTP, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceBreakTP_Button.Enabled = True

        Dim btnPicDuanKai As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.DDMX)
        Dim btnPicDuanKai2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.DDMX_16X16)
        RenameFile_Button = ctrlDefs.AddButtonDefinition("文件重命名", "RenameFileCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "文件重命名", "文件重命名", btnPicDuanKai2, btnPicDuanKai, ButtonDisplayEnum.kDisplayTextInLearningMode)
        RenameFile_Button.Enabled = True

        Dim btnPicPlaceHole As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.DK)
        Dim btnPicPlaceHole2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.DK_16X16)
        ' The same two images are reused by PlaceHoleGD_Button further down, so both hole commands
        ' show one icon.
        PlaceHole_Button = ctrlDefs.AddButtonDefinition("放置搭接孔", "PlaceHoleCmd", CommandTypesEnum.kUpdateWithReferencesCmdType, AddInClientID, "放置搭接孔", "放置搭接孔", btnPicPlaceHole2, btnPicPlaceHole, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceHole_Button.Enabled = True

        Dim btnCJGCT As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.CJGCT)
        Dim btnCJGCT2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.CJGCT_16X16)
        CreateTPDrawing_Button = ctrlDefs.AddButtonDefinition("创建工程图", "CreateTPDrawingCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "创建工程图", "创建工程图", btnCJGCT2, btnCJGCT, ButtonDisplayEnum.kDisplayTextInLearningMode)
        CreateTPDrawing_Button.Enabled = True


        Dim btnXFGCT As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.XFGCT)
        Dim btnXFGCT2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.XFGCT_16X16)
        ' AutoDrawing_Button and SetDrawing_Button are not enabled explicitly here and are placed
        ' only on the drawing ribbon.
        AutoDrawing_Button = ctrlDefs.AddButtonDefinition("修复工程图", "RepairDraw", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "修复工程图", "修复工程图", btnXFGCT2, btnXFGCT, ButtonDisplayEnum.kDisplayTextInLearningMode)

        Dim btnSZGCT As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.SZGCT)
        Dim btnSZGCT2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.SZGCT_16X16)
        SetDrawing_Button = ctrlDefs.AddButtonDefinition("设置工程图", "SetDraw", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "设置工程图", "设置工程图", btnSZGCT2, btnSZGCT, ButtonDisplayEnum.kDisplayTextInLearningMode)

        Dim btnDsnCheck As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.AISHT)
        Dim btnDsnCheck2 As stdole.IPictureDisp =
        PictureDispConverter.ToIPictureDisp(My.Resources.AISHT_16X16)

        ' The assembly and part design-check buttons share text and images but need distinct
        ' internal names, because each is a separate definition with its own OnExecute handler.
        DsnCheckAssButton = ctrlDefs.AddButtonDefinition("AI审图", "aiDesignCheckAss", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "设计检查", "设计检查", btnDsnCheck2, btnDsnCheck, ButtonDisplayEnum.kDisplayTextInLearningMode)
        DsnCheckPartButton = ctrlDefs.AddButtonDefinition("AI审图", "aiDesignCheckPart", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "设计检查", "设计检查", btnDsnCheck2, btnDsnCheck, ButtonDisplayEnum.kDisplayTextInLearningMode)

        PlaceHoleGD_Button = ctrlDefs.AddButtonDefinition("放置固定孔", "PlaceHoleGDCmd", CommandTypesEnum.kUpdateWithReferencesCmdType, AddInClientID, "放置固定孔", "放置固定孔", btnPicPlaceHole2, btnPicPlaceHole, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceHoleGD_Button.Enabled = True

        Dim btnAQJL As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.AQJL)
        Dim btnAQJL2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.AQJL_16X16)
        SafeDisButton = ctrlDefs.AddButtonDefinition("安全距离", "SafeDisCmd", CommandTypesEnum.kUpdateWithReferencesCmdType, AddInClientID, "检查安全距离", "检查安全距离", btnAQJL2, btnAQJL, ButtonDisplayEnum.kDisplayTextInLearningMode)
        SafeDisButton.Enabled = True

        Dim btnHBP As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.TPInsert)
        Dim btnHbp2 As stdole.IPictureDisp = PictureDispConverter.ToIPictureDisp(My.Resources.TPInsert_s)
        ' The TPInsert image pair is reused by the next three definitions, so the CombineBar,
        ' PlaceBreakMX, Draw4Bars and ALLPara buttons all show one icon.
        CombineBarButton = ctrlDefs.AddButtonDefinition("水平排", "ComBarCmd", CommandTypesEnum.kUpdateWithReferencesCmdType, AddInClientID, "合并水平排", "合并水平排", btnHbp2, btnHBP, ButtonDisplayEnum.kDisplayTextInLearningMode)
        CombineBarButton.Enabled = True


        PlaceBreakMX_Button = ctrlDefs.AddButtonDefinition("打断母线", "PlaceBreakMXCmd", CommandTypesEnum.kShapeEditCmdType, AddInClientID, "打断母线", "打断母线", btnHbp2, btnHBP, ButtonDisplayEnum.kDisplayTextInLearningMode)
        PlaceBreakMX_Button.Enabled = True

        Draw4BarsButton = ctrlDefs.AddButtonDefinition("水平排出图", "Drw4BarCmd", CommandTypesEnum.kUpdateWithReferencesCmdType, AddInClientID, "水平排工程图", "水平排工程图", btnHbp2, btnHBP, ButtonDisplayEnum.kDisplayTextInLearningMode)
        Draw4BarsButton.Enabled = True

        ALLPara_Button = ctrlDefs.AddButtonDefinition("全局参数", "ALLPrar", CommandTypesEnum.kUpdateWithReferencesCmdType, AddInClientID, "设置全局参数", "设置全局参数", btnHbp2, btnHBP, ButtonDisplayEnum.kDisplayTextInLearningMode)
        SafeDisButton.Enabled = True

        Dim oUI As UserInterfaceManager
        oUI = g_inventorApplication.UserInterfaceManager

        ' 'If firstTime parameter is True then Inventor has just been launched
        ' 'If firstTime parameter is False then the AddIn has been loaded after Inventor was launched
        If firstTime = True Then
            ' 'Code written here executes after Inventor Launch
            ' 'NOTE: Inventor Environment events should not be used here eg ApplicationEvents_StartupCompleted
            ' 'Event stucture is fully loaded at this stage

            ' 'Code added here will run after Inventor is Started
            AddToUserInterface()

            Dim oRibbons As Ribbons = oUI.Ribbons

            Dim oRibbon As Ribbon

            oRibbon = oRibbons.Item("Assembly")

            ' The add-in tab and both panels are looked up by internal name first and created only
            ' when the lookup throws. A tab or panel left from earlier is therefore reused instead
            ' of duplicated.
            Dim oTab1 As RibbonTab
            Try
                oTab1 = oRibbon.RibbonTabs.Item("EVVIFENTools")
            Catch ex As Exception
                oTab1 = oRibbon.RibbonTabs.Add("星河工具", "EVVIFENTools", "id_EVVIFENTools", "", False, False)
            End Try

            Dim oPanel1 As RibbonPanel
            Dim oPanel2 As RibbonPanel
            Try
                oPanel1 = oTab1.RibbonPanels.Item("TPGen")
                ' A panel that is found may have been hidden, so it is made visible again.
                oPanel1.Visible = True
            Catch ex As Exception
                oPanel1 = oTab1.RibbonPanels.Add("铜排", "TPGen", "id_TP", "", False)
            End Try

            Try
                oPanel2 = oTab1.RibbonPanels.Item("AICheck")
                oPanel2.Visible = True
            Catch ex As Exception
                oPanel2 = oTab1.RibbonPanels.Add("AI检查", "AICheck", "id_AICheck", "", False)
            End Try

            ' Each AddButton sits in its own Try with an empty Catch, so one failed add does not
            ' stop the rest. The order of these blocks is the order the controls appear on the
            ' TPGen panel, starting with the global-parameter button.
            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(ALLPara_Button)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(PlaceSupport_Button)
            Catch ex As Exception

            End Try


            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(PlaceMX_Button)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(PlaceTP_Button)
            Catch ex As Exception

            End Try


            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(PlaceHole_Button)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(PlaceHoleGD_Button)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(PlaceBreakTP_Button)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(RenameFile_Button)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl As CommandControl
                oNewControl = oPanel1.CommandControls.AddButton(CreateTPDrawing_Button)
            Catch ex As Exception

            End Try

            ' The AICheck panel gets only the assembly design check and the safe-distance button.
            ' The part design check goes to the part ribbon below.
            Try
                Dim oNewControl1 As CommandControl
                oNewControl1 = oPanel2.CommandControls.AddButton(DsnCheckAssButton)
            Catch ex As Exception

            End Try
            Try
                Dim oNewControl2 As CommandControl
                oNewControl2 = oPanel2.CommandControls.AddButton(SafeDisButton)

            Catch ex As Exception

            End Try

            Dim oRibbon2 As Ribbon

            oRibbon2 = oRibbons.Item("Part")

            Dim oTab2 As RibbonTab
            oTab2 = oRibbon2.RibbonTabs.Item("id_TabModel")

            Dim oPanel3 As RibbonPanel
            ' Unlike the assembly tab, the built-in model tab is looked up without a fallback. The
            ' new panel is inserted next to the panel named id_PanelP_ConvertSheetMetal instead of
            ' being appended.
            oPanel3 = oTab2.RibbonPanels.Add("JSTTools", "AIcheck", AddInClientID, "id_PanelP_ConvertSheetMetal", True)

            Try
                Dim oNewControl1 As CommandControl
                oNewControl1 = oPanel3.CommandControls.AddButton(DsnCheckPartButton)
            Catch ex As Exception

            End Try

            Try
                Dim oNewControl1 As CommandControl
                oNewControl1 = oPanel3.CommandControls.AddButton(CombineBarButton)

            Catch ex As Exception

            End Try

            Try
                Dim oNewControl1 As CommandControl
                oNewControl1 = oPanel3.CommandControls.AddButton(PlaceBreakMX_Button)

            Catch ex As Exception

            End Try

            Try
                Dim oNewControl1 As CommandControl
                oNewControl1 = oPanel3.CommandControls.AddButton(Draw4BarsButton)

            Catch ex As Exception

            End Try

            Try
                ' This reuses a built-in command. The control PartCombineCmd is found on panel
                ' id_PanelP_ModelModify, and its ControlDefinition is added to this panel as well.
                ' If either lookup fails, the panel simply lacks it.
                Dim oPanel As RibbonPanel = oTab2.RibbonPanels.Item("id_PanelP_ModelModify")
                Dim oButton As ButtonDefinition = oPanel.CommandControls.Item("PartCombineCmd").ControlDefinition
                Dim oNewControl1 As CommandControl
                oNewControl1 = oPanel3.CommandControls.AddButton(oButton)
            Catch ex As Exception

            End Try

            Dim oRibbon3 As Ribbon
            oRibbon3 = g_inventorApplication.UserInterfaceManager.Ribbons.Item("Drawing")
            Dim oTab3 As RibbonTab
            oTab3 = oRibbon3.RibbonTabs.Item("id_TabPlaceViews")
            Dim oPanel4 As RibbonPanel
            ' Both drawing buttons go into a new panel on the place-views tab. These calls have no
            ' Try, unlike the controls above.
            oPanel4 = oTab3.RibbonPanels.Add("Sample", "MysSample", AddInClientID)

            Dim oNewControl3, oNewControl4 As CommandControl
            oNewControl3 = oPanel4.CommandControls.AddButton(AutoDrawing_Button)
            oNewControl4 = oPanel4.CommandControls.AddButton(SetDrawing_Button)


        End If

    End Sub

    ''' <summary>
    ''' Setting the WithEvents fields to Nothing unhooks their Handles procedures, so no UI,
    ''' application or user-input event reaches this object after unload. The button definition
    ''' fields are left as they are.
    ''' </summary>
    Public Sub Deactivate() Implements Inventor.ApplicationAddInServer.Deactivate

        ' This function is called by Inventor when the AddIn is unloaded. The AddIn will be
        ' unloaded either manually by the user or when the Inventor session is terminated

        ' Release objects.
        m_uiEvents = Nothing
        oUserInputEvents = Nothing
        DocumentEvent = Nothing
        g_inventorApplication = Nothing

        ' Forcing a collection and waiting for finalizers releases the COM wrappers just set to
        ' Nothing, so the add-in holds no references into Inventor but its button definitions.
        System.GC.Collect()
        System.GC.WaitForPendingFinalizers()

    End Sub

    Public ReadOnly Property Automation() As Object Implements Inventor.ApplicationAddInServer.Automation

        ' This property is provided to allow the AddIn to expose an API of its own to other 
        ' programs. Typically, this  would be done by implementing the AddIn's API
        ' interface in a class and returning that class object through this property.

        Get
            Return Nothing
        End Get
    End Property

    Public Sub ExecuteCommand(ByVal commandID As Integer) Implements Inventor.ApplicationAddInServer.ExecuteCommand

        ' Note:this method is now obsolete, you should use the 
        ' ControlDefinition functionality for implementing commands.

        ' This method is not used in this Sample AddIn. 


    End Sub
#End Region

#Region "User interface definition"

    Private Sub AddToUserInterface()
    End Sub

    Private Sub m_uiEvents_OnResetRibbonInterface(Context As NameValueMap) Handles m_uiEvents.OnResetRibbonInterface
        'Recreate the user interface changes
        AddToUserInterface()
    End Sub

#End Region

#Region "User interface events"


    ' Sub where the event is implemented
    Private Sub DocumentEvent_OnExecute(DocumentObject As Inventor._Document, BeforeOrAfter As Inventor.EventTimingEnum, Context As Inventor.NameValueMap, ByRef HandlingCode As Inventor.HandlingCodeEnum) Handles DocumentEvent.OnExecute
        If BeforeOrAfter = EventTimingEnum.kBefore Then
        End If

    End Sub

    ''' <summary>
    ''' Runs when Inventor builds the linear right-click menu. Only the first selected entity is
    ''' examined, and only when it is an unsuppressed ComponentOccurrence. An empty selection or any
    ''' other entity type leaves the menu untouched.
    ''' </summary>
    Private Sub oUserInputEvents_OnLinearMarkingMenu(SelectedEntities As ObjectsEnumerator, SelectionDevice As SelectionDeviceEnum, LinearMenu As CommandControls, AdditionalInfo As NameValueMap) Handles oUserInputEvents.OnLinearMarkingMenu
        Select Case SelectedEntities.Count
            Case >= 1
                If TypeOf SelectedEntities.Item(1) Is ComponentOccurrence Then
                    Dim Occ As ComponentOccurrence = SelectedEntities.Item(1)
                    If Occ.Suppressed Then
                        Exit Sub
                    End If
                    ' The property is read from the referenced part document, not from the
                    ' occurrence, so every occurrence of the same file gives the same answer.
                    Dim Doc As Document = SelectedEntities.Item(1).definition.document
                    Dim IsTP As Boolean = False
                    Dim oPropSet As PropertySet = Doc.PropertySets.Item("Inventor User Defined Properties")
                    ' A missing 对象类型 property, a Nothing value or any other read failure falls
                    ' into the Catch and counts as not 铜排. Contains matches 铜排 anywhere in the
                    ' value, so longer values that include it qualify too.
                    Try
                        Dim sObjectType As String = oPropSet("对象类型").Value.ToString

                        If sObjectType.Contains("铜排") Then
                            IsTP = True
                        End If
                    Catch
                        IsTP = False
                    End Try
                    If IsTP Then
                        ' selOcc keeps the occurrence in shared state, so code that runs after the
                        ' menu closes can reach it.
                        selOcc = SelectedEntities.Item(1)
                        ' A fresh EditTpCmd definition is made for every menu, after
                        ' RemoveExistCommand and RemoveExistItem are called with that name for the
                        ' definition and the menu entry. Because btnEditTp is WithEvents,
                        ' reassigning it rebinds btnEditTP_OnExecute to the new definition.
                        RemoveExistCommand("EditTpCmd")
                        btnEditTp = g_inventorApplication.CommandManager.ControlDefinitions.AddButtonDefinition("编辑铜排", "EditTpCmd", CommandTypesEnum.kUpdateWithReferencesCmdType)
                        RemoveExistItem(LinearMenu, "EditTpCmd")
                        ' The entry is added with a large icon and text, positioned against the
                        ' built-in AppDeleteCmd entry of the menu.
                        LinearMenu.AddButton(btnEditTp, True, True, "AppDeleteCmd", True)
                        ' tpXingHao is read right after this call and chooses which parameter
                        ' names to load. Codes 51 and 52 use the same list, and any code not
                        ' listed leaves lisParamName empty.
                        GetTpXingHao(SelectedEntities.Item(1))
                        lisParamName = New ArrayList
                        Select Case tpXingHao
                            Case 1
                                lisParamName = GetParamLis("Length")
                            Case 2
                                lisParamName = GetParamLis("Length;Height")
                            Case 3
                                lisParamName = GetParamLis("Length1;Height;Length")
                            Case 4
                                lisParamName = GetParamLis("Length1;Height;Length;Length2")
                            Case 51
                                lisParamName = GetParamLis("Length4;Length1;Length2;Length;Height")
                            Case 52
                                lisParamName = GetParamLis("Length4;Length1;Length2;Length;Height")
                            Case 6
                                lisParamName = GetParamLis("Length4;Length1;Length;Height")
                            Case 7
                                lisParamName = GetParamLis("Height;Length;Height2")

                        End Select
                        ' With an empty name list, the value list is not rebuilt, so lisParamValue
                        ' keeps whatever an earlier selection stored there.
                        If lisParamName.Count > 0 Then
                            lisParamValue = New ArrayList
                            ' Values are multiplied by 10, which turns Inventor's internal
                            ' centimetres into millimetres; for example, a Length of 12.5 becomes
                            ' 125. The list order matches the name order given to GetParamLis.
                            Dim compdef As PartComponentDefinition = SelectedEntities.Item(1).definition

                            If tpXingHao <> 7 Then
                                For iNum As Integer = 0 To lisParamName.Count - 1
                                    lisParamValue.Add(compdef.Parameters(lisParamName(iNum)).Value * 10)
                                Next
                            Else
                                ' Type 7 stores its last parameter, Height2, as its difference
                                ' from the first, Height. With Height 5, Length 20 and Height2 8
                                ' (cm), the list becomes 50, 200 and 80 − 50 = 30.
                                For iNum As Integer = 0 To lisParamName.Count - 1
                                    If iNum < lisParamName.Count - 1 Then

                                        lisParamValue.Add(compdef.Parameters(lisParamName(iNum)).Value * 10)
                                    Else
                                        lisParamValue.Add(compdef.Parameters(lisParamName(iNum)).Value * 10 - compdef.Parameters(lisParamName(0)).Value * 10)
                                    End If
                                Next
                            End If

                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Closes every tool form held in the shared variables, including an edit form already open,
    ''' then opens a new frmEditTP only in an assembly document. In any other document the forms are
    ''' still closed and nothing opens.
    ''' </summary>
    Private Sub btnEditTP_OnExecute(Context As NameValueMap) Handles btnEditTp.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmEditTpParam = New frmEditTP
            ' The WindowWrapper around Inventor's main window handle is passed as owner, so the
            ' modeless form stays above Inventor's window.
            frmEditTpParam.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub

    ''' <summary>
    ''' Uses the same close-all-then-open pattern as the edit command, so opening one placement tool
    ''' closes any other tool left open by these handlers.
    ''' </summary>
    Private Sub PlaceMX_OnExecute(Context As NameValueMap) Handles PlaceMX_Button.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmPlaceMX = New PlaceMX
            frmPlaceMX.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If


    End Sub
    ''' <summary>
    ''' Same pattern, opening PlaceTP in an assembly document.
    ''' </summary>
    Private Sub PlaceTP_OnExecute(Context As NameValueMap) Handles PlaceTP_Button.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmPlaceTP = New PlaceTP
            frmPlaceTP.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub
    ''' <summary>
    ''' Unlike the other placement handlers, this one checks the document type before closing
    ''' anything. Clicking it outside an assembly leaves open forms as they are.
    ''' </summary>
    Private Sub PlaceSupport_OnExecute(Context As NameValueMap) Handles PlaceSupport_Button.OnExecute
        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            If IsNothing(frmEditTpParam) = False Then
                frmEditTpParam.Close()
            End If
            If IsNothing(frmPlaceMX) = False Then
                frmPlaceMX.Close()
            End If
            If IsNothing(frmPlaceTP) = False Then
                frmPlaceTP.Close()
            End If
            If IsNothing(frmPlaceHole) = False Then
                frmPlaceHole.Close()
            End If
            If IsNothing(frmPlaceHoleGD) = False Then
                frmPlaceHoleGD.Close()
            End If
            If IsNothing(frmPlaceBreakTP) = False Then
                frmPlaceBreakTP.Close()
            End If
            If IsNothing(frmPlaceSupport) = False Then
                frmPlaceSupport.Close()
            End If

            If IsNothing(frmRenameFile) = False Then
                frmRenameFile.Close()
            End If

            If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                frmPlaceSupport = New PlaceSupport
                frmPlaceSupport.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does not close other forms or an earlier frmALLPara. Each click creates a new AutoDesign and
    ''' hands it the active assembly through oAsDOc before Show, so the document is set when the
    ''' form loads.
    ''' </summary>
    Private Sub ALLPara_OnExecute(Context As NameValueMap) Handles ALLPara_Button.OnExecute
        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmALLPara = New AutoDesign
            frmALLPara.oAsDOc = g_inventorApplication.ActiveDocument
            frmALLPara.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub

    ''' <summary>
    ''' Passes whatever document is active, with no type check, to RepairDrawing on a new
    ''' AutoDrawing instance.
    ''' </summary>
    Private Sub AutoDrawing_Button_OnExecute(Context As NameValueMap) Handles AutoDrawing_Button.OnExecute
        Dim autoDraw As New AutoDrawing
        autoDraw.RepairDrawing(g_inventorApplication.ActiveDocument)
    End Sub

    ''' <summary>
    ''' Closes the previous part-check form, stamps the active document, then opens a new
    ''' DsnChkPart. Unlike the placement handlers, it checks no document type.
    ''' </summary>
    Private Sub DsnCheckPButton_OnExecute(Context As NameValueMap) Handles DsnCheckPartButton.OnExecute
        If IsNothing(Dsnpart) = False Then
            Dsnpart.Close()
        End If
        Try
            ' Add fails when 2Time already exists, and the Catch then overwrites its value. Either
            ' way, 2Time ends up holding DateString, a space, TimeString and 来自Ai助手.
            g_inventorApplication.ActiveDocument.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Add(DateString & " " & TimeString & "来自Ai助手", "2Time")
        Catch ex As Exception
            g_inventorApplication.ActiveDocument.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = DateString & " " & TimeString & "来自Ai助手"
        End Try
        Try
            ' PropertySets.Add throws when _设计检查 already exists, so the empty _合规性检查 property is
            ' created only together with a new set. The error is swallowed.
            g_inventorApplication.ActiveDocument.PropertySets.Add("_设计检查").Add("", "_合规性检查")
        Catch ex As Exception

        End Try
        Dsnpart = New DsnChkPart
        Dsnpart.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
    End Sub

    ''' <summary>
    ''' Assembly counterpart of the part check. It writes the same 2Time stamp, then the _设计检查 set
    ''' and its properties, then opens a new DsnChkAss in place of the previous one.
    ''' </summary>
    Private Sub DsnCheckAButton_OnExecute(Context As NameValueMap) Handles DsnCheckAssButton.OnExecute
        If IsNothing(DsnAss) = False Then
            DsnAss.Close()
        End If
        Try
            g_inventorApplication.ActiveDocument.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Add(DateString & " " & TimeString & "来自Ai助手", "2Time")
        Catch ex As Exception
            g_inventorApplication.ActiveDocument.PropertySets.Item("{D5CDD505-2E9C-101B-9397-08002B2CF9AE}").Item("2Time").Value = DateString & " " & TimeString & "来自Ai助手"
        End Try
        Try
            ' This follows the same pattern as the part check: the set and its property are
            ' created only if the set is new. _合规性检查 is then added to the set, new or not,
            ' unless it is there already.
            g_inventorApplication.ActiveDocument.PropertySets.Add("_设计检查").Add("", "_干涉分析")
        Catch ex As Exception

        End Try
        Try
            g_inventorApplication.ActiveDocument.PropertySets.Item("_设计检查").Add("", "_合规性检查")
        Catch ex As Exception

        End Try
        DsnAss = New DsnChkAss

        DsnAss.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))

    End Sub


    ''' <summary>
    ''' The CombineBar, Draw4Bars, SafeDistance and SetDrawingViews handlers create a form per click
    ''' and keep it only in a local. Nothing here closes those forms, so several copies can be open
    ''' together.
    ''' </summary>
    Private Sub CombineBarButton_OnExecute(Context As NameValueMap) Handles CombineBarButton.OnExecute
        Dim frmCombineBar As New CombineBar
        frmCombineBar.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
    End Sub

    Private Sub Draw4BarsButton_OnExecute(Context As NameValueMap) Handles Draw4BarsButton.OnExecute
        Dim frmDrw4Bar As New Draw4Bars
        frmDrw4Bar.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
    End Sub

    Private Sub PlaceBreakMX_OnExecute(Context As NameValueMap) Handles PlaceBreakMX_Button.OnExecute
        ' Opens SplitBars only when a part document is active, which matches the button's place on
        ' the part ribbon.
        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
            Dim frmDMX As New SplitBars
            frmDMX.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub

    Private Sub SafeDisButton_OnExecute(Context As NameValueMap) Handles SafeDisButton.OnExecute
        Dim frmSd As New SafeDistance
        frmSd.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
    End Sub


    Private Sub SetDrawing_Button_OnExecute(Context As NameValueMap) Handles SetDrawing_Button.OnExecute
        Dim frmDrw As New SetDrawingViews
        frmDrw.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
    End Sub

    ''' <summary>
    ''' Same close-all-then-open pattern, opening PlaceHole in an assembly document.
    ''' </summary>
    Private Sub PlaceHole_OnExecute(Context As NameValueMap) Handles PlaceHole_Button.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmPlaceHole = New PlaceHole
            frmPlaceHole.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub
    Private Sub PlaceHoleGD_OnExecute(Context As NameValueMap) Handles PlaceHoleGD_Button.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            ' frmPlaceHoleGD names both the shared variable and the form class. After New it
            ' resolves to the class, so a new instance is assigned to the variable.
            frmPlaceHoleGD = New frmPlaceHoleGD
            frmPlaceHoleGD.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub

    ''' <summary>
    ''' Same close-all-then-open pattern, opening PlaceBreak in an assembly document.
    ''' </summary>
    Private Sub PlaceBreakTP_OnExecute(Context As NameValueMap) Handles PlaceBreakTP_Button.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmPlaceBreakTP = New PlaceBreak
            frmPlaceBreakTP.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub
    ''' <summary>
    ''' Same close-all-then-open pattern, opening RenameTpFile in an assembly document.
    ''' </summary>
    Private Sub RenameTpFile_OnExecute(Context As NameValueMap) Handles RenameFile_Button.OnExecute
        If IsNothing(frmEditTpParam) = False Then
            frmEditTpParam.Close()
        End If
        If IsNothing(frmPlaceMX) = False Then
            frmPlaceMX.Close()
        End If
        If IsNothing(frmPlaceTP) = False Then
            frmPlaceTP.Close()
        End If
        If IsNothing(frmPlaceHole) = False Then
            frmPlaceHole.Close()
        End If
        If IsNothing(frmPlaceHoleGD) = False Then
            frmPlaceHoleGD.Close()
        End If
        If IsNothing(frmPlaceBreakTP) = False Then
            frmPlaceBreakTP.Close()
        End If
        If IsNothing(frmPlaceSupport) = False Then
            frmPlaceSupport.Close()
        End If

        If IsNothing(frmRenameFile) = False Then
            frmRenameFile.Close()
        End If

        If g_inventorApplication.ActiveDocument.DocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
            frmRenameFile = New RenameTpFile
            frmRenameFile.Show(New WindowWrapper(g_inventorApplication.MainFrameHWND))
        End If
    End Sub

    Private Sub CreateTPDrawing_OnExecute(Context As NameValueMap) Handles CreateTPDrawing_Button.OnExecute
        Dim autoDraw As New AutoDrawing
        Dim iNum As Integer
        ' CreateAllDrawing returns the number of drawings made, and that number is shown in the
        ' message box. This handler neither closes forms nor checks the active document type.
        iNum = autoDraw.CreateAllDrawing()
        MsgBox("创建完成" & iNum & "张工程图")
    End Sub
#End Region

End Class
End Namespace
