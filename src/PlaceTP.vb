Imports Inventor

Public Class PlaceTP

#Region "声明变量"
    '起始面、端面、端部参考（边或面）、中间面，及选择时的点
    Private startFace As FaceProxy
    Private startPt As Point
    Private endFace As FaceProxy
    Private endPt As Point
    Private endRef As Object
    Private midFace As FaceProxy
    Private midPt As Point

    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oSelect As SelectEvents

    ''' <summary>
    ''' The picker the next pick goes to: 1 start face, 2 end face, 3 end reference (edge or face),
    ''' 4 middle face.
    ''' </summary>
    Private statePick As Integer = 0
    Dim oHL(4) As HighlightSet
    Dim oBlue As Color
    Dim oGreen As Color

    '铜排模板与规格文件路径
    Dim WholePath As String = "D:\BELRIZO-File\Inventor\files\Template\"
    Dim TpStylePath As String = WholePath & "TP_Style.txt"
#End Region

#Region "窗体初始化处理"
    Private Sub PlaceTP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '铜排类型默认为“铜排-I”
        cbxType.SelectedIndex = 0
        Dim TpList As ArrayList = ReadTpStyleTxt(TpStylePath)
        For i As Integer = 0 To TpList.Count - 1
            cbxStyle.Items.Add(TpList.Item(i))
        Next
        cbxStyle.SelectedIndex = 0
        For i As Integer = 1 To 4
            oHL(i) = g_inventorApplication.ActiveDocument.CreateHighlightSet
        Next
        oBlue = g_inventorApplication.TransientObjects.CreateColor(141, 190, 66, 1)
        oGreen = g_inventorApplication.TransientObjects.CreateColor(222, 194, 191, 1)
        oInteraction = g_inventorApplication.CommandManager.CreateInteractionEvents
        oSelect = oInteraction.SelectEvents
        oSelect.SingleSelectEnabled = True
        oInteraction.Start()
        '选择起始面按钮默认选中状态
        StartPick(1, btnStartFace, "请选择起始面...")
    End Sub
#End Region

#Region "窗体按钮处理"
    Private Sub btnStartFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartFace.Click
        startFace = Nothing
        StartPick(1, btnStartFace, "请选择起始面...")
    End Sub

    Private Sub btnEndFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndFace.Click
        endFace = Nothing
        StartPick(2, btnEndFace, "请选择端面...")
    End Sub

    Private Sub btnEndRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndRef.Click
        endRef = Nothing
        StartPick(3, btnEndRef, "请选择端部参考边或面...")
    End Sub

    Private Sub btnMidFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMidFace.Click
        midFace = Nothing
        StartPick(4, btnMidFace, "请选择中间面...")
    End Sub

    ''' <summary>
    ''' Makes one picker the active one: its button pressed, its highlight cleared, the filter set
    ''' for what it takes (the end reference takes an edge or a face).
    ''' </summary>
    Private Sub StartPick(ByVal index As Integer, ByVal btn As Button, ByVal sTxt As String)
        For Each b As Button In New Button() {btnStartFace, btnEndFace, btnEndRef, btnMidFace}
            b.FlatStyle = FlatStyle.Standard
        Next
        btn.FlatStyle = FlatStyle.Flat
        btn.BackgroundImage = My.Resources.Selection1
        oHL(index).Clear()
        EnableSelection()
        oInteraction.StatusBarText = sTxt
        statePick = index
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
        If index = 3 Then oSelect.AddSelectionFilter(SelectionFilterEnum.kPartEdgeLinearFilter)
    End Sub
#End Region

#Region "选择控制"
    Private Sub oSelect_OnSelect(ByVal JustSelectedEntities As Inventor.ObjectsEnumerator, ByVal SelectionDevice As Inventor.SelectionDeviceEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oSelect.OnSelect
        If JustSelectedEntities.Count > 0 Then
            Dim oEntity As Object = JustSelectedEntities.Item(JustSelectedEntities.Count)
            Dim isFace As Boolean = TypeOf oEntity Is Face
            If statePick = 1 And isFace Then
                startFace = oEntity
                startPt = ModelPosition
                Picked(1, btnStartFace, oEntity, oBlue)
            ElseIf statePick = 2 And isFace Then
                endFace = oEntity
                endPt = ModelPosition
                Picked(2, btnEndFace, oEntity, oBlue)
            ElseIf statePick = 3 And (isFace Or TypeOf oEntity Is Edge) Then
                endRef = oEntity
                Picked(3, btnEndRef, oEntity, oGreen)
            ElseIf statePick = 4 And isFace Then
                midFace = oEntity
                midPt = ModelPosition
                Picked(4, btnMidFace, oEntity, oGreen)
            End If
        End If
    End Sub

    Private Sub Picked(ByVal index As Integer, ByVal btn As Button, ByVal oEntity As Object, ByVal oColor As Color)
        oHL(index).Clear()
        oHL(index).AddItem(oEntity)
        oHL(index).Color = oColor
        btn.FlatStyle = FlatStyle.Standard
        btn.BackgroundImage = My.Resources.Selection2_4
    End Sub
#End Region

#Region "开始放置铜排"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oTransMgr As TransactionManager = g_inventorApplication.TransactionManager
        Dim oTrans As Transaction = oTransMgr.StartTransaction(g_inventorApplication.ActiveDocument, "放置铜排")

        ' As in 放置固定孔, any failure (a face not picked, say) ends in the message, and the
        ' Finally block updates the document, ends the transaction and closes the form.
        Try
            ' tpType 1 to 7 follow the list order: I, L, Z-90, Z, Spoon, Spoon-90, U.
            Dim tpType As Integer = cbxType.SelectedIndex + 1
            ' The style line is "型号 材料 厚*宽", e.g. "TMY 铜 10*100".
            Dim lisTP As ArrayList = GetTpStyle(cbxStyle.Text)
            Dim tpMaterial As String = cbxStyle.Text.Split(" ")(1)

            ' The bar runs along the axis on which the start and end picks lie furthest apart; the
            ' start face's edge along it is the H edge, the one across it the V edge.
            Dim tpDir As Integer = GetTypeTPDir(startFace, startPt, endFace, endPt)
            Dim faceDir As Integer = Math.Abs(GetFaceNormalAlignedToAxis(startFace))
            Dim lisEdge As ArrayList = GetCloseEdgesWithPt(startFace, startPt, tpDir, 6 - tpDir - faceDir)
            Dim startEdgeH As EdgeProxy = lisEdge.Item(0)
            Dim startEdgeV As EdgeProxy = lisEdge.Item(1)
            If midFace Is Nothing Then
                midFace = GetDefaultMidOrEndFace(startFace, startEdgeV, startEdgeH, True)
            End If
            midFaceTemp = midFace
            ' Without an end reference the end face is it.
            Dim endEdgeV As Object = endRef
            If endEdgeV Is Nothing Then endEdgeV = endFace

            Dim shaoziType As Integer = 0
            If tpType = 5 Or tpType = 6 Then
                shaoziType = GetShaoZiDirection(midFace, endFace, CDbl(tbOffsetEnd.Text) / 10, CDbl(tbOffsetMid.Text) / 10)
            End If
            Dim lisPos As ArrayList = GetTPControlPos(tpType, startFace, CDbl(tbOffsetStart.Text), endFace, CDbl(tbOffsetEnd.Text), CDbl(tbOffsetEndV.Text), midFace, CDbl(tbOffsetMid.Text), lisTP.Item(1), lisTP.Item(0), startPt, endPt, midPt, startEdgeV, endEdgeV, CDbl(tbSecondLen.Text), shaoziType)

            ' The spoon that bends the other way has its own template.
            Dim tpName As String = cbxType.Text.Replace("铜排-", "")
            If tpType = 5 And shaoziType = 1 Then tpName = "Spoon-Opposite"
            Dim newPath As String = UpdatePart(tpType, WholePath & "TP_" & tpName & ".ipt", lisPos, lisTP.Item(0), lisTP.Item(1), tpMaterial, CDbl(tbLen3.Text))

            ' Placed with the quarter turn about Y that 打断铜排 also uses; the constraints place it.
            Dim oOcc As ComponentOccurrence = AddComponentPos(newPath, Math.PI / 2, g_inventorApplication.TransientGeometry.CreatePoint(0, 0, 0))
            Dim startOcc As ComponentOccurrence = startFace.ContainingOccurrence
            Dim tipFace As FaceProxy = Nothing
            Dim sideFace As FaceProxy = Nothing
            startOcc.CreateGeometryProxy(GetTopFace(startOcc.Definition, startFace, startEdgeV), tipFace)
            startOcc.CreateGeometryProxy(GetTopFace(startOcc.Definition, startFace, startEdgeH), sideFace)

            ' The bar lies on the start face: its WP_Mate, on its face away from the start face,
            ' is one thickness off it.
            Dim oCons As AssemblyConstraint = AddConstraint(GetObjForConstraint(oOcc, "WP_Mate", "工作面"), startFace, "Flush", -CDbl(lisTP.Item(0)) / 10)
            oCons.AttributeSets.Add("开始位置贴合")
            ' Its start is the start offset on from the face across the V edge: a mate when that
            ' face looks along the bar, a flush when it looks back over the start part.
            oCons = AddConstraint(GetObjForConstraint(oOcc, "WA_Mate", "工作面"), tipFace, If(GetTwoFacePos(tipFace, endFace), "Flush", "Mate"), CDbl(tbOffsetStart.Text) / 10)
            oCons.AttributeSets.Add("端部位置贴合")
            ' Its side on the face across the H edge.
            AddConstraint(GetObjForConstraint(oOcc, "XY 平面", "工作面"), sideFace, "Mate", 0)

            Dim oAsset As Asset = GetOccAppearance(startFace, g_inventorApplication.ActiveDocument)
            If oAsset IsNot Nothing Then
                oOcc.Appearance = oAsset
            End If
            AddConInfoInDoc(oOcc, startEdgeV, startEdgeH, endFace, endEdgeV)
        Catch ex As Exception
            MessageBox.Show("基于您的选择，放置铜排可能存在问题，请检查后确认是否重新放置!", "放置铜排")
        Finally
            g_inventorApplication.ActiveDocument.Update()
            oTrans.End()
            Me.Close()
        End Try
    End Sub
#End Region

#Region "关闭窗体"
    Private Sub PlaceTP_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        For i As Integer = 1 To 4
            oHL(i).Clear()
        Next
        startFace = Nothing
        endFace = Nothing
        endRef = Nothing
        midFace = Nothing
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

#Region "可选择状态"
    ''' <summary>
    ''' ResetSelections drops the picks, so the entities already chosen are selected again to stay
    ''' marked while the next one is picked.
    ''' </summary>
    Private Sub EnableSelection()
        oSelect.ResetSelections()
        For Each oEntity As Object In New Object() {startFace, endFace, endRef, midFace}
            If oEntity IsNot Nothing Then
                oSelect.AddToSelectedEntities(oEntity)
            End If
        Next
        oSelect.Enabled = True
    End Sub
#End Region

End Class
