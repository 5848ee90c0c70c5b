Imports Inventor

Public Class PlaceMX

#Region "声明变量"
    '起始面、端面（母线夹上的面）
    Private startFace As FaceProxy
    Private endFace As FaceProxy

    Private WithEvents oInteraction As InteractionEvents
    Private WithEvents oSelect As SelectEvents

    ''' <summary>
    ''' Only one of stateStart and stateEnd is 1 at a time. OnSelect uses them to decide whether a
    ''' pick sets the start face or the end face.
    ''' </summary>
    Private stateStart As Integer = 0
    Private stateEnd As Integer = 0
    Dim oHL As HighlightSet
    Dim oHL1 As HighlightSet
    Dim oBlue As Color

    '铜排模板与规格文件路径
    Dim WholePath As String = "D:\BELRIZO-File\Inventor\files\Template\"
    Dim TpStylePath As String = WholePath & "TP_Style.txt"

    ''' <summary>
    ''' The appearances of the phases A, B, C and N by name, as 安全距离 and 打断母线 read them.
    ''' </summary>
    Dim phaseColor() As String = {"221,221,13", "13,157,13", "178,0,0", "48,135,227"}
#End Region

#Region "窗体初始化处理"
    Private Sub PlaceMX_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim TpList As ArrayList = ReadTpStyleTxt(TpStylePath)
        For i As Integer = 0 To TpList.Count - 1
            cbxStyle.Items.Add(TpList.Item(i))
        Next
        cbxStyle.SelectedIndex = 0
        '选择起始面按钮默认选中状态
        btnStartFace.FlatStyle = FlatStyle.Flat
        stateStart = 1
        btnEndFace.FlatStyle = FlatStyle.Standard
        stateEnd = 0
        oHL = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oHL1 = g_inventorApplication.ActiveDocument.CreateHighlightSet
        oBlue = g_inventorApplication.TransientObjects.CreateColor(141, 190, 66, 1)
        oInteraction = g_inventorApplication.CommandManager.CreateInteractionEvents
        oInteraction.StatusBarText = "请选择母线夹起始面..."
        oSelect = oInteraction.SelectEvents
        oSelect.ClearSelectionFilter()
        oSelect.AddSelectionFilter(SelectionFilterEnum.kPartFacePlanarFilter)
        oSelect.SingleSelectEnabled = True
        oInteraction.Start()
    End Sub
#End Region

#Region "窗体按钮处理"
    Private Sub btnStartFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStartFace.Click
        btnStartFace.FlatStyle = FlatStyle.Flat
        btnStartFace.BackgroundImage = My.Resources.Selection1
        btnEndFace.FlatStyle = FlatStyle.Standard
        oHL.Clear()
        startFace = Nothing
        EnableSelection()
        oInteraction.StatusBarText = "请选择母线夹起始面..."
        stateStart = 1
        stateEnd = 0
    End Sub

    Private Sub btnEndFace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEndFace.Click
        btnEndFace.FlatStyle = FlatStyle.Flat
        btnEndFace.BackgroundImage = My.Resources.Selection1
        btnStartFace.FlatStyle = FlatStyle.Standard
        oHL1.Clear()
        endFace = Nothing
        EnableSelection()
        oInteraction.StatusBarText = "请选择母线夹端面..."
        stateStart = 0
        stateEnd = 1
    End Sub
#End Region

#Region "选择控制"
    Private Sub oSelect_OnSelect(ByVal JustSelectedEntities As Inventor.ObjectsEnumerator, ByVal SelectionDevice As Inventor.SelectionDeviceEnum, ByVal ModelPosition As Inventor.Point, ByVal ViewPosition As Inventor.Point2d, ByVal View As Inventor.View) Handles oSelect.OnSelect
        If JustSelectedEntities.Count > 0 Then
            Dim oEntity As Object = JustSelectedEntities.Item(JustSelectedEntities.Count)
            If Not TypeOf oEntity Is Face Then Exit Sub
            If stateStart = 1 Then
                startFace = oEntity
                oHL.Clear()
                oHL.AddItem(startFace)
                oHL.Color = oBlue
                btnStartFace.FlatStyle = FlatStyle.Standard
                btnStartFace.BackgroundImage = My.Resources.Selection2_4
            ElseIf stateEnd = 1 Then
                endFace = oEntity
                oHL1.Clear()
                oHL1.AddItem(endFace)
                oHL1.Color = oBlue
                btnEndFace.FlatStyle = FlatStyle.Standard
                btnEndFace.BackgroundImage = My.Resources.Selection2_4
            End If
        End If
    End Sub
#End Region

#Region "开始放置母线"
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim oTransMgr As TransactionManager = g_inventorApplication.TransactionManager
        Dim oTrans As Transaction = oTransMgr.StartTransaction(g_inventorApplication.ActiveDocument, "放置母线")

        ' Any failure, such as a face not picked, ends in the message. The start clamp is read
        ' and the end clamp written first, so a missing face fails before anything changes.
        Try
            ' The style line is "型号 材料 厚*宽", e.g. "TMY 铜 10*100"; T and W in millimetres.
            Dim lisTP As ArrayList = GetTpStyle(cbxStyle.Text)
            Dim tpT As Double = CDbl(lisTP.Item(0)) / 10
            ' 铜排相数, 铜排相距, 铜排片数, 叠排间距 of the clamp.
            Dim lisClamp As ArrayList = GetMXClamp(startFace)
            UpdateMXClamp(endFace, lisTP)
            UpdateMXClamp(startFace, lisTP)

            Dim lisPos As ArrayList = GetMxControlPos(startFace, CDbl(tbOffsetStart.Text), endFace, CDbl(tbOffsetEnd.Text))
            Dim newPath As String = UpdatePart(1, WholePath & "TP_I.ipt", lisPos, lisTP.Item(0), lisTP.Item(1), cbxStyle.Text.Split(" ")(1))

            ' A start face that looks towards the end face takes a mate, one looking away a flush.
            Dim constraintType As String = If(GetTwoFacePos(startFace, endFace), "Flush", "Mate")
            ' Each bar is placed turned as it lies in the clamps, so that the constraints only move
            ' it: TP_I's length (Y) along the start face's normal towards the end face, its width (Z)
            ' up from the clamp's WP_Bottom, its thickness (X) across WP_Top, along whose normal the
            ' phases lie.
            Dim wpTop As WorkPlaneProxy = GetWPForConstraint(startFace, "WP_Top")
            Dim wpBottom As WorkPlaneProxy = GetWPForConstraint(startFace, "WP_Bottom")
            Dim along As Vector = startFace.Geometry.Normal.AsVector
            If constraintType = "Flush" Then along.ScaleBy(-1)
            Dim up As Vector = wpBottom.Plane.Normal.AsVector
            Dim across As Vector = along.CrossProduct(up)
            Dim oMatrix As Matrix = g_inventorApplication.TransientGeometry.CreateMatrix
            oMatrix.SetCoordinateSystem(g_inventorApplication.TransientGeometry.CreatePoint(0, 0, 0), across, along, up)
            ' WP_Mate, on the bar's face at X = 0, looks against its thickness: it is the bar's side
            ' nearer WP_Top (a mate) when the thickness runs along WP_Top's normal, else the far
            ' side (a flush one thickness further).
            Dim facing As Boolean = across.DotProduct(wpTop.Plane.Normal.AsVector) > 0
            For i As Integer = 0 To lisClamp.Item(0) - 1
                Dim oCol As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
                For j As Integer = 0 To lisClamp.Item(2) - 1
                    Dim oOcc As ComponentOccurrence = g_inventorApplication.ActiveDocument.ComponentDefinition.Occurrences.Add(newPath, oMatrix)
                    ' The bar starts the start offset before the start face.
                    AddConstraint(GetObjForConstraint(oOcc, "WA_Mate", "工作面"), startFace, constraintType, -CDbl(tbOffsetStart.Text) / 10)
                    ' Its side nearer WP_Top at phase × 铜排相距 + piece × (thickness + 叠排间距)
                    ' from it.
                    AddConstraint(wpTop, GetObjForConstraint(oOcc, "WP_Mate", "工作面"), If(facing, "Mate", "Flush"), i * lisClamp.Item(1) + j * (tpT + lisClamp.Item(3)) + If(facing, 0, tpT))
                    AddConstraint(wpBottom, GetObjForConstraint(oOcc, "XY 平面", "工作面"), "Flush", 0)
                    AssignColor(oOcc, phaseColor(i))
                    oCol.Add(oOcc)
                Next
                ' The pieces of one phase know each other.
                If oCol.Count > 1 Then
                    AddDpInfoInDoc(oCol)
                End If
            Next
        Catch ex As Exception
            MessageBox.Show("基于您的选择，放置母线可能存在问题，请检查后确认是否重新放置!", "放置母线")
        Finally
            g_inventorApplication.ActiveDocument.Update()
            oTrans.End()
            Me.Close()
        End Try
    End Sub
#End Region

#Region "关闭窗体"
    Private Sub PlaceMX_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        oHL.Clear()
        oHL1.Clear()
        startFace = Nothing
        endFace = Nothing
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
    ''' ResetSelections drops the picks, so a face already chosen is selected again to stay marked
    ''' while the other is picked.
    ''' </summary>
    Private Sub EnableSelection()
        oSelect.ResetSelections()
        If startFace IsNot Nothing Then
            oSelect.AddToSelectedEntities(startFace)
        End If
        If endFace IsNot Nothing Then
            oSelect.AddToSelectedEntities(endFace)
        End If
        oSelect.Enabled = True
    End Sub
#End Region

End Class
