' A form for placing a fixing hole on a busbar part. The user picks a planar face and a straight
' reference edge, then chooses a hole shape and size and, optionally, an insulator support. Load
' creates two highlight sets and starts an InteractionEvents session, filtered to planar faces.
' OnSelect stores each pick according to two mode flags, and the two selection buttons switch
' those flags and the selection filter. The combo handlers fill the size list and set the picture
' tag that btnOK uses to build the iFeature file name. btnOK does all its modelling inside one
' transaction and then closes the form, which ends the interaction.
Imports Inventor

Public Class frmPlaceHoleGD

#Region "声明变量"
    '选择的铜排面
    Private faceTP As Face
    ''' <summary>
    ''' Model point where the face was picked; with the face, it is used to derive a default
    ''' reference edge.
    ''' </summary>
    Private faceTpPt As Point
    '选择的参考边
    Private edgeTP As Edge

    ''' <summary>
    ''' Declared WithEvents so that oSelect_OnSelect can handle picks; both objects stay alive from
    ''' Load until FormClosed.
    ''' </summary>
    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oSelect As SelectEvents

    '是否选面
    Private stateTpFace As Integer = 0
    ''' <summary>
    ''' Mode flags: after Load or either selection button, exactly one of stateTpFace and
    ''' stateReference is 1, and OnSelect uses them to decide which kind of pick to accept.
    ''' </summary>
    Private stateReference As Integer = 0
    ''' <summary>
    ''' oHL highlights the chosen face and oHL1 the reference edge; both are created in Load, so
    ''' they exist only after the form has loaded.
    ''' </summary>
    Dim oHL As HighlightSet
    Dim oHL1 As HighlightSet
    Dim oBlue As Color
    Dim oGreen As Color

    '固定孔文件路径
    Dim WholePath As String = "D:\BELRIZO-File\Inventor\files"
    Dim JYZStylePath As String
    Dim holePath As String = "D:\BELRIZO-File\Inventor\Files\Hole\"
    '孔规格
    Dim strHoleStyle As String = "6;8;10;12;14;16;18;12*18;14*18;18*24"
    Dim jyzPath As String = "D:\BELRIZO-File\Inventor\Files\Support\绝缘子\"


    Dim lisHoleStyle As New ArrayList
    ''' <summary>
    ''' Appends without clearing, so a second call would duplicate every size; only Load calls it.
    ''' </summary>
    Public Sub GetHoleStyle(ByVal sTxt As String)
        Dim strSplit() As String = sTxt.Split(";")
        For i As Integer = 0 To strSplit.Length - 1
            lisHoleStyle.Add(strSplit(i))
        Next
    End Sub
#End Region

#Region "窗体按钮处理"
    Private Sub btnTpFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTpFace.Click
        ' Index 0 means no support, and its change handler disables the insulator style combo.
        cbxSupportPart.SelectedIndex = 0
        '铜排面按钮选中
        btnTpFace.FlatStyle = FlatStyle.Flat
        btnTpFace.BackgroundImage = My.Resources.Selection1
        '位置参考按钮未选中
        btnReference.FlatStyle = FlatStyle.Standard
        btnReference.BackgroundImage = My.Resources.Selection1
        '清空高亮集合
        oHL.Clear()
        ' The edge is cleared with the face because OnSelect derives a new default edge from each
        ' newly picked face.
        faceTP = Nothing
        '清空高亮集合
        oHL1.Clear()
        edgeTP = Nothing
        '可选择状态
        EnableSelection()
        oInteraction.StatusBarText = "请选择铜排面..."
        stateTpFace = 1
        stateReference = 0
        ' Swapping the filter means that while in face mode only planar part faces can be picked.
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
    End Sub

#End Region

#Region "窗体初始化处理"
    Private Sub PlaceHoleGD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '选择铜排面按钮默认选中状态
        btnTpFace.FlatStyle = FlatStyle.Flat
        stateTpFace = 1
        faceTP = Nothing
        '位置参考按钮默认失效状态
        btnReference.FlatStyle = FlatStyle.Standard
        stateReference = 0
        edgeTP = Nothing
        '获取所有孔规格
        GetHoleStyle(strHoleStyle)
        '支持件默认选择“无”
        cbxSupportPart.SelectedIndex = 0
        ' Read by cbxSupportPart_SelectedIndexChanged whenever a support other than none is
        ' chosen.
        JYZStylePath = WholePath & "\Support\绝缘子\Style.txt"
        '孔类型默认为“圆孔”
        cbxHoleType.SelectedIndex = 0
        ' Needs an open active document; highlight sets belong to that document.
        oHL = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oBlue = g_inventorApplication.TransientObjects.CreateColor(141, 190, 66, 1)
        oHL1 = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oGreen = g_inventorApplication.TransientObjects.CreateColor(222, 194, 191, 1)
        ' Single-select planar-face picking is active from the moment the form loads, matching
        ' stateTpFace = 1.
        oInteraction = g_inventorApplication.CommandManager.CreateInteractionEvents
        oInteraction.StatusBarText = "请选择铜排面..."
        oSelect = oInteraction.SelectEvents
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
        oSelect.SingleSelectEnabled = True
        oInteraction.Start()
    End Sub
#End Region


#Region "选择控制"
    Private Sub oSelect_OnSelect(ByVal JustSelectedEntities As Inventor.ObjectsEnumerator, ByVal SelectionDevice As Inventor.SelectionDeviceEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oSelect.OnSelect
        If JustSelectedEntities.Count > 0 Then
            ' Inventor collections are 1-based, so Item(Count) is the most recent pick.
            Dim oEntity As Object = JustSelectedEntities.Item(JustSelectedEntities.Count)
            ' Accepts only a Face while in face mode, and ignores re-picking the face already
            ' held; stateTpFace stays 1, so a later pick replaces the face.
            If stateTpFace = 1 And Not oEntity.Equals(faceTP) And TypeOf JustSelectedEntities.Item(JustSelectedEntities.Count) Is Face Then
                faceTP = oEntity
                oHL.Clear()
                oHL.AddItem(faceTP)
                '铜排面按钮未选中
                btnTpFace.FlatStyle = FlatStyle.Standard
                btnTpFace.BackgroundImage = My.Resources.Selection2_4
                oHL.Color = oBlue
                ' The pick point is kept so that GetMiniEdgeClosePt can choose an edge of this
                ' face; when it returns one, that edge becomes the reference without a separate
                ' pick.
                faceTpPt = ModelPosition
                Dim edgeOut As Inventor.Edge = GetMiniEdgeClosePt(faceTP, faceTpPt)
                If edgeOut IsNot Nothing Then
                    edgeTP = edgeOut
                    oHL1.Clear()
                    oHL1.AddItem(edgeTP)
                    '位置参考按钮未选中
                    btnReference.FlatStyle = FlatStyle.Standard
                    btnReference.BackgroundImage = My.Resources.Selection2_2
                    oHL1.Color = oGreen
                End If
            ElseIf stateReference = 1 And Not oEntity.Equals(edgeTP) And TypeOf JustSelectedEntities.Item(JustSelectedEntities.Count) Is Edge Then
                ' Edge mode replaces only the edge and leaves the face and its highlight
                ' untouched.
                edgeTP = oEntity
                oHL1.Clear()
                oHL1.AddItem(edgeTP)
                btnReference.FlatStyle = FlatStyle.Standard
                btnReference.BackgroundImage = My.Resources.Selection2_2
                oHL1.Color = oGreen
            End If
        End If
    End Sub
#End Region


#Region "规格判断"
    ''' <summary>
    ''' 获取绝缘子的直径
    ''' </summary>
    ''' <param name="sTxt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetJyzDia(supportType As Integer, sTxt As String) As String
        ' The empty string is returned for any support type other than 1, so callers match none of
        ' the diameter cases.
        Dim strReturn As String = ""
        If supportType = 1 Then
            Dim strSplit() As String = sTxt.Split(("X"))
            ' Takes characters 4 and 5 of the text before the first "X"; for "abc50X…" the result
            ' is "50".
            strReturn = Mid(strSplit(0), 4, 2)
        End If
        Return strReturn
    End Function

#End Region

#Region "开始放置固定孔"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oTransMgr As TransactionManager = g_inventorApplication.TransactionManager
        ' All feature and part placement below happens in one transaction, which the Finally block
        ' always ends.
        Dim oTrans As Transaction = oTransMgr.StartTransaction(g_inventorApplication.ActiveDocument, "放置固定孔")

        Try
            ' If no face was picked, this chain throws and the Catch shows its message.
            Dim partDef As Inventor.PartComponentDefinition = faceTP.Parent.Parent.definition

            ' The Width parameter value multiplied by 10. widthTp is a string, and the comparisons
            ' below rely on VB converting it back to a number.
            Dim widthTp As String = partDef.Parameters.Item("Width").Value * 10
            ' The tag set by cbxHoleType_SelectedIndexChanged ("HoleX1", "HoleX2" or "HoleLongX1")
            ' names the .ide file to place.
            Dim strHoleType As String = pbHolePosType.BackgroundImage.Tag
            Dim holeFilePath As String = holePath & strHoleType & ".ide"
            '孔索引 默认为长度的1/2 
            Dim indexT As Double
            ' Wide bars round half the width to a multiple of 10: 150 gives 150/20 = 7.5, which
            ' rounds to 8 and yields 80. Narrower bars use exactly half: 100 gives 50.
            If widthTp >= 125 Then
                indexT = Math.Round(widthTp / 20, 0) * 10
            Else
                indexT = widthTp / 2
            End If

            If cbxSupportPart.SelectedIndex = 1 Then
                Dim jyzD As String = GetJyzDia(cbxSupportPart.SelectedIndex, cbxJYZStyle.SelectedItem.ToString) '设置中长管(绝缘子)的孔直径
                Dim jyzHole As Inventor.iFeature = Nothing
                ' With an insulator, the hole size is fixed by the insulator diameter rather than
                ' by cbxHoleStyle: 40 and 50 use size 10, and 60 uses size 14.
                If jyzD = "40" Then
                    jyzHole = PlaceIfeature(faceTP, edgeTP, holeFilePath, "10", tbOffset.Text, widthTp, 0, indexT)
                ElseIf jyzD = "50" Then
                    If widthTp <= 80 Then
                        jyzHole = PlaceIfeature(faceTP, edgeTP, holeFilePath, "10", tbOffset.Text, widthTp, 0, indexT)
                    Else
                        If widthTp = 100 Or widthTp = 120 Or widthTp = 125 Then
                            jyzHole = PlaceIfeature(faceTP, edgeTP, holeFilePath, "10", tbOffset.Text, widthTp, 0, indexT)
                        Else
                            jyzHole = PlaceIfeature(faceTP, edgeTP, holeFilePath, "10", tbOffset.Text, widthTp, 0, indexT)
                        End If
                    End If
                ElseIf jyzD = "60" Then
                    ' A 60 insulator on a bar narrower than 60 places no hole, so jyzHole stays
                    ' Nothing and no insulator is inserted.
                    If widthTp >= 60 Then
                        jyzHole = PlaceIfeature(faceTP, edgeTP, holeFilePath, "14", tbOffset.Text, widthTp, 0, indexT)
                    End If
                End If
                ' The insulator is placed only when a hole was created, using the work axes built
                ' on that hole and the part's thickness parameter.
                If jyzHole IsNot Nothing Then
                    Dim holeAxes As ArrayList = CreateWaOnPt(faceTP, jyzHole)
                    Dim thick As String = partDef.Parameters.Item("厚度").Value
                    PlaceJYZ(g_inventorApplication.ActiveDocument, faceTP, jyzPath & cbxJYZStyle.SelectedItem.ToString() & ".ipt", holeAxes, thick)
                End If


            ElseIf cbxSupportPart.SelectedIndex = 0 Then
                ' Round hole types (0 and 2) pass the size as-is with 0 for the second dimension.
                If cbxHoleType.SelectedIndex <> 1 And cbxHoleType.SelectedIndex <> 3 Then
                    PlaceIfeature(faceTP, edgeTP, holeFilePath, cbxHoleStyle.SelectedItem.ToString(), tbOffset.Text, widthTp, 0, indexT)

                Else
                    ' Slot sizes such as "14*18" split into "14" and "18", passed as the two
                    ' dimensions.
                    Dim sizeParts() As String = cbxHoleStyle.SelectedItem.ToString.Split("*")
                    PlaceIfeature(faceTP, edgeTP, holeFilePath, sizeParts(0), tbOffset.Text, widthTp, sizeParts(1), indexT)
                End If

            End If
        Catch ex As Exception
            MessageBox.Show("基于您的选择，放置固定孔可能存在问题，请检查后确认是否重新放置!", "放置固定孔")
        Finally
            ' Whether or not placement failed, the document is updated, the transaction ended and
            ' the form closed, so each click of OK places once at most.
            g_inventorApplication.ActiveDocument.Update()
            oTrans.End()
            Me.Close()
        End Try
    End Sub
#End Region

#Region "关闭窗体"

    Private Sub placeholegd_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        '清空高亮集合
        oHL.Clear()
        '清空高亮集合
        oHL1.Clear()
        faceTP = Nothing
        edgeTP = Nothing
        ' The guard makes the teardown run once; the selection is cleared and disabled before the
        ' interaction stops.
        If (oInteraction IsNot Nothing) Then
            oSelect.ResetSelections()
            oSelect.ClearSelectionFilter()
            oSelect.Enabled = False
            oInteraction.Stop()
            oSelect = Nothing
            oInteraction = Nothing
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

#End Region

#Region "位置参考方向界面"

    ''' <summary>
    ''' Only the edge is cleared here, so the picked face and its highlight survive while a new edge
    ''' is chosen.
    ''' </summary>
    Private Sub btnReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReference.Click
        btnReference.FlatStyle = FlatStyle.Flat
        '清空高亮集合
        oHL1.Clear()
        btnReference.BackgroundImage = My.Resources.Selection1
        edgeTP = Nothing
        btnTpFace.FlatStyle = FlatStyle.Standard
        EnableSelection()
        oInteraction.StatusBarText = "请选择铜排宽度方向的边..."
        stateReference = 1
        stateTpFace = 0
        oSelect.ClearSelectionFilter()
        ' In edge mode only straight part edges can be picked.
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartEdgeLinearFilter)
    End Sub

#End Region

#Region "可选择状态"
    ''' <summary>
    ''' Resetting the selection drops stray picks; re-adding the held face and edge keeps them
    ''' selected before the filter changes.
    ''' </summary>
    Private Sub EnableSelection()
        oSelect.ResetSelections()
        If faceTP IsNot Nothing Then
            oSelect.AddToSelectedEntities(faceTP)
        End If
        If edgeTP IsNot Nothing Then
            oSelect.AddToSelectedEntities(edgeTP)
        End If
        oSelect.Enabled = True
    End Sub
#End Region

#Region "Combox选择处理"
    Private Sub cbxSupportPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxSupportPart.SelectedIndexChanged
        If cbxSupportPart.SelectedIndex = 0 Then
            cbxJYZStyle.Enabled = False
        Else
            cbxJYZStyle.Enabled = True
            ' Rebuilds the style list from the style file each time a support is chosen; the list
            ' needs at least two entries, because index 1 is selected by default.
            Dim JyzList As ArrayList = ReadTpStyleTxt(JYZStylePath)
            cbxJYZStyle.Items.Clear()
            For i As Integer = 0 To JyzList.Count - 1
                cbxJYZStyle.Items.Add(JyzList.Item(i))
            Next
            cbxJYZStyle.SelectedIndex = 1
        End If
    End Sub


    Private Sub cbxHoleType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxHoleType.SelectedIndexChanged
        ' Each hole type rebuilds the size list and sets the picture whose tag names the hole file
        ' for btnOK.
        cbxHoleStyle.Items.Clear()
        If cbxHoleType.SelectedIndex = 0 Or cbxHoleType.SelectedIndex = 2 Then
            If cbxHoleType.SelectedIndex = 0 Then
                For i As Integer = 0 To lisHoleStyle.Count - 1
                    If Not lisHoleStyle.Item(i).ToString.Contains("*") Then
                        cbxHoleStyle.Items.Add(lisHoleStyle.Item(i).ToString)
                    End If
                Next
                ' The list holds the seven plain sizes, so index 3 selects "12".
                cbxHoleStyle.SelectedIndex = 3
                pbHolePosType.BackgroundImage = My.Resources.HoleX1
                pbHolePosType.BackgroundImage.Tag() = "HoleX1"
            Else
                ' Entries 2 to 4 of the size list give "10", "12" and "14", so index 1 selects
                ' "12".
                For i As Integer = 2 To 4
                    If Not lisHoleStyle.Item(i).ToString.Contains("*") Then
                        cbxHoleStyle.Items.Add(lisHoleStyle.Item(i).ToString)
                    End If
                Next
                cbxHoleStyle.SelectedIndex = 1
                pbHolePosType.BackgroundImage = My.Resources.HoleX2
                pbHolePosType.BackgroundImage.Tag() = "HoleX2"
            End If
        Else
            ' Types 1 and 3 list only slot sizes; index 0 selects "12*18".
            For i As Integer = 0 To lisHoleStyle.Count - 1
                If lisHoleStyle.Item(i).ToString.Contains("*") Then
                    cbxHoleStyle.Items.Add(lisHoleStyle.Item(i).ToString)
                End If
            Next
            cbxHoleStyle.SelectedIndex = 0
            pbHolePosType.BackgroundImage = My.Resources.HoleLongX1
            pbHolePosType.BackgroundImage.Tag() = "HoleLongX1"
        End If
    End Sub

    Private Sub cbxJYZStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxJYZStyle.SelectedIndexChanged
        ' Nothing is adjusted until a face exists, because the bar width comes from the face's
        ' part.
        If faceTP Is Nothing Then
            Return
        End If

        Dim partDef As Inventor.PartComponentDefinition = faceTP.Parent.Parent.definition
        Dim widthTp As String = partDef.Parameters.Item("Width").Value * 10

        Dim jyzD As String = GetJyzDia(cbxSupportPart.SelectedIndex, cbxJYZStyle.SelectedItem.ToString) '设置中长管(绝缘子)的孔直径
        ' Setting cbxHoleType first rebuilds the size list, and only then is the size index set.
        ' For a 40 insulator, index 2 of the plain list is "10".
        If jyzD = "40" Then
            cbxHoleType.SelectedIndex = 0
            cbxHoleStyle.SelectedIndex = 2
        ElseIf jyzD = "50" Then
            ' For a 50 insulator, widths up to 80 get round size "10". Widths of 100, 120 or more
            ' switch to hole type 2, where index 0 is also "10". Other widths leave both combos
            ' unchanged.
            If widthTp <= 80 Then
                cbxHoleType.SelectedIndex = 0
                cbxHoleStyle.SelectedIndex = 2
            Else
                If widthTp = 100 Or widthTp = 120 Or widthTp = 125 Or widthTp > 125 Then
                    cbxHoleType.SelectedIndex = 2
                    cbxHoleStyle.SelectedIndex = 0
                End If
            End If
        ElseIf jyzD = "60" Then
            ' For a 60 insulator, index 4 of the plain list is "14", matching the size btnOK
            ' passes.
            cbxHoleType.SelectedIndex = 0
            cbxHoleStyle.SelectedIndex = 4
        End If

    End Sub

#End Region


End Class
