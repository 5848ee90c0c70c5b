Imports Inventor

''' <summary>
''' 放置搭接孔: lap-joint holes on a busbar, picked like frmPlaceHoleGD (face, reference edge,
''' 距离). The sizes come from the rules table 搭接孔 for the bar's Width: a row whose 孔径 and 孔长
''' differ is a slot (HoleLongX1), or for 孔数 4 two slots 孔距 apart across the bar (HoleLongX2);
''' else 孔数 1 is one round hole (HoleX1) and more are a row of two round holes 孔距 apart (HoleX2).
''' 孔数 4 places its row twice, 孔距 apart along the bar.
''' </summary>
Public Class PlaceHole

#Region "声明变量"
    '选择的铜排面
    Private faceTP As Face
    ''' <summary>
    ''' The model point where the face was picked; OnSelect passes it to GetMiniEdgeClosePt to find
    ''' the nearest short edge.
    ''' </summary>
    Private faceTpPt As Point
    '选择的参考边
    Private edgeTP As Edge

    ''' <summary>
    ''' WithEvents wires oSelect_OnSelect to this object; both fields are created in Load and set to
    ''' Nothing in FormClosed.
    ''' </summary>
    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oSelect As SelectEvents

    '是否选面
    Private stateTpFace As Integer = 0
    ''' <summary>
    ''' Only one of stateTpFace and stateReference is 1 at a time; OnSelect uses them to decide
    ''' whether a pick sets the face or the edge.
    ''' </summary>
    Private stateReference As Integer = 0
    ''' <summary>
    ''' oHL marks the picked face in oBlue and oHL1 marks the reference edge in oGreen, so clearing
    ''' one leaves the other marked.
    ''' </summary>
    Dim oHL As HighlightSet
    Dim oHL1 As HighlightSet
    Dim oBlue As Color
    Dim oGreen As Color

    '搭接孔文件路径
    Dim holePath As String = "D:\BELRIZO-File\Inventor\Files\Hole\"
#End Region

#Region "窗体初始化处理"
    ''' <summary>
    ''' The form opens in face mode, with the planar-face filter, and starts the interaction at
    ''' once, so the first pick in the model sets the face.
    ''' </summary>
    Private Sub PlaceHole_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '选择铜排面按钮默认选中状态
        btnTpFace.FlatStyle = FlatStyle.Flat
        stateTpFace = 1
        faceTP = Nothing
        '位置参考按钮默认失效状态
        btnReference.FlatStyle = FlatStyle.Standard
        stateReference = 0
        edgeTP = Nothing
        oHL = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oBlue = g_inventorApplication.TransientObjects.CreateColor(141, 190, 66, 1)
        oHL1 = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oGreen = g_inventorApplication.TransientObjects.CreateColor(222, 194, 191, 1)
        oInteraction = g_inventorApplication.CommandManager.CreateInteractionEvents
        oInteraction.StatusBarText = "请选择铜排面..."
        oSelect = oInteraction.SelectEvents
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
        oSelect.SingleSelectEnabled = True
        ' Pick events arrive only after Start; FormClosed ends them with Stop.
        oInteraction.Start()
    End Sub
#End Region

#Region "窗体按钮处理"
    ''' <summary>
    ''' The edge depends on the face, so picking a new face clears both, and EnableSelection then
    ''' has nothing to reselect.
    ''' </summary>
    Private Sub btnTpFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTpFace.Click
        '铜排面按钮选中
        btnTpFace.FlatStyle = FlatStyle.Flat
        btnTpFace.BackgroundImage = My.Resources.Selection1
        '位置参考按钮未选中
        btnReference.FlatStyle = FlatStyle.Standard
        btnReference.BackgroundImage = My.Resources.Selection1
        '清空高亮集合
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

    ''' <summary>
    ''' Only the edge is cleared; the chosen face stays set and is selected again by EnableSelection
    ''' while the filter switches to linear edges.
    ''' </summary>
    Private Sub btnReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReference.Click
        btnReference.FlatStyle = FlatStyle.Flat
        oHL1.Clear()
        btnReference.BackgroundImage = My.Resources.Selection1
        edgeTP = Nothing
        btnTpFace.FlatStyle = FlatStyle.Standard
        EnableSelection()
        oInteraction.StatusBarText = "请选择铜排宽度方向的边..."
        stateReference = 1
        stateTpFace = 0
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartEdgeLinearFilter)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
#End Region

#Region "选择控制"
    Private Sub oSelect_OnSelect(ByVal JustSelectedEntities As Inventor.ObjectsEnumerator, ByVal SelectionDevice As Inventor.SelectionDeviceEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oSelect.OnSelect
        If JustSelectedEntities.Count > 0 Then
            ' The last of the just-selected entities is the new pick.
            Dim oEntity As Object = JustSelectedEntities.Item(JustSelectedEntities.Count)
            ' A second pick of the same face is ignored, so the face and its edge are not reset.
            If stateTpFace = 1 And Not oEntity.Equals(faceTP) And TypeOf oEntity Is Face Then
                faceTP = oEntity
                oHL.Clear()
                oHL.AddItem(faceTP)
                btnTpFace.FlatStyle = FlatStyle.Standard
                btnTpFace.BackgroundImage = My.Resources.Selection2_4
                oHL.Color = oBlue
                faceTpPt = ModelPosition
                ' The short edge nearest the pick point is the reference, as in frmPlaceHoleGD.
                Dim edgeOut As Inventor.Edge = GetMiniEdgeClosePt(faceTP, faceTpPt)
                If edgeOut IsNot Nothing Then
                    edgeTP = edgeOut
                    oHL1.Clear()
                    oHL1.AddItem(edgeTP)
                    btnReference.FlatStyle = FlatStyle.Standard
                    btnReference.BackgroundImage = My.Resources.Selection2_2
                    oHL1.Color = oGreen
                End If
            ElseIf stateReference = 1 And Not oEntity.Equals(edgeTP) And TypeOf oEntity Is Edge Then
                edgeTP = oEntity
                ' The highlight is cleared first, so only one edge is marked at a time.
                oHL1.Clear()
                oHL1.AddItem(edgeTP)
                btnReference.FlatStyle = FlatStyle.Standard
                btnReference.BackgroundImage = My.Resources.Selection2_2
                oHL1.Color = oGreen
            End If
        End If
    End Sub

    ''' <summary>
    ''' ResetSelections drops the picks, so the face or edge already chosen is selected again to
    ''' stay marked while the other is picked.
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

#Region "开始放置搭接孔"
    ''' <summary>
    ''' Every change made here falls in the one transaction 放置搭接孔, which the Finally block always
    ''' ends.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oTransMgr As TransactionManager = g_inventorApplication.TransactionManager
        Dim oTrans As Transaction = oTransMgr.StartTransaction(g_inventorApplication.ActiveDocument, "放置搭接孔")

        Try
            ' If no face was picked this throws and falls into the Catch message.
            Dim partDef As Inventor.PartComponentDefinition = faceTP.Parent.Parent.definition
            ' Centimetres to millimetres, as SplitBars sends the width to the same table.
            Dim widthTp As String = Math.Round(CDbl(partDef.Parameters.Item("Width").Value), 5) * 10
            Dim oAtr As New Dictionary(Of String, String)
            oAtr.Add("Width", widthTp)
            ' The table is queried with a JSON object such as {"Width":"100"}; an empty answer is
            ' reported as no values found, and one starting with 无法 as a query error.
            Dim oCS As String = GetThen("搭接孔", Newtonsoft.Json.JsonConvert.SerializeObject(oAtr))
            If oCS = "" Then
                MsgBox("未找到参数值")
                ' Returning inside the Try still runs the Finally block, so the document is
                ' updated, the transaction ended and the form closed.
                Return
            End If
            If oCS.StartsWith("无法") Then
                MsgBox("查询错误")
                Return
            End If
            ' Each of 孔径, 孔长, 孔数 and 孔距 is read below; if a key is missing, the lookup throws and
            ' the code falls into the Catch message.
            Dim holeParams As Dictionary(Of String, String) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(oCS)

            Dim strHoleType As String
            ' For example, 孔径 13 with 孔长 20 and 孔数 4 gives HoleLongX2, while 孔径 and 孔长 both 13
            ' with 孔数 2 give HoleX2.
            If holeParams("孔径") <> holeParams("孔长") Then
                strHoleType = If(holeParams("孔数") = "4", "HoleLongX2", "HoleLongX1")
            ElseIf holeParams("孔数") = "1" Then
                strHoleType = "HoleX1"
            Else
                strHoleType = "HoleX2"
            End If
            ' The first row takes the 距离 text exactly as it was typed.
            PlaceIfeature(faceTP, edgeTP, holePath & strHoleType & ".ide", holeParams("孔径"), tbOffset.Text, widthTp, holeParams("孔长"), holeParams("孔距"))
            ' Four holes are two pairs, the second 孔距 further along the bar.
            If holeParams("孔数") = "4" Then
                ' With 距离 30 and 孔距 40 the second row goes at 70; text that is not a number makes
                ' CDbl throw into the Catch.
                PlaceIfeature(faceTP, edgeTP, holePath & strHoleType & ".ide", holeParams("孔径"), CDbl(tbOffset.Text) + CDbl(holeParams("孔距")), widthTp, holeParams("孔长"), holeParams("孔距"))
            End If
        Catch ex As Exception
            MessageBox.Show("基于您的选择，放置搭接孔可能存在问题，请检查后确认是否重新放置!", "放置搭接孔")
        Finally
            ' This runs after a success, an error or an early return alike.
            g_inventorApplication.ActiveDocument.Update()
            oTrans.End()
            Me.Close()
        End Try
    End Sub
#End Region

#Region "关闭窗体"
    ''' <summary>
    ''' Close from OK or Cancel also ends here, so this is where the highlights and the interaction
    ''' are always released.
    ''' </summary>
    Private Sub PlaceHole_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        oHL.Clear()
        oHL1.Clear()
        faceTP = Nothing
        edgeTP = Nothing
        If (oInteraction IsNot Nothing) Then
            oSelect.ResetSelections()
            oSelect.ClearSelectionFilter()
            oSelect.Enabled = False
            oInteraction.Stop()
            ' Setting the WithEvents fields to Nothing also detaches their handlers.
            oSelect = Nothing
            oInteraction = Nothing
        End If
    End Sub
#End Region

End Class
