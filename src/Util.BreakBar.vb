' Splits a sheet-metal bar occurrence in the active assembly at a picked face. BreakTp reads the
' part's type and which segment was picked, then calls AddComponentConstraints to copy a template
' part into the assembly and mate it behind the cut. It shifts the original's end constraint
' through MoveTpOnBreak and then shortens the original's parameters. The new piece's head
' constraint is found again through the attribute set it was tagged with, and its offset is set to
' the cut-off length. The remaining functions are geometric helpers: finding the face across an
' edge, the face one plate thickness away, the picked segment, and distances or ends across a list
' of occurrences.
Imports System.Runtime.InteropServices
Imports Inventor
Partial Module Util

    ''' <summary>
    ''' dis is the head length kept on the original and offset is the gap left before the new piece.
    ''' Both are divided by 10 because Inventor parameter values are in centimetres. Only BreakType
    ''' 0 does any work. Example for tpXingHao 1 with Length 50, dis 200 and offset 10: tpLen is 21,
    ''' the new piece gets Length 29 and the original keeps 20, so 20 + 1 + 29 gives back 50.
    ''' </summary>
    Public Sub BreakTp(oFace As FaceProxy, dis As Double, offset As Double, addPartPath As String, tpEdge As EdgeProxy, Optional BreakType As Integer = 0)
        Dim _Occurrence As ComponentOccurrence = oFace.ContainingOccurrence
        '管型号
        GetTpXingHao(_Occurrence)
        ' segPos stays 1 for type 1. Other types take it from the start constraint, where 1 is the
        ' start segment, 2 the end segment and 0 means it could not be decided.
        Dim segPos As Integer = 1
        If tpXingHao > 1 Then segPos = GetTpSegmentPos(oFace) '段位置 1：起始段 2：末端段
        Dim _newBreakDis As Double
        Dim _NewOcc As ComponentOccurrence
        Dim oDef As SheetMetalComponentDefinition = _Occurrence.Definition
        ' Rebuilds the part first so the parameter values read below are current.
        oDef.Document.Update2(True)

        Dim tpLen As Double
        If BreakType = 0 Then
            If tpXingHao = 1 Then  '单节管T1-单节管T-1T型
                tpLen = dis / 10 + offset / 10
                _newBreakDis = oDef.Parameters("Length").Value - tpLen
                _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                '原铜排-调整头部长度
                oDef.Parameters("Length").Value = dis / 10
            ElseIf tpXingHao = 2 Then   '两段弯管T2
                If segPos = 1 Then
                    ' tpLen is the part of Length beyond the kept head. The new piece gets that
                    ' length minus the gap.
                    tpLen = oDef.Parameters("Length").Value - dis / 10
                    _newBreakDis = oDef.Parameters("Length").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)
                    ' MoveTpOnBreak reads Length itself, so it must run before the next line
                    ' shortens it. With Length 50 and dis 200, the end constraint shifts by 30.
                    MoveTpOnBreak(oFace, dis, "Length")

                    '原铜排-调整头部长度
                    oDef.Parameters("Length").Value = dis / 10
                Else
                    ' The end segment is measured along Height, and the original's end constraint
                    ' is left as it is.
                    tpLen = oDef.Parameters("Height").Value - dis / 10
                    _newBreakDis = oDef.Parameters("Height").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                    oDef.Parameters("Height").Value = dis / 10
                End If
            ElseIf tpXingHao = 3 Then  '三段弯管T3
                If segPos = 1 Then
                    _newBreakDis = oDef.Parameters("Length1").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)
                    ' Runs before Length1 is changed, because MoveTpOnBreak reads the current
                    ' Length1.
                    MoveTpOnBreak(oFace, dis, "Length1")

                    tpLen = oDef.Parameters("Length1").Value - dis / 10
                    oDef.Parameters("Length1").Value = dis / 10
                    ' Length is treated as the total across segments, so it drops by the same
                    ' tpLen that Length1 loses.
                    oDef.Parameters("Length").Value = oDef.Parameters("Length").Value - tpLen
                ElseIf segPos = 2 Then
                    ' The last segment is Length minus Length1. The cut keeps dis/10 of it, and
                    ' the new piece takes the rest less the gap.
                    _newBreakDis = oDef.Parameters("Length").Value - oDef.Parameters("Length1").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)
                    tpLen = oDef.Parameters("Length").Value - oDef.Parameters("Length1").Value - dis / 10
                    oDef.Parameters("Length").Value = oDef.Parameters("Length").Value - tpLen
                End If
            ElseIf tpXingHao = 4 Then 'T4_Hbend_1扁弯  T4-4扁弯-下料
                If segPos = 1 Then
                    _newBreakDis = oDef.Parameters("Length1").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                    tpLen = oDef.Parameters("Length1").Value - dis / 10
                    MoveTpOnBreak(oFace, dis, "Length1")

                    ' Same pattern as the three-segment start case, with MoveTpOnBreak again
                    ' reading Length1 before it is overwritten.
                    oDef.Parameters("Length").Value = oDef.Parameters("Length").Value - tpLen
                    oDef.Parameters("Length1").Value = dis / 10
                Else
                    ' For the end segment the cut works on Length2, and the total Length shrinks
                    ' by the removed tpLen.
                    _newBreakDis = oDef.Parameters("Length2").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                    tpLen = oDef.Parameters("Length2").Value - dis / 10
                    oDef.Parameters("Length").Value = oDef.Parameters("Length").Value - tpLen
                    oDef.Parameters("Length2").Value = dis / 10

                End If

            ElseIf tpXingHao = 7 Then  '双平弯T5 - T-5平弯-下料 
                If segPos = 1 Then  '平弯为第一段
                    tpLen = oDef.Parameters("Height").Value - dis / 10
                    ' Type 7 cuts along Height for the first segment and along Height2 for the
                    ' second; only the first moves the end constraint.
                    _newBreakDis = oDef.Parameters("Height").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)
                    MoveTpOnBreak(oFace, dis, "Height")
                    oDef.Parameters("Height").Value = dis / 10
                Else  '平弯在第二段
                    tpLen = oDef.Parameters("Height2").Value - dis / 10
                    _newBreakDis = oDef.Parameters("Height2").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                    oDef.Parameters("Height2").Value = dis / 10
                End If

            ElseIf tpXingHao = 6 Then 'T3+扁弯 T6(T7) - T-6弯扁混合-下料
                If segPos = 1 Then
                    ' Length4 holds the first segment for this type and for types 51 and 52.
                    _newBreakDis = oDef.Parameters("Length4").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                    tpLen = oDef.Parameters("Length4").Value - dis / 10
                    MoveTpOnBreak(oFace, dis, "Length4")        '移动铜排
                    oDef.Parameters("Length4").Value = dis / 10
                Else
                    _newBreakDis = oDef.Parameters("Length").Value - oDef.Parameters("Length1").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)
                    ' Adding the gap back gives Length - Length1 - dis/10, the full amount removed
                    ' from the total.
                    tpLen = _newBreakDis + offset / 10

                    oDef.Parameters("Length").Value = oDef.Parameters("Length").Value - tpLen
                End If

            ElseIf tpXingHao = 51 Or tpXingHao = 52 Then  'L1 L2型号  T8_Offset
                If segPos = 1 Then
                    _newBreakDis = oDef.Parameters("Length4").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)

                    tpLen = oDef.Parameters("Length4").Value - dis / 10
                    MoveTpOnBreak(oFace, dis, "Length4")        '移动铜排
                    oDef.Parameters("Length4").Value = dis / 10
                ElseIf segPos = 2 Then '末端
                    _newBreakDis = oDef.Parameters("Length2").Value - dis / 10 - offset / 10
                    _NewOcc = AddComponentConstraints(addPartPath, oFace, tpEdge, _newBreakDis)
                    ' Equals Length2 - dis/10, which is taken off the total before Length2 is set
                    ' to the kept head.
                    tpLen = _newBreakDis + offset / 10

                    oDef.Parameters("Length").Value = oDef.Parameters("Length").Value - tpLen
                    oDef.Parameters("Length2").Value = dis / 10
                End If
            End If
        End If

        ' Finds the constraint tagged in AddComponentConstraints. Its offset positions the new
        ' piece's head relative to the original's top face.
        Dim _NewOcc_cons As Integer = GetCons(_NewOcc.Constraints, "打断后头部约束")

        '端部约束 工作面可能反向 加负负得正
        If Not tpXingHao = 1 Then
            ' Types other than 1 use the negated length, which makes up for a work plane that may
            ' face the other way.
            _NewOcc.Constraints(_NewOcc_cons).offset.value = -tpLen
        Else
            _NewOcc.Constraints(_NewOcc_cons).offset.value = tpLen
        End If

        '附添属性-单节管T1-单节管T-1T型  两段弯管T2 平弯段做成铜排
        If segPos = 1 Or tpXingHao = 1 Then '不是末端 需要打断铜排 所以加末端标示
            If IsConInfoAttr(_Occurrence) Then  '有弯头特征
                Dim aSet As AttributeSet = _Occurrence.AttributeSets.Item("ConInfo")
                CopyAttrToNewOcc(aSet, _NewOcc)         '弯头放入新零件中
                aSet.Delete()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a set with the same name on the occurrence and copies the first three attributes by
    ''' name, value type and value.
    ''' </summary>
    Public Sub CopyAttrToNewOcc(attr As AttributeSet, oOcc As ComponentOccurrence)
        Dim attrSet As AttributeSet
        attrSet = oOcc.AttributeSets.Add(attr.Name)

        For i As Integer = 1 To 3
            attrSet.Add(attr.Item(i).Name, attr.Item(i).ValueType, attr.Item(i).Value)
        Next
    End Sub

    ''' <summary>
    ''' Returns the new occurrence, sized to len. It is mated flush to oFace, to the face found
    ''' across oEdge, and on the XY planes of both parts.
    ''' </summary>
    Public Function AddComponentConstraints(addPartPath As String, oFace As FaceProxy, oEdge As EdgeProxy, len As Double) As ComponentOccurrence
        Dim _Occurrence As ComponentOccurrence = oFace.ContainingOccurrence
        ' The new file name is the original's path with its occurrence-name prefix plus .ipt
        ' replaced by TP_I.ipt. For example, an occurrence named Bar:2 maps Bar.ipt to TP_I.ipt in
        ' the same folder.
        Dim fileName As String = _Occurrence.Definition.Document.FullFileName.ToString.Replace(_Occurrence.Name.Split(":")(0) & ".ipt", "TP_I.ipt")

        CreateNewFilePath(fileName)
        ' CreateNewFilePath sets the module-level newFPath used here as the copy target and as the
        ' file placed below.
        System.IO.File.Copy(addPartPath, newFPath)

        Dim oDef As SheetMetalComponentDefinition = _Occurrence.Definition
        Dim _Document As AssemblyDocument = g_inventorApplication.ActiveDocument
        Dim _assembDef As AssemblyComponentDefinition = _Document.ComponentDefinition

        Dim _TransientGeometry As TransientGeometry = g_inventorApplication.TransientGeometry
        Dim _Matrix As Matrix = _TransientGeometry.CreateMatrix()
        ' Places the copy rotated a quarter turn about Y at the origin. The constraints that
        ' follow determine its final position.
        _Matrix.SetToRotation(Math.PI / 2, _TransientGeometry.CreateVector(0, 1, 0), _TransientGeometry.CreatePoint(0, 0, 0))
        _Matrix.SetTranslation(_TransientGeometry.CreateVector(0, 0, 0), False)
        Dim NewOcc As ComponentOccurrence = _assembDef.Occurrences.Add(newFPath, _Matrix)

        '附添材质
        Dim mAsset As Asset = GetAppearance(g_inventorApplication.ActiveDocument, oFace.Appearance.DisplayName)
        ' The appearance of the picked face is applied only when a matching asset is found.
        If mAsset IsNot Nothing Then NewOcc.Appearance = mAsset

        Dim newDef As SheetMetalComponentDefinition = NewOcc.Definition
        '-----------2-点贴合
        Dim _ObjOne = GetObjForConstraint(NewOcc, "WP_Mate", "工作面")
        Dim _Cons1 As AssemblyConstraint = AddConstraint(_ObjOne, oFace, "Flush", 0)

        Dim _ObjTwo = GetObjForConstraint(NewOcc, "WA_Mate", "工作面")
        Dim NewFace = GetTopFace(oDef, oFace, oEdge)
        Dim proxyFace As FaceProxy
        _Occurrence.CreateGeometryProxy(NewFace, proxyFace)
        ' The face found across the edge is native to the part, so it is wrapped in a proxy in the
        ' original occurrence before it is used in an assembly constraint.
        Dim _Cons2 As AssemblyConstraint = AddConstraint(_ObjTwo, proxyFace, "Flush", 0)
        ' This tag is how BreakTp finds the constraint again and sets its offset to the cut-off
        ' length.
        _Cons2.AttributeSets.Add("打断后头部约束")

        Dim xyObj = GetObjForConstraint(_Occurrence, "XY 平面", "工作面")
        Dim _xyObj = GetObjForConstraint(NewOcc, "XY 平面", "工作面")
        AddConstraint(xyObj, _xyObj, "Flush", 0)

        ' len arrives in parameter units (centimetres), already divided by 10 by the caller.
        newDef.Parameters.Item("Length").Value = len
        newDef.Parameters("Width").Value = oDef.Parameters.Item("Width").Value
        newDef.ActiveSheetMetalStyle.Thickness = oDef.Parameters("厚度").Value * 10 '临时
        '默认材料
        Dim _docOpen As PartDocument = g_inventorApplication.Documents.Open(newFPath)
        _docOpen.ActiveMaterial = oDef.Document.activematerial
        _docOpen.Close(False)

        Return NewOcc
    End Function
    '断后打断面移动
    Public Sub MoveTpOnBreak(oFace As FaceProxy, dis As Double, sName As String)
        ' Adds the length being removed, parameter minus dis/10, to the offset of the constraint
        ' tagged 端部位置贴合. For example, Length1 40 with dis 150 moves it by 25. Callers must run it
        ' before shortening sName.
        Dim _Occurrence As ComponentOccurrence = oFace.ContainingOccurrence
        Dim oDef As SheetMetalComponentDefinition = _Occurrence.Definition
        Dim _consIndex As Integer = GetCons(_Occurrence.Constraints, "端部位置贴合")
        Dim _endCons As AssemblyConstraint = _Occurrence.Constraints(_consIndex)
        _endCons.Offset.Value = _endCons.Offset.Value + oDef.Parameters(sName).Value - dis / 10
    End Sub

    Public Function GetTopFace(oDef As PartComponentDefinition, oFace As FaceProxy, oEdge As Object) As Inventor.Face
        ' A face passed as the edge argument is returned as its native face.
        If oEdge.Type = ObjectTypeEnum.kFaceProxyObject Then
            Return oEdge.NativeObject
        Else
            Dim _cylFace As Boolean = False
            ' If the edge borders a cylindrical face, GetOtherMinEdge picks a different edge of
            ' oFace to work from.
            For Each oItem As Inventor.Face In oEdge.Faces
                If oItem.SurfaceType = SurfaceTypeEnum.kCylinderSurface Then
                    _cylFace = True
                    Exit For
                End If
            Next

            Dim _edge As Edge
            If _cylFace Then
                _edge = GetOtherMinEdge(oFace.NativeObject, oEdge.NativeObject, True)
            Else
                _edge = oEdge.NativeObject
            End If
            '寻找另一个面
            Dim otherFace As Face
            Dim _find As Boolean = False
            ' Returns the first face on the edge that is not oFace, or Nothing when the edge
            ' touches no other face.
            For Each fac As Face In _edge.Faces
                If Not fac.Equals(oFace.NativeObject) Then '与此面相连但不是这个面
                    _find = True
                    otherFace = fac
                    Exit For
                End If
            Next
            If Not _find Then
                otherFace = Nothing
            End If
            Return otherFace
        End If
    End Function

    Public Function GetSideFace(oDef As SheetMetalComponentDefinition, oEdge As Edge) As Face
        Dim _face As Face = Nothing
        For Each _face In oEdge.Faces
            ' Uses the smaller side of each face's parameter range and compares it with the
            ' thickness parameter, both rounded to 5 decimals.
            Dim _dx As Double = Math.Abs(_face.Evaluator.ParamRangeRect.MaxPoint.X - _face.Evaluator.ParamRangeRect.MinPoint.X)
            Dim _dy As Double = Math.Abs(_face.Evaluator.ParamRangeRect.MaxPoint.Y - _face.Evaluator.ParamRangeRect.MinPoint.Y)
            Dim _dMin As Double = Math.Min(_dx, _dy)
            If Math.Round(_dMin, 5) = Math.Round(oDef.Parameters.Item("厚度").Value, 5) Then
                Return _face
            End If
        Next
        ' When no face matches, the loop variable still holds the last face visited, so that face
        ' is returned; an edge with no faces gives Nothing.
        Return _face
    End Function
    '获得铜排分段的位置 1：起始段 2：末端段
    Public Function GetTpSegmentPos(oFace As FaceProxy) As Integer
        ' The result stays 0 when there are no constraints or when the start constraint's first
        ' entity is not a work-plane proxy.
        Dim _segPos As Integer = 0
        Dim _Occurrence As ComponentOccurrence = oFace.ContainingOccurrence
        If Not _Occurrence.Constraints.Count = 0 Then
            Dim _consIndex As Integer = GetCons(_Occurrence.Constraints, "开始位置贴合")
            Dim _startCons As AssemblyConstraint = _Occurrence.Constraints(_consIndex)
            Dim _tmpObj As Object = _startCons.EntityOne
            If _tmpObj.Type = ObjectTypeEnum.kWorkPlaneProxyObject Then
                ' The start constraint's work plane is defined on a face. Comparing internal names
                ' tells whether that face is the picked one or the face opposite it.
                Dim _face As Face = _tmpObj.NativeObject.Definition.Plane
                If _face.InternalName = oFace.NativeObject.InternalName Then
                    _segPos = 1
                Else
                    '寻找对面
                    Dim oFace2 As Face = GetOppositeFace(oFace)
                    If Not oFace2 Is Nothing Then
                        If _face.InternalName = oFace2.InternalName Then
                            _segPos = 1
                        Else '跟法线垂直 当成末尾
                            ' If the picked face is neither the start face nor its opposite, it is
                            ' counted as the end segment only when GetFaceNormalAlignedToAxis
                            ' gives a nonzero sign.
                            Dim _Sign As Integer = GetFaceNormalAlignedToAxis(oFace)
                            If Not _Sign = 0 Then _segPos = 2
                        End If
                    Else '跟法线垂直 当成末尾
                        ' When no opposite face exists, the picked face is taken as the end
                        ' segment.
                        _segPos = 2
                    End If
                End If
            End If
        End If
        Return _segPos
    End Function
    '获取对面
    Public Function GetOppositeFace(oFace As FaceProxy, Optional isEndFace As Boolean = False) As Face
        ' Returns Nothing for occurrences with the DpInfo attribute and for parts that IsTpPartA
        ' does not accept as 铜排.
        Dim _partOcc As ComponentOccurrence = oFace.ContainingOccurrence
        '回答角度不要
        If IsDpInfoAttr(_partOcc) Then Return Nothing
        '不是铜排不要
        If Not IsTpPartA(_partOcc, "铜排") Then Return Nothing

        Dim _NormalVec As UnitVector = oFace.NativeObject.Geometry.Normal
        Dim _Find As Boolean = False
        Dim _oOff As Face = Nothing
        ' Looks for a planar face in the first body, other than oFace, that is parallel to it and
        ' whose minimum distance from it equals the thickness parameter to 5 decimals.
        For Each _oOff In _partOcc.Definition.SurfaceBodies.Item(1).Faces
            If _oOff.SurfaceType = SurfaceTypeEnum.kPlaneSurface And Not _oOff.Equals(oFace.NativeObject) Then
                Dim _oPlaneNormal As UnitVector = _oOff.Geometry.Normal
                If _NormalVec.IsParallelTo(_oPlaneNormal) Then '平行
                    '偏移面必须是另一个封板面
                    Dim offVal As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(_oOff, oFace.NativeObject)
                    If Math.Round(offVal, 5) = Math.Round(_partOcc.Definition.Parameters("厚度").Value, 5) Then
                        _Find = True
                        Exit For '找到平面
                    End If
                End If
            End If
        Next
        ' The flag is needed because the loop variable keeps the last face visited even when none
        ' matched.
        If _Find Then
            Return _oOff
        End If
        Return Nothing
    End Function
    '零件之间最大距离
    Public Function GetOccDis(lis As ArrayList) As Double
        ' Returns the largest of the pairwise minimum distances, or 0 for lists with fewer than
        ' two items. Three occurrences give three pairs.
        Dim _MaxDis As Double = 0
        For i As Integer = 0 To lis.Count - 1
            For ii As Integer = i + 1 To lis.Count - 1
                Dim _dis As Double = g_inventorApplication.MeasureTools.GetMinimumDistance(lis(i), lis(ii))
                If _dis > _MaxDis Then _MaxDis = _dis
            Next
        Next
        Return _MaxDis
    End Function
    '零件之间最远距离
    Public Function GetFarOcc(oFace As FaceProxy, lis As ArrayList) As ComponentOccurrence
        ' Only the first and last list entries are checked. When oFace is on the first, the last
        ' is returned, and the reverse; otherwise the result is Nothing.
        Dim _Far As ComponentOccurrence = Nothing '标示的面距离最近
        Dim partOcc As ComponentOccurrence = lis(0)
        ' Faces of the occurrence's first body come back as proxies, so they can be compared
        ' directly with oFace.
        For Each fac As FaceProxy In partOcc.SurfaceBodies.Item(1).Faces
            If fac.Equals(oFace) Then '最后一个是远零件
                _Far = lis(lis.Count - 1)
                Exit For
            End If
        Next
        If _Far Is Nothing Then '1个为远零件
            partOcc = lis(lis.Count - 1)
            For Each fac As FaceProxy In partOcc.SurfaceBodies.Item(1).Faces
                If fac.Equals(oFace) Then '第一个是远零件
                    _Far = lis(0)
                    Exit For
                End If
            Next
        End If
        Return _Far
    End Function


End Module
