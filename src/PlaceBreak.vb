' Lets the user pick a planar face of a busbar and a reference edge, then cuts the bar there with
' BreakTp as one undo step. Load starts an Inventor interaction that takes single picks of planar
' faces. The two buttons choose which pick OnSelect accepts, by setting stateTpFace or
' stateReference to 1 and the other to 0, and they switch the selection filter to match. A face
' pick also finds an edge, so OK can run after one pick. FormClosed clears both highlight sets and
' stops the interaction.
Imports Inventor

Public Class PlaceBreak

#Region "声明变量"
    '选择的铜排面
    Private faceTP As FaceProxy
    ''' <summary>
    ''' The model point where the face was clicked; it is stored with the face and used to choose
    ''' the reference edge.
    ''' </summary>
    Private faceTpPt As Point
    '选择的参考边
    Private edgeTP As EdgeProxy

    ''' <summary>
    ''' Declared WithEvents so that oSelect_OnSelect is wired to the select events; both are set in
    ''' Load and set to Nothing when the form closes.
    ''' </summary>
    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oSelect As SelectEvents

    '是否选面
    Private stateTpFace As Integer = 0
    Private stateReference As Integer = 0
    ''' <summary>
    ''' oHL holds the picked face in oBlue and oHL1 holds the reference edge in oGreen; they are
    ''' kept apart so that each can be cleared alone.
    ''' </summary>
    Dim oHL As HighlightSet
    Dim oHL1 As HighlightSet
    Dim oBlue As Color
    Dim oGreen As Color

    ''' <summary>
    ''' The piece cut off is a straight bar made from this template.
    ''' </summary>
    Dim tpPath As String = "D:\BELRIZO-File\Inventor\files\Template\TP_I.ipt"
#End Region

#Region "窗体按钮处理"
    Private Sub btnTpFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTpFace.Click
        '铜排面按钮选中
        btnTpFace.FlatStyle = FlatStyle.Flat
        btnTpFace.BackgroundImage = My.Resources.Selection1
        '位置参考按钮未选中
        btnReference.FlatStyle = FlatStyle.Standard
        btnReference.BackgroundImage = My.Resources.Selection1
        ' Restarting the face pick also drops the edge, because the edge was found from the old
        ' face.
        oHL.Clear()
        faceTP = Nothing
        oHL1.Clear()
        edgeTP = Nothing
        ' This runs after both fields are cleared, so no earlier pick is selected again.
        EnableSelection()
        oInteraction.StatusBarText = "请选择铜排面..."
        stateTpFace = 1
        stateReference = 0
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
    End Sub
#End Region

#Region "窗体初始化处理"
    Private Sub PlaceBreak_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '选择铜排面按钮默认选中状态
        btnTpFace.FlatStyle = FlatStyle.Flat
        stateTpFace = 1
        faceTP = Nothing
        '位置参考按钮默认失效状态
        btnReference.FlatStyle = FlatStyle.Standard
        stateReference = 0
        edgeTP = Nothing
        ' The highlight sets belong to the document that is active when the form loads.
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
        oInteraction.Start()
    End Sub
#End Region

#Region "选择控制"
    Private Sub oSelect_OnSelect(ByVal JustSelectedEntities As Inventor.ObjectsEnumerator, ByVal SelectionDevice As Inventor.SelectionDeviceEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oSelect.OnSelect
        If JustSelectedEntities.Count > 0 Then
            ' Of the entities just picked, only the last one (index Count, 1-based) is used.
            Dim oEntity As Object = JustSelectedEntities.Item(JustSelectedEntities.Count)
            ' A repeat pick of the current face is ignored. Equals against a Nothing faceTP is
            ' False, so the first face pick is accepted.
            If stateTpFace = 1 And Not oEntity.Equals(faceTP) And TypeOf oEntity Is Face Then
                ' Only a face of a busbar is taken; any other pick leaves the face unset.
                If Not IsTpPart(oEntity, "铜排") Then
                    oInteraction.StatusBarText = "请选择铜排面..."
                    Exit Sub
                End If
                faceTP = oEntity
                oHL.Clear()
                oHL.AddItem(faceTP)
                btnTpFace.FlatStyle = FlatStyle.Standard
                btnTpFace.BackgroundImage = My.Resources.Selection2_4
                oHL.Color = oBlue
                faceTpPt = ModelPosition
                ' The short edge nearest the pick point is the reference the distance is measured
                ' from, so a face pick alone gives OK both inputs.
                Dim edgeOut As Inventor.Edge = GetMiniEdgeClosePt(faceTP, faceTpPt)
                ' When no edge is found, edgeTP and its highlight are left unchanged.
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
                oHL1.AddItem(edgeTP)
                btnReference.FlatStyle = FlatStyle.Standard
                btnReference.BackgroundImage = My.Resources.Selection2_2
                oHL1.Color = oGreen
            End If
        End If
    End Sub
#End Region

#Region "开始打断铜排"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oTransMgr As TransactionManager = g_inventorApplication.TransactionManager
        ' The break and the document update are grouped as one undo step named 打断铜排.
        Dim oTrans As Transaction = oTransMgr.StartTransaction(g_inventorApplication.ActiveDocument, "打断铜排")

        ' Any failure, such as no busbar face picked, ends in the message; the Finally block still
        ' updates the document, ends the transaction and closes the form.
        Try
            ' 距离 and 间隙 are in millimetres; BreakTp divides them by 10.
            BreakTp(faceTP, CDbl(tbDis.Text), CDbl(tbOffset.Text), tpPath, edgeTP, 0)
        Catch ex As Exception
            MessageBox.Show("基于您的选择，打断铜排可能存在问题，请检查后确认是否重新打断!", "打断铜排")
        Finally
            ' The document is updated before the transaction ends, so the recompute is part of the
            ' same undo step.
            g_inventorApplication.ActiveDocument.Update()
            oTrans.End()
            Me.Close()
        End Try
    End Sub
#End Region

#Region "关闭窗体"
    Private Sub PlaceBreak_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        oHL.Clear()
        oHL1.Clear()
        faceTP = Nothing
        edgeTP = Nothing
        ' The fields are set to Nothing after Stop, so a second pass through this handler skips
        ' the block.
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
    Private Sub btnReference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReference.Click
        btnReference.FlatStyle = FlatStyle.Flat
        ' Only the edge is dropped here; the picked face and its highlight stay. The filter then
        ' switches to linear edges.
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
#End Region

#Region "可选择状态"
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

End Class
