' A form that places a support part into the active Inventor assembly, either as a 母线夹 with an
' optional N排 part, or as a clamp constrained to a copper bar that the user picks in the model. On
' load it fills the type lists from a style text file, creates two highlight sets and starts an
' interaction whose select events stay live until the form closes. The two selection buttons set
' which pick OnSelect accepts next. OK copies the chosen part files beside the assembly, places
' and constrains them inside one transaction, and closes the form; closing always stops the
' interaction and clears highlights.
Imports Inventor
Imports System.Data.OleDb
Imports System.Math
Imports System.IO
Public Class PlaceSupport
    ''' <summary>
    ''' Declared WithEvents so that the OnSelect handler below is attached to the interaction's
    ''' SelectEvents once it is assigned in Load.
    ''' </summary>
    Private WithEvents oInteraction As InteractionEvents

    Private WithEvents oSelect As SelectEvents
    ''' <summary>
    ''' Picked bar face and its reference edge; both stay Nothing until picked, and OK refuses the
    ''' bar clamp unless both are set.
    ''' </summary>
    Dim faceTP As Face
    Dim faceTpPt As Point
    Dim edgeTP As Edge

    ''' <summary>
    ''' Pick-mode flags: both start at 0, so picks are ignored until a selection button is clicked,
    ''' and each button sets its own flag to 1 and the other to 0.
    ''' </summary>
    Dim stateTpFace As Integer = 0
    Dim stateReference As Integer = 0

    ''' <summary>
    ''' oHL marks the face in oBlue and oHL1 marks the edge in oGreen.
    ''' </summary>
    Dim oHL As HighlightSet
    Dim oHL1 As HighlightSet
    Dim oBlue As Color
    Dim oGreen As Color

    ''' <summary>
    ''' Folder holding the style text file, the rule workbook and the part files that get copied
    ''' next to the assembly.
    ''' </summary>
    Private WholePath As String = "D:\BELRIZO-File\Inventor\files\Support\母线夹\"
    Private Sub PlaceSupport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Changing the index from its initial -1 fires SelectedIndexChanged, which disables the
        ' pick buttons for index 0.
        cbxSupportPart.SelectedIndex = 0
        '从母线夹型号规则txt中获取型号
        Dim mxjStyle As ArrayList = ReadTpStyleTxt(WholePath & "MXJ_Style.txt")
        For i = 0 To mxjStyle.Count - 1
            ' Entries containing "N排" go to the N-row list and all others go to the main list; the
            ' main list needs at least one entry, or selecting index 0 below fails.
            If mxjStyle(i).ToString.Contains("N排") = False Then
                cbxMxjType.Items.Add(mxjStyle(i))
            Else
                cbxNpType.Items.Add(mxjStyle(i))
            End If
        Next
        ' "无" is always added last, and OK relies on it being the final index to mean no N-row
        ' part.
        cbxNpType.Items.Add("无")
        cbxMxjType.SelectedIndex = 0
        cbxNpType.SelectedIndex = 0
        oHL = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oBlue = g_inventorApplication.TransientObjects.CreateColor(141, 190, 66, 1)
        oHL1 = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oGreen = g_inventorApplication.TransientObjects.CreateColor(222, 194, 191, 1)
        oInteraction = g_inventorApplication.CommandManager.CreateInteractionEvents
        ' SelectEvents is taken from the interaction before Start so that single-click picks reach
        ' OnSelect.
        oSelect = oInteraction.SelectEvents
        oSelect.SingleSelectEnabled = True
        oInteraction.Start()
    End Sub

    Private Sub btnTpFace_Click(sender As Object, e As EventArgs) Handles btnTpFace.Click
        btnTpFace.FlatStyle = FlatStyle.Flat
        btnTpFace.BackgroundImage = My.Resources.Selection1
        btnReference.FlatStyle = FlatStyle.Standard
        btnReference.BackgroundImage = My.Resources.Selection1
        ' A new face invalidates the edge, because the edge is derived from the face, so both
        ' picks and both highlights are cleared.
        oHL.Clear()
        faceTP = Nothing
        oHL1.Clear()
        edgeTP = Nothing
        EnableSelection()
        oInteraction.StatusBarText = "请选择铜排面..."
        stateTpFace = 1
        stateReference = 0
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
    End Sub

    Private Sub btnReference_Click(sender As Object, e As EventArgs) Handles btnReference.Click
        btnReference.FlatStyle = FlatStyle.Flat
        btnReference.BackgroundImage = My.Resources.Selection1
        ' Only the edge is reset here; the picked face and its highlight are kept.
        oHL1.Clear()
        edgeTP = Nothing
        btnTpFace.FlatStyle = FlatStyle.Standard
        EnableSelection()
        oInteraction.StatusBarText = "请选择铜排宽度方向的边..."
        stateReference = 1
        stateTpFace = 0
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartEdgeLinearFilter)
    End Sub

    Private Sub cbxSupportPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxSupportPart.SelectedIndexChanged
        If cbxSupportPart.SelectedIndex = 0 Then
            btnTpFace.Enabled = False
            btnTpFace.BackgroundImage = Nothing
            btnReference.Enabled = False
            btnReference.BackgroundImage = Nothing
            tbOffset.Enabled = False
        Else
            btnTpFace.Enabled = True
            btnTpFace.BackgroundImage = My.Resources.Selection1
            btnReference.Enabled = True
            btnReference.BackgroundImage = My.Resources.Selection1
            tbOffset.Enabled = True
        End If
    End Sub
    '交互选择事件
    Private Sub oSelect_OnSelect(ByVal JustSelectedEntities As ObjectsEnumerator, ByVal SelectionDevice As SelectionDeviceEnum, _
                                 ByVal ModelPosition As Point, ByVal ViewPosition As Point2d, ByVal View As View) Handles oSelect.OnSelect
        '如果选择了一个或多个，则设置选择的实体。 
        If JustSelectedEntities.Count > 0 Then
            ' Inventor collections are 1-based, so indexing by Count takes the most recent entity.
            Dim currentObj As Object = JustSelectedEntities(JustSelectedEntities.Count)

            ' A pick is taken only in face mode, only if it is a Face and only if it differs from
            ' the current face.
            If stateTpFace = 1 And Not currentObj.Equals(faceTP) And TypeOf JustSelectedEntities(JustSelectedEntities.Count) Is Face Then '如果第一个参数已选择
                faceTP = currentObj

                '高亮选择对象
                oHL.AddItem(faceTP)
                btnTpFace.FlatStyle = FlatStyle.Standard
                btnTpFace.BackgroundImage = My.Resources.Selection2_4
                oHL.Color = oBlue
                '计算后选择铜排面最近的边线为参考
                faceTpPt = ModelPosition
                ' The edge is chosen from the click position on the face, so the user can skip the
                ' reference button when that edge fits.
                Dim edgemini As Edge = GetMiniEdgeClosePt(faceTP, faceTpPt)
                If edgemini IsNot Nothing Then
                    edgeTP = edgemini

                    oHL1.AddItem(edgeTP)
                    btnReference.FlatStyle = FlatStyle.Standard
                    btnReference.BackgroundImage = My.Resources.Selection2_2
                    oHL1.Color = oGreen
                End If
            ElseIf stateReference = 1 And Not currentObj.Equals(edgeTP) And TypeOf JustSelectedEntities(JustSelectedEntities.Count) Is Edge Then
                edgeTP = currentObj

                '高亮选择对象
                oHL1.AddItem(edgeTP)
                btnReference.FlatStyle = FlatStyle.Standard
                btnReference.BackgroundImage = My.Resources.Selection2_2
                oHL1.Color = oGreen
            End If

        End If

    End Sub
    '启用交互选择
    Private Sub EnableSelection()
        ' Clears the set, then re-adds whatever is already picked, so the earlier picks stay
        ' selected when switching modes.
        oSelect.ResetSelections()   '开始前清除所选择的内容

        If faceTP IsNot Nothing Then                                      '如果第一个已经选择，则
            oSelect.AddToSelectedEntities(faceTP)                      '添加到已选择的集合中
        End If
        If edgeTP IsNot Nothing Then                                      '如果第二个已经选择，则
            oSelect.AddToSelectedEntities(edgeTP)                      '添加到已选择的集合中
        End If

        oSelect.Enabled = True                                             '初始化选择
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim oTransMana As TransactionManager
        Dim oTrans As Transaction

        'Get a reference to the TransactionManager object.                                                          
        oTransMana = g_inventorApplication.TransactionManager

        '' Start the transaction. 
        oTrans = oTransMana.StartTransaction(g_inventorApplication.ActiveDocument, "放置母线夹")

        ' On a failure, what was placed so far is undone and the error is passed on to be shown.
        Try
            If cbxSupportPart.SelectedIndex = 0 Then '母线夹
                Dim oAsmDoc As AssemblyDocument = g_inventorApplication.ActiveDocument
                ' The parent of the assembly file's path is its folder, and that folder receives
                ' the copied part files.
                Dim AsmDir As DirectoryInfo = New DirectoryInfo(oAsmDoc.FullFileName)
                Dim mxjPath As String = WholePath & cbxMxjType.SelectedItem.ToString & ".ipt"    '原装母线夹路径
                Dim mxjPathLoc As String = AsmDir.Parent.FullName & "\" & cbxMxjType.SelectedItem.ToString & ".ipt" '程序运行时母线夹本地路径
                ' An existing local copy is reused and is not overwritten by the library file.
                If System.IO.File.Exists(mxjPathLoc) = False Then
                    System.IO.File.Copy(mxjPath, mxjPathLoc)
                End If
                Dim npPath As String = ""
                Dim npPathLoc As String = ""
                ' Any index before the trailing "无" picks an N-row file; for example, with items
                ' A, B, 无, indexes 0 and 1 copy a file, while index 2 leaves npPath empty.
                If cbxNpType.SelectedIndex < cbxNpType.Items.Count - 1 Then       '单排线夹 
                    npPath = WholePath & cbxNpType.SelectedItem.ToString & ".ipt"    '原装N排线夹路径
                    npPathLoc = AsmDir.Parent.FullName & "\" & cbxNpType.SelectedItem.ToString & ".ipt" '程序运行时N排线夹本地路径
                    If System.IO.File.Exists(npPathLoc) = False Then
                        System.IO.File.Copy(npPath, npPathLoc)
                    End If
                End If

                ' The type key is the last dash-separated segment of the item name; for example,
                ' "A-B-C" gives "C".
                Dim mxjArray() As String = cbxMxjType.SelectedItem.ToString.Split("-"c)
                Dim mxjType As String = mxjArray(mxjArray.Length - 1)
                Dim constraintValue As ArrayList
                ' The non-empty npPath decides whether the workbook is read with the N-row flag
                ' set to True.
                If npPath <> "" Then
                    constraintValue = ReadExcelValue(WholePath & "BELRIZO-Rule.xlsx", "母线夹", mxjType, True)

                Else
                    constraintValue = ReadExcelValue(WholePath & "BELRIZO-Rule.xlsx", "母线夹", mxjType, False)
                End If
                ' npPathLoc is still "" when "无" was chosen.
                Call PlaceMXJ(oAsmDoc.ComponentDefinition, mxjPathLoc, npPathLoc, constraintValue)
            Else '铜排线夹
                ' Without a bar face and its reference edge nothing is placed.
                If faceTP Is Nothing Or edgeTP Is Nothing Then
                    MessageBox.Show("基于您的选择，放置辅助支架可能存在问题，请检查后确认是否重新放置!", "放置辅助支架")
                    ' The transaction is aborted and the method returns here, so the End call
                    ' after the Try is never reached on this path.
                    oTrans.Abort()
                    Me.Close()
                    Return
                End If
                Dim oAsmDoc As AssemblyDocument = g_inventorApplication.ActiveDocument
                Dim AsmDir As DirectoryInfo = New DirectoryInfo(oAsmDoc.FullFileName)
                Dim mxjPath As String = WholePath & cbxMxjType.SelectedItem.ToString & ".ipt"
                Dim mxjPathLoc As String = AsmDir.Parent.FullName & "\" & cbxMxjType.SelectedItem.ToString & ".ipt"
                If System.IO.File.Exists(mxjPathLoc) = False Then
                    System.IO.File.Copy(mxjPath, mxjPathLoc)
                End If
                ' The clamp sits on the picked bar face, 距离 (mm) in from the face on the other side of
                ' the reference edge; that face's normal points out of the bar, hence the negative offset.
                Dim oOcc As ComponentOccurrence = AddComponentPos(mxjPathLoc, 0, g_inventorApplication.TransientGeometry.CreatePoint(0, 0, 0))
                AddConstraint(faceTP, GetObjForConstraint(oOcc, "WP_Bottom", "工作面"), "Flush", 0)
                ' The faces beside the picked one come from GetTopFace, as in 放置铜排.
                Dim oBar As ComponentOccurrence = faceTP.ContainingOccurrence
                Dim sideFace As FaceProxy = Nothing
                ' The face found on the bar's definition is turned into a proxy through the bar
                ' occurrence, so that it can be constrained in the assembly.
                oBar.CreateGeometryProxy(GetTopFace(oBar.Definition, faceTP, edgeTP), sideFace)
                ' Inventor lengths are in centimetres, so the millimetre text is divided by 10;
                ' for example, "50" gives -5.
                AddConstraint(sideFace, GetObjForConstraint(oOcc, "WP_Left_Right", "工作面"), "Flush", -tbOffset.Text / 10)
                ' Across the bar its top plane mates the bar's long side, so it lies over the bar.
                oBar.CreateGeometryProxy(GetTopFace(oBar.Definition, faceTP, GetOtherMinEdge(faceTP, edgeTP, False)), sideFace)
                AddConstraint(sideFace, GetObjForConstraint(oOcc, "WP_Top", "工作面"), "Mate", 0)
            End If
        Catch ex As Exception
            ' Any partial placement is rolled back and the error is rethrown; the form is left
            ' open because Close is skipped.
            oTrans.Abort()
            Throw
        End Try

        oTrans.End()
        Me.Close()

    End Sub

    ''' <summary>
    ''' This runs however the form closes (OK, abort or Cancel), and it always stops the interaction
    ''' so that select events no longer reach this form.
    ''' </summary>
    Private Sub PlaceSupport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        oHL.Clear()
        oHL1.Clear()
        faceTP = Nothing
        edgeTP = Nothing
        If (oInteraction IsNot Nothing) Then
            oSelect.ResetSelections()
            oSelect.ClearSelectionFilter()
            oSelect.Enabled = False
            oInteraction.Stop()
            oSelect = Nothing
            oInteraction = Nothing
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
