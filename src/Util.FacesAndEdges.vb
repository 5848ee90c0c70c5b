' Geometric and property queries on Inventor faces, edges and occurrences. They feed the placement
' logic elsewhere in the module with side tests, axis indices, distances and part-type checks.
' Most measurements go through the shared g_inventorApplication.MeasureTools with no inference.
' Distances are usually compared after rounding to five decimals, so that tiny floating noise does
' not change the outcome. Several helpers classify faces or edges by the axis they line up with,
' returning ±1/±2/±3 for X/Y/Z. Face-based helpers reach the owning occurrence through
' oFace.Parent.Parent, so they expect face proxies taken from an assembly occurrence.
Imports Inventor
Imports Newtonsoft.Json.JsonConvert
Imports Newtonsoft.Json

Partial Module Util

    ''' <summary>
    ''' 获取法向量正反向的坐标
    ''' </summary>
    Public Function GetFacePos(ByVal startFace As Inventor.Face,
                            ByVal endFace As Inventor.Face, ByVal sParamName As String, ByVal startEdgeV As EdgeProxy) As Boolean

        Dim isPos As Boolean = False
        Dim oStartFace As Face = Nothing
        Dim oEndface As Face = Nothing
        Dim oMeasure As MeasureTools = g_inventorApplication.MeasureTools
        oStartFace = startFace
        oEndface = endFace
        ' Gap between the two faces the caller picked, in the assembly's coordinates.
        Dim distance2 As Double = oMeasure.GetMinimumDistance(oStartFace, oEndface, _
                                        InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)

        ' Looks for the other face of startFace's part that lies at the thickness distance from
        ' it.
        Dim parallelFace As Face = GetParallelFaceInPart(startFace, sParamName, startEdgeV)
        Dim distance3 As Double = 0.0
        ' If no such face is found, distance3 stays 0, so the test below can never pass and the
        ' result is False.
        If parallelFace IsNot Nothing Then
            Dim oMeasure2 As MeasureTools = g_inventorApplication.MeasureTools
            distance3 = oMeasure2.GetMinimumDistance(parallelFace, endFace, _
                                        InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
        End If

        ' True when startFace lies nearer to endFace than its opposite face does. For example, 2.0
        ' against 2.5 gives True.
        If distance2 < distance3 Then
            isPos = True
        End If

        Return isPos

    End Function
    Public Function GetTwoFacePos(ByVal startFace As Face, ByVal endFace As Face) As Boolean
        Dim isPos As Boolean = False
        ' The sign of the axis index decides whether a larger coordinate on startFace means True
        ' (+) or False (−).
        Dim index As Integer = GetFaceNormalAlignedToAxis(startFace)
        If index = 1 Then
            ' Each face is compared through its PointOnFace only. When the coordinates are equal,
            ' a positive index gives False and a negative index gives True.
            If startFace.PointOnFace.X > endFace.PointOnFace.X Then
                isPos = True
            Else
                isPos = False
            End If
        ElseIf index = -1 Then
            If startFace.PointOnFace.X > endFace.PointOnFace.X Then
                isPos = False
            Else
                isPos = True
            End If
        ElseIf index = 2 Then
            If startFace.PointOnFace.Y > endFace.PointOnFace.Y Then
                isPos = True
            Else
                isPos = False
            End If
        ElseIf index = -2 Then
            If startFace.PointOnFace.Y > endFace.PointOnFace.Y Then
                isPos = False
            Else
                isPos = True
            End If
        ElseIf index = 3 Then
            If startFace.PointOnFace.Z > endFace.PointOnFace.Z Then
                isPos = True
            Else
                isPos = False
            End If
        ElseIf index = -3 Then
            If startFace.PointOnFace.Z > endFace.PointOnFace.Z Then
                isPos = False
            Else
                isPos = True
            End If
        End If

        ' An index outside ±1..±3 matches no branch, so the result stays False.
        Return isPos
    End Function
    ''' <summary>
    ''' 获取其他面
    ''' </summary>
    Public Function GetParallelFaceInPart(ByVal oFace As Inventor.Face, ByVal sParamName As String, ByVal startEdgeV As EdgeProxy) As Face
        Dim isEqual As Boolean = False
        ' The face must be a proxy whose parent body belongs to a part occurrence; otherwise this
        ' cast fails.
        Dim oOcc As ComponentOccurrence = oFace.Parent.Parent
        Dim pCompDef As PartComponentDefinition = oOcc.Definition
        Dim oOtherFace As Face = Nothing
        Dim oProxyOtherFace As FaceProxy = Nothing
        Dim dValue As Double = 0.0
        Try
            ' Target distance is the named part parameter. If the name is not found, the Catch
            ' falls back to the nearest parallel-face gap measured by GetNonSmT.
            dValue = pCompDef.Parameters.Item(sParamName).Value
        Catch ex As Exception
            dValue = GetNonSmT(oFace)
        End Try

        Dim _Face As Inventor.Face
        ' Only the first solid body of the part is searched. Each face is turned into an assembly
        ' proxy so it can be compared and measured against oFace.
        For Each _Face In pCompDef.SurfaceBodies(1).Faces
            oOcc.CreateGeometryProxy(_Face, oProxyOtherFace)
            ' Skips the input face itself and any non-planar face.
            If Not oFace.Equals(oProxyOtherFace) And _
                oProxyOtherFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                Dim iDir As Integer = GetFaceNormalAligned(oFace, oProxyOtherFace)
                ' Faces whose alignment result is 2 are left out. Every other result goes on to
                ' the distance check.
                If iDir <> 2 Then
                    Dim distance2 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oFace, oProxyOtherFace, _
                                   InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
                    ' Both values are rounded to five decimals before comparing, so 0.3000000012
                    ' matches 0.3. The first match ends the loop, and that proxy is the one
                    ' returned.
                    If Math.Round(distance2, 5) = Math.Round(dValue, 5) Then
                        isEqual = True
                        Exit For
                    End If
                End If
            End If
        Next
        ' When nothing matched, the loop variable still holds the last face it tried, so Nothing
        ' is returned explicitly.
        If Not isEqual Then Return Nothing
        Return oProxyOtherFace
    End Function
    Public Function GetNonSmT(ByVal oFace As FaceProxy) As Double
        Dim oOcc As ComponentOccurrence = oFace.ContainingOccurrence
        Dim pCompDef As PartComponentDefinition = oOcc.Definition
        Dim _Face As Face
        ' Start value returned when no parallel planar face is found at a positive distance.
        Dim dValue As Double = 100000
        ' Works on the native (part-space) face, so the distances do not depend on where the
        ' occurrence sits.
        Dim oUnitVector As UnitVector = oFace.NativeObject.Geometry.Normal
        For Each _Face In pCompDef.SurfaceBodies(1).Faces
            If Not _Face.Equals(oFace.NativeObject) Then
                If _Face.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                    Dim oUnitVector2 As UnitVector = _Face.Geometry.Normal
                    ' Normals count as parallel within a 0.0001 tolerance, whether they point the
                    ' same way or the opposite way.
                    If oUnitVector.IsParallelTo(oUnitVector2, 0.0001) = True Then
                        Dim distance2 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(_Face, oFace.NativeObject, _
                                   InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
                        ' Zero distances are ignored, so coplanar or touching faces never become
                        ' the result. The smallest positive gap wins, e.g. gaps 0.3 and 1.2 give
                        ' 0.3.
                        If distance2 > 0 Then
                            If Math.Round(distance2, 5) < dValue Then
                                dValue = Math.Round(distance2, 5)
                            End If
                        End If
                    End If
                End If
            End If
        Next
        Return dValue
    End Function
    ''' <summary>
    ''' 如果正确，返回True
    ''' </summary>
    Public Function isDirReverse(tpType As Integer, startEdgeV As Inventor.Edge, _
                             ByVal endEdgeV As Object, _
                             ByVal oOcc As ComponentOccurrence,
                             Optional ByVal offsetV As String = "0") As Boolean

        Dim pCompDef As PartComponentDefinition = oOcc.Definition
        Dim bFlag As Boolean = False
        ' Both branches run the same measurement. They need the part parameter "Width" and work
        ' axes "WA_Mate_H" and "WA_Mate_H1", and throw if any of these is missing.
        If tpType = 1 Then
            Dim width As Double = pCompDef.Parameters.Item("Width").Value
            Dim oStartWorkAxis As WorkAxisProxy
            Dim oEndWorkAxis As WorkAxisProxy
            ' Work axes are proxied into the assembly so they can be measured against the edge,
            ' which is in assembly space.
            oOcc.CreateGeometryProxy(pCompDef.WorkAxes.Item("WA_Mate_H"), oStartWorkAxis)
            oOcc.CreateGeometryProxy(pCompDef.WorkAxes.Item("WA_Mate_H1"), oEndWorkAxis)
            ' Distances run from the edge's midpoint to each of the two axes.
            Dim distance2 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oStartWorkAxis, startEdgeV.Geometry.midpoint, _
                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
            Dim distance3 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oEndWorkAxis, startEdgeV.Geometry.midpoint, _
                                                 InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)

            ' Half the straight-line gap between the edge's end vertices. For a straight edge this
            ' is half its length.
            Dim distanceRef As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV.StartVertex, startEdgeV.StopVertex, _
                                InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference) / 2
            ' Example: an edge 4 long gives distanceRef 2. With Width 1, the result is True only
            ' if the midpoint is at least 2 from WA_Mate_H and at least 3 from WA_Mate_H1.
            If Math.Round(distance2, 5) >= Math.Round(distanceRef, 5) And _
                Math.Round(distance3, 5) >= Math.Round((distanceRef + width), 5) Then
                bFlag = True
            End If

        Else
            Dim width As Double = pCompDef.Parameters.Item("Width").Value
            Dim oStartWorkAxis As WorkAxisProxy
            Dim oEndWorkAxis As WorkAxisProxy
            oOcc.CreateGeometryProxy(pCompDef.WorkAxes.Item("WA_Mate_H"), oStartWorkAxis)
            oOcc.CreateGeometryProxy(pCompDef.WorkAxes.Item("WA_Mate_H1"), oEndWorkAxis)
            Dim distance2 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oStartWorkAxis, startEdgeV.Geometry.midpoint, _
                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
            Dim distance3 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oEndWorkAxis, startEdgeV.Geometry.midpoint, _
                                                 InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)

            Dim distanceRef As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV.StartVertex, startEdgeV.StopVertex, _
                                InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference) / 2
            If Math.Round(distance2, 5) >= Math.Round(distanceRef, 5) And _
                Math.Round(distance3, 5) >= Math.Round((distanceRef + width), 5) Then
                bFlag = True
            End If
        End If
        Return bFlag
    End Function

    ''' <summary>
    ''' 判断平面是否同侧
    ''' </summary>
    Public Function GetFaceInPart(ByVal oFace1 As Face, ByVal oFace2 As Face, ByVal iDir As Integer) As Boolean

        Dim bFlag As Boolean = False
        Dim oOcc1 As ComponentOccurrence = oFace1.Parent.Parent
        Dim oOcc2 As ComponentOccurrence = oFace2.Parent.Parent
        Dim compDef As PartComponentDefinition = oOcc1.Definition
        Dim oUnitVect As UnitVector = oFace2.Geometry.Normal
        ' Faces from different occurrences, or the same face passed twice, always give False.
        If oOcc1.Equals(oOcc2) And Not oFace1.Equals(oFace2) Then
            Dim oUnitVect2 As UnitVector = oFace1.Geometry.Normal
            ' iDir 1 asks for parallel normals and iDir 2 for perpendicular normals, both within
            ' 0.00001. Any other iDir gives False.
            If iDir = 1 Then
                If oUnitVect.IsParallelTo(oUnitVect2, 0.00001) Then
                    bFlag = True
                End If
            End If
            If iDir = 2 Then
                If oUnitVect.IsPerpendicularTo(oUnitVect2, 0.00001) Then
                    bFlag = True
                End If
            End If
        End If
        Return bFlag
    End Function
    ''' <summary>
    ''' 获取标准面之间的距离
    ''' </summary>
    Public Function GetTPDirMinDis(ByVal oFace1 As Face, _
                                  ByVal oPt1 As Point, _
                                  ByVal oFace2 As Face, _
                                  ByVal oPt2 As Point) As Double
        ' Axis index (1..3) along which the two picked points lie furthest apart. Neighbour faces
        ' are kept only if their normal lines up with that axis.
        Dim iDir As Integer = GetTypeTPDir(oFace1, oPt1, oFace2, oPt2)
        Dim fList1 As New ArrayList
        Dim fList2 As New ArrayList

        ' Collects the planar faces next to oFace1 across its edges. A neighbour touching along
        ' several edges is added more than once, which does not change the minimum.
        For Each iEdge As Edge In oFace1.Edges
            For Each iFace As Face In iEdge.Faces
                If Not iFace.Equals(oFace1) Then
                    If iFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                        If Math.Abs(GetFaceNormalAlignedToAxis(iFace)) = iDir Then
                            fList1.Add(iFace)
                        End If
                    End If
                End If
            Next
        Next

        ' Same collection for oFace2.
        For Each iEdge As Edge In oFace2.Edges
            For Each iFace As Face In iEdge.Faces
                If Not iFace.Equals(oFace2) Then
                    If iFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                        If Math.Abs(GetFaceNormalAlignedToAxis(iFace)) = iDir Then
                            fList2.Add(iFace)
                        End If
                    End If
                End If
            Next
        Next
        ' Needs at least one matching neighbour on each side; otherwise Item(0) throws. The first
        ' pair seeds the minimum.
        Dim sDis1 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(fList1.Item(0), fList2.Item(0), _
                                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)


        Dim sDis2 As Double = 0.0
        ' Checks every pair of neighbours and keeps the smallest face-to-face distance.
        For i As Integer = 0 To fList1.Count - 1
            For j As Integer = 0 To fList2.Count - 1
                sDis2 = g_inventorApplication.MeasureTools.GetMinimumDistance(fList1.Item(i), fList2.Item(j), _
                                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
                If sDis1 > sDis2 Then
                    sDis1 = sDis2
                End If
            Next
        Next
        Return sDis1

    End Function
    ''' <summary>
    ''' 根据点获取最近面两条边
    ''' </summary>
    Public Function GetCloseEdgesWithPt(ByVal oFace As Face, ByVal oPt As Point, ByVal dirH As Integer, ByVal dirV As Integer) As ArrayList
        Dim oEdgeLoop As EdgeLoop = Nothing
        ' Exit For leaves oEdgeLoop on the face's outer loop, so inner loops (holes) are never
        ' searched.
        For Each oEdgeLoop In oFace.EdgeLoops
            If oEdgeLoop.IsOuterEdgeLoop Then
                Exit For
            End If
        Next
        Dim sDirHList As New ArrayList
        ' Edges are grouped by the axis index from GetEdgeDirectionWithAxis. Edges that lie on no
        ' axis return 0 and fall into no group unless 0 is the direction asked for.
        For Each oEdge As Edge In oEdgeLoop.Edges
            Dim idir As Integer = GetEdgeDirectionWithAxis(oEdge)
            If idir = dirH Then
                sDirHList.Add(oEdge)
            End If
        Next

        Dim sDirVList As New ArrayList
        For Each oEdge As Edge In oEdgeLoop.Edges
            Dim idir As Integer = GetEdgeDirectionWithAxis(oEdge)
            If idir = dirV Then
                sDirVList.Add(oEdge)
            End If
        Next
        Dim selList As New ArrayList
        ' Each group needs at least two edges, and only the first two are compared. On a tie the
        ' second edge is chosen.
        Dim dis1 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oPt, sDirHList.Item(0), _
                                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
        Dim dis2 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(oPt, sDirHList.Item(1), _
                                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
        If dis1 < dis2 Then
            selList.Add(sDirHList.Item(0))
        Else
            selList.Add(sDirHList.Item(1))
        End If

        dis1 = g_inventorApplication.MeasureTools.GetMinimumDistance(oPt, sDirVList.Item(0), _
                                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
        dis2 = g_inventorApplication.MeasureTools.GetMinimumDistance(oPt, sDirVList.Item(1), _
                                                    InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
        If dis1 < dis2 Then
            selList.Add(sDirVList.Item(0))
        Else
            selList.Add(sDirVList.Item(1))
        End If
        ' Holds two edges: the nearest one along dirH first, then the nearest one along dirV.
        Return selList
    End Function
    ''' <summary>
    ''' 获取边方向
    ''' </summary>
    Public Function GetEdgeDirectionWithAxis(ByVal oEdge As Edge) As Integer
        ' The edge's bounding box shows which axis it runs along. Its extent is zero in the other
        ' two.
        Dim maxP As Point = oEdge.Evaluator.RangeBox.MaxPoint
        Dim minP As Point = oEdge.Evaluator.RangeBox.MinPoint
        Dim iType As Integer = 0

        ' Example: a line from (0,0,0) to (0,0,5) has zero X and Y extent and returns 3. A line
        ' along X returns 1 and a line along Y returns 2. Slanted or curved edges return 0. A
        ' degenerate edge with no extent matches the first test and returns 3.
        If Math.Round(maxP.X - minP.X, 5) = 0 And _
            Math.Round(maxP.Y - minP.Y, 5) = 0 Then
            iType = 3
        ElseIf Math.Round(maxP.Y - minP.Y, 5) = 0 And _
                Math.Round(maxP.Z - minP.Z, 5) = 0 Then
            iType = 1
        ElseIf Math.Round(maxP.Z - minP.Z, 5) = 0 And _
                Math.Round(maxP.X - minP.X, 5) = 0 Then
            iType = 2
        End If

        Return iType
    End Function
    Public Function GetFaceWidth(ByVal oFace1 As Face, ByVal oFace2 As Face) As ArrayList
        Dim arList As New ArrayList
        ' Uses the face's parametric range rather than its model-space box. The smaller of the two
        ' spans is taken and divided by 10, e.g. spans 20 and 5 give 0.5.
        Dim x1 As Double = Math.Abs(oFace1.Evaluator.ParamRangeRect.MaxPoint.X - oFace1.Evaluator.ParamRangeRect.MinPoint.X)
        Dim y1 As Double = Math.Abs(oFace1.Evaluator.ParamRangeRect.MaxPoint.Y - oFace1.Evaluator.ParamRangeRect.MinPoint.Y)
        arList.Add(Math.Min(x1, y1) / 10)
        ' The list holds one entry when oFace2 is Nothing and two otherwise.
        If oFace2 IsNot Nothing Then
            Dim x2 As Double = Math.Abs(oFace2.Evaluator.ParamRangeRect.MaxPoint.X - oFace2.Evaluator.ParamRangeRect.MinPoint.X)
            Dim y2 As Double = Math.Abs(oFace2.Evaluator.ParamRangeRect.MaxPoint.Y - oFace2.Evaluator.ParamRangeRect.MinPoint.Y)
            arList.Add(Math.Min(x2, y2) / 10)
        End If

        Return arList
    End Function
    Public Function GetEdgeParallelWithFace(ByVal oFace1 As Face, ByVal oFace2 As Face) As ArrayList
        Dim arrRList As New ArrayList
        Dim Edgelist As New ArrayList
        ' A line edge whose direction is perpendicular to oFace1's normal runs parallel to oFace1.
        ' Non-line edges are skipped.
        Dim oUnitVect As UnitVector = oFace1.Geometry.Normal
        For Each oEdge As Edge In oFace2.Edges
            If oEdge.CurveType = CurveTypeEnum.kLineCurve Then
                Dim oUnitVect1 As UnitVector = oEdge.Geometry.Direction
                ' Edges parallel to oFace1, within 0.00001.
                If oUnitVect1.IsPerpendicularTo(oUnitVect, 0.00001) Then
                    Edgelist.Add(oEdge)
                End If
            End If
        Next

        ' At least one such edge is needed, or Item(0) throws. Only the first two are measured.
        Dim dis1 As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(Edgelist.Item(0), oFace1)
        Dim dis2 As Double = 0.0
        ' With a single edge, dis2 stays 0, so the list becomes {dis1, 0}.
        If Not Edgelist.Count <= 1 Then
            dis2 = g_inventorApplication.MeasureTools.GetMinimumDistance(Edgelist.Item(1), oFace1)
        End If
        ' Larger distance first, smaller second.
        arrRList.Add(Math.Max(dis1, dis2))
        arrRList.Add(Math.Min(dis1, dis2))

        Return arrRList
    End Function

    Public Function GetTypeTPDir(ByVal oFace1 As Face, _
                                 ByVal oPt1 As Point, _
                                 ByVal oFace2 As Face, _
                                 ByVal oPt2 As Point) As Integer
        ' The sign of the normal is dropped. Only the axis the face is normal to matters.
        Dim dir As Integer = Math.Abs(GetFaceNormalAlignedToAxis(oFace1))
        Dim dis1 As Double
        Dim dis2 As Double
        Dim iType As Integer = 0
        ' For a face normal to Z, the point separations along X and Y are compared and the larger
        ' one wins. On a tie the second axis wins. The other two branches work the same way in
        ' their own planes.
        If dir = 3 Then
            dis1 = Math.Abs(oPt1.X - oPt2.X)
            dis2 = Math.Abs(oPt1.Y - oPt2.Y)

            If dis1 > dis2 Then
                iType = 1
            Else
                iType = 2
            End If
        ElseIf dir = 2 Then
            dis1 = Math.Abs(oPt1.X - oPt2.X)
            dis2 = Math.Abs(oPt1.Z - oPt2.Z)
            If dis1 > dis2 Then
                iType = 1
            Else
                iType = 3
            End If

        ElseIf dir = 1 Then
            dis1 = Math.Abs(oPt1.Y - oPt2.Y)
            dis2 = Math.Abs(oPt1.Z - oPt2.Z)
            If dis1 > dis2 Then
                iType = 2
            Else
                iType = 3
            End If
        End If

        ' Stays 0 when the face is not lined up with any axis.
        Return iType
    End Function
    ''' <summary>
    ''' 获取控制杆位置
    ''' </summary>
    Public Function GetMxControlPos(ByVal startFace As Face, ByVal offsetStart As Double, _
                                    ByVal endFace As Face, ByVal offsetEnd As Double) As ArrayList
        Dim valV As Double = 0.0
        ' If either face is Nothing, valV stays 0 and the list holds 0.
        If startFace IsNot Nothing And endFace IsNot Nothing Then
            ' When the alignment result is 0, both offsets (divided by 10) are added to the gap.
            ' Otherwise the end offset is subtracted.
            Dim idir As Integer = GetFaceNormalAligned(startFace, endFace)
            If idir = 0 Then
                ' Example: gap 12.34 with offsets 5 and 3 gives 12.34 + 0.5 + 0.3 = 13.14 in the
                ' first case and 12.34 + 0.5 − 0.3 = 12.54 in the second.
                valV = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace, _
                InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference) + offsetStart / 10 + offsetEnd / 10
            Else
                valV = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace, _
                InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference) + offsetStart / 10 - offsetEnd / 10
            End If

        End If
        Dim ArrList As New ArrayList
        ' Scaled by 10 and rounded to a whole number, so 13.14 becomes 131. Math.Round's default
        ' midpoint rule sends .5 to the nearest even number.
        ArrList.Add(Math.Round(valV * 10, 0))
        Return ArrList
    End Function
    Public Function IsSupportPart(ByVal oFace As Face, ByVal sTxt As String) As Boolean
        Dim isLPPart As Boolean = False
        Dim oOcc As ComponentOccurrence = oFace.Parent.Parent
        ' Reads the document behind the face's occurrence. The property set lookup sits outside
        ' the Try, so a failure there is not caught.
        Dim oDoc As Document = oOcc.Definition.Document
        Dim oPropertySet As PropertySet
        oPropertySet = oDoc.PropertySets.Item("Inventor User Defined Properties")
        Try
            ' The property "对象类型" must equal sTxt exactly. If the property is missing, the
            ' exception is caught and the result is False.
            If oPropertySet.Item("对象类型").Value = sTxt Then
                isLPPart = True
            End If
        Catch ex As Exception
            isLPPart = False
        End Try
        Return isLPPart
    End Function
    Public Function IsTpPart(ByVal oFace As Face, ByVal sTxt As String) As Boolean
        Dim isBMFace As Boolean = False
        Dim oOcc As ComponentOccurrence = oFace.Parent.Parent
        Dim oDoc As Document = oOcc.Definition.Document
        Dim oPropertySet As PropertySet
        oPropertySet = oDoc.PropertySets.Item("Inventor User Defined Properties")
        Try
            ' Unlike IsSupportPart, this test passes when sTxt appears anywhere inside the
            ' property value.
            If oPropertySet.Item("对象类型").Value.ToString.Contains(sTxt) Then
                isBMFace = True
            End If
        Catch ex As Exception
            isBMFace = False
        End Try
        Return isBMFace
    End Function
    Public Function IsTpPartA(ByVal oOcc As ComponentOccurrence, ByVal sTxt As String) As Boolean
        Dim isBMFace As Boolean = False


        ' Same substring test as IsTpPart, but it starts from an occurrence. The whole lookup is
        ' inside the Try, so any failure, such as a missing property set, gives False.
        Try
            Dim oDoc As Document = oOcc.Definition.Document
            Dim oPropertySet As PropertySet
            oPropertySet = oDoc.PropertySets.Item("Inventor User Defined Properties")
            If oPropertySet.Item("对象类型").Value.ToString.Contains(sTxt) Then
                isBMFace = True
            End If
        Catch ex As Exception
            isBMFace = False
        End Try

        Return isBMFace
    End Function

End Module
