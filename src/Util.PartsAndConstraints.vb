' Helper routines for an Inventor add-in: they classify documents by a user-defined property,
' compare planar face normals, build sheet-metal parts from template files, place and move
' occurrences, build assembly constraints, and manage materials, appearances, suppression and
' drawings. UpdatePart opens a template, applies material and dimensions, and then calls
' CreateNewFilePath, which leaves a free file name in the module field newFPath; UpdatePart then
' saves to that name. The constraint helpers turn part geometry into proxies in an occurrence's
' context so that AddConstraint can join them in the active assembly. Input lengths are divided by
' 10 before being written, because the API holds lengths in centimetres, so callers pass
' millimetres.
Imports Inventor
Partial Module Util
    ''' <summary>
    ''' True when the document's user-defined property 对象类型 contains sTxt as a substring. For
    ''' example, a value "AB-1" matches sTxt "AB". A missing property set, a missing property or a
    ''' null value lands in the Catch and returns False.
    ''' </summary>
    Public Function IsTpPartC(ByVal oDoc As Inventor.Document, ByVal sTxt As String) As Boolean
        IsTpPartC = False
        Try
            Dim PSets As Inventor.PropertySets
            Dim MetaPSet As Inventor.PropertySet
            PSets = oDoc.PropertySets
            MetaPSet = PSets.Item("Inventor User Defined Properties")
            If MetaPSet("对象类型").Value.ToString.Contains(sTxt) = True Then
                IsTpPartC = True
            End If
        Catch
            IsTpPartC = False
        End Try
    End Function
    ''' <summary>
    ''' Unlike IsTpPartC, this needs an exact match of the whole property value. Only the value read
    ''' sits inside the Try, so a failure while getting the definition document or the property set
    ''' reaches the caller.
    ''' </summary>
    Public Function IsTpPartB(ByVal oOcc As Inventor.ComponentOccurrence, ByVal sTxt As String) As Boolean
        IsTpPartB = False
        Dim oDoc As Inventor.Document
        Dim MetaPSet As Inventor.PropertySet
        oDoc = oOcc.Definition.Document
        MetaPSet = oDoc.PropertySets.Item("Inventor User Defined Properties")
        Try
            If MetaPSet("对象类型").Value.ToString = sTxt Then
                IsTpPartB = True
            End If
        Catch
            IsTpPartB = False
        End Try
    End Function
    ''' <summary>
    ''' Returns 1 when the two planar normals point the same way, 0 when they are opposite, and 2
    ''' otherwise. Angles are rounded to 5 decimals, so a near-parallel pair still counts as
    ''' parallel. Both faces must have planar geometry that exposes Normal.
    ''' </summary>
    Public Function GetFaceNormalAligned(ByVal face1 As Face, ByVal face2 As Face) As Integer
        Dim Res As Integer
        Res = 2
        Dim norm1 As UnitVector
        Dim norm2 As UnitVector
        norm1 = face1.Geometry.Normal
        norm2 = face2.Geometry.Normal

        If (Math.Round(norm1.AngleTo(norm2), 5) = 0) Then
            Res = 1
        ElseIf (Math.Round(norm1.AngleTo(norm2), 5) = Math.Round(Math.PI, 5)) Then
            Res = 0
        End If
        ' The flip happens when exactly one face is param-reversed, which acts as an XOR. For
        ' example, normals (0,0,1) and (0,0,-1) give 0, and with only face1 reversed the result
        ' becomes 1.
        If Res <> 2 Then
            If (face1.IsParamReversed And Not (face2.IsParamReversed)) Or (Not (face1.IsParamReversed) And face2.IsParamReversed) Then
                Res = 1 - Res
            End If
        End If

        GetFaceNormalAligned = Res
    End Function

    Public Function GetFaceNormalVertical(ByVal face1 As Face, ByVal face2 As Face) As Integer
        Dim Res As Integer
        Res = 2
        Dim norm1 As UnitVector
        Dim norm2 As UnitVector
        norm1 = face1.Geometry.Normal
        norm2 = face2.Geometry.Normal

        ' At a right angle, within 0.00001, the sign of the cross product picks 1 or 0.
        If (norm1.IsPerpendicularTo(norm2, 0.00001)) Then
            Dim x As Inventor.UnitVector
            x = norm1.CrossProduct(norm2)
            Res = GetVerticalRes(x)
        End If
        ' A reversed face flips 1 and 0; "not perpendicular" stays 2.
        If Res <> 2 And ((face1.IsParamReversed And Not (face2.IsParamReversed)) Or (Not (face1.IsParamReversed) And face2.IsParamReversed)) Then
            Res = 1 - Res
        End If
        GetFaceNormalVertical = Res
    End Function
    ''' <summary>
    ''' Returns 1 only when every component, rounded to 6 decimals, is non-negative. Rounding lets a
    ''' tiny negative such as -0.0000001 count as 0. For example, (1,0,0)×(0,1,0) = (0,0,1) gives 1,
    ''' while (0,1,0)×(1,0,0) = (0,0,-1) gives 0.
    ''' </summary>
    Public Function GetVerticalRes(ByVal V As Inventor.UnitVector) As Integer
        Dim Res As Integer
        Res = 0
        If Math.Round(V.X, 6) >= 0 And Math.Round(V.Y, 6) >= 0 And Math.Round(V.Z, 6) >= 0 Then
            Res = 1
        End If
        GetVerticalRes = Res
    End Function
    ''' <summary>
    ''' Encodes which global axis the planar normal lies along: ±1 for X, ±2 for Y and ±3 for Z,
    ''' where the sign follows the direction. It returns 0 when the normal is off-axis. A unit
    ''' vector can match at most one axis, so the later checks never override a real earlier match.
    ''' </summary>
    Public Function GetFaceNormalAlignedToAxis(ByVal face1 As Face) As Integer
        Dim Res As Integer
        Res = 0
        Dim norm1 As UnitVector
        norm1 = face1.Geometry.Normal
        Dim AxUnitVector As UnitVector
        AxUnitVector = g_inventorApplication.TransientGeometry.CreateUnitVector(1, 0, 0)
        Dim AxUnitVector1 As UnitVector
        AxUnitVector1 = g_inventorApplication.TransientGeometry.CreateUnitVector(0, 1, 0)
        Dim AxUnitVector3 As UnitVector
        AxUnitVector3 = g_inventorApplication.TransientGeometry.CreateUnitVector(0, 0, 1)
        If (Math.Round(norm1.AngleTo(AxUnitVector), 5) = 0) Then
            Res = 1
        ElseIf (Math.Round(norm1.AngleTo(AxUnitVector), 5) = Math.Round(Math.PI, 5)) Then
            Res = -1
        End If
        If (Math.Round(norm1.AngleTo(AxUnitVector1), 5) = 0) Then
            Res = 2
        ElseIf (Math.Round(norm1.AngleTo(AxUnitVector1), 5) = Math.Round(Math.PI, 5)) Then
            Res = -2
        End If
        If (Math.Round(norm1.AngleTo(AxUnitVector3), 5) = 0) Then
            Res = 3
        ElseIf (Math.Round(norm1.AngleTo(AxUnitVector3), 5) = Math.Round(Math.PI, 5)) Then
            Res = -3
        End If
        ' Negating the result for a reversed face keeps 0 as 0. For example, a normal along -Y on
        ' a reversed face returns 2.
        If face1.IsParamReversed = False Then
            GetFaceNormalAlignedToAxis = Res
        Else
            GetFaceNormalAlignedToAxis = 0 - Res
        End If
    End Function
    ''' <summary>
    ''' The document is updated first, then its assets are scanned in order. The first asset whose
    ''' trimmed display name equals the trimmed sTxt is returned, or Nothing if none matches.
    ''' </summary>
    Public Function GetMaterial(ByVal oDoc As Inventor.PartDocument, ByVal sTxt As String) As Inventor.MaterialAsset
        GetMaterial = Nothing
        oDoc.Update2(True)
        Dim nCounter As Integer = oDoc.Assets.Count()
        Dim i As Integer
        For i = 1 To nCounter
            If oDoc.Assets.Item(i).DisplayName.Trim = sTxt.Trim Then
                GetMaterial = oDoc.Assets.Item(i)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Opens the template invisibly and sets its material if GetMaterial finds one. Dimensions from
    ''' lisPos are then written by position according to tpType. For example, with tpType 3, lisPos
    ''' = {200, 150, 300} sets Height 20, Length1 15 and Length 30 cm. An unknown tpType sets only
    ''' Width and thickness.
    ''' </summary>
    Public Function UpdatePart(ByVal tpType As Integer, ByVal addPartPath As String, ByVal lisPos As ArrayList, ByVal tpT As String, ByVal tpW As String, ByVal ptMaterial As String, Optional ByVal len3 As Double = 0, Optional ByVal angle As String = "0") As String
        Dim cPartDoc As PartDocument
        cPartDoc = g_inventorApplication.Documents.Open(addPartPath, False)
        Dim c_def As SheetMetalComponentDefinition
        c_def = cPartDoc.ComponentDefinition
        Dim oMaterial As MaterialAsset
        '获取材料
        oMaterial = GetMaterial(cPartDoc, ptMaterial)
        If oMaterial IsNot Nothing Then
            cPartDoc.ActiveMaterial = oMaterial
        End If
        Dim addPartArr() As String
        addPartArr = addPartPath.Split("\")
        Dim strFp As String = g_inventorApplication.ActiveDocument.FullFileName
        Dim oArr As String() = strFp.Split("\")
        ' The new path keeps the active document's folder and takes the template's file name. For
        ' example, an active "D:\p\asm.iam" and a template "C:\t\b.ipt" give "D:\p\b.ipt".
        Dim newPStr As String = g_inventorApplication.ActiveDocument.FullFileName.Replace(oArr(oArr.Length - 1), addPartArr(addPartArr.Length - 1))

        If tpType = 3 Then
            '直角型
            c_def.Parameters.Item("Height").Value = lisPos(0) / 10
            c_def.Parameters.Item("Length1").Value = lisPos(1) / 10
            c_def.Parameters.Item("Length").Value = lisPos(2) / 10
        ElseIf tpType = 4 Then
            '斜线型
            c_def.Parameters.Item("Height").Value = lisPos(0) / 10
            c_def.Parameters.Item("Length1").Value = lisPos(1) / 10
            c_def.Parameters.Item("Length").Value = lisPos(2) / 10
            c_def.Parameters.Item("Length2").Value = len3 / 10
        ElseIf tpType = 1 Then
            '平直型
            c_def.Parameters.Item("Length").Value = lisPos(0) / 10
        ElseIf tpType = 2 Then
            '一字型
            c_def.Parameters.Item("Length").Value = lisPos(0) / 10
            If lisPos.Count > 1 Then
                c_def.Parameters.Item("Height").Value = lisPos(1) / 10
            End If
        ElseIf tpType = 5 Then
            '过渡弯头4
            '斜线型
            c_def.Parameters.Item("Height").Value = lisPos(0) / 10
            c_def.Parameters.Item("Length4").Value = lisPos(1) / 10
            c_def.Parameters.Item("Length").Value = lisPos(2) / 10
            c_def.Parameters.Item("Length1").Value = lisPos(3) / 10
            c_def.Parameters.Item("Length2").Value = len3 / 10
        ElseIf tpType = 6 Then
            '过渡弯头5
            '斜线型
            c_def.Parameters.Item("Height").Value = lisPos(0) / 10
            c_def.Parameters.Item("Length4").Value = lisPos(1) / 10
            c_def.Parameters.Item("Length").Value = lisPos(2) / 10
            c_def.Parameters.Item("Length1").Value = lisPos(3) / 10
        ElseIf tpType = 7 Then
            '上出型直角弯头
            c_def.Parameters.Item("Length").Value = lisPos(0) / 10
            c_def.Parameters.Item("Height2").Value = lisPos(1) / 10
            c_def.Parameters.Item("Height").Value = lisPos(2) / 10
        End If

        c_def.Parameters.Item("Width").Value = CDbl(tpW) / 10 '弯头宽度
        ' The thickness is assigned as the given text, not divided like the other lengths.
        c_def.ActiveSheetMetalStyle.Thickness = tpT

        cPartDoc.Update()

        ' CreateNewFilePath stores its result in newFPath rather than returning it, so it must run
        ' before newFPath is read.
        CreateNewFilePath(newPStr)
        '保存并关闭
        cPartDoc.SaveAs(newFPath, True)
        cPartDoc.Close(True)
        Return newFPath
    End Function
    ''' <summary>
    ''' If the path exists, every ".ipt" is removed from it, "_" plus the current long time string
    ''' (with ':' changed to '-') is appended, and the check repeats. For example, an existing
    ''' "D:\p\b.ipt" at 14:05:09 becomes "D:\p\b_14-05-09.ipt". If that name also exists, another
    ''' suffix is added: "b_14-05-09_14-05-09.ipt".
    ''' </summary>
    Public Sub CreateNewFilePath(ByVal sPath As String)
        If System.IO.File.Exists(sPath) Then
            sPath = sPath.Replace(".ipt", "") + "_" + Now.ToLongTimeString().Replace(":", "-") + ".ipt"
            CreateNewFilePath(sPath)
        Else
            newFPath = sPath
        End If
    End Sub
    '添加零件到指定位置
    Public Function AddComponentPos(ByVal addPartPath As String, ByVal angle_rad As Double, ByVal Pt As Inventor.Point) As Inventor.ComponentOccurrence
        ' The active document must be an assembly, or the CType throws.
        Dim AD As AssemblyDocument
        AD = CType(g_inventorApplication.ActiveDocument, Inventor.AssemblyDocument)
        Dim AD_Def As AssemblyComponentDefinition
        AD_Def = AD.ComponentDefinition

        Dim oTG As TransientGeometry
        oTG = g_inventorApplication.TransientGeometry

        '定义一个变换矩阵以介定添加的零件的位置
        Dim oMatrix As Inventor.Matrix
        oMatrix = oTG.CreateMatrix
        '设置变换
        oMatrix.SetToRotation(angle_rad, oTG.CreateVector(0, 1, 0), oTG.CreatePoint(0.0, 0.0, 0.0))
        oMatrix.SetTranslation(oTG.CreateVector(Pt.X, Pt.Y, Pt.Z), False)

        AddComponentPos = AD_Def.Occurrences.Add(addPartPath, oMatrix)

    End Function
    Public Sub MoveComp(ByVal oOcc As Inventor.ComponentOccurrence, ByVal Pt As Inventor.Point)
        Dim oTG As TransientGeometry
        oTG = g_inventorApplication.TransientGeometry

        Dim oMatrix As Matrix
        oMatrix = oTG.CreateMatrix
        ' True resets the rotation part, so the matrix is a pure translation. Composing it with
        ' the current transform moves the occurrence by Pt relative to where it is, not to the
        ' absolute point Pt.
        oMatrix.SetTranslation(oTG.CreateVector(Pt.X, Pt.Y, Pt.Z), True)

        ' Transformation is a copy: it moves the occurrence only when it is set back.
        Dim oOccMatrix As Matrix = oOcc.Transformation
        oOccMatrix.TransformBy(oMatrix)
        oOcc.Transformation = oOccMatrix
    End Sub
    '创建约束
    Public Function GetObjForConstraint(ByVal oOcc As Inventor.ComponentOccurrence, ByVal sName As String, ByVal objType As String) As Object
        ' The proxy places the named work plane or axis in the assembly's context, which a
        ' constraint needs. Any other objType returns Nothing. The occurrence must be a part.
        Dim oDef As PartComponentDefinition
        oDef = oOcc.Definition
        GetObjForConstraint = Nothing
        If objType = "工作面" Then
            oOcc.CreateGeometryProxy(oDef.WorkPlanes(sName), GetObjForConstraint)
        ElseIf objType = "工作轴" Then
            oOcc.CreateGeometryProxy(oDef.WorkAxes(sName), GetObjForConstraint)
        End If
    End Function
    Public Function GetSideFaceForConstraint(ByVal oOcc As Inventor.ComponentOccurrence, ByVal sName As String) As Object
        Dim oDef As PartComponentDefinition
        oDef = oOcc.Definition
        Dim wa1 As WorkAxis
        ' The named axis must be defined by a line that is a model edge, because that edge is
        ' handed to GetSideFace. The face found there is then returned as a proxy in the
        ' occurrence's context.
        wa1 = oDef.WorkAxes.Item(sName)

        Dim e1 As Edge
        e1 = wa1.Definition.Line
        Dim face1 As Face
        face1 = GetSideFace(oDef, e1)

        GetSideFaceForConstraint = Nothing
        oOcc.CreateGeometryProxy(face1, GetSideFaceForConstraint)

    End Function
    Public Function AddConstraint(ByVal oBrepEnt1 As Object, ByVal oBrepEnt2 As Object, ByVal constraintType As String, ByVal dis As Double) As Inventor.AssemblyConstraint
        ' The active document must be an assembly. The dis offset is in centimetres.
        Dim oAsmDoc1 As Inventor.AssemblyDocument = (g_inventorApplication.ActiveDocument)
        Dim oAsm As Inventor.AssemblyComponentDefinition = oAsmDoc1.ComponentDefinition
        Dim oConstraint As Inventor.AssemblyConstraint = Nothing
        If constraintType = "Flush" Then
            oConstraint = oAsm.Constraints.AddFlushConstraint(oBrepEnt1, oBrepEnt2, dis)
            ' If the flush comes out inconsistent, it is turned into a mate with the same offset.
            ' Mate works the other way round, and "Mate2" never falls back. An unknown constraintType
            ' returns Nothing.
            If (oConstraint.HealthStatus = Inventor.HealthStatusEnum.kInconsistentHealth) Then
                oConstraint = oConstraint.ConvertToMateConstraint(oBrepEnt1, oBrepEnt2, dis, InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
            End If
        ElseIf constraintType = "Mate" Then
            oConstraint = oAsm.Constraints.AddMateConstraint(oBrepEnt1, oBrepEnt2, dis, InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
            If (oConstraint.HealthStatus = Inventor.HealthStatusEnum.kInconsistentHealth) Then
                oConstraint = oConstraint.ConvertToFlushConstraint(oBrepEnt1, oBrepEnt2, dis)
            End If
        ElseIf constraintType = "Mate2" Then
            oConstraint = oAsm.Constraints.AddMateConstraint(oBrepEnt1, oBrepEnt2, dis, InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
        End If
        AddConstraint = oConstraint
    End Function
    ''' <summary>
    ''' Picks the face edge whose PointOnEdge has the lowest coordinate (topEdge False) or the
    ''' highest (topEdge True), along Z when iDir is 3 and along X when iDir is 1. Any other iDir
    ''' keeps the first edge. Strict comparison keeps the earlier edge on a tie. For example, Z
    ''' values 0, 5, 2 with topEdge True pick the second edge.
    ''' </summary>
    Public Function GetEdgeForConstraint(ByVal oFace As Face, ByVal topEdge As Boolean, ByVal iDir As Integer) As EdgeProxy
        Dim eg As Inventor.Edge
        eg = oFace.Edges.Item(1)
        Dim i As Integer
        If iDir = 3 Then
            For i = 2 To oFace.Edges.Count
                Dim edge1 As Inventor.Edge
                edge1 = oFace.Edges.Item(i)
                If topEdge = False Then
                    If eg.PointOnEdge.Z > edge1.PointOnEdge.Z Then
                        eg = edge1
                    End If
                Else
                    If eg.PointOnEdge.Z < edge1.PointOnEdge.Z Then
                        eg = edge1
                    End If
                End If
            Next
        ElseIf iDir = 1 Then
            For i = 2 To oFace.Edges.Count
                Dim edge1 As Inventor.Edge
                edge1 = oFace.Edges.Item(i)
                If topEdge = False Then
                    If eg.PointOnEdge.X > edge1.PointOnEdge.X Then
                        eg = edge1
                    End If
                Else
                    If eg.PointOnEdge.X < edge1.PointOnEdge.X Then
                        eg = edge1
                    End If
                End If
            Next
        End If
        ' The face must sit in an occurrence's context, so that its body's parent is the
        ' occurrence.
        Dim oOCC As Inventor.ComponentOccurrence = oFace.Parent.Parent
        Dim oProxy_edge As Inventor.EdgeProxy = Nothing
        oOCC.CreateGeometryProxy(eg, oProxy_edge)

        GetEdgeForConstraint = oProxy_edge
    End Function
    ''' <summary>
    ''' Like GetEdgeForConstraint, it reaches the occurrence through the face's body and returns the
    ''' named work plane of that part as a proxy.
    ''' </summary>
    Public Function GetWPForConstraint(ByVal oFace As Face, ByVal sName As String) As WorkPlaneProxy
        Dim oOCC As ComponentOccurrence = oFace.Parent.Parent
        Dim oDef As PartComponentDefinition
        oDef = oOCC.Definition

        Dim oProxy_wp As WorkPlaneProxy = Nothing
        oOCC.CreateGeometryProxy(oDef.WorkPlanes.Item(sName), oProxy_wp)

        GetWPForConstraint = oProxy_wp

    End Function

    ''' <summary>
    ''' Returns the four parameter values in this fixed order. Length values come back in the API's
    ''' centimetres, not in the millimetres that UpdateMXClamp takes.
    ''' </summary>
    Public Function GetMXClamp(ByVal oFace As Face) As ArrayList
        Dim oOCC As ComponentOccurrence = oFace.Parent.Parent
        Dim oDef As PartComponentDefinition
        oDef = oOCC.Definition

        Dim ResAll As New ArrayList
        ResAll.Add(oDef.Parameters.Item("铜排相数").Value)
        ResAll.Add(oDef.Parameters.Item("铜排相距").Value)
        ResAll.Add(oDef.Parameters.Item("铜排片数").Value)
        ResAll.Add(oDef.Parameters.Item("叠排间距").Value)
        GetMXClamp = ResAll
    End Function
    Public Sub UpdateMXClamp(ByVal oFace As Face, ByVal lisTP As ArrayList)
        Dim oOCC As ComponentOccurrence = oFace.Parent.Parent
        Dim oDef As PartComponentDefinition
        oDef = oOCC.Definition

        ' These edit the part definition, so every occurrence of the same part file follows the
        ' change. lisTP holds thickness and then width, in millimetres.
        oDef.Parameters.Item("铜排厚度").Value = lisTP(0) / 10
        oDef.Parameters.Item("铜排宽度").Value = lisTP(1) / 10

        Dim partDoc As Inventor.PartDocument
        partDoc = oDef.Document
        partDoc.Update2(True)
    End Sub
    ''' <summary>
    ''' Splits the text at each single space and takes the third token, then splits that token at
    ''' '*' and returns its first two pieces as strings. For example, "A B 10*100" gives {"10",
    ''' "100"}. Fewer than three tokens, or no '*', throws. A doubled space creates an empty token
    ''' and shifts the positions.
    ''' </summary>
    Public Function GetTpStyle(ByVal sTxt As String) As ArrayList
        Dim lisTemp() As String
        lisTemp = sTxt.Split(New Char() {" "})
        Dim lisTemp1() As String
        lisTemp1 = lisTemp(2).Split(New Char() {"*"})
        GetTpStyle = New ArrayList
        GetTpStyle.Add(lisTemp1(0))
        GetTpStyle.Add(lisTemp1(1))
    End Function
    ''' <summary>
    ''' Acts only on the first occurrence whose name matches exactly. If no name matches, nothing
    ''' happens.
    ''' </summary>
    Public Sub UnsuppressComp(ByVal oDoc As Inventor.AssemblyDocument, ByVal sName As String)
        Dim oAsm As AssemblyComponentDefinition
        oAsm = oDoc.ComponentDefinition
        Dim i As Integer
        Dim componentCount As Integer = oAsm.Occurrences.Count()
        For i = 1 To componentCount
            If oAsm.Occurrences(i).Name = sName Then
                oAsm.Occurrences(i).Unsuppress()
                Exit For
            End If
        Next
    End Sub
    Public Sub SuppressComp(ByVal oDoc As Inventor.AssemblyDocument, ByVal sName As String)
        Dim oAsm As AssemblyComponentDefinition
        oAsm = oDoc.ComponentDefinition
        Dim i As Integer
        Dim componentCount As Integer = oAsm.Occurrences.Count()
        For i = 1 To componentCount
            If oAsm.Occurrences(i).Name = sName Then
                oAsm.Occurrences(i).Suppress(False)
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Within the first occurrence named sName, only the first feature whose Type equals
    ''' FeatureType is unsuppressed. The occurrence must be a part.
    ''' </summary>
    Public Sub UnsuppressFeature(ByVal oDoc As Inventor.AssemblyDocument, ByVal FeatureType As Object, ByVal sName As String)
        Dim oAsm As AssemblyComponentDefinition
        oAsm = oDoc.ComponentDefinition
        Dim i As Integer
        Dim componentCount As Integer = oAsm.Occurrences.Count()
        For i = 1 To componentCount
            If oAsm.Occurrences(i).Name = sName Then
                Dim oDef As PartComponentDefinition
                oDef = oAsm.Occurrences(i).Definition
                Dim j As Integer
                Dim FC As Integer = oDef.Features.Count
                For j = 1 To FC
                    If oDef.Features.Item(j).Type = FeatureType Then
                        oDef.Features.Item(j).Suppressed = False
                        Exit For
                    End If
                Next
                Exit For
            End If
        Next
    End Sub
    '创建图纸中的视图
    Public Sub CreateDrawingView(ByVal oModel As Inventor.Document, ByVal oPos As Point2d, ByVal sScale As Double, ByVal sTemplate As String, ByVal removeHiddenLine As Boolean, ByVal dvName As String, ByVal includeSurf As Boolean, Optional ByVal boardIndex As Integer = 4, Optional ByVal tbIndex As Integer = 3)
        '新建图纸
        Dim oDrawingDoc As DrawingDocument
        ' An empty template name makes the API use the default drawing template. True makes the
        ' new drawing visible.
        oDrawingDoc = g_inventorApplication.Documents.Add(Inventor.DocumentTypeEnum.kDrawingDocumentObject, "", True)
        Dim oCurrentSheet As Sheet
        oCurrentSheet = oDrawingDoc.ActiveSheet

        ' One front base view with hidden lines removed is placed at oPos on the active sheet, at
        ' sScale.
        oDrawingDoc.ActiveSheet.DrawingViews.AddBaseView(oModel, oPos, sScale, ViewOrientationTypeEnum.kFrontViewOrientation, DrawingViewStyleEnum.kHiddenLineRemovedDrawingViewStyle)

    End Sub
    Public Function ReadTpStyleTxt(ByVal sPath As String) As ArrayList
        ReadTpStyleTxt = New ArrayList
        Dim Fs As New System.IO.StreamReader(sPath, System.Text.Encoding.GetEncoding("UTF-8"))
        Dim Line As String
        Line = Fs.ReadLine()
        ' ReadLine returns Nothing at end of file, and VB treats Nothing = "" as True. Reading
        ' therefore stops at the first empty line or at end of file, whichever comes first.
        Do Until Line = ""
            ReadTpStyleTxt.Add(Line)
            Line = Fs.ReadLine()
        Loop
        Fs.Close()
    End Function
    Public Sub AssignColor(ByVal oOcc As Inventor.ComponentOccurrence, ByVal sColor As String)
        Dim oDoc As Inventor.AssemblyDocument
        ' The occurrence's parent's parent is the assembly that holds it, so the appearance is
        ' looked up in that assembly, or created there.
        oDoc = oOcc.Parent.Parent
        Dim oAppearance As Inventor.Asset
        oAppearance = GetAppearance(oDoc, sColor)
        oOcc.Appearance = oAppearance
    End Sub
    ''' <summary>
    ''' Returns the first appearance whose trimmed display name equals the trimmed sTxt, and creates
    ''' one only when none matches.
    ''' </summary>
    Public Function GetAppearance(ByVal oDoc As Inventor.AssemblyDocument, ByVal sTxt As String) As Inventor.Asset
        GetAppearance = Nothing

        Dim nCounter As Integer = oDoc.AppearanceAssets.Count

        Dim i As Integer
        For i = 1 To nCounter
            If oDoc.AppearanceAssets.Item(i).DisplayName.Trim = sTxt.Trim Then
                GetAppearance = oDoc.AppearanceAssets.Item(i)
                Exit For
            End If
        Next
        If GetAppearance Is Nothing Then
            GetAppearance = CreateAppearance(oDoc, sTxt)
        End If

    End Function
    ''' <summary>
    ''' sTxt must be "R,G,B" with each value from 0 to 255, or CByte throws. For example, "255, 0,
    ''' 0" gives an opaque pure red. The asset's display name is the whole text, so GetAppearance
    ''' finds and reuses it on the next call.
    ''' </summary>
    Public Function CreateAppearance(ByVal oDoc As Inventor.AssemblyDocument, ByVal sTxt As String) As Inventor.Asset

        Dim lisColor() As String
        lisColor = sTxt.Split(New Char() {","})

        CreateAppearance = oDoc.Assets.Add(Inventor.AssetTypeEnum.kAssetTypeAppearance, "Generic", sTxt, sTxt)
        Dim oColor As Object
        oColor = g_inventorApplication.TransientObjects.CreateColor(CByte(lisColor(0).Trim), CByte(lisColor(1).Trim), CByte(lisColor(2).Trim), 1)
        Dim oAsset As ColorAssetValue
        oAsset = CreateAppearance.Item("generic_diffuse")
        oAsset.Value = oColor
    End Function

End Module
