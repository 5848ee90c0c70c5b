' Finds, for a planar face of a part occurrence, the parallel face across the material and the two
' straight edges on it that match two given start edges, and returns them as assembly-context
' proxies with the thickness. GetThickness supplies the thickness, either from the part's
' thickness parameter or from the faces bordering the start edges. GetOppositeFaceEdges then
' accepts a face or edge only when its minimum distance, rounded to five decimals, equals that
' thickness. Parts with the Dp info are searched in the far occurrence at a widened span unless
' the thickness equals tpT; other parts are searched in their own definition.
Imports Inventor
Imports Newtonsoft.Json

Partial Module Util


    ''' <summary>
    ''' Returns [opposite face proxy, edge proxy parallel to startEdgeV, edge proxy parallel to
    ''' startEdgeH, thickness rounded to 5 places], or an empty list when no opposite face is found
    ''' in a part without the Dp info, or in a stacked part at the stack span. tpT defaults to 0,
    ''' so the stacked span is used unless the computed thickness equals tpT.
    ''' </summary>
    Public Function GetOppositeFaceEdges(oFace As FaceProxy, startEdgeV As EdgeProxy, startEdgeH As EdgeProxy, Optional tpT As Double = Nothing) As ArrayList
        Dim oOcc As ComponentOccurrence = oFace.ContainingOccurrence
        ' isDp selects the search route below: across to the far occurrence, inside the own part
        ' at tpT, or inside the own part with a choice among several candidates.
        Dim isDp As Boolean = Util.IsDpInfoAttr(oOcc)
        Dim thickness As Double = Nothing
        ' Computed once, before any branch, because the Dp branch compares it with tpT before
        ' widening it.
        thickness = GetThickness(oFace, startEdgeV, startEdgeH)
        Dim tempFace As Face = Nothing
        Dim tempEdge1 As Edge = Nothing
        Dim tempEdge2 As Edge = Nothing
        Dim result As New ArrayList
        If (isDp) Then
            Dim oPartCompDef = CType(oOcc.Definition, PartComponentDefinition)
            If thickness <> tpT Then         '函数内使用上边计算的厚度。
                Dim dpinfo As ArrayList = GetDpInfoOcc(oFace)
                Dim occdis As Double = GetOccDis(dpinfo)
                ' Example: a thickness of 0.3 and a value of 1.4 from GetOccDis give 2.0, so faces
                ' and edges of farOcc are then matched at 2.0 and not at 0.3.
                thickness = occdis + 2 * thickness
                Dim farOcc As ComponentOccurrence = GetFarOcc(oFace, dpinfo)
                Dim oUnitNormal As UnitVector = oFace.Geometry.Normal
                Dim tempFaceProxy As FaceProxy = Nothing
                ' Faces reached through farOcc are already proxies in assembly space, so their
                ' distances to the oFace proxy are measured in one coordinate system; only the
                ' first body of the part is searched.
                For Each tempFaceProxy In farOcc.SurfaceBodies.Item(1).Faces
                    If tempFaceProxy.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                        If oUnitNormal.IsParallelTo(tempFaceProxy.Geometry.Normal) Then
                            ' Both sides are rounded to five decimals, so small floating-point
                            ' differences in the measured distance do not prevent a match.
                            If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(tempFaceProxy, oFace), 5) = Math.Round(thickness, 5) Then
                                Dim outerEdgeLoop As EdgeLoop
                                ' The Exit For leaves outerEdgeLoop on the outer boundary, so
                                ' edges of inner loops such as holes are never tested.
                                For Each outerEdgeLoop In tempFaceProxy.EdgeLoops
                                    If outerEdgeLoop.IsOuterEdgeLoop Then
                                        Exit For
                                    End If
                                Next
                                ' No Exit For in this loop: when several line edges qualify in one
                                ' direction, the last one in loop order is kept.
                                For Each oEdge As EdgeProxy In outerEdgeLoop.Edges
                                    If oEdge.CurveType = CurveTypeEnum.kLineCurve Then
                                        Dim oStartEdgeV As UnitVector = startEdgeV.Geometry.direction
                                        Dim oStartEdgeH As UnitVector = startEdgeH.Geometry.direction
                                        Dim direction As UnitVector = oEdge.Geometry.direction
                                        If direction.IsParallelTo(oStartEdgeV) Then
                                            If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge, startEdgeV), 5) = Math.Round(thickness, 5) Then
                                                ' The native edge is stored, not the proxy, so it
                                                ' can be re-proxied through farOcc further down.
                                                tempEdge1 = oEdge.NativeObject
                                            End If
                                        End If
                                        If direction.IsParallelTo(oStartEdgeH) Then
                                            If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge, startEdgeH), 5) = Math.Round(thickness, 5) Then
                                                tempEdge2 = oEdge.NativeObject
                                            End If
                                        End If
                                    End If
                                Next
                                ' The first face that matches ends the search; later faces at the
                                ' same span are ignored.
                                tempFace = tempFaceProxy.NativeObject
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' No face of the far part at the stack span: an empty list, as for a part without
                ' the Dp info.
                If tempFace Is Nothing Then Return result
                Dim newfaceProxy As FaceProxy = Nothing
                Dim newEdge1Proxy As EdgeProxy = Nothing
                Dim newEdge2Proxy As EdgeProxy = Nothing
                ' This re-proxies the native geometry through farOcc, so that the returned
                ' objects are in the assembly context of the far part.
                farOcc.CreateGeometryProxy(tempFace, newfaceProxy)
                farOcc.CreateGeometryProxy(tempEdge1, newEdge1Proxy)
                farOcc.CreateGeometryProxy(tempEdge2, newEdge2Proxy)
                result.Add(newfaceProxy)
                result.Add(newEdge1Proxy)
                result.Add(newEdge2Proxy)
                result.Add(Math.Round(thickness, 5))
            Else
                ' In this route the thickness keeps the value from GetThickness, and the search
                ' runs in the part definition, so native objects of oFace and the start edges are
                ' used to stay in part space.
                Dim oUnitNormal As UnitVector = oFace.NativeObject.Geometry.Normal
                Dim tempFace_A As Face = Nothing
                For Each tempFaceProxy As Face In oOcc.Definition.SurfaceBodies.Item(1).Faces
                    ' oFace's own native face is excluded, because it is parallel to itself.
                    If tempFaceProxy.SurfaceType = SurfaceTypeEnum.kPlaneSurface And Not tempFaceProxy.Equals(oFace.NativeObject) Then
                        If oUnitNormal.IsParallelTo(tempFaceProxy.Geometry.Normal) Then
                            If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(tempFaceProxy, oFace.NativeObject), 5) = Math.Round(thickness, 5) Then
                                Dim outerEdgeLoop As EdgeLoop
                                For Each outerEdgeLoop In tempFaceProxy.EdgeLoops
                                    If outerEdgeLoop.IsOuterEdgeLoop Then
                                        Exit For
                                    End If
                                Next
                                For Each oEdge As Edge In outerEdgeLoop.Edges
                                    If oEdge.CurveType = CurveTypeEnum.kLineCurve Then
                                        ' The start edge directions come from the native edges, so
                                        ' they share the part-space frame of the candidate edges.
                                        Dim oStartEdgeV As UnitVector = startEdgeV.NativeObject.Geometry.direction
                                        Dim oStartEdgeH As UnitVector = startEdgeH.NativeObject.Geometry.direction
                                        Dim direction As UnitVector = oEdge.Geometry.direction
                                        If direction.IsParallelTo(oStartEdgeV) Then
                                            If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge, startEdgeV.NativeObject), 5) = Math.Round(thickness, 5) Then
                                                tempEdge1 = oEdge
                                            End If
                                        End If
                                        If direction.IsParallelTo(oStartEdgeH) Then
                                            If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge, startEdgeH.NativeObject), 5) = Math.Round(thickness, 5) Then
                                                tempEdge2 = oEdge
                                            End If
                                        End If
                                    End If
                                Next
                                ' As in the Dp route, the first face at the thickness distance is
                                ' taken.
                                tempFace = tempFaceProxy
                                Exit For
                            End If
                        End If
                    End If
                Next
                Dim newfaceProxy As FaceProxy = Nothing
                Dim newEdge1Proxy As EdgeProxy = Nothing
                Dim newEdge2Proxy As EdgeProxy = Nothing
                ' Proxies are made through oOcc, the occurrence that holds oFace, so the results
                ' sit in the same assembly context as the input.
                oOcc.CreateGeometryProxy(tempFace, newfaceProxy)
                oOcc.CreateGeometryProxy(tempEdge1, newEdge1Proxy)
                oOcc.CreateGeometryProxy(tempEdge2, newEdge2Proxy)
                result.Add(newfaceProxy)
                result.Add(newEdge1Proxy)
                result.Add(newEdge2Proxy)
                result.Add(Math.Round(thickness, 5))
            End If
        Else
            ' Parts without the Dp info gather every candidate face at the thickness distance
            ' first and then choose one, instead of stopping at the first.
            Dim oUnitNormal As UnitVector = oFace.NativeObject.Geometry.Normal
            Dim tempFace_A As Face = Nothing
            Dim tempFace_B As Face = Nothing
            Dim faceCol As New ArrayList
            For Each tempFaceProxy As Face In oOcc.Definition.SurfaceBodies.Item(1).Faces
                If tempFaceProxy.SurfaceType = SurfaceTypeEnum.kPlaneSurface And Not tempFaceProxy.Equals(oFace.NativeObject) Then
                    If oUnitNormal.IsParallelTo(tempFaceProxy.Geometry.Normal) Then
                        If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(tempFaceProxy, oFace.NativeObject), 5) = Math.Round(thickness, 5) Then
                            faceCol.Add(tempFaceProxy)
                        End If
                    End If
                End If
            Next
            ' With exactly one candidate, it is taken directly.
            If faceCol.Count = 1 Then
                tempFace_B = faceCol.Item(0)
            ElseIf faceCol.Count > 1 Then
                ' Several candidates are ranked by the distance between their PointOnFace and
                ' oFace's PointOnFace. Because the loop starts at index 0 with the test "<=",
                ' tempFace_B is always assigned, and a tie goes to the later face. Example:
                ' distances 3, 1, 1 select index 2.
                Dim tempDblA As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(faceCol.Item(0).PointOnFace, oFace.NativeObject.PointOnFace)
                For i As Integer = 0 To faceCol.Count - 1
                    Dim tempDblB As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(faceCol.Item(i).PointOnFace, oFace.NativeObject.PointOnFace)
                    If tempDblB <= tempDblA Then
                        tempDblA = tempDblB
                        tempFace_B = faceCol.Item(i)
                    End If
                Next
            Else
                ' No candidate at all: the empty list is returned, so callers must check Count
                ' before indexing.
                Return result
            End If

            ' The outer loop of the chosen face supplies the edges, as in the other routes.
            Dim outerEdgeLoop As EdgeLoop = Nothing
            For Each outerEdgeLoop In tempFace_B.EdgeLoops
                If outerEdgeLoop.IsOuterEdgeLoop Then
                    Exit For
                End If
            Next
            ' Each line edge is kept when it is parallel to a start edge and lies at the thickness
            ' distance from it. The last such edge per direction wins.
            For Each oEdge As Edge In outerEdgeLoop.Edges
                If oEdge.CurveType = CurveTypeEnum.kLineCurve Then
                    Dim oStartEdgeV As UnitVector = startEdgeV.NativeObject.Geometry.direction
                    Dim oStartEdgeH As UnitVector = startEdgeH.NativeObject.Geometry.direction
                    Dim direction As UnitVector = oEdge.Geometry.direction
                    If direction.IsParallelTo(oStartEdgeV) Then
                        If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge, startEdgeV.NativeObject), 5) = Math.Round(thickness, 5) Then
                            tempEdge1 = oEdge
                        End If
                    End If
                    If direction.IsParallelTo(oStartEdgeH) Then
                        If Math.Round(g_inventorApplication.MeasureTools.GetMinimumDistance(oEdge, startEdgeH.NativeObject), 5) = Math.Round(thickness, 5) Then
                            tempEdge2 = oEdge
                        End If
                    End If
                End If
            Next
            tempFace = tempFace_B
            Dim newfaceProxy As FaceProxy = Nothing
            Dim newEdge1Proxy As EdgeProxy = Nothing
            Dim newEdge2Proxy As EdgeProxy = Nothing
            ' All three results are re-proxied through oOcc, so callers get assembly-context
            ' objects as in the Dp routes.
            oOcc.CreateGeometryProxy(tempFace, newfaceProxy)
            oOcc.CreateGeometryProxy(tempEdge1, newEdge1Proxy)
            oOcc.CreateGeometryProxy(tempEdge2, newEdge2Proxy)
            result.Add(newfaceProxy)
            result.Add(newEdge1Proxy)
            result.Add(newEdge2Proxy)
            result.Add(Math.Round(thickness, 5))
        End If
        ' The list holds [face, edge matching startEdgeV, edge matching startEdgeH, rounded
        ' thickness], or is empty when a route returned early.
        Return result
    End Function

    ''' <summary>
    ''' Returns the plate thickness in one of two ways: from the part's thickness parameter when
    ''' IsTpPartA recognises the occurrence, or else from the side faces that meet oFace along the
    ''' two start edges.
    ''' </summary>
    Public Function GetThickness(oFace As FaceProxy, startEdgeV As EdgeProxy, startEdgeH As EdgeProxy) As Double
        If IsTpPartA(oFace.ContainingOccurrence, "铜排") Then
            ' The parameter is looked up by name on the occurrence's definition and rounded to
            ' five decimals, like the measured distances it is later compared with.
            Return Math.Round(CDbl(oFace.ContainingOccurrence.Definition.Parameters("厚度").Value), 5)
        Else
            Dim face_temp1 As Face = Nothing
            ' Exit For leaves face_temp1 on the first face of startEdgeV that is not oFace, which
            ' is the side face meeting oFace along that edge.
            For Each face_temp1 In startEdgeV.NativeObject.Faces
                If Not face_temp1.Equals(oFace.NativeObject) Then
                    Exit For
                End If
            Next
            ' Extents are taken from the face's axis-aligned range box. A near-zero extent on one
            ' axis marks the plane the side face lies in, and the smaller of the other two extents
            ' is taken as the thickness.
            Dim tempLX1 As Double = Math.Abs(face_temp1.Evaluator.RangeBox.MaxPoint.X - face_temp1.Evaluator.RangeBox.MinPoint.X)
            Dim tempLY1 As Double = Math.Abs(face_temp1.Evaluator.RangeBox.MaxPoint.Y - face_temp1.Evaluator.RangeBox.MinPoint.Y)
            Dim tempLZ1 As Double = Math.Abs(face_temp1.Evaluator.RangeBox.MaxPoint.Z - face_temp1.Evaluator.RangeBox.MinPoint.Z)
            Dim tempLX_small1 As Double
            ' Example: a side face with extents X 0, Y 10, Z 0.5 falls into this case and gives
            ' min(10, 0.5) = 0.5.
            If Math.Round(tempLX1, 5) = 0 Then
                tempLX_small1 = Math.Min(tempLY1, tempLZ1)
            ElseIf Math.Round(tempLY1, 5) = 0 Then
                tempLX_small1 = Math.Min(tempLX1, tempLZ1)
            Else

                ' When neither the X nor the Y extent rounds to zero, the face is taken to lie
                ' flat in Z, and the X and Y extents are compared.
                tempLX_small1 = Math.Min(tempLY1, tempLX1)
            End If
            Dim face_temp2 As Face = Nothing
            ' The same measurement is repeated on the side face along startEdgeH, so both edge
            ' directions contribute a candidate thickness.
            For Each face_temp2 In startEdgeH.NativeObject.Faces
                If Not face_temp2.Equals(oFace.NativeObject) Then
                    Exit For
                End If
            Next
            Dim tempLX2 As Double = Math.Abs(face_temp2.Evaluator.RangeBox.MaxPoint.X - face_temp2.Evaluator.RangeBox.MinPoint.X)
            Dim tempLY2 As Double = Math.Abs(face_temp2.Evaluator.RangeBox.MaxPoint.Y - face_temp2.Evaluator.RangeBox.MinPoint.Y)
            Dim tempLZ2 As Double = Math.Abs(face_temp2.Evaluator.RangeBox.MaxPoint.Z - face_temp2.Evaluator.RangeBox.MinPoint.Z)
            Dim tempLX_small2 As Double
            If Math.Round(tempLX2, 5) = 0 Then
                tempLX_small2 = Math.Min(tempLY2, tempLZ2)
            ElseIf Math.Round(tempLY2, 5) = 0 Then
                tempLX_small2 = Math.Min(tempLX2, tempLZ2)
            Else
                tempLX_small2 = Math.Min(tempLY2, tempLX2)
            End If
            ' The smaller of the two side-face thicknesses is used, rounded to five decimals to
            ' match the distance comparisons in GetOppositeFaceEdges.
            Return Math.Round(Math.Min(tempLX_small1, tempLX_small2), 5)
        End If
    End Function


End Module
