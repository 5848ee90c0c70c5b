' Previews coloured guide lines next to a picked sketch line, then turns them into splits of the
' part's bodies, each with a lap tab and bolt holes. Load finds or creates the named client
' graphics and data sets, and only then sets isLoaded, so the checkbox and offset handlers can
' redraw through RefGLine. Shown, and the pick button, ask for the reference line and draw the
' first preview. OK reads the preview lines back out of oGN. Each line becomes a sketch line, and
' bodies of the matching colour go through SplitBar and CreateSpFeature, all inside one
' transaction. Closed deletes the preview graphics and the data sets.
Imports Inventor


Public Class SplitBars
    ''' <summary>
    ''' Part that every sketch and feature is added to; Load fills it from the active document only
    ''' while it is still Nothing.
    ''' </summary>
    Dim oDoc As PartDocument
    ''' <summary>
    ''' Reference line chosen by the user. While it is Nothing, RefGLine draws nothing. In
    ''' btnOK_Click, reading its Parent throws, the exception is caught, a message is shown and the
    ''' transaction is aborted.
    ''' </summary>
    Dim oSkeL As SketchLine
    ''' <summary>
    ''' These RGB values match the colour sets that RefGLine writes. btnOK_Click compares each
    ''' sketch line's override colour against them, one component at a time, to choose which bodies
    ''' a line may split.
    ''' </summary>
    Dim sYellow As Inventor.Color = g_inventorApplication.TransientObjects.CreateColor(221, 221, 13)
    Dim sGreen As Inventor.Color = g_inventorApplication.TransientObjects.CreateColor(13, 157, 13)
    Dim sRed As Inventor.Color = g_inventorApplication.TransientObjects.CreateColor(178, 0, 0)
    Dim sBlue As Inventor.Color = g_inventorApplication.TransientObjects.CreateColor(48, 135, 227)
    Dim sBrown As Inventor.Color = g_inventorApplication.TransientObjects.CreateColor(221, 124, 15)
    ''' <summary>
    ''' Client graphics named "SplitLine" on the component definition. Node oGN (id 1) holds every
    ''' preview line, and btnOK_Click converts exactly those lines into sketch geometry.
    ''' </summary>
    Dim oCG As ClientGraphics
    Dim oGN As GraphicsNode
    Dim isLoaded As Boolean = False
    ''' <summary>
    ''' Data sets named "SplitLineID" on the document, holding one coordinate set and one colour set
    ''' per drawn line.
    ''' </summary>
    Dim oDataSets As GraphicsDataSets
    ''' <summary>
    ''' Rebuilds the whole preview: one line for each checked box, in the order A, B, C, N, P. Each
    ''' line copies the reference line's 3D ends and shifts only X by that box's offset. Example: a
    ''' start point of (10, 0, 0) cm with AOffset "25" gives 25 / 10 = 2.5, so the line starts at
    ''' (12.5, 0, 0).
    ''' </summary>
    Private Sub RefGLine()
        If oSkeL Is Nothing Then Return

        ' Deleting the node discards all earlier line graphics at once, and the new node reuses id
        ' 1. If Delete throws, AddNode is skipped as well, and new lines go into the existing
        ' node.
        Try
            oGN.Delete()
            oGN = oCG.AddNode(1)
        Catch ex As Exception
        End Try

        Dim Doffset As Double = 0
        Dim oLnG As LineGraphics
        ' Each line gets its own coordinate set and colour set ID, counted on from the sets that
        ' earlier previews left in the data sets, in the order A, B, C, N, P.
        Dim nLID As Integer = oDataSets.Count + 1
        Dim oCS As GraphicsCoordinateSet
        Dim oCOLS As GraphicsColorSet
        If cbXSA.Checked Then
            oCS = oDataSets.CreateCoordinateSet(nLID)
            oCOLS = oDataSets.CreateColorSet(nLID)
            oCOLS.Add(1, 221, 221, 13)
            nLID = nLID + 1
            Dim oPTs(5) As Double

            ' The offset text is converted implicitly, so it must be numeric, and dividing by 10
            ' turns millimetres into the API's centimetres. Only X is shifted; Y and Z come
            ' straight from the reference line.
            Doffset = AOffset.Text / 10
            oPTs(0) = oSkeL.Geometry3d.StartPoint.X + Doffset : oPTs(1) = oSkeL.Geometry3d.StartPoint.Y : oPTs(2) = oSkeL.Geometry3d.StartPoint.Z
            oPTs(3) = oSkeL.Geometry3d.EndPoint.X + Doffset : oPTs(4) = oSkeL.Geometry3d.EndPoint.Y : oPTs(5) = oSkeL.Geometry3d.EndPoint.Z

            oLnG = oGN.AddLineGraphics
            oCS.PutCoordinates(oPTs)
            oLnG.CoordinateSet = oCS
            ' Burn-through keeps the line visible where model faces would otherwise hide it.
            oLnG.BurnThrough = True
            oLnG.LineWeight = 2
            oLnG.LineScale = 2
            oLnG.ColorSet = oCOLS
            Doffset = 0
        End If
        ' Same steps as block A, with the colour that matches sGreen and BOffset as the offset.
        If cbXSB.Checked Then
            oCS = oDataSets.CreateCoordinateSet(nLID)
            oCOLS = oDataSets.CreateColorSet(nLID)
            oCOLS.Add(1, 13, 157, 13)
            nLID = nLID + 1
            Dim oPTs(5) As Double

            Doffset = BOffset.Text / 10
            oPTs(0) = oSkeL.Geometry3d.StartPoint.X + Doffset : oPTs(1) = oSkeL.Geometry3d.StartPoint.Y : oPTs(2) = oSkeL.Geometry3d.StartPoint.Z
            oPTs(3) = oSkeL.Geometry3d.EndPoint.X + Doffset : oPTs(4) = oSkeL.Geometry3d.EndPoint.Y : oPTs(5) = oSkeL.Geometry3d.EndPoint.Z

            oLnG = oGN.AddLineGraphics
            oCS.PutCoordinates(oPTs)
            oLnG.CoordinateSet = oCS
            oLnG.BurnThrough = True
            oLnG.LineWeight = 2
            oLnG.LineScale = 2
            oLnG.ColorSet = oCOLS
            Doffset = 0
        End If

        ' Same steps as block A, with the colour that matches sRed and COffset as the offset.
        If cbXSC.Checked Then
            oCS = oDataSets.CreateCoordinateSet(nLID)
            oCOLS = oDataSets.CreateColorSet(nLID)
            oCOLS.Add(1, 178, 0, 0)
            nLID = nLID + 1
            Dim oPTs(5) As Double

            Doffset = COffset.Text / 10
            oPTs(0) = oSkeL.Geometry3d.StartPoint.X + Doffset : oPTs(1) = oSkeL.Geometry3d.StartPoint.Y : oPTs(2) = oSkeL.Geometry3d.StartPoint.Z
            oPTs(3) = oSkeL.Geometry3d.EndPoint.X + Doffset : oPTs(4) = oSkeL.Geometry3d.EndPoint.Y : oPTs(5) = oSkeL.Geometry3d.EndPoint.Z

            oLnG = oGN.AddLineGraphics
            oCS.PutCoordinates(oPTs)
            oLnG.CoordinateSet = oCS
            oLnG.BurnThrough = True
            oLnG.LineWeight = 2
            oLnG.LineScale = 2
            oLnG.ColorSet = oCOLS
            Doffset = 0
        End If

        ' Same steps as block A, with the colour that matches sBlue and NOffset as the offset.
        If cbXSN.Checked Then
            oCS = oDataSets.CreateCoordinateSet(nLID)
            oCOLS = oDataSets.CreateColorSet(nLID)
            oCOLS.Add(1, 48, 135, 227)
            nLID = nLID + 1
            Dim oPTs(5) As Double

            Doffset = NOffset.Text / 10
            oPTs(0) = oSkeL.Geometry3d.StartPoint.X + Doffset : oPTs(1) = oSkeL.Geometry3d.StartPoint.Y : oPTs(2) = oSkeL.Geometry3d.StartPoint.Z
            oPTs(3) = oSkeL.Geometry3d.EndPoint.X + Doffset : oPTs(4) = oSkeL.Geometry3d.EndPoint.Y : oPTs(5) = oSkeL.Geometry3d.EndPoint.Z

            oLnG = oGN.AddLineGraphics
            oCS.PutCoordinates(oPTs)
            oLnG.CoordinateSet = oCS
            oLnG.BurnThrough = True
            oLnG.LineWeight = 2
            oLnG.LineScale = 2
            oLnG.ColorSet = oCOLS
            Doffset = 0
        End If
        ' Same steps as block A, with the colour that matches sBrown and POffset as the offset.
        If cbXSP.Checked Then
            oCS = oDataSets.CreateCoordinateSet(nLID)
            oCOLS = oDataSets.CreateColorSet(nLID)
            oCOLS.Add(1, 221, 124, 15)
            nLID = nLID + 1
            Dim oPTs(5) As Double

            Doffset = POffset.Text / 10
            oPTs(0) = oSkeL.Geometry3d.StartPoint.X + Doffset : oPTs(1) = oSkeL.Geometry3d.StartPoint.Y : oPTs(2) = oSkeL.Geometry3d.StartPoint.Z
            oPTs(3) = oSkeL.Geometry3d.EndPoint.X + Doffset : oPTs(4) = oSkeL.Geometry3d.EndPoint.Y : oPTs(5) = oSkeL.Geometry3d.EndPoint.Z

            oLnG = oGN.AddLineGraphics
            oCS.PutCoordinates(oPTs)
            oLnG.CoordinateSet = oCS
            oLnG.BurnThrough = True
            oLnG.LineWeight = 2
            oLnG.LineScale = 2
            oLnG.ColorSet = oCOLS
            Doffset = 0
        End If
        ' Client graphics changes appear only after the view is updated.
        g_inventorApplication.ActiveView.Update()
    End Sub
    ''' <summary>
    ''' Lets the user pick a new reference line and redraws the preview for it.
    ''' </summary>
    Private Sub btnMateFace_Click(sender As Object, e As EventArgs) Handles btnMateFace.Click
        Me.btnMateFace.Image = My.Resources.Selection1
        Try
            ' Removes only the first graphics item, but RefGLine clears the whole node again
            ' anyway.
            oGN.Item(1).Delete()
        Catch ex As Exception
        End Try
        oSkeL = Nothing
        ' Pick waits until the user selects a linear sketch curve. If it yields Nothing, the
        ' RefGLine call below returns without drawing.
        oSkeL = g_inventorApplication.CommandManager.Pick(SelectionFilterEnum.kSketchCurveLinearFilter, "请选择参照草图线")
        RefGLine()
        Me.btnMateFace.Image = My.Resources.Selection2_1
    End Sub

    ''' <summary>
    ''' Gets the part and the shared graphics objects the other handlers rely on, reusing any that
    ''' were left in the document under the same names.
    ''' </summary>
    Private Sub SplitBars_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If oDoc Is Nothing Then
            oDoc = g_inventorApplication.ActiveDocument
        End If
        Try
            ' Add throws when a data-sets collection with this name already exists, so the Catch
            ' falls back to fetching it by name. The client graphics lookup below works the same
            ' way.
            oDataSets = oDoc.GraphicsDataSetsCollection.Add("SplitLineID")
        Catch ex As Exception
            oDataSets = oDoc.GraphicsDataSetsCollection.Item("SplitLineID")
        End Try

        Try
            oCG = oDoc.ComponentDefinition.ClientGraphicsCollection.Add("SplitLine")
        Catch ex As Exception
            oCG = oDoc.ComponentDefinition.ClientGraphicsCollection.Item("SplitLine")
        End Try
        ' First node for the preview lines; RefGLine later deletes it and adds a replacement.
        oGN = oCG.AddNode(1)
        Me.btnMateFace.Image = My.Resources.Selection1
        Try
            oGN.Item(1).Delete()
        Catch ex As Exception
        End Try
        ' Set last, so the CheckedChanged and LostFocus handlers call RefGLine only once oCG, oGN
        ' and oDataSets exist.
        Me.isLoaded = True

    End Sub

    ''' <summary>
    ''' Removes the preview graphics and the named data sets so neither stays in the part after the
    ''' form closes. Each delete ignores errors, for example when the object is already gone.
    ''' </summary>
    Private Sub SplitBars_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        Try
            oCG.Delete()
        Catch ex As Exception

        End Try
        Try
            oDoc.GraphicsDataSetsCollection.Item("SplitLineID").Delete()
        Catch ex As Exception

        End Try
        g_inventorApplication.ActiveView.Update()
    End Sub

    ''' <summary>
    ''' Does all of its modelling inside one transaction. A new sketch on the plane of the reference
    ''' line's sketch gets the projected reference line plus one coloured line per preview line,
    ''' with a driving horizontal dimension between their start points. Each sketch line is then
    ''' matched against the bodies it crosses, and the matches are split.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim oTR As Transaction = g_inventorApplication.TransactionManager.StartTransaction(oDoc, "分割水平排")
        Dim oSketchPlane As PlanarSketch
        Try
            ' Fails when no reference line was picked or its sketch has no planar entity; the
            ' whole transaction is then rolled back.
            oSketchPlane = oDoc.ComponentDefinition.Sketches.Add(oSkeL.Parent.PlanarEntity, False)
        Catch ex As Exception
            MsgBox("为找到草图线:" & ex.Message)
            oTR.Abort()
            Return
        End Try

        Dim oRefLine As SketchLine
        ' The projected line also becomes part of SketchLines, so the loop over sketch lines below
        ' visits it too.
        oRefLine = oSketchPlane.AddByProjectingEntity(oSkeL)
        Dim nLMx1 = oGN.Count
        Dim nLine_I1 As Integer = 1, oLnG1 As LineGraphics, oPT1 As Point2d, oPT2 As Point2d, oSkeL1 As SketchLine
        While nLine_I1 <= nLMx1
            If oGN.Item(nLine_I1).Type = ObjectTypeEnum.kLineGraphicsObject Then
                oLnG1 = oGN.Item(nLine_I1)

                ' The coordinate set's first and second points are the preview line's ends in
                ' model space, mapped here into the sketch's 2D space.
                oPT1 = oSketchPlane.ModelToSketchSpace(oLnG1.CoordinateSet.Item(1))
                oPT2 = oSketchPlane.ModelToSketchSpace(oLnG1.CoordinateSet.Item(2))
                oSkeL1 = oSketchPlane.SketchLines.AddByTwoPoints(oPT1, oPT2)
                ' Copying the preview colour is what lets the matching loop below tell which
                ' checkbox each line came from.
                oSkeL1.OverrideColor = oLnG1.ColorSet.Item(1)

                ' Driving horizontal dimension from the reference start to the new line's start,
                ' which fixes the offset in the sketch. Its text sits halfway between the two
                ' points and 2 cm above the reference start.
                oSketchPlane.DimensionConstraints.AddTwoPointDistance(oRefLine.StartSketchPoint, oSkeL1.StartSketchPoint,
                                                                      DimensionOrientationEnum.kHorizontalDim, g_inventorApplication.TransientGeometry.CreatePoint2d((oSkeL1.StartSketchPoint.Geometry.X + oRefLine.StartSketchPoint.Geometry.X) / 2, oRefLine.StartSketchPoint.Geometry.Y + 2), False)
            End If
            nLine_I1 += 1
        End While


        ' The count includes the projected reference line as well as the converted preview lines.
        Dim nLx = oSketchPlane.SketchLines.Count
        Dim nL_I As Integer = 1, oSkl As SketchLine, oSBD As SurfaceBody
        While nL_I <= nLx
            oSkl = oSketchPlane.SketchLines.Item(nL_I)
            Dim oSBDS As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection

            Dim nB_I As Integer = 1
            Dim nBx = oDoc.ComponentDefinition.SurfaceBodies.Count
            While nB_I <= nBx

                ' A body is a candidate when its model range box strictly straddles the
                ' sketch-space X of the line's midpoint. Example: a box from X = 0 to X = 10 and a
                ' midpoint X of 2.5 qualify; a box edge at exactly 2.5 does not.
                If oDoc.ComponentDefinition.SurfaceBodies.Item(nB_I).RangeBox.MinPoint.X < oSkl.Geometry.MidPoint.X AndAlso oDoc.ComponentDefinition.SurfaceBodies.Item(nB_I).RangeBox.MaxPoint.X > oSkl.Geometry.MidPoint.X Then
                    oSBDS.Add(oDoc.ComponentDefinition.SurfaceBodies.Item(nB_I))
                End If
                nB_I += 1
            End While
            If oSBDS.Count > 0 Then

                Try
                    ' The colour decides which candidates are split. A body qualifies when its
                    ' first face's appearance name begins with that colour's "R,G,B" text or with
                    ' a fixed named appearance; brown accepts only the RGB form. Errors anywhere
                    ' in this chain, including a line without a usable override colour, are
                    ' swallowed.
                    If oSkl.OverrideColor.Blue = sYellow.Blue AndAlso oSkl.OverrideColor.Green = sYellow.Green AndAlso oSkl.OverrideColor.Red = sYellow.Red Then
                        nB_I = 1
                        Dim nBy = oSBDS.Count
                        While nB_I <= nBy
                            If oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith(221 & "," & 221 & "," & 13) Or oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith("平滑" & " - " & "黄色") Then
                                oSBD = oSBDS.Item(nB_I)
                                Try
                                    ' A failed split of one body is ignored and the loop moves on.
                                    ' The sketch is marked shared after every matching body,
                                    ' whether or not the split worked.
                                    SplitBar(oSkl, oSBD)
                                Catch ex As Exception
                                End Try
                                oSketchPlane.Shared = True
                            End If
                            nB_I += 1
                        End While
                    ElseIf oSkl.OverrideColor.Blue = sGreen.Blue AndAlso oSkl.OverrideColor.Green = sGreen.Green AndAlso oSkl.OverrideColor.Red = sGreen.Red Then
                        nB_I = 1
                        Dim nBy = oSBDS.Count
                        While nB_I <= nBy
                            If oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith(13 & "," & 157 & "," & 13) Or oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith("平滑" & " - " & "深海绿色") Then
                                oSBD = oSBDS.Item(nB_I)
                                Try
                                    SplitBar(oSkl, oSBD)
                                Catch ex As Exception
                                End Try
                                oSketchPlane.Shared = True
                            End If
                            nB_I += 1
                        End While
                    ElseIf oSkl.OverrideColor.Blue = sRed.Blue AndAlso oSkl.OverrideColor.Green = sRed.Green AndAlso oSkl.OverrideColor.Red = sRed.Red Then
                        nB_I = 1
                        Dim nBy = oSBDS.Count
                        While nB_I <= nBy
                            If oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith(178 & "," & 0 & "," & 0) Or oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith("平滑" & " - " & "红色") Then
                                oSBD = oSBDS.Item(nB_I)
                                Try
                                    SplitBar(oSkl, oSBD)
                                Catch ex As Exception
                                End Try
                                oSketchPlane.Shared = True
                            End If
                            nB_I += 1
                        End While
                    ElseIf oSkl.OverrideColor.Blue = sBlue.Blue AndAlso oSkl.OverrideColor.Green = sBlue.Green AndAlso oSkl.OverrideColor.Red = sBlue.Red Then
                        nB_I = 1
                        Dim nBy = oSBDS.Count
                        While nB_I <= nBy
                            If oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith(48 & "," & 135 & "," & 227) Or oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith("蓝色" & " - " & "墙漆" & " - " & "有光泽") Then
                                oSBD = oSBDS.Item(nB_I)
                                Try
                                    SplitBar(oSkl, oSBD)
                                Catch ex As Exception
                                End Try
                                oSketchPlane.Shared = True
                            End If
                            nB_I += 1
                        End While
                    ElseIf oSkl.OverrideColor.Blue = sBrown.Blue AndAlso oSkl.OverrideColor.Green = sBrown.Green AndAlso oSkl.OverrideColor.Red = sBrown.Red Then
                        nB_I = 1
                        Dim nBy = oSBDS.Count
                        While nB_I <= nBy
                            If oSBDS.Item(nB_I).faces.item(1).Appearance.DisplayName.ToString.StartsWith(221 & "," & 124 & "," & 15) Then
                                oSBD = oSBDS.Item(nB_I)
                                Try
                                    SplitBar(oSkl, oSBD)
                                Catch ex As Exception
                                End Try
                                oSketchPlane.Shared = True
                            End If
                            nB_I += 1
                        End While
                    End If

                Catch ex As Exception

                End Try

            End If
            nL_I += 1
        End While
        ' The helper sketch is hidden only after every line has been processed.
        oSketchPlane.Visible = False
        oTR.End()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Splits one body with one sketch line and builds the joint on the result. The sketch line
    ''' becomes a path, the split keeps the original appearance, and the half whose face normal
    ''' points to positive X gets the tab through CreateSpFeature. The other half is passed along as
    ''' oBD2.
    ''' </summary>
    Sub SplitBar(ByVal oSkl As SketchLine, ByVal oSBD As SurfaceBody)
        Dim oSketchPlane As PlanarSketch = oSkl.Parent
        Dim oSklColl As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
        oSklColl.Add(oSkl)
        Dim oPath As Path = oDoc.ComponentDefinition.Features.CreateSpecifiedPath(oSklColl)
        Dim oAset As Asset
        Try
            ' Looks up the body's appearance asset by the first face's display name. If the lookup
            ' throws, oAset stays Nothing and each face assignment below simply fails inside its
            ' own Try.
            oAset = oDoc.Assets.Item(oSBD.Faces.Item(1).Appearance.DisplayName)
        Catch ex As Exception

        End Try

        Dim oSF As SplitFeature = oDoc.ComponentDefinition.Features.SplitFeatures.SplitBody(oPath, oSBD)
        Dim oOtherHalf As SurfaceBody
        Dim oFace As Face
        For Each oFace In oSF.Faces
            Try
                oFace.Appearance = oAset
            Catch ex As Exception
            End Try
        Next
        ' Takes the first split face whose normal has a positive X component; that face's body is
        ' the one that is cut and gets the tab.
        For Each oFace In oSF.Faces
            If oFace.Geometry.Normal.X > 0 Then
                Exit For
            End If
        Next
        ' Whichever of the two result bodies does not own that face becomes the other half.
        If oSF.SurfaceBodies.Item(1) Is oFace.SurfaceBody Then
            oOtherHalf = oSF.SurfaceBodies.Item(2)
        Else
            oOtherHalf = oSF.SurfaceBodies.Item(1)
        End If

        CreateSpFeature(oFace, oOtherHalf)

    End Sub

    ''' <summary>
    ''' Builds the lap joint on oBD. The neighbour face across the highest edge of the split face
    ''' sets the orientation, and a 5.5 cm cut removes material behind the split face. A tab sized
    ''' from that face's measurements is then joined on and filleted at sloping faces. Hole sizes
    ''' come from the Util lookup, and a cut through both bodies, optionally patterned, makes the
    ''' holes.
    ''' </summary>
    Sub CreateSpFeature(ByVal oSface As Face, ByVal oBD2 As SurfaceBody)
        Dim oBD As SurfaceBody = oSface.SurfaceBody

        '---创建分割拉伸特征------

        Dim oEDF As Edge
        Dim nA As Double = 0
        ' Keeps the edge whose midpoint has the highest Z. Because nA starts at 0, only edges
        ' above Z = 0 can win; if none does, oEDF stays Nothing.
        For Each oEDFt As Edge In oSface.Edges
            If oEDFt.Geometry.MidPoint.Z > nA Then
                oEDF = oEDFt
                nA = oEDFt.Geometry.MidPoint.Z
            End If
        Next
        Dim oFaceP As Face
        ' An edge has two faces; whichever one is not oSface becomes the neighbour face, oFaceP.
        If oEDF.Faces.Item(1) Is oSface Then
            oFaceP = oEDF.Faces.Item(2)
        Else
            oFaceP = oEDF.Faces.Item(1)
        End If

        Dim oNV1 As UnitVector = oSface.Geometry.Normal
        Dim oNV2 As UnitVector = oFaceP.Geometry.Normal

        ' The cross product of the two face normals lies along their common line. Later it picks
        ' out the tab face that gets the holes.
        Dim onX As UnitVector = oNV2.CrossProduct(oNV1)
        Dim oDirV As UnitVector = oEDF.Geometry.Direction
        For Each eD As Edge In oFaceP.Edges
            If eD.GeometryType = CurveTypeEnum.kLineSegmentCurve Then
                If eD.Geometry.Direction.IsParallelTo(onX, 0.001) Then
                    If eD Is oEDF Then

                    Else
                        Exit For
                    End If
                End If
            End If
        Next

        ' Passing True projects the face's edges into the sketch, so the face outline is available
        ' as sketch lines.
        Dim oSkelp As PlanarSketch = oDoc.ComponentDefinition.Sketches.Add(oSface, True)
        Dim oSkl1 As SketchLine = Nothing
        Dim oSklSecond As SketchLine = Nothing
        ' The first line parallel to the top edge becomes oSkl1, and the last other parallel line
        ' becomes oSklSecond. If fewer than two are found, oSklSecond stays Nothing.
        For Each oSkLine As SketchLine In oSkelp.SketchLines
            If oSkLine.Geometry3d.Direction.IsParallelTo(oEDF.Geometry.direction, 0.001) Then
                If oSkl1 Is Nothing Then
                    oSkl1 = oSkLine
                Else
                    oSklSecond = oSkLine
                End If
            End If
        Next

        ' Driven (reference) dimensions measure without constraining. W is the length of oSkl1,
        ' and H is the straight distance from oSkl1's start to oSklSecond's end, both in
        ' centimetres. The parameter names are kept so later dimensions can reference them.
        Dim oDimW As TwoPointDistanceDimConstraint = oSkelp.DimensionConstraints.AddTwoPointDistance(oSkl1.StartSketchPoint, oSkl1.EndSketchPoint, DimensionOrientationEnum.kAlignedDim, g_inventorApplication.TransientGeometry.CreatePoint2d(oSkl1.Geometry.MidPoint.X, oSkl1.Geometry.MidPoint.Y + 2), True)

        Dim sDimWName As String = oDimW.Parameter.Name
        Dim oW As Double = oDimW.Parameter.Value

        Dim oDimH As TwoPointDistanceDimConstraint = oSkelp.DimensionConstraints.AddTwoPointDistance(oSkl1.StartSketchPoint, oSklSecond.EndSketchPoint, DimensionOrientationEnum.kAlignedDim, g_inventorApplication.TransientGeometry.CreatePoint2d(oSkl1.Geometry.StartPoint.X + 2, (oSkl1.Geometry.MidPoint.Y + oSklSecond.Geometry.MidPoint.Y) / 2), True)
        Dim sDimHName As String = oDimH.Parameter.Name
        Dim oH As Double = oDimH.Parameter.Value


        ' The profile covers the closed outline of the projected face. The cut goes 5.5 cm in the
        ' negative direction and touches only oBD.
        Dim oProfileP As Profile = oSkelp.Profiles.AddForSolid
        Dim oExtDefs As ExtrudeDefinition = oDoc.ComponentDefinition.Features.ExtrudeFeatures.CreateExtrudeDefinition(oProfileP, PartFeatureOperationEnum.kCutOperation)
        Dim oBDS As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
        oBDS.Add(oBD)
        oExtDefs.AffectedBodies = oBDS
        oExtDefs.SetDistanceExtent(5.5, PartFeatureExtentDirectionEnum.kNegativeExtentDirection)
        Dim oETF As ExtrudeFeature = oDoc.ComponentDefinition.Features.ExtrudeFeatures.Add(oExtDefs)
        Dim oASET As Asset
        Try
            ' The new tab, fillet and hole faces all take the appearance of the other half's first
            ' face.
            oASET = oDoc.Assets.Item(oBD2.Faces.Item(1).Appearance.DisplayName)
        Catch ex As Exception

        End Try
        For Each oFace As Face In oETF.Faces
            Try
                oFace.Appearance = oASET
            Catch ex As Exception
            End Try
        Next

        ' Finds the edge of the cut's first face where it meets oFaceP, comparing faces by
        ' InternalName. That edge anchors the tab sketch.
        Dim oFaceP1 As Face = oETF.Faces(1)
        Dim oEdg As Edge
        For Each oEdg In oFaceP1.Edges
            If oEdg.Faces(1).InternalName = oFaceP.InternalName Then
                Exit For
            End If
        Next
        Dim oDirv1 As UnitVector = oEdg.Geometry.Direction
        ' The edge becomes the sketch's Y axis. The axis direction is reversed when the edge
        ' points toward negative model Y.
        Dim oSkp1 As PlanarSketch = oDoc.ComponentDefinition.Sketches.Add(oFaceP, False)
        oSkp1.AxisEntity = oEdg
        oSkp1.AxisIsX = False
        If oDirv1.Y < 0 Then
            oSkp1.NaturalAxisDirection = False
        Else
            oSkp1.NaturalAxisDirection = True
        End If


        Dim oSKl As SketchLine = oSkp1.AddByProjectingEntity(oEdg)
        Dim oSpI As SketchPoint = oSKl.StartSketchPoint
        Dim oSpf As SketchPoint = oSKl.EndSketchPoint
        Dim nAF As Integer = 1
        If CheckBox1.Checked = True Then nAF = -1
        ' Rough tab outline, before constraints fix it: 4.5 cm across, W up or down (CheckBox1
        ' flips the sign), then 1 + H further across. Example: oSpI at (0, 0), W = 3, H = 3, box
        ' unchecked gives oSP1 (4.5, 3) and oSP3 (8.5, 3).
        Dim oSP1 As SketchPoint = oSkp1.SketchPoints.Add(g_inventorApplication.TransientGeometry.CreatePoint2d(oSpI.Geometry.X + 4.5, oSpI.Geometry.Y + nAF * (oW)), False)
        Dim oSP2 As SketchPoint = oSkp1.SketchPoints.Add(g_inventorApplication.TransientGeometry.CreatePoint2d(oSpf.Geometry.X + 4.5, oSpf.Geometry.Y + nAF * (oW)), False)

        Dim oSP3 As SketchPoint = oSkp1.SketchPoints.Add(g_inventorApplication.TransientGeometry.CreatePoint2d(oSP1.Geometry.X + 1 + oH, oSP1.Geometry.Y), False)
        Dim oSP4 As SketchPoint = oSkp1.SketchPoints.Add(g_inventorApplication.TransientGeometry.CreatePoint2d(oSP2.Geometry.X + 1 + oH, oSP2.Geometry.Y), False)

        Dim oSkL2 As SketchLine = oSkp1.SketchLines.AddByTwoPoints(oSpI, oSP1)
        Dim oSkL3 As SketchLine = oSkp1.SketchLines.AddByTwoPoints(oSpf, oSP2)
        Dim oSkL4 As SketchLine = oSkp1.SketchLines.AddByTwoPoints(oSP1, oSP3)
        oSkp1.GeometricConstraints.AddHorizontal(oSkL4, True)
        Dim oSkL5 As SketchLine = oSkp1.SketchLines.AddByTwoPoints(oSP2, oSP4)
        oSkp1.GeometricConstraints.AddHorizontal(oSkL5, True)
        Dim oSkL6 As SketchLine = oSkp1.SketchLines.AddByTwoPoints(oSP3, oSP4)
        oSkp1.GeometricConstraints.AddVertical(oSkL6, True)
        ' The two equal-length constraints keep the far side as long as the projected edge and the
        ' two horizontal lines equal to each other.
        oSkp1.GeometricConstraints.AddEqualLength(oSKl, oSkL6)
        oSkp1.GeometricConstraints.AddEqualLength(oSkL4, oSkL5)

        ' Driving dimension that holds oSkL2's horizontal run at its initial 4.5 cm.
        oSkp1.DimensionConstraints.AddTwoPointDistance(oSkL2.StartSketchPoint, oSkL2.EndSketchPoint, DimensionOrientationEnum.kHorizontalDim, g_inventorApplication.TransientGeometry.CreatePoint2d(oSkL2.Geometry.MidPoint.X, oSkL2.Geometry.MidPoint.Y + 2), False)
        Dim oDimW1 As TwoPointDistanceDimConstraint = oSkp1.DimensionConstraints.AddTwoPointDistance(oSkL2.StartSketchPoint, oSkL2.EndSketchPoint, DimensionOrientationEnum.kVerticalDim, g_inventorApplication.TransientGeometry.CreatePoint2d(oSkL2.Geometry.MidPoint.X + 2, oSkL2.Geometry.MidPoint.Y))
        ' Ties the tab's vertical run to the measured face width parameter, so the tab follows W.
        oDimW1.Parameter.Expression = sDimWName
        Dim oDimH1 As TwoPointDistanceDimConstraint = oSkp1.DimensionConstraints.AddTwoPointDistance(oSkL4.StartSketchPoint, oSkL4.EndSketchPoint, DimensionOrientationEnum.kHorizontalDim, g_inventorApplication.TransientGeometry.CreatePoint2d(oSkL4.Geometry.MidPoint.X, oSkL4.Geometry.MidPoint.Y + 2), False)


        ' Links the top line to the measured height plus 10 mm, which agrees with the 1 + H cm
        ' used to place the points.
        oDimH1.Parameter.Expression = sDimHName & " + 10 mm"

        Dim oProfile1 As Profile = oSkp1.Profiles.AddForSolid


        ' The join adds material only to oBD, extruded in the negative direction by the measured
        ' height parameter.
        Dim oExtDef1 As ExtrudeDefinition = oDoc.ComponentDefinition.Features.ExtrudeFeatures.CreateExtrudeDefinition(oProfile1, PartFeatureOperationEnum.kJoinOperation)
        oExtDef1.AffectedBodies = oBDS


        oExtDef1.SetDistanceExtent(sDimHName, PartFeatureExtentDirectionEnum.kNegativeExtentDirection)
        Dim oETF1 As ExtrudeFeature = oDoc.ComponentDefinition.Features.ExtrudeFeatures.Add(oExtDef1)


        For Each oFace As Face In oETF1.Faces
            Try
                oFace.Appearance = oASET
            Catch ex As Exception
            End Try
        Next


        ' Fillets the tab where a planar face that is vertical but slanted in X and Y meets a
        ' non-perpendicular planar neighbour. Every edge sits in its own Try, so a failed fillet
        ' skips only that edge.
        For Each ofaceP2 As Face In oETF1.Faces
            If ofaceP2.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                ' Rounding to 3 decimals tolerates tiny components. Example: a normal of (0.7071,
                ' 0.7071, 0.0001) counts as Z = 0 with non-zero X and Y.
                If Math.Round(ofaceP2.Geometry.Normal.Z, 3) = 0 And Math.Round(ofaceP2.Geometry.Normal.Y, 3) <> 0 And Math.Round(ofaceP2.Geometry.Normal.X, 3) <> 0 Then


                    Dim nEdg As Integer = ofaceP2.Edges.Count
                    Dim nEdg_I As Integer = 1, ofaceP3 As Face
                    While nEdg_I <= nEdg
                        Dim oNormalP3 As UnitVector
                        Dim oNormalP2 As UnitVector
                        Try
                            ' Identifies the face across the edge by InternalName rather than by
                            ' object identity.
                            If ofaceP2.Edges.Item(nEdg_I).Faces.Item(1).InternalName = ofaceP2.InternalName Then
                                ofaceP3 = ofaceP2.Edges.Item(nEdg_I).Faces.Item(2)
                            Else
                                ofaceP3 = ofaceP2.Edges.Item(nEdg_I).Faces.Item(1)
                            End If

                            If ofaceP3.SurfaceType = SurfaceTypeEnum.kPlaneSurface Then
                                Dim oT(1) As Double
                                oT(0) = 0.5
                                oT(1) = 0.5
                                oNormalP3 = ofaceP3.Geometry.Normal
                                oNormalP2 = ofaceP2.Geometry.Normal

                                ' Perpendicular neighbours are left sharp; only faces meeting at
                                ' other angles get a fillet.
                                If oNormalP2.IsPerpendicularTo(oNormalP3, 0.001) Then
                                Else
                                    Dim oFF As FilletDefinition = oDoc.ComponentDefinition.Features.FilletFeatures.CreateFilletDefinition
                                    Dim oFcolL As FaceCollection
                                    oFcolL = g_inventorApplication.TransientObjects.CreateFaceCollection
                                    oFcolL.Add(ofaceP2)
                                    Dim oFcolS As FaceCollection
                                    oFcolS = g_inventorApplication.TransientObjects.CreateFaceCollection
                                    oFcolS.Add(ofaceP3)
                                    ' Radius 2 is used when the slanted face lies wholly at lower
                                    ' X than its neighbour with a smaller normal X, or overlaps
                                    ' past its minimum X with a larger normal X. Radius 1 covers
                                    ' every other case; both radii are in the API's length units.
                                    If ofaceP2.Evaluator.RangeBox.MaxPoint.X < ofaceP3.Evaluator.RangeBox.MinPoint.X And ofaceP2.Geometry.Normal.X < ofaceP3.Geometry.Normal.X Then
                                        oFF.AddFaceSet(oFcolL, oFcolS, 2, True)
                                    ElseIf ofaceP2.Evaluator.RangeBox.MaxPoint.X > ofaceP3.Evaluator.RangeBox.MinPoint.X And ofaceP2.Geometry.Normal.X > ofaceP3.Geometry.Normal.X Then
                                        oFF.AddFaceSet(oFcolL, oFcolS, 2, True)
                                    Else
                                        oFF.AddFaceSet(oFcolL, oFcolS, 1, True)
                                    End If
                                    Dim oFillet As FilletFeature = oDoc.ComponentDefinition.Features.FilletFeatures.Add(oFF, True, True, False)
                                    For Each oFace As Face In oFillet.Faces
                                        Try
                                            oFace.Appearance = oASET
                                        Catch ex As Exception
                                        End Try
                                    Next

                                End If

                            End If

                        Catch ex As Exception

                        End Try

                        nEdg_I += 1
                    End While



                End If

            End If



        Next


        ' The hole face is the tab face whose normal equals onX within 0.001.
        Dim oFaceS As Face
        For Each oFaceS In oETF1.Faces
            If onX.IsEqualTo(oFaceS.Geometry.Normal, 0.001) Then
                Exit For

            End If
        Next
        ' The face outline is projected into the sketch, and its first two lines are made
        ' construction lines.
        Dim oSkL16 As PlanarSketch = oDoc.ComponentDefinition.Sketches.Add(oFaceS, True)
        oSkL16.SketchLines(1).Construction = True
        oSkL16.SketchLines(2).Construction = True


        Dim oCD As Inventor.SketchLine = Nothing
        ' oCD is the projected line with the lowest midpoint Y below 20, and oCF the one with the
        ' highest midpoint X above -20. The faces next to their edges give the pattern's two
        ' directions.
        Dim Xmm As Double = 20
        For Each oSkLn As SketchLine In oSkL16.SketchLines
            If oSkLn.Geometry.MidPoint.Y < Xmm Then
                oCD = oSkLn
                Xmm = oSkLn.Geometry.MidPoint.Y
            End If
        Next
        Dim oCF As Inventor.SketchLine = Nothing
        Xmm = -20
        For Each oSkLn As SketchLine In oSkL16.SketchLines
            If oSkLn.Geometry.MidPoint.X > Xmm Then
                oCF = oSkLn
                Xmm = oSkLn.Geometry.MidPoint.X
            End If
        Next
        ' The projected line refers back to a model edge; the face on that edge other than the
        ' hole face becomes the first pattern direction.
        Dim oEng As Edge = oCD.ReferencedEntity.item(1)
        Dim oFcd As Face
        For Each oAdjFace As Face In oEng.Faces
            If oAdjFace Is oFaceS Then

            Else
                oFcd = oAdjFace
                Exit For
            End If
        Next
        oEng = oCF.ReferencedEntity.item(1)
        Dim oFcF As Face
        For Each oAdjFace As Face In oEng.Faces
            If oAdjFace Is oFaceS Then

            Else
                oFcF = oAdjFace
                Exit For
            End If
        Next

        ' Width sent to the lookup is H converted to millimetres. Example: oH = 4.5 cm rounds to
        ' 4.5 and becomes "45".
        Dim oAtr As New Dictionary(Of String, String)
        oAtr.Add("Width", Math.Round(oH, 5) * 10)
        ' An empty result, or one starting with the fixed error prefix, ends the method with a
        ' message. The cut, tab and fillets already added stay in place.
        Dim oCS As String = Util.GetThen("搭接孔", Newtonsoft.Json.JsonConvert.SerializeObject(oAtr))
        If oCS = "" Then
            MsgBox("未找到参数值")
            Return
        End If
        If oCS.StartsWith("无法") Then
            MsgBox("查询错误")
            Return
        End If
        ' Any missing key below throws, and the Try around the SplitBar call in btnOK_Click
        ' catches it.
        Dim holeParams As Dictionary(Of String, String) = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of String, String))(oCS)

        ' The two values are compared as strings. When they differ, a straight slot is drawn: its
        ' width is the first value, and its centres are (length − width) / 20 cm apart from the
        ' centre. Example: 30 and 18 give 0.6 cm. When they are equal, a circle of radius width /
        ' 20 cm is drawn instead.
        If (holeParams("孔径") <> holeParams("孔长")) Then
            Dim oLnsE As SketchEntitiesEnumerator = oSkL16.AddStraightSlotBySlotCenter(g_inventorApplication.TransientGeometry.CreatePoint2d(-1 * holeParams("初始孔长度方向位置") / 10, holeParams("初始孔宽度方向位置") / 10),
                                                             g_inventorApplication.TransientGeometry.CreatePoint2d(-1 * holeParams("初始孔长度方向位置") / 10 - holeParams("孔长") / 20 + holeParams("孔径") / 20, holeParams("初始孔宽度方向位置") / 10), holeParams("孔径") / 10)
        Else
            Dim oCircle As SketchCircle = oSkL16.SketchCircles.AddByCenterRadius(g_inventorApplication.TransientGeometry.CreatePoint2d(-1 * holeParams("初始孔长度方向位置") / 10, holeParams("初始孔宽度方向位置") / 10), holeParams("孔径") / 20)
        End If

        ' The hole cut runs symmetrically through both bodies, so tab and other half line up.
        Dim oP As Profile = oSkL16.Profiles.AddForSolid(False)
        Dim oExtDef3 As ExtrudeDefinition = oDoc.ComponentDefinition.Features.ExtrudeFeatures.CreateExtrudeDefinition(oP, PartFeatureOperationEnum.kCutOperation)
        Dim oBDss As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
        oBDss.Add(oBD)
        oBDss.Add(oBD2)
        oExtDef3.AffectedBodies = oBDss
        oExtDef3.SetDistanceExtent(5, PartFeatureExtentDirectionEnum.kSymmetricExtentDirection)
        Dim oETF2 As ExtrudeFeature = oDoc.ComponentDefinition.Features.ExtrudeFeatures.Add(oExtDef3)

        For Each oFace As Face In oETF2.Faces
            Try
                oFace.Appearance = oASET
            Catch ex As Exception
            End Try
        Next


        ' For any count other than "1", the hole is patterned 2 × 2 with the returned spacing
        ' converted to centimetres. The Y direction follows oFcF reversed. A count of "2"
        ' suppresses elements 2 and 3, which leaves elements 1 and 4.
        Dim oFaceCol As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
        oFaceCol.Add(oETF2)
        If holeParams("孔数") <> "1" Then
            Dim oPdf As RectangularPatternFeatureDefinition = oDoc.ComponentDefinition.Features.RectangularPatternFeatures.CreateDefinition(oFaceCol, oFcd, False, 2, holeParams("孔距") / 10, PatternSpacingTypeEnum.kDefault)
            oPdf.YDirectionEntity = oFcF
            oPdf.NaturalYDirection = False
            oPdf.YSpacing = holeParams("孔距") / 10
            oPdf.YCount = 2
            Dim oEfC1 As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection
            oEfC1.Add(oBD)
            oEfC1.Add(oBD2)
            oPdf.AffectedBodies = oEfC1
            Dim oPattern As RectangularPatternFeature = oDoc.ComponentDefinition.Features.RectangularPatternFeatures.AddByDefinition(oPdf)
            If holeParams("孔数") = "2" Then
                oPattern.PatternElements.Item(3).Suppressed = True
                oPattern.PatternElements.Item(2).Suppressed = True
            End If

            For Each oFace As Face In oPattern.Faces
                Try
                    oFace.Appearance = oASET
                Catch ex As Exception

                End Try
            Next
        End If



    End Sub

    Private Sub cbXSA_CheckedChanged(sender As Object, e As EventArgs) Handles cbXSA.CheckedChanged
        ' CheckedChanged also fires while InitializeComponent sets Checked = True, before Load has
        ' created the data sets and the graphics node. isLoaded stays False until Load finishes, so
        ' those early events draw nothing.
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    ''' <summary>
    ''' Offsets take effect when the box loses focus, not on every keystroke; the other offset boxes
    ''' work the same way.
    ''' </summary>
    Private Sub AOffset_LostFocus(sender As Object, e As EventArgs) Handles AOffset.LostFocus
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub cbXSB_CheckedChanged(sender As Object, e As EventArgs) Handles cbXSB.CheckedChanged
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub BOffset_LostFocus(sender As Object, e As EventArgs) Handles BOffset.LostFocus
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub cbXSC_CheckedChanged(sender As Object, e As EventArgs) Handles cbXSC.CheckedChanged
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub COffset_LostFocus(sender As Object, e As EventArgs) Handles COffset.LostFocus
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub cbXSN_CheckedChanged(sender As Object, e As EventArgs) Handles cbXSN.CheckedChanged
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub NOffset_LostFocus(sender As Object, e As EventArgs) Handles NOffset.LostFocus
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub cbXSP_CheckedChanged(sender As Object, e As EventArgs) Handles cbXSP.CheckedChanged
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    Private Sub POffset_LostFocus(sender As Object, e As EventArgs) Handles POffset.LostFocus
        If Me.isLoaded = True Then
            RefGLine()
        End If
    End Sub

    ''' <summary>
    ''' Shown follows Load, so oGN already exists when the form asks for the reference line straight
    ''' away, just as the pick button does.
    ''' </summary>
    Private Sub SplitBars_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Me.btnMateFace.Image = My.Resources.Selection1
        Try
            oGN.Item(1).Delete()
        Catch ex As Exception
        End Try
        oSkeL = Nothing
        oSkeL = g_inventorApplication.CommandManager.Pick(SelectionFilterEnum.kSketchCurveLinearFilter, "请选择参照草图线")
        RefGLine()
        Me.btnMateFace.Image = My.Resources.Selection2_1
    End Sub
End Class
