' Turns picked faces and edges of an Inventor assembly into the numeric control dimensions for a
' layout selected by tpType. GetTPControlPos measures minimum distances between geometry proxies
' with MeasureTools and shifts each distance by user offsets and the thickness tpT. The helpers
' GetFaceNormalAligned and GetTwoFacePos decide which branch runs, and so the sign of each shift.
' The result is returned as rounded absolute values in an ArrayList whose length depends on
' tpType. The module field midFaceTemp is read during tpType 1 calls, so a caller must set it
' beforehand for that branch to apply its face corrections.
Imports System.Runtime.InteropServices
Imports Inventor
Imports System.Math

Partial Module Util

    Public newFPath As String

    Public lisParamValue As ArrayList, lisParamName As ArrayList
    Public selOcc As ComponentOccurrence
    Public tpXingHao As Integer = 0
    ''' <summary>
    ''' Read only by the tpType 1 branch of GetTPControlPos. While it is Nothing, a face target
    ''' there keeps the raw measured distance with no offset correction.
    ''' </summary>
    Public midFaceTemp As Face = Nothing

    ''' <summary>
    ''' Offsets and tpT arrive in millimetres and are divided by 10 to match the centimetre
    ''' distances that Inventor's MeasureTools returns; the totals are multiplied by 10 at the end.
    ''' Output per tpType: 3/4 give offset1, offset2, offset3; 1 gives offset1; 2 gives offset1,
    ''' plus offset2 only when endFace is set; 5/6 give three offsets, then secondLen; 7 gives three
    ''' offsets; any other tpType returns an empty list.
    ''' </summary>
    Public Function GetTPControlPos(ByVal tpType As Integer, ByVal startFace As FaceProxy, ByVal offsetStartV As Double, ByVal endFace As FaceProxy, ByVal offsetEnd As Double, ByVal offsetEndV As Double, ByVal midFace As FaceProxy, ByVal offsetMid As Double, tpW As Double, tpT As Double, ByVal startPt As Point, ByVal endPt As Point, ByVal midPoint As Point, ByVal startEdgeV As EdgeProxy, ByVal endEdgeV As Object, Optional secondLen As Double = 0, Optional ByVal shaoziType As Integer = 0) As ArrayList
        Dim result As New ArrayList
        Dim startFaceVCopy, endFaceVCopy As FaceProxy
        ' An offset stays 0 when its branch is not reached, for example when a helper returns a
        ' value other than 0 or 1, and it is then reported as 0.
        Dim offset1 As Double = 0
        Dim offset2 As Double = 0
        Dim offset3 As Double = 0

        Dim typeTpdir As Integer
        If endFace IsNot Nothing Then
            typeTpdir = GetTypeTPDir(startFace, startPt, endFace, endPt)
        Else
            typeTpdir = Math.Abs(GetFaceNormalAlignedToAxis(midFace))
        End If

        If tpType = 3 Or tpType = 4 Then
            If startFace IsNot Nothing Then
                ' GetTopFace works in the part definition, so its face is wrapped with
                ' CreateGeometryProxy in startFace's occurrence before it can be measured against
                ' proxies from other occurrences.
                Dim startTopFace As Face = GetTopFace(startFace.ContainingOccurrence.Definition, startFace, startEdgeV)
                startFace.ContainingOccurrence.CreateGeometryProxy(startTopFace, startFaceVCopy)
            Else
                startFaceVCopy = Nothing
            End If

            If endFace IsNot Nothing Then
                Dim endNormalAligned As Integer = GetFaceNormalAligned(startFace, endFace)
                Dim endPos As Boolean = GetTwoFacePos(startFace, endFace)
                ' The alignment value 0 or 1 decides whether offsetEnd and tpT shrink or extend
                ' the gap, and endPos flips the sign of the measured distance. Example: a distance
                ' of 3.0 cm, offsetEnd 5, tpT 2, alignment 0 and endPos False give 3.0 - 0.5 - 0.2
                ' = 2.3 cm, reported as 23.
                If endNormalAligned = 0 Then
                    If Not startFace.Equals(endFace) Then
                        If endPos = False Then
                            offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace) - offsetEnd / 10 - tpT / 10
                        Else
                            offset1 = (-offsetEnd / 10) - g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace) - tpT / 10
                        End If
                    Else
                        ' When both picks are the same face the distance is zero, so only the
                        ' offsets remain. For example, offsetEnd 8 and tpT 3 give 0.5 cm, reported
                        ' as 5.
                        offset1 = offsetEnd / 10 - tpT / 10
                    End If
                ElseIf endNormalAligned = 1 Then
                    If Not startFace.Equals(endFace) Then
                        If endPos = False Then
                            offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace) + offsetEnd / 10
                        Else
                            offset1 = offsetEnd / 10 - g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace)
                        End If
                    Else
                        offset1 = offsetEnd / 10 - tpT / 10
                    End If
                End If

                ' A face target is measured from startEdgeV, with offsetEndV added or subtracted
                ' by its alignment with midFace. Any other target is measured from the top-face
                ' proxy created above, which is Nothing when startFace was not given.
                If TypeOf endEdgeV Is Face Then
                    Dim midNormalAligned As Integer = GetFaceNormalAligned(midFace, endEdgeV)
                    Dim midPos As Boolean = GetTwoFacePos(midFace, endEdgeV)
                    If midNormalAligned = 1 Then
                        If midPos = False Then
                            offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endEdgeV) - offsetStartV / 10 + offsetEndV / 10
                        Else
                            offset3 = (-g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endEdgeV)) - offsetStartV / 10 + offsetEndV / 10
                        End If
                    Else
                        If midPos = False Then
                            offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endEdgeV) - offsetStartV / 10 - offsetEndV / 10
                        Else
                            offset3 = (-g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endEdgeV)) - offsetStartV / 10 - offsetEndV / 10
                        End If
                    End If
                Else
                    offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFaceVCopy, endEdgeV) - offsetEndV / 10 - offsetStartV / 10
                End If

            End If

            If midFace IsNot Nothing Then
                ' offset2 is the distance from startEdgeV to midFace, pushed out by offsetMid and
                ' pulled back by offsetStartV. It stays 0 when midFace is Nothing.
                offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, midFace) + offsetMid / 10 - offsetStartV / 10
            End If

        ElseIf tpType = 1 Then
            ' The raw distance from the edge to the target is the base value; the corrections
            ' below depend on what endEdgeV is and on the module field midFaceTemp.
            offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endEdgeV)
            If TypeOf endEdgeV Is Face Then
                If midFaceTemp IsNot Nothing Then
                    ' endEdgeV is declared As Object, so ContainingOccurrence is resolved by late
                    ' binding at run time. A target in the same occurrence as startFace adds the
                    ' magnitude of offsetEndV, whatever its sign.
                    If endEdgeV.ContainingOccurrence.Equals(startFace.ContainingOccurrence) Then
                        offset1 = offset1 - offsetStartV / 10 + Math.Abs(offsetEndV / 10)
                    Else
                        Dim endNormalAligned As Integer = GetFaceNormalAligned(midFaceTemp, endEdgeV)
                        If endNormalAligned = 1 Then
                            offset1 = offset1 - offsetStartV / 10 + offsetEndV / 10
                        ElseIf endNormalAligned = 0 Then
                            offset1 = offset1 - offsetStartV / 10 - offsetEndV / 10
                        End If

                    End If
                End If
            Else
                ' For a target that is not a face, such as an edge, both offsets reduce the
                ' distance.
                offset1 = offset1 - offsetStartV / 10 - offsetEndV / 10
            End If
        ElseIf tpType = 2 Then
            Dim endNormalAligned As Integer = GetFaceNormalAligned(midFace, endFace)
            Dim endPos As Boolean = GetTwoFacePos(midFace, endFace)
            ' endPos, taken between midFace and endFace, sets the sign of the distance. The
            ' alignment decides whether offsetEnd is subtracted or added, while offsetStartV is
            ' subtracted in every case.
            If endPos = False Then
                If endNormalAligned = 0 Then
                    offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endFace) - offsetStartV / 10 - offsetEnd / 10
                Else
                    offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endFace) - offsetStartV / 10 + offsetEnd / 10
                End If
            Else
                If endNormalAligned = 0 Then
                    offset1 = -g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endFace) - offsetStartV / 10 - offsetEnd / 10
                Else
                    offset1 = -g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, endFace) - offsetStartV / 10 + offsetEnd / 10
                End If

            End If

            ' When endEdgeV is startFace itself the distance would be zero, so only offsetEndV
            ' remains. An Edge target subtracts offsetEndV; a face target subtracts it only when
            ' the alignment is 0.
            If Not endEdgeV.Equals(startFace) Then
                If TypeOf endEdgeV Is Edge Then
                    offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(endEdgeV, startFace) - offsetEndV / 10
                Else
                    Dim endVNormalAligned As Integer = GetFaceNormalAligned(startFace, endEdgeV)
                    If endVNormalAligned = 0 Then
                        offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(endEdgeV, startFace) - offsetEndV / 10
                    Else
                        offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(endEdgeV, startFace) + offsetEndV / 10
                    End If
                End If
            Else
                offset2 = offsetEndV / 10
            End If

        ElseIf tpType = 5 Or tpType = 6 Then
            ' Both faces are required. Without them no offsets are computed, and the list still
            ' gets three zeros plus secondLen.
            If endFace IsNot Nothing And midFace IsNot Nothing Then
                Dim middleOcc As ComponentOccurrence = midFace.ContainingOccurrence
                Dim middlePartDef As PartComponentDefinition = middleOcc.Definition
                ' Temporary work planes are added to the part definitions, offset from the native
                ' faces by offsetMid and offsetEnd. They are then wrapped as proxies in their
                ' occurrences so MeasureTools can compare them in the assembly, which builds both
                ' offsets into offset1.
                Dim middleWorkPlane As WorkPlane = middlePartDef.WorkPlanes.AddByPlaneAndOffset(midFace.NativeObject, offsetMid / 10, False)
                Dim wPlaneM As WorkPlaneProxy
                middleOcc.CreateGeometryProxy(middleWorkPlane, wPlaneM)

                Dim endOcc As ComponentOccurrence = endFace.ContainingOccurrence
                Dim endPartDef As PartComponentDefinition = endOcc.Definition
                Dim endWorkPlane As WorkPlane = endPartDef.WorkPlanes.AddByPlaneAndOffset(endFace.NativeObject, offsetEnd / 10, False)
                Dim wPlaneE As WorkPlaneProxy
                endOcc.CreateGeometryProxy(endWorkPlane, wPlaneE)

                ' The two shaoziType branches differ only in the sign of tpT applied to offset1
                ' when the faces are aligned. offset2 and offset3 are computed the same way in
                ' both.
                If shaoziType = 0 Then
                    Dim endNormalAligned As Integer = GetFaceNormalAligned(midFace, endFace)
                    If endNormalAligned = 0 Then
                        offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(wPlaneM, wPlaneE)
                    ElseIf endNormalAligned = 1 Then
                        offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(wPlaneM, wPlaneE) - tpT / 10
                    End If

                    If TypeOf endEdgeV Is Face Then
                        Dim endVNormalAligned As Integer = GetFaceNormalAligned(startFace, endEdgeV)
                        If endVNormalAligned = 1 Then
                            ' A face target that is startFace itself yields just offsetEndV, since
                            ' its distance to itself would be zero.
                            If Not startFace.Equals(endEdgeV) Then
                                offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endEdgeV) + offsetEndV / 10
                            Else
                                offset3 = offsetEndV / 10
                            End If
                        Else
                            If Not startFace.Equals(endEdgeV) Then
                                offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endEdgeV) - offsetEndV / 10
                            Else
                                offset3 = offsetEndV / 10
                            End If
                        End If
                    Else
                        offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endEdgeV) - offsetEndV / 10
                    End If

                    offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, midFace) + offsetMid / 10 - offsetStartV / 10
                Else

                    Dim endNormalAligned As Integer = GetFaceNormalAligned(midFace, endFace)
                    If endNormalAligned = 0 Then
                        offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(wPlaneM, wPlaneE)
                    ElseIf endNormalAligned = 1 Then
                        offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(wPlaneM, wPlaneE) + tpT / 10
                    End If

                    If TypeOf endEdgeV Is Face Then
                        Dim endVNormalAligned As Integer = GetFaceNormalAligned(startFace, endEdgeV)
                        If endVNormalAligned = 1 Then
                            If Not startFace.Equals(endEdgeV) Then
                                offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endEdgeV) + offsetEndV / 10
                            Else
                                offset3 = offsetEndV / 10
                            End If
                        Else
                            If Not startFace.Equals(endEdgeV) Then
                                offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endEdgeV) - offsetEndV / 10
                            Else
                                offset3 = offsetEndV / 10
                            End If
                        End If
                    Else
                        offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endEdgeV) - offsetEndV / 10
                    End If

                    offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, midFace) + offsetMid / 10 - offsetStartV / 10
                End If


                ' The temporary planes are removed here, after every measurement that uses their
                ' proxies has been taken.
                middleWorkPlane.Delete(False)
                endWorkPlane.Delete(False)
            End If
        ElseIf tpType = 7 Then
            ' tpType 7 measures startFace to endFace directly, subtracting offsetEnd when the
            ' alignment is 0 and adding it otherwise.
            Dim startNormalAligned As Integer = GetFaceNormalAligned(startFace, endFace)
            If startNormalAligned = 0 Then
                offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace) - offsetEnd / 10
            Else
                offset1 = g_inventorApplication.MeasureTools.GetMinimumDistance(startFace, endFace) + offsetEnd / 10
            End If

            ' If endEdgeV is midFace itself, only the two offsets remain. Otherwise an Edge target
            ' subtracts offsetEndV, and a face target adds it when the alignment is 0; offsetMid
            ' is added in every case.
            If Not endEdgeV.Equals(midFace) Then
                If TypeOf endEdgeV Is Edge Then
                    offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(endEdgeV, midFace) - offsetEndV / 10 + offsetMid / 10
                Else
                    Dim endVNormalAligned As Integer = GetFaceNormalAligned(midFace, endEdgeV)
                    If endVNormalAligned = 0 Then
                        offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(endEdgeV, midFace) + offsetEndV / 10 + offsetMid / 10
                    Else
                        offset2 = g_inventorApplication.MeasureTools.GetMinimumDistance(endEdgeV, midFace) - offsetEndV / 10 + offsetMid / 10
                    End If

                End If
            Else
                offset2 = -offsetEndV / 10 + offsetMid / 10
            End If

            ' This uses the same startEdgeV-to-midFace formula as offset2 of tpTypes 3 to 6.
            offset3 = g_inventorApplication.MeasureTools.GetMinimumDistance(startEdgeV, midFace) + offsetMid / 10 - offsetStartV / 10
        End If

        ' Values are converted back to millimetres, rounded to whole numbers and made positive, so
        ' the sign choices above only change the magnitude. Math.Round with no mode rounds halves
        ' to even, so 2.25 cm becomes 22.5 and then 22.
        If tpType = 3 Or tpType = 4 Then
            result.Add(Math.Abs(Math.Round((offset1 * 10), 0)))
            result.Add(Math.Abs(Math.Round((offset2 * 10), 0)))
            result.Add(Math.Abs(Math.Round((offset3 * 10), 0)))
        ElseIf tpType = 1 Then
            result.Add(Math.Abs(Math.Round((offset1 * 10), 0)))
        ElseIf tpType = 2 Then
            result.Add(Math.Abs(Math.Round((offset1 * 10), 0)))
            ' The second value is added only when endFace is set, so callers get one or two
            ' entries for tpType 2.
            If endFace IsNot Nothing Then
                result.Add(Math.Abs(Math.Round((offset2 * 10), 0)))
            End If
        ElseIf tpType = 5 Or tpType = 6 Then
            ' offset1 is made positive before rounding as well. secondLen is appended as given,
            ' without scaling or rounding.
            result.Add(Math.Abs(Math.Round((Math.Abs(offset1) * 10), 0)))
            result.Add(Math.Abs(Math.Round((offset2 * 10), 0)))
            result.Add(Math.Abs(Math.Round((offset3 * 10), 0)))
            result.Add(secondLen)
        ElseIf tpType = 7 Then
            result.Add(Math.Round((Math.Abs(offset1) * 10), 0))
            result.Add(Math.Abs(Math.Round((offset2 * 10), 0)))
            result.Add(Math.Abs(Math.Round((offset3 * 10), 0)))
        End If

        ' The entries are boxed Double values, and the list is empty for any tpType outside 1 to
        ' 7.
        Return result

    End Function



End Module
