' Works out and records how an occurrence connects to others in an Inventor assembly. It works
' from a pair of start edges, a mating work plane, and an optional end face and end edge. Each
' edge's length is taken as the MeasureTools distance between its two vertices. Comparing those
' lengths picks a neighbouring face, sets the 0/1 orientation flags in GetConnectionInfo, and
' selects one of the two labels in GetDjPos. AddConInfoInDoc and AddDpInfoInDoc store data as
' attribute sets on occurrences, and GetConInfoEntities, GetDpInfoOcc and GetOccsFromDpInfo read
' it back through GetOcc, GetEdge and GetFace. Writer and readers must therefore agree on
' attribute order, separators and key types.
Imports Inventor
Partial Module Util
    ''' <summary>
    ''' Returns a planar face beside startFace whose normal is perpendicular to startEdgeV and
    ''' parallel to startEdgeH, or Nothing. With midTag set and startEdgeV strictly longer than
    ''' startEdgeH, it searches the faces beside the outer-loop edges other than the two start
    ''' edges. In every other case it searches only the faces beside startEdgeV. Example: V 20 and H
    ''' 8 with midTag gives si 0 and the wider search; V 8 and H 20, or midTag False, searches along
    ''' V only.
    ''' </summary>
    Public Function GetDefaultMidOrEndFace(startFace As Inventor.Face, startEdgeV As Inventor.Edge, startEdgeH As Inventor.Edge, midTag As Boolean) As Inventor.Face
        Dim defFace As Inventor.Face = Nothing

        Dim oOcc As ComponentOccurrence = CType(startFace.Parent.Parent, Inventor.ComponentOccurrence)
        Dim partDef As PartComponentDefinition = CType(oOcc.Definition, Inventor.PartComponentDefinition)

        Dim oMeasureTools As Inventor.MeasureTools = g_inventorApplication.MeasureTools

        Dim startEdgeVStartVertex As Vertex = startEdgeV.StartVertex
        Dim startEdgeVStopVertex As Vertex = startEdgeV.StopVertex
        Dim nSolutionType1 As Integer = InferredTypeEnum.kPointInferredType
        Dim nSolutionType2 As Integer = InferredTypeEnum.kPointInferredType
        ' The straight distance between an edge's two vertices stands in for its length, which
        ' matches the true length only for straight edges.
        Dim dMinimumDistance1 As Double = oMeasureTools.GetMinimumDistance(startEdgeVStartVertex, startEdgeVStopVertex, nSolutionType1, nSolutionType2)
        Dim startEdgeHStartVertex As Vertex = startEdgeH.StartVertex
        Dim startEdgeHStopVertex As Vertex = startEdgeH.StopVertex
        Dim nSolutionType3 As Integer = InferredTypeEnum.kPointInferredType
        Dim nSolutionType4 As Integer = InferredTypeEnum.kPointInferredType
        Dim dMinimumDistance2 As Double = oMeasureTools.GetMinimumDistance(startEdgeHStartVertex, startEdgeHStopVertex, nSolutionType3, nSolutionType4)

        Dim si As Integer


        ' Rounding to five decimals sends edges of equal length that differ only by float noise to
        ' si 1, the same as the H-longer case.
        If Math.Round(dMinimumDistance1, 5) > Math.Round(dMinimumDistance2, 5) Then
            si = 0
        Else
            si = 1
        End If
        ' Geometry is read late-bound, so both start edges must be straight edges whose geometry
        ' exposes a Direction.
        Dim vEdgeDir As UnitVector = startEdgeV.Geometry.Direction
        Dim hEdgeDir As UnitVector = startEdgeH.Geometry.Direction
        Dim viewFace As Inventor.Face
        Dim viewEdge As Inventor.Edge
        Dim oEdgeLoop As EdgeLoop = Nothing
        ' Only the first outer loop is used, so faces that border holes in startFace are never
        ' candidates.
        For Each oEdgeLoop In startFace.EdgeLoops
            If oEdgeLoop.IsOuterEdgeLoop = True Then
                Exit For
            End If
        Next
        If oEdgeLoop IsNot Nothing Then

            If midTag Then

                For Each viewEdge In oEdgeLoop.Edges
                    If si = 0 Then
                        If viewEdge.Equals(startEdgeV) = False And viewEdge.Equals(startEdgeH) = False Then
                            ' The first qualifying neighbour wins. Exit For leaves only this inner
                            ' loop, so the defFace check after it is what ends the edge loop.
                            For Each viewFace In viewEdge.Faces
                                ' startFace is excluded because it borders every loop edge. The
                                ' normal is read only in the nested If, after the planar check has
                                ' passed.
                                If viewFace.Equals(startFace) = False And viewFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                                    Dim faceNormal As UnitVector = viewFace.Geometry.Normal
                                    If faceNormal.IsPerpendicularTo(vEdgeDir, 0.00001) And faceNormal.IsParallelTo(hEdgeDir, 0.00001) Then
                                        defFace = viewFace
                                        Exit For
                                    End If
                                End If
                            Next
                            If defFace IsNot Nothing Then
                                Exit For
                            End If
                        End If
                    Else
                        ' In this branch only startEdgeV itself is examined, so the result is the
                        ' planar face on the far side of that edge.
                        If viewEdge.Equals(startEdgeV) Then
                            For Each viewFace In viewEdge.Faces
                                If viewFace.Equals(startFace) = False And viewFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                                    Dim faceNormal As UnitVector = viewFace.Geometry.Normal
                                    If faceNormal.IsPerpendicularTo(vEdgeDir, 0.00001) And faceNormal.IsParallelTo(hEdgeDir, 0.00001) Then
                                        defFace = viewFace
                                        Exit For
                                    End If
                                End If
                            Next
                            If defFace IsNot Nothing Then
                                Exit For
                            End If
                        End If
                    End If
                Next
            Else
                For Each viewEdge In oEdgeLoop.Edges
                    ' The second test changes the outcome only when startEdgeV and startEdgeH are
                    ' the same edge.
                    If viewEdge.Equals(startEdgeV) And viewEdge.Equals(startEdgeH) = False Then
                        For Each viewFace In viewEdge.Faces
                            If viewFace.Equals(startFace) = False And viewFace.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                                Dim faceNormal As UnitVector = viewFace.Geometry.Normal
                                If faceNormal.IsPerpendicularTo(vEdgeDir, 0.00001) And faceNormal.IsParallelTo(hEdgeDir, 0.00001) Then
                                    defFace = viewFace
                                    Exit For
                                End If
                            End If
                        Next
                        If defFace IsNot Nothing Then
                            Exit For
                        End If
                    End If
                Next
            End If

        End If
        Return defFace

    End Function
    ''' <summary>
    ''' The lookup runs over oDoc's own appearance collection, so the returned Asset comes from that
    ''' document rather than from the face.
    ''' </summary>
    Public Function GetOccAppearance(startFace As Inventor.Face, oDoc As Inventor.AssemblyDocument) As Asset
        Dim oAsset As Asset = Nothing
        ' Matches on display name only, and the first asset with that name wins; Nothing when none has it.
        For Each oAsset In oDoc.AppearanceAssets
            If oAsset.DisplayName = startFace.Appearance.DisplayName Then
                Return oAsset
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds orientation flags for a connection and returns them as a five-item ArrayList: ui,
    ''' alArr1, alArr2, alArr4 and ti. ui is 0 when startEdgeV is strictly longer than startEdgeH
    ''' and 1 otherwise; unlike GetDefaultMidOrEndFace, no rounding is applied. alArr4 stays empty
    ''' and ti stays -1 unless an edge proxy lying on endFace is given.
    ''' </summary>
    Public Function GetConnectionInfo(startEdgeV As Inventor.EdgeProxy, startEdgeH As Inventor.EdgeProxy, wa As Inventor.WorkPlaneProxy, endFace As Inventor.FaceProxy, endEdgeV As Object) As ArrayList
        Dim oMeasureTools As Inventor.MeasureTools = g_inventorApplication.MeasureTools

        Dim startEdgeVStartVertex As Vertex = startEdgeV.StartVertex
        Dim startEdgeVStopVertex As Vertex = startEdgeV.StopVertex
        Dim nSolutionType1 As Integer = InferredTypeEnum.kPointInferredType
        Dim nSolutionType2 As Integer = InferredTypeEnum.kPointInferredType
        Dim dMinimumDistance1 As Double = oMeasureTools.GetMinimumDistance(startEdgeVStartVertex, startEdgeVStopVertex, nSolutionType1, nSolutionType2)
        Dim startEdgeHStartVertex As Vertex = startEdgeH.StartVertex
        Dim startEdgeHStopVertex As Vertex = startEdgeH.StopVertex
        Dim nSolutionType3 As Integer = InferredTypeEnum.kPointInferredType
        Dim nSolutionType4 As Integer = InferredTypeEnum.kPointInferredType
        Dim dMinimumDistance2 As Double = oMeasureTools.GetMinimumDistance(startEdgeHStartVertex, startEdgeHStopVertex, nSolutionType3, nSolutionType4)

        Dim vEdgeDir As UnitVector = startEdgeV.Geometry.Direction
        Dim hEdgeDir As UnitVector = startEdgeH.Geometry.Direction
        ' The world Z axis is the reference direction for every 0/1 flag built below.
        Dim zAxisDir As UnitVector = g_inventorApplication.TransientGeometry.CreateUnitVector(0, 0, 1)
        Dim alArr1 As ArrayList = New ArrayList()
        Dim alArr2 As ArrayList = New ArrayList()

        Dim ui As Integer = -1
        ' Example: V of length 10, H of length 4, and V along Z gives alArr1 flag 1, alArr2 flag 0
        ' and ui 0. If H were the longer edge, both flags would be 1 and ui 1. alArr2's flag is
        ' the inverse of alArr1's only when V is longer.
        If dMinimumDistance1 > dMinimumDistance2 Then
            If zAxisDir.IsParallelTo(vEdgeDir, 0.00001) = False Then
                alArr1.Add(0)
                alArr2.Add(1)
            Else
                alArr1.Add(1)
                alArr2.Add(0)
            End If
            ui = 0
        Else
            If zAxisDir.IsParallelTo(vEdgeDir, 0.00001) = False Then
                alArr1.Add(0)
                alArr2.Add(0)
            Else
                alArr1.Add(1)
                alArr2.Add(1)
            End If
            ui = 1
        End If
        ' Each flag list is followed by the name of the occurrence it describes: the start edge's
        ' occurrence and the work plane's occurrence.
        alArr1.Add(startEdgeV.ContainingOccurrence.Name)
        alArr2.Add(wa.ContainingOccurrence.Name)

        Dim ti As Integer = -1
        Dim alArr4 As ArrayList = New ArrayList()


        ' endEdgeV is typed Object, so its Type, geometry and direction resolve at run time. The
        ' Type check keeps non-edge objects out of IsMinEdgeInFace.
        If endEdgeV Is Nothing = False And endFace Is Nothing = False Then
            If endEdgeV.Type = Inventor.ObjectTypeEnum.kEdgeProxyObject Then
                Dim minEdgeResult As Integer = IsMinEdgeInFace(endFace, endEdgeV)
                ' A result of -1 means endEdgeV is not an edge of endFace, and the end data then
                ' stays empty.
                If minEdgeResult <> -1 Then
                    Dim endEdgeDir As UnitVector = endEdgeV.geometry.direction
                    ' A non-shortest edge gets its Z-parallel flag as is, and a shortest edge gets
                    ' the inverse. For example, a shortest edge along Z gives 0, while a longer
                    ' edge along Z gives 1.
                    If minEdgeResult = 0 Then
                        If endEdgeDir.IsParallelTo(zAxisDir, 0.00001) = False Then
                            alArr4.Add(0)
                        Else
                            alArr4.Add(1)
                        End If
                    Else
                        If endEdgeDir.IsParallelTo(zAxisDir, 0.00001) = False Then
                            alArr4.Add(1)
                        Else
                            alArr4.Add(0)
                        End If
                    End If

                    ' ti is 1 when the end flag matches the work plane flag in alArr2, and 0
                    ' otherwise. Both elements are boxed Integers compared by value.
                    If alArr2(0) = alArr4(0) Then
                        ti = 1
                    Else
                        ti = 0
                    End If
                    alArr4.Add(endFace.ContainingOccurrence.Name)
                End If
            End If

        End If
        ' Callers read this result by index: 0 is ui, 1 the start flag and name, 2 the plane flag
        ' and name, 3 the end flag and name (possibly empty), and 4 is ti.
        Dim alArr3 As ArrayList = New ArrayList()
        alArr3.Add(ui)
        alArr3.Add(alArr1)
        alArr3.Add(alArr2)
        alArr3.Add(alArr4)
        alArr3.Add(ti)

        Return alArr3
    End Function
    ''' <summary>
    ''' Returns -1 when oEdge is not among oFace's edges. Otherwise it returns 1 when no outer-loop
    ''' edge has a strictly shorter vertex-to-vertex length, and 0 when one does. Ties count as
    ''' shortest, so every side of a square face returns 1.
    ''' </summary>
    Public Function IsMinEdgeInFace(oFace As Inventor.Face, oEdge As Inventor.Edge) As Integer
        Dim isEdgeOfFace As Boolean = False

        ' Membership is checked against all edges of the face, inner loops included, but the
        ' length comparison below uses only the outer loop.
        For Each oTempEdge As Inventor.Edge In oFace.Edges
            If oTempEdge.Equals(oEdge) Then
                isEdgeOfFace = True
                Exit For
            End If
        Next
        If isEdgeOfFace = False Then
            Return -1
        End If
        Dim oEdgeLoop As EdgeLoop = Nothing
        For Each oEdgeLoop In oFace.EdgeLoops
            If oEdgeLoop.IsOuterEdgeLoop = True Then
                Exit For
            End If
        Next
        Dim oMeasureTools As Inventor.MeasureTools = g_inventorApplication.MeasureTools
        Dim isShortest As Boolean = True
        Dim startEdgeVStartVertex As Vertex = oEdge.StartVertex
        Dim startEdgeVStopVertex As Vertex = oEdge.StopVertex
        Dim nSolutionType1 As Integer = InferredTypeEnum.kPointInferredType
        Dim nSolutionType2 As Integer = InferredTypeEnum.kPointInferredType
        Dim dMinimumDistance1 As Double = oMeasureTools.GetMinimumDistance(startEdgeVStartVertex, startEdgeVStopVertex, nSolutionType1, nSolutionType2)
        For Each oTempEdge As Inventor.Edge In oEdgeLoop.Edges
            Dim startEdgeHStartVertex As Vertex = oTempEdge.StartVertex
            Dim startEdgeHStopVertex As Vertex = oTempEdge.StopVertex
            Dim nSolutionType3 As Integer = InferredTypeEnum.kPointInferredType
            Dim nSolutionType4 As Integer = InferredTypeEnum.kPointInferredType
            Dim dMinimumDistance2 As Double = oMeasureTools.GetMinimumDistance(startEdgeHStartVertex, startEdgeHStopVertex, nSolutionType3, nSolutionType4)
            ' The comparison is strict, so an edge of equal length does not make oEdge lose.
            If dMinimumDistance2 < dMinimumDistance1 Then
                isShortest = False
                Exit For
            End If
        Next
        ' isEdgeOfFace is always True at this point because of the early return, so the result
        ' depends on isShortest alone.
        If isEdgeOfFace = True And isShortest = True Then
            Return 1
        Else
            Return 0
        End If

    End Function
    ''' <summary>
    ''' Writes a ConInfo attribute set on oOcc. The first three values are always stored. The three
    ''' end values are stored only when endFace and endEdgeV both pass IsTpPartA with the same
    ''' string, lie in one occurrence, and that occurrence is not oOcc. GetConInfoEntities reads
    ''' these values by position, so the order of the Add calls must stay fixed.
    ''' </summary>
    Public Sub AddConInfoInDoc(oOcc As ComponentOccurrence, startEdgeV As Inventor.Edge, startEdgeH As Inventor.Edge, endFace As Inventor.Face, endEdgeV As Object)
        Dim oConInfo As AttributeSet = oOcc.AttributeSets.Add("ConInfo")

        ' Colons in the name are stored as '+', and GetConInfoEntities converts them back before
        ' looking the name up.
        oConInfo.Add("StartOcc", Inventor.ValueTypeEnum.kStringType, startEdgeV.ContainingOccurrence.Name.ToString.Replace(":", "+"))
        ' Edges are saved by TransientKey and found again by GetEdge; the end face is saved by
        ' InternalName and found by GetFace.
        oConInfo.Add("startEdgeV", Inventor.ValueTypeEnum.kStringType, startEdgeV.TransientKey)
        oConInfo.Add("startEdgeH", Inventor.ValueTypeEnum.kStringType, startEdgeH.TransientKey)
        Dim oEndFaceOcc As ComponentOccurrence = Nothing
        Dim isEndFaceA As Boolean = False
        If endFace Is Nothing = False Then
            oEndFaceOcc = endFace.ContainingOccurrence
            isEndFaceA = IsTpPartA(oEndFaceOcc, "铜排")
        End If
        Dim oEndEdgeVOcc As ComponentOccurrence = Nothing
        Dim isEndEdgeVA As Boolean = False
        If endEdgeV Is Nothing = False Then
            oEndEdgeVOcc = endEdgeV.ContainingOccurrence
            isEndEdgeVA = IsTpPartA(oEndEdgeVOcc, "铜排")
        End If
        ' When both flags are True, both occurrences were read, so the Equals calls below never
        ' run on Nothing.
        If (isEndFaceA And isEndEdgeVA) Then
            If oEndFaceOcc.Equals(oEndEdgeVOcc) And oOcc.Equals(oEndFaceOcc) = False Then
                oConInfo.Add("EndOcc", Inventor.ValueTypeEnum.kStringType, endFace.ContainingOccurrence.Name.ToString.Replace(":", "+"))
                oConInfo.Add("endFace", Inventor.ValueTypeEnum.kStringType, endFace.InternalName)
                oConInfo.Add("endEdgeV", Inventor.ValueTypeEnum.kStringType, endEdgeV.TransientKey)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes one shared DpOcc string onto every occurrence in oCol, so each member can find the
    ''' whole group, itself included.
    ''' </summary>
    Public Sub AddDpInfoInDoc(oCol As ObjectCollection)
        Dim occNames As String = ""
        Dim val As Integer = oCol.Count
        For i1 As Integer = 1 To val
            Dim oOcc As ComponentOccurrence = oCol.Item(i1)
            ' Prepending reverses the order and leaves a trailing separator. For example,
            ' occurrences A, B, C give 'C;B;A;', and the readers rely on that when they skip the
            ' last split element.
            occNames = oOcc.Name + ";" + occNames
        Next
        Dim val1 As Integer = oCol.Count
        For j1 As Integer = 1 To val1
            Dim oOcc As ComponentOccurrence = oCol.Item(j1)
            Dim oDpInfo As AttributeSet
            ' If adding the set or its value throws, the existing DpInfo set is fetched and DpOcc
            ' is overwritten. Repeated calls therefore replace the stored group list.
            Try
                oDpInfo = oOcc.AttributeSets.Add("DpInfo")
                oDpInfo.Add("DpOcc", Inventor.ValueTypeEnum.kStringType, occNames)
            Catch ex As Exception
                oDpInfo = oOcc.AttributeSets.Item("DpInfo")
                oDpInfo.Item("DpOcc").Value = occNames
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Returns the top-level occurrences of the active assembly whose names appear in the DpOcc
    ''' list of the face's occurrence. Results follow assembly order, not stored order. The DpInfo
    ''' set must exist on that occurrence for the Item lookups to succeed.
    ''' </summary>
    Public Function GetDpInfoOcc(oFace As FaceProxy) As ArrayList
        Dim arr As ArrayList = New ArrayList()
        Dim oOcc As ComponentOccurrence = oFace.ContainingOccurrence
        Dim tempS As String = CType(oOcc.AttributeSets.Item("DpInfo").Item("DpOcc").Value, String)
        Dim tlsArr As String() = tempS.Split(";"c)
        Dim oAsmDef As AssemblyComponentDefinition = g_inventorApplication.ActiveDocument.ComponentDefinition
        Dim occVal As Integer = oAsmDef.Occurrences.Count
        For i As Integer = 1 To occVal
            ' Splitting 'C;B;A;' gives four elements with the last one empty. That is why j stops
            ' at Length - 2 and the expected match count is Length - 1, here 3.
            For j As Integer = 0 To tlsArr.Length - 2
                If oAsmDef.Occurrences(i).Name = tlsArr(j) Then
                    arr.Add(oAsmDef.Occurrences(i))
                    Exit For
                End If
            Next
            ' The scan stops once every listed name has matched; a name missing from the assembly
            ' just leaves the result shorter.
            If arr.Count = tlsArr.Length - 1 Then
                Exit For
            End If
        Next

        Return arr
    End Function
    ''' <summary>
    ''' Performs the same lookup as GetDpInfoOcc, starting from an occurrence instead of a face
    ''' proxy.
    ''' </summary>
    Public Function GetOccsFromDpInfo(oOcc As ComponentOccurrence) As ArrayList
        Dim arr As ArrayList = New ArrayList()
        Dim tempS As String = CType(oOcc.AttributeSets.Item("DpInfo").Item("DpOcc").Value, String)
        Dim tlsArr As String() = tempS.Split(";"c)
        Dim oAsmDef As AssemblyComponentDefinition = g_inventorApplication.ActiveDocument.ComponentDefinition
        Dim occVal As Integer = oAsmDef.Occurrences.Count
        For i As Integer = 1 To occVal
            For j As Integer = 0 To tlsArr.Length - 2
                If oAsmDef.Occurrences(i).Name = tlsArr(j) Then
                    arr.Add(oAsmDef.Occurrences(i))
                    Exit For
                End If
            Next
            If arr.Count = tlsArr.Length - 1 Then
                Exit For
            End If
        Next

        Return arr
    End Function
    ''' <summary>
    ''' Scans set names so a caller can test for DpInfo without relying on an Item lookup failing.
    ''' </summary>
    Public Function IsDpInfoAttr(oOcc As ComponentOccurrence) As Boolean
        IsDpInfoAttr = False
        Dim val As Integer = oOcc.AttributeSets.Count
        For i As Integer = 1 To val
            If oOcc.AttributeSets(i).Name = "DpInfo" Then
                IsDpInfoAttr = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Performs the same scan for the ConInfo set written by AddConInfoInDoc.
    ''' </summary>
    Public Function IsConInfoAttr(oOcc As ComponentOccurrence) As Boolean
        IsConInfoAttr = False
        Dim val As Integer = oOcc.AttributeSets.Count
        For i As Integer = 1 To val
            If oOcc.AttributeSets(i).Name = "ConInfo" Then
                IsConInfoAttr = True
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Rebuilds what AddConInfoInDoc saved: start edge V, start edge H and the work plane proxy,
    ''' followed by the end face and end edge V when the set holds more than three values. The items
    ''' come out in the order of GetConnectionInfo's parameters. Edges and faces come from the
    ''' stored occurrences, but the plane always comes from oOcc. Any of them is Nothing when its
    ''' stored key no longer matches.
    ''' </summary>
    Public Function GetConInfoEntities(oOcc As ComponentOccurrence) As ArrayList
        Dim oPartDef As PartComponentDefinition = oOcc.Definition
        Dim oWorkPlane As Inventor.WorkPlane
        ' The second plane name is used only when the first lookup throws.
        Try
            oWorkPlane = oPartDef.WorkPlanes.Item("WA_Mate")
        Catch ex As Exception
            oWorkPlane = oPartDef.WorkPlanes.Item("WP_MateStart")
        End Try
        Dim oWorkPlanePro As WorkPlaneProxy = Nothing
        ' The plane belongs to the part definition, and the proxy places it in oOcc's assembly
        ' context.
        oOcc.CreateGeometryProxy(oWorkPlane, oWorkPlanePro)
        Dim oAsmDoc As AssemblyDocument = oOcc.Parent.Document
        ' Items are indexed from 1 in the order they were added: 1 StartOcc, 2 startEdgeV, 3
        ' startEdgeH, 4 EndOcc, 5 endFace, 6 endEdgeV.
        Dim startOcc As ComponentOccurrence = GetOcc(Replace(oOcc.AttributeSets.Item("ConInfo").Item(1).Value, "+", ":"), oAsmDoc)
        Dim startEdgeV As Edge = GetEdge(oOcc.AttributeSets.Item("ConInfo").Item(2).Value, startOcc)
        Dim startEdgeH As Edge = GetEdge(oOcc.AttributeSets.Item("ConInfo").Item(3).Value, startOcc)
        Dim ar As New ArrayList()
        ar.Add(startEdgeV)
        ar.Add(startEdgeH)
        ar.Add(oWorkPlanePro)
        If oOcc.AttributeSets.Item("ConInfo").Count > 3 Then
            Dim endFaceOcc As ComponentOccurrence = GetOcc(Replace(oOcc.AttributeSets.Item("ConInfo").Item(4).Value, "+", ":"), oAsmDoc)
            Dim endFace As Face = GetFace(oOcc.AttributeSets.Item("ConInfo").Item(5).Value, endFaceOcc)
            Dim endEdgeV As Edge = GetEdge(oOcc.AttributeSets.Item("ConInfo").Item(6).Value, endFaceOcc)
            ar.Add(endFace)
            ar.Add(endEdgeV)
        End If
        Return ar
    End Function
    ''' <summary>
    ''' Finds a top-level occurrence by exact name in oDoc, or in the active document when oDoc is
    ''' omitted, and returns Nothing when no name matches.
    ''' </summary>
    Public Function GetOcc(sName As String, Optional oDoc As Inventor.AssemblyDocument = Nothing) As Inventor.ComponentOccurrence
        GetOcc = Nothing
        Dim oTemOcc As Inventor.ComponentOccurrence = Nothing
        Dim tag As Boolean = False
        If oDoc Is Nothing Then
            For Each oTemOcc In g_inventorApplication.ActiveDocument.ComponentDefinition.Occurrences
                If oTemOcc.Name = sName Then
                    tag = True
                    Exit For
                End If
            Next
        Else
            For Each oTemOcc In oDoc.ComponentDefinition.Occurrences
                If oTemOcc.Name = sName Then
                    tag = True
                    Exit For
                End If
            Next
        End If

        ' Without the tag, a miss would return whatever the loop variable last held instead of
        ' Nothing.
        If tag = False Then
            oTemOcc = Nothing
        End If
        GetOcc = oTemOcc
    End Function
    ''' <summary>
    ''' Only the first surface body of the part is searched. The returned edge is a proxy in oOcc's
    ''' context, or Nothing when oOcc is Nothing or no edge carries that key.
    ''' </summary>
    Public Function GetEdge(sID As String, oOcc As ComponentOccurrence) As Inventor.EdgeProxy
        GetEdge = Nothing
        If oOcc Is Nothing Then Return Nothing
        Dim oTemEdge As Edge = Nothing
        Dim tag As Boolean = False
        ' The key compared here is the TransientKey string written by AddConInfoInDoc.
        For Each oTemEdge In oOcc.Definition.SurfaceBodies(1).Edges
            If oTemEdge.TransientKey = sID Then
                tag = True
                Exit For
            End If
        Next
        ' The tag makes a miss return Nothing rather than the last edge the loop visited.
        If tag = False Then
            oTemEdge = Nothing
        End If
        Dim oTempEdgeProxy As Object = Nothing
        If oTemEdge Is Nothing = False Then
            oOcc.CreateGeometryProxy(oTemEdge, oTempEdgeProxy)
        End If
        Return oTempEdgeProxy
    End Function
    ''' <summary>
    ''' Works like GetEdge but for faces. It matches the InternalName stored by AddConInfoInDoc on
    ''' the first surface body and returns a proxy in oOcc's context, or Nothing.
    ''' </summary>
    Public Function GetFace(sID As String, oOcc As ComponentOccurrence) As Inventor.FaceProxy
        If oOcc Is Nothing Then Return Nothing
        Dim oTemFace As Inventor.Face = Nothing
        Dim tag As Boolean = False
        For Each oTemFace In oOcc.Definition.SurfaceBodies(1).Faces
            If oTemFace.InternalName = sID Then
                tag = True
                Exit For
            End If
        Next
        If tag = False Then
            oTemFace = Nothing
        End If
        Dim oTempFaceProxy As Object = Nothing
        If oTemFace Is Nothing = False Then
            oOcc.CreateGeometryProxy(oTemFace, oTempFaceProxy)
        End If

        Return oTempFaceProxy
    End Function
    ''' <summary>
    ''' Chooses one of two connection labels by comparing one edge's distance from the part's mating
    ''' work axis with half the length of the other edge. Which edge is measured depends on whether
    ''' the axis runs parallel to oEdgeH. Any exception, for example a missing axis, yields an empty
    ''' string.
    ''' </summary>
    Public Function GetDjPos(oEdgeV As EdgeProxy, oEdgeH As EdgeProxy, oOcc As ComponentOccurrence) As String
        Dim sReturn As String = ""
        Try
            Dim partdef As PartComponentDefinition = oOcc.Definition
            Dim startWorkAxis As WorkAxis = partdef.WorkAxes.Item("Remove_WA_Mate")
            Dim startWorkAxisProxy As WorkAxisProxy = Nothing
            oOcc.CreateGeometryProxy(startWorkAxis, startWorkAxisProxy)
            Dim tempDir1 As Inventor.UnitVector = startWorkAxisProxy.Line.Direction
            Dim tempDir2 As Inventor.UnitVector = oEdgeH.Geometry.Direction
            Dim isParl As Boolean = tempDir1.IsParallelTo(tempDir2, 0.00001)

            ' Example: with the axis parallel to H at distance 3 and V of length 10, dis1 is 3 and
            ' dis2 is 5, so the first label is returned. A distance of 5 or more returns the
            ' second label.
            If isParl Then
                Dim oMeasureTools As Inventor.MeasureTools = g_inventorApplication.MeasureTools
                Dim dis1 As Double = oMeasureTools.GetMinimumDistance(oEdgeH, startWorkAxisProxy, Inventor.InferredTypeEnum.kPointInferredType, Inventor.InferredTypeEnum.kPointInferredType)


                Dim oMeasureTools1 As Inventor.MeasureTools = g_inventorApplication.MeasureTools
                Dim dis2 As Double = oMeasureTools1.GetMinimumDistance(oEdgeV.StartVertex, oEdgeV.StopVertex, Inventor.InferredTypeEnum.kPointInferredType, Inventor.InferredTypeEnum.kPointInferredType) / 2

                If dis1 < dis2 Then
                    sReturn = "搭接方式1"
                Else
                    sReturn = "搭接方式2"
                End If
            Else
                ' The roles swap here: the distance from V to the axis is compared with half the
                ' length of H.
                Dim oMeasureTools As Inventor.MeasureTools = g_inventorApplication.MeasureTools
                Dim dis1 As Double = oMeasureTools.GetMinimumDistance(oEdgeV, startWorkAxisProxy, Inventor.InferredTypeEnum.kPointInferredType, Inventor.InferredTypeEnum.kPointInferredType)


                Dim oMeasureTools1 As Inventor.MeasureTools = g_inventorApplication.MeasureTools
                Dim dis2 As Double = oMeasureTools1.GetMinimumDistance(oEdgeH.StartVertex, oEdgeH.StopVertex, Inventor.InferredTypeEnum.kPointInferredType, Inventor.InferredTypeEnum.kPointInferredType) / 2
                If dis1 < dis2 Then
                    sReturn = "搭接方式1"
                Else
                    sReturn = "搭接方式2"
                End If

            End If
        Catch ex As Exception

            sReturn = ""
        Finally
            ' Assigning in Finally makes both the normal path and the exception path return
            ' through sReturn.
            GetDjPos = sReturn
        End Try
    End Function
End Module
