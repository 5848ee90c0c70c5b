' Helpers for an Inventor add-in that operate through the shared g_inventorApplication. They
' remove existing commands and controls by internal name, turn a busbar part's "对象类型" user
' property into a numeric code in tpXingHao, and pick particular edges on a face's outer loop.
' They also drop an iFeature into a sheet metal part and place copies of a part constrained to
' hole-centre axes. PlaceIfeature depends on GetOtherMinEdge, IsCloseToMinPt and GetiFeatureParam,
' and the axis proxies that CreateWaOnPt returns are the waLis that PlaceJYZ consumes.
Imports Inventor
Partial Module Util
    ''' <summary>
    ''' Deletes only the first control definition whose internal name matches, and Exit For stops
    ''' enumerating the collection right after the deletion; when nothing matches, nothing happens.
    ''' </summary>
    Public Sub RemoveExistCommand(sInternal As String)
        Dim oCtrlDef As ControlDefinition

        For Each oCtrlDef In g_inventorApplication.CommandManager.ControlDefinitions
            If oCtrlDef.InternalName = sInternal Then
                oCtrlDef.Delete()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same first-match deletion as RemoveExistCommand, but limited to the controls of one
    ''' CommandControls collection, such as a menu or panel.
    ''' </summary>
    Public Sub RemoveExistItem(LinearMenu As CommandControls, sInternal As String)
        Dim oCtrl As CommandControl
        For Each oCtrl In LinearMenu
            If oCtrl.InternalName = sInternal Then
                oCtrl.Delete()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets the module-level tpXingHao and returns nothing; tpXingHao keeps its previous value when
    ''' IsTpPartA rejects the occurrence or the property matches none of the cases below.
    ''' </summary>
    Public Sub GetTpXingHao(oOcc As ComponentOccurrence)
        Dim sFileName As String
        Dim oDoc As Document
        Dim oMatProp As PropertySet

        If IsTpPartA(oOcc, "铜排") = False Then Exit Sub
        oDoc = oOcc.Definition.Document
        oMatProp = oDoc.PropertySets.Item("Inventor User Defined Properties")
        ' The value is trimmed so stray spaces around the property text don't defeat the exact
        ' comparisons that follow.
        sFileName = oMatProp.Item("对象类型").Value.ToString.Trim
        If sFileName = "铜排-Z" Then
            tpXingHao = 4

        ElseIf sFileName = "铜排-Z-90" Then
            tpXingHao = 3
        ElseIf sFileName = "铜排-L" Then
            tpXingHao = 2
        ElseIf sFileName.Contains("铜排-I") Then
            tpXingHao = 1
        ElseIf sFileName = "铜排-Spoon" Then
            tpXingHao = 51
        ElseIf sFileName = "铜排-Spoon-Opposite" Then
            tpXingHao = 52
        ElseIf sFileName = "铜排-Spoon-90" Then
            tpXingHao = 6
        ElseIf sFileName = "铜排-U" Then
            tpXingHao = 7
        End If
    End Sub
    ''' <summary>
    ''' Splits on semicolons and keeps empty pieces, so "a;;b" yields "a", "", "b", a trailing ";"
    ''' adds a final empty item, and an empty string yields one empty item.
    ''' </summary>
    Public Function GetParamLis(sLis As String) As ArrayList
        Dim aryTxt() As String
        Dim aryLis As New ArrayList

        aryTxt = sLis.Split(";")
        For i = 0 To aryTxt.Length - 1
            aryLis.Add(aryTxt(i))
        Next
        Return aryLis
    End Function
    ''' <summary>
    ''' Finds the shortest edge length on the face's outer loop and collects every edge of that
    ''' length. It then returns whichever of the first two collected edges borders a cylindrical
    ''' face; if both do, the second wins because its check runs last.
    ''' </summary>
    Public Function GetMiniEdgeConnectCylinder(oFace As Face) As Edge '获取与这个面连接过来的最小边
        Dim oFoundEdge As Edge = Nothing
        Dim oLoop As EdgeLoop = Nothing
        Dim oObjCol As ObjectCollection

        For Each oLoop In oFace.EdgeLoops
            If oLoop.IsOuterEdgeLoop Then Exit For
        Next

        oObjCol = g_inventorApplication.TransientObjects.CreateObjectCollection()

        If Not oLoop Is Nothing Then
            Dim dis, dis2, dis3 As Double
            Dim i As Integer
            Dim oFace1 As Face
            Dim oFace2 As Face
            Dim oEdge As Edge

            oEdge = oLoop.Edges.Item(1)
            ' Length is taken as the distance between the edge's end vertices, which equals the
            ' true length for straight edges.
            dis = g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge.StartVertex, oEdge.StopVertex)
            For i = 2 To oLoop.Edges.Count
                dis2 = g_inventorApplication.MeasureTools.GetMinimumDistance(oLoop.Edges.Item(i).StartVertex, oLoop.Edges.Item(i).StopVertex)
                ' Rounding to 5 places makes near-equal lengths tie, e.g. 2.000001 and 2.000004
                ' both become 2.00000, so both edges are collected below.
                If Math.Round(dis2, 5) < Math.Round(dis, 5) Then
                    dis = dis2
                End If
            Next

            For i = 1 To oLoop.Edges.Count
                dis3 = g_inventorApplication.MeasureTools.GetMinimumDistance(oLoop.Edges.Item(i).StartVertex, oLoop.Edges.Item(i).StopVertex)
                If Math.Round(dis3, 5) = Math.Round(dis, 5) Then
                    oObjCol.Add(oLoop.Edges.Item(i))
                End If
            Next

            ' Item(1) and Item(2) expect at least two edges of the shortest length, like the two
            ' short sides of a rectangular face.
            For Each oFace1 In oObjCol.Item(1).faces
                If oFace1.SurfaceType = SurfaceTypeEnum.kCylinderSurface Then
                    oFoundEdge = oObjCol.Item(1)
                    Exit For
                End If
            Next
            For Each oFace2 In oObjCol.Item(2).faces
                If oFace2.SurfaceType = SurfaceTypeEnum.kCylinderSurface Then
                    oFoundEdge = oObjCol.Item(2)
                    Exit For
                End If
            Next
        Else
            oFoundEdge = Nothing
        End If
        GetMiniEdgeConnectCylinder = oFoundEdge
    End Function
    ''' <summary>
    ''' Uses the same shortest-edge collection as GetMiniEdgeConnectCylinder, then returns whichever
    ''' of the first two collected edges lies nearer to oPt.
    ''' </summary>
    Public Function GetMiniEdgeClosePt(oFace As Face, oPt As Point) As Edge
        Dim oLoop As EdgeLoop = Nothing
        Dim oObjCol As ObjectCollection
        Dim oEdge As Edge

        For Each oLoop In oFace.EdgeLoops
            If oLoop.IsOuterEdgeLoop Then Exit For
        Next

        oObjCol = g_inventorApplication.TransientObjects.CreateObjectCollection()

        If Not oLoop Is Nothing Then
            Dim dis, dis2, dis3, dis4, dis5 As Double
            Dim i As Integer

            oEdge = oLoop.Edges.Item(1)
            dis = g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge.StartVertex, oEdge.StopVertex)
            For i = 2 To oLoop.Edges.Count
                dis2 = g_inventorApplication.MeasureTools.GetMinimumDistance(oLoop.Edges.Item(i).StartVertex, oLoop.Edges.Item(i).StopVertex)
                If Math.Round(dis2, 5) < Math.Round(dis, 5) Then
                    dis = dis2
                End If
            Next

            For i = 1 To oLoop.Edges.Count
                dis3 = g_inventorApplication.MeasureTools.GetMinimumDistance(oLoop.Edges.Item(i).StartVertex, oLoop.Edges.Item(i).StopVertex)
                If Math.Round(dis3, 5) = Math.Round(dis, 5) Then
                    oObjCol.Add(oLoop.Edges.Item(i))
                End If
            Next

            dis4 = g_inventorApplication.MeasureTools.GetMinimumDistance(oObjCol.Item(1), oPt)
            dis5 = g_inventorApplication.MeasureTools.GetMinimumDistance(oObjCol.Item(2), oPt)
            ' For example, distances 0.3 and 1.2 return the first edge; on a tie the second edge
            ' is returned.
            If dis4 < dis5 Then
                GetMiniEdgeClosePt = oObjCol.Item(1)
            Else
                GetMiniEdgeClosePt = oObjCol.Item(2)
            End If
        Else
            GetMiniEdgeClosePt = Nothing
        End If
    End Function
    ''' <summary>
    ''' Opens the part behind the face's occurrence without showing it and builds an iFeature
    ''' definition from sPath. It fills the definition's inputs by name, adds the feature, and
    ''' returns it after closing the part. Face and edge arrive as assembly proxies, so their
    ''' NativeObject is what the part-level inputs receive.
    ''' </summary>
    Public Function PlaceIfeature(oFace As Face, oEdge As Edge, sPath As String, holeDia As String, dis As String, tpW As String, holeLen As String, holeDis As String) As iFeature
        Dim oOcc As ComponentOccurrence = oFace.ContainingOccurrence
        Dim oPartDoc As PartDocument = g_inventorApplication.Documents.Open(oOcc.Definition.Document.fullfilename, False)
        ' The assignment requires the part to be sheet metal.
        Dim oSheet As SheetMetalComponentDefinition = oPartDoc.ComponentDefinition
        Dim oFea As PartFeatures = oSheet.Features
        Dim oIfeatureDef As iFeatureDefinition = oFea.iFeatures.CreateiFeatureDefinition(sPath)
        ' The edge perpendicular to the picked one spans the face; its length becomes minDis, and
        ' its direction code chooses which range-box corner IsCloseToMinPt tests.
        Dim oMinEdge As Edge = GetOtherMinEdge(oFace.NativeObject, oEdge.NativeObject, False)
        Dim minDis As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oMinEdge.StartVertex, oMinEdge.StopVertex)
        Dim edgeDirec As Integer
        Dim isCloseToMin As Boolean
        Dim oIfeatureInput As iFeatureInput
        Dim oIfeatureInputParam As iFeatureParameterInput
        Dim oIfeature As iFeature

        edgeDirec = GetEdgeDirectionWithAxis(oMinEdge)
        isCloseToMin = IsCloseToMinPt(oFace.NativeObject, oEdge.NativeObject, edgeDirec)
        ' When the picked edge isn't at the tested corner, the opposite parallel edge of the part
        ' takes its place, and the distance input is measured from there instead.
        If isCloseToMin = False Then
            oEdge = GetOtherMinEdge(oFace.NativeObject, oEdge.NativeObject, True)
        End If
        For Each oIfeatureInput In oIfeatureDef.iFeatureInputs
            Select Case oIfeatureInput.Name
                Case "参考直线1"
                    Dim oIfeatureInputLine As iFeatureEntityInput = oIfeatureInput
                    ' Still the picked proxy, unless the part's opposite edge replaced it above.
                    oIfeatureInputLine.Entity = If(isCloseToMin, oEdge.NativeObject, oEdge)
                Case "草图平面1"
                    Dim oIfeatureSketchInput As iFeatureSketchPlaneInput = oIfeatureInput
                    oIfeatureSketchInput.PlaneInput = oFace.NativeObject
                Case "Width"
                    oIfeatureInputParam = oIfeatureInput
                    oIfeatureInputParam.Expression = tpW & "mm"
                Case "孔径"
                    oIfeatureInputParam = oIfeatureInput
                    oIfeatureInputParam.Expression = holeDia & "mm"
                Case "孔长"
                    oIfeatureInputParam = oIfeatureInput
                    oIfeatureInputParam.Expression = holeLen & "mm"
                Case "孔距"
                    oIfeatureInputParam = oIfeatureInput
                    oIfeatureInputParam.Expression = holeDis & "mm"
                Case "距离"
                    oIfeatureInputParam = oIfeatureInput
                    If isCloseToMin = False Then
                        ' minDis is in Inventor's internal centimetres while dis is in
                        ' millimetres; for example minDis 5 and dis 10 give (5 - 1) * 10 = 40mm,
                        ' the same position counted from the opposite edge.
                        oIfeatureInputParam.Expression = ((minDis - dis / 10) * 10) & "mm"
                    Else
                        oIfeatureInputParam.Expression = dis & "mm"
                    End If
            End Select
        Next
        oIfeature = oFea.iFeatures.Add(oIfeatureDef)
        ' For the opposite-edge case, the perpendicular edge is projected into the feature's first
        ' sketch and given a driven dimension. The distance parameter is then tied to that
        ' dimension minus dis, so it tracks the face width.
        If isCloseToMin = False Then
            Dim oSketch As Sketch
            Dim oSketchLine As SketchLine
            Dim oTwoDis As TwoPointDistanceDimConstraint
            Dim oP1 As Parameter

            oSketch = oIfeature.Sketches.Item(1)
            oSketchLine = oSketch.AddByProjectingEntity(oMinEdge)
            oTwoDis = oSketch.DimensionConstraints.AddTwoPointDistance(oSketchLine.StartSketchPoint, oSketchLine.EndSketchPoint, DimensionOrientationEnum.kAlignedDim, oSketchLine.Geometry.MidPoint, True)
            oP1 = GetiFeatureParam(oIfeature)
            If Not oP1 Is Nothing Then
                ' The expression takes the form "<dimension parameter name>-10mm" when dis is 10.
                oP1.Expression = oTwoDis.Parameter.Name & "-" & dis & "mm"
            End If
        End If
        ' SkipSave is True, so this call writes nothing to disk.
        oPartDoc.Close(True)
        PlaceIfeature = oIfeature
    End Function
    ''' <summary>
    ''' Returns the first iFeature parameter whose name contains ":距离", or Nothing when none does.
    ''' </summary>
    Public Function GetiFeatureParam(oIfeature As iFeature) As Parameter
        Dim oParam As Parameter = Nothing
        For Each oParam In oIfeature.Parameters
            If oParam.Name.Contains(":距离") Then
                Return oParam
            End If
        Next
        GetiFeatureParam = Nothing
    End Function
    ''' <summary>
    ''' Decides by direction code: 1 tests whether the edge touches the range box's minimum corner,
    ''' 2 or 3 test the maximum corner, and any other code returns True. The comparison is with
    ''' exactly zero, so only an edge passing through that corner counts.
    ''' </summary>
    Public Function IsCloseToMinPt(oFace As Face, oEdge As Edge, dirType As Integer) As Boolean
        Dim oPtMax, oPtMin As Point
        Dim dis1, dis2 As Double

        oPtMax = oFace.Evaluator.RangeBox.MaxPoint
        oPtMin = oFace.Evaluator.RangeBox.MinPoint
        dis1 = g_inventorApplication.MeasureTools.GetMinimumDistance(oPtMin, oEdge)
        dis2 = g_inventorApplication.MeasureTools.GetMinimumDistance(oPtMax, oEdge)
        If dirType = 1 Then
            If dis1 = 0 Then
                IsCloseToMinPt = True
            Else
                IsCloseToMinPt = False
            End If
        ElseIf dirType = 2 Or dirType = 3 Then
            If dis2 = 0 Then
                IsCloseToMinPt = True
            Else
                IsCloseToMinPt = False
            End If
        Else
            IsCloseToMinPt = True
        End If
    End Function
    ''' <summary>
    ''' Returns the first edge on the outer loop, other than oEdge itself, that is parallel
    ''' (isParallel True) or perpendicular to it. It returns Nothing when the face has no outer loop
    ''' or no edge qualifies; Geometry.Direction expects straight edges.
    ''' </summary>
    Public Function GetOtherMinEdge(oFace As Face, oEdge As Edge, isParallel As Boolean) As Edge
        Dim oLoop As EdgeLoop = Nothing
        Dim hasOuterLoop As Boolean = False
        Dim oDirect As UnitVector
        Dim isFound As Boolean
        Dim oEdgeS As Edge

        For Each oLoop In oFace.EdgeLoops
            If oLoop.IsOuterEdgeLoop Then
                hasOuterLoop = True
                Exit For
            End If
        Next
        If hasOuterLoop = False Then
            GetOtherMinEdge = Nothing
        Else
            oDirect = oEdge.Geometry.Direction
            isFound = False
            oEdgeS = Nothing
            For Each oEdgeS In oLoop.Edges
                If Not oEdgeS.Equals(oEdge) Then
                    If isParallel = True Then
                        If oDirect.IsParallelTo(oEdgeS.Geometry.Direction) Then
                            isFound = True
                            Exit For
                        End If
                    Else
                        If oDirect.IsPerpendicularTo(oEdgeS.Geometry.Direction) Then
                            isFound = True
                            Exit For
                        End If
                    End If
                End If
            Next
            ' Without this reset a failed search would return whatever edge the loop visited last.
            If isFound = False Then
                oEdgeS = Nothing
            End If
            GetOtherMinEdge = oEdgeS
        End If
    End Function
    ''' <summary>
    ''' Works on the last sketch in the face's part. For each of its hole-centre points it adds a
    ''' hidden work axis normal to the face, and it returns those axes as assembly proxies, in point
    ''' order.
    ''' </summary>
    Public Function CreateWaOnPt(oFace As Face, oIfeature As iFeature) As ArrayList
        Dim oWaProxy As WorkAxisProxy = Nothing
        Dim aryLis As New ArrayList
        ' A face proxy's parent is the body proxy, whose parent is the occurrence.
        Dim oOcc As ComponentOccurrence = oFace.Parent.Parent
        Dim oCompDef As PartComponentDefinition = oOcc.Definition
        Dim oSketch As Sketch = oCompDef.Sketches.item(oCompDef.Sketches.Count)

        For Each oPt As SketchPoint In oSketch.SketchPoints
            If oPt.HoleCenter = True Then
                Dim oWA As WorkAxis = oCompDef.WorkAxes.AddByNormalToSurface(oFace.NativeObject, oPt, False)
                oWA.Visible = False
                oOcc.CreateGeometryProxy(oWA, oWaProxy)
                aryLis.Add(oWaProxy)
            End If
        Next
        CreateWaOnPt = aryLis
    End Function
    ''' <summary>
    ''' Places one copy of jyzPath per entry in waLis. Each copy's last work axis is mated to that
    ''' axis, and its last work plane is made flush with the face at offset tpT, so the constraints
    ''' alone do the positioning.
    ''' </summary>
    Public Sub PlaceJYZ(oDoc As AssemblyDocument, oFace As Face, jyzPath As String, waLis As ArrayList, tpT As Double)
        Dim oAssy As AssemblyComponentDefinition = oDoc.ComponentDefinition
        Dim oTrans As TransientGeometry = g_inventorApplication.TransientGeometry
        Dim oMtx As Matrix = oTrans.CreateMatrix()

        ' A zero-angle rotation leaves the identity matrix, so every copy starts at the assembly
        ' origin before constraints move it.
        oMtx.SetToRotation(0, oTrans.CreateVector(1, 0, 0), oTrans.CreatePoint(0, 0, 0))
        For i = 0 To waLis.Count - 1
            Dim oOcc As ComponentOccurrence = oAssy.Occurrences.Add(jyzPath, oMtx)
            Dim oPartDef As PartComponentDefinition = oOcc.Definition
            Dim oPlaneProxy As WorkPlaneProxy
            Dim oWp As WorkPlane = oPartDef.WorkPlanes(oPartDef.WorkPlanes.Count)
            Dim oAxisProxy As WorkAxisProxy
            Dim oWa As WorkAxis = oPartDef.WorkAxes(oPartDef.WorkAxes.Count)

            oOcc.CreateGeometryProxy(oWp, oPlaneProxy)
            oOcc.CreateGeometryProxy(oWa, oAxisProxy)
            oAssy.Constraints.AddMateConstraint(oAxisProxy, waLis.Item(i), 0)
            oAssy.Constraints.AddFlushConstraint(oPlaneProxy, oFace, tpT)
        Next
    End Sub
    ''' <summary>
    ''' Returns the 1-based index of the first item whose first attribute set is named sTxt, or 0 if
    ''' there is none; late binding accepts any collection with Count and Item.
    ''' </summary>
    Public Function GetCons(oCons As Object, sTxt As String) As Integer
        Dim i
        Dim iResult As Integer = 0
        For i = 1 To oCons.Count
            If oCons.Item(i).AttributeSets.Count > 0 Then
                If oCons.Item(i).AttributeSets(1).Name = sTxt Then
                    iResult = i
                    Exit For
                End If
            End If
        Next
        GetCons = iResult
    End Function
End Module
