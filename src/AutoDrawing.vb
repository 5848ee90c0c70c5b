' Generates drawing files for the parts of the active assembly from per-type templates, then
' tidies each new drawing and adds hole dimensions. CreateAllDrawing walks the parts-only BOM and
' hands each qualifying part to CreateFromTemp, which copies a template next to the part, repoints
' its model reference and calls RepairDrawing. RepairDrawing removes unattached annotations, can
' reposition and rescale views from a property, and calls AddHoleDim for each sheet. AddHoleDim
' orders the circles of each view and places centermarks and diameter and chained position
' dimensions through DimHole, DimXPos and DimYPos, starting each chain from the edges found by
' GetHLine and GetLLine. All of it works through the shared g_inventorApplication object.
Imports Inventor
Imports System.Math

Public Class AutoDrawing
    ''' <summary>
    ''' Returns how many drawings were created. An error on one part is swallowed so the loop moves
    ''' on, while an error outside that inner Try ends the whole pass with a message and returns the
    ''' count reached so far.
    ''' </summary>
    Function CreateAllDrawing() As Integer

        ' Silent mode suppresses API dialogs while documents are opened and saved. It is switched
        ' off again below even after an error, because the outer Try catches all exceptions.
        g_inventorApplication.SilentOperation = True
        ' Counts only drawings whose template was found and whose CreateFromTemp call returned
        ' without throwing.
        Dim rNum As Integer = 0
        Dim oAsm As Inventor.AssemblyDocument
        Dim objBOMView As Inventor.BOMView
        ' Template folder; a template's file name is the part's object type with its prefix
        ' rewritten, plus .idw.
        Dim strTempP As String = "D:\BELRIZO-File\Inventor\files\Template\"

        Try
            ' The active document must be an assembly; otherwise the cast throws and the outer
            ' Catch reports it.
            oAsm = CType(g_inventorApplication.ActiveDocument, Inventor.AssemblyDocument)
            'make sure the parts only BOM view is enabled
            oAsm.ComponentDefinition.BOM.PartsOnlyViewEnabled = True

            ' The BOM view is fetched by name, so this name must match the parts-only view's name
            ' in the running session.
            objBOMView = oAsm.ComponentDefinition.BOM.BOMViews("仅零件")
            ' BOM collections are 1-based, so the loop runs from 1 to Count.
            For i As Integer = 1 To objBOMView.BOMRows.Count
                Dim bomRow As Inventor.BOMRow = objBOMView.BOMRows(i)
                Dim oPartDoc As Inventor.PartDocument
                Dim strPartN As String

                ' Rows with any other BOM structure, such as phantom or reference, are skipped.
                If bomRow.BOMStructure = BOMStructureEnum.kNormalBOMStructure Then
                    ' Only the first component definition of a row is used to find its document.
                    oPartDoc = bomRow.ComponentDefinitions(1).Document
                    strPartN = oPartDoc.FullFileName
                    If bomRow.ComponentDefinitions(1).Document.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                        ' Dir returns an empty string when no file matches, so a part that already
                        ' has a drawing with the same base name is left alone. The last four
                        ' characters are taken as the extension, so folder\A1.ipt maps to
                        ' folder\A1.idw.
                        If Dir(Left(strPartN, Len(strPartN) - 4) & ".idw", FileAttribute.Normal) = "" Then

                            Try
                                Dim strObjT As String
                                Try
                                    ' A part without this custom property throws here, and the
                                    ' empty string then fails the test below, so the part is
                                    ' skipped.
                                    strObjT = oPartDoc.PropertySets.Item("Inventor User Defined Properties").Item("对象类型").Value
                                Catch ex As Exception
                                    strObjT = ""
                                End Try
                                ' InStr gives a 1-based position or 0, so any non-zero position
                                ' counts as True; Binary makes the match exact and case-sensitive.
                                If InStr(strObjT, "铜排", CompareMethod.Binary) Then

                                    ' The prefix of the property value is rewritten to form the
                                    ' template name; a value without that prefix is used
                                    ' unchanged.
                                    strObjT = Replace(strObjT, "铜排-", "TP_")
                                    If Dir(strTempP & strObjT & ".idw", FileAttribute.Normal) <> "" Then
                                        ' CreateFromTemp throws if the template cannot be bound to
                                        ' the part, and the increment below is then skipped.
                                        CreateFromTemp(strPartN, strTempP & strObjT & ".idw")
                                        rNum = rNum + 1
                                    Else
                                        ' A missing template is reported for that part, and the
                                        ' loop goes on to the next row.
                                        MsgBox("未找到模板" & strTempP & strObjT & ".idw")
                                    End If
                                End If

                            Catch ex As Exception

                            End Try

                        End If
                    End If
                End If
            Next

        Catch ex As Exception
            MsgBox("创建工程图错误：" & ex.Message)
        End Try
        g_inventorApplication.SilentOperation = False
        Return rNum
    End Function
    ''' <summary>
    ''' oDocName is the part's full path and oTemp the template's full path. The drawing is written
    ''' next to the part under the part's base name, which is why CreateAllDrawing checks that no
    ''' such file exists before calling.
    ''' </summary>
    Private Sub CreateFromTemp(ByVal oDocName As String, ByVal oTemp As String)
        FileCopy(oTemp, Left(oDocName, Len(oDocName) - 4) & ".idw")
        Dim oDraDoc As Inventor.DrawingDocument
        ' Passing True opens the drawing visibly while it is edited.
        oDraDoc = CType(g_inventorApplication.Documents.Open(Left(oDocName, Len(oDocName) - 4) & ".idw", True), Inventor.DrawingDocument)
        Try
            ' A template with a single model reference has that reference switched to the part
            ' directly.
            If oDraDoc.ReferencedDocumentDescriptors.Count = 1 Then
                oDraDoc.ReferencedDocumentDescriptors.Item(1).ReferencedFileDescriptor.ReplaceReference(oDocName)
            Else
                ' With several references, the one to switch is looked up by the template's path
                ' with .ipt in place of .idw. If no reference has that name, Item throws and the
                ' Catch below removes the copy.
                oDraDoc.ReferencedDocumentDescriptors.Item(Left(oTemp, Len(oTemp) - 4) & ".ipt").ReferencedFileDescriptor.ReplaceReference(oDocName)
            End If
            ' Update rebuilds the views against the new part before RepairDrawing reads their
            ' geometry.
            oDraDoc.Update()
        Catch ex As Exception
            ' A copy not pointed at the part is closed unsaved and removed, and the error skips
            ' the part, so it is not counted and a later run tries it again.
            oDraDoc.Close(True)
            Kill(Left(oDocName, Len(oDocName) - 4) & ".idw")
            Throw
        End Try
        Try
            ' Failures in RepairDrawing are ignored, so the drawing is still saved with its new
            ' reference.
            RepairDrawing(oDraDoc)
        Catch ex As Exception

        End Try
        ' Save2(True) saves dependent documents along with the drawing before it is closed.
        oDraDoc.Save2(True)
        oDraDoc.Close(True)
    End Sub
    ''' <summary>
    ''' Works on an open drawing. It matches the part number to the file name, stamps start and end
    ''' times in a custom property, and then, on each sheet with views, removes unattached
    ''' annotations, applies a view layout from a property and adds hole dimensions. Each stage has
    ''' its own Try, so one failure does not stop the others.
    ''' </summary>
    Function RepairDrawing(ByVal oDrwDoc As Inventor.DrawingDocument) As Boolean
        Dim rValue As Boolean
        Dim oSht As Inventor.Sheet
        Dim strPrts() As String
        Dim i As Integer
        If Not oDrwDoc Is Nothing Then

            Dim oFileName As String
            ' Keeps the text after the last backslash, so folder\A1.idw gives A1.idw; with no
            ' backslash InStrRev returns 0 and the whole name is kept.
            oFileName = Right(oDrwDoc.FullDocumentName, Len(oDrwDoc.FullDocumentName) - InStrRev(oDrwDoc.FullDocumentName, "\"))

            '先将图号换成和文件名一样,防止在标注的时候识别零件失败
            Try
                ' Left(..., Len - 4) drops a four-character extension, so A1.idw gives A1.
                If Not oDrwDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value = Left(oFileName, Len(oFileName) - 4) Then
                    oDrwDoc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value = Left(oFileName, Len(oFileName) - 4)
                End If

            Catch ex As Exception

            End Try

            Try

                ' Item throws while the property does not exist yet, and the Catch then creates it
                ' with Add(value, name). The S stamp marks the start, and the same property is
                ' overwritten with an E stamp after the sheet pass.
                oDrwDoc.PropertySets.Item("Inventor User Defined Properties").Item("RepairDrawing").Value = "S" & Now.ToString
            Catch ex As Exception
                Try
                    oDrwDoc.PropertySets.Item("Inventor User Defined Properties").Add("S" & Now.ToString, "RepairDrawing")
                Catch ex1 As Exception

                End Try
            End Try

            Try
                For Each oSht In oDrwDoc.Sheets
                    ' Sheets without views are skipped entirely, including hole dimensioning.
                    If oSht.DrawingViews.Count > 0 Then
                        For Each oDimT As Inventor.DrawingDimension In oSht.DrawingDimensions
                            ' Dimensions that are no longer attached to geometry are deleted;
                            ' balloons, centermarks and centerlines get the same treatment below.
                            If Not oDimT.Attached Then
                                oDimT.Delete()
                            End If
                        Next
                        For Each oBalT As Inventor.Balloon In oSht.Balloons
                            If Not oBalT.Attached Then
                                oBalT.Delete()
                            End If
                        Next
                        For Each oCtrT As Inventor.Centermark In oSht.Centermarks
                            If Not oCtrT.Attached Then
                                oCtrT.Delete()
                            End If
                        Next
                        For Each oLC As Inventor.Centerline In oSht.Centerlines
                            If Not oLC.Attached Then
                                oLC.Delete()
                            End If
                        Next

                        Dim SetDGI As Inventor.ObjectCollection
                        Try
                            '更改视图的比例
                            Dim DwrDimStd As String = ""
                            Try
                                ' The layout text is read from the fourth property set by index;
                                ' if the set or the DrwStd entry is missing, the value stays
                                ' empty.
                                DwrDimStd = oDrwDoc.PropertySets(4).Item("DrwStd").Value
                            Catch ex As Exception

                            End Try
                            ' Without layout text the scaling block is skipped and the sheet goes
                            ' straight to dimension placement.
                            If DwrDimStd = "" Then GoTo PlaceDims

                            ' The text is a leading field followed by groups of five: view name,
                            ' center X, center Y, target width and target height. With 1 + 5n
                            ' fields UBound is 5n, so i runs from 0 to n-1; a,Front,10,12,8,6
                            ' gives UBound 5 and one group.
                            strPrts = Split(DwrDimStd, ",")
                            For i = 0 To UBound(strPrts) / 5 - 1
                                Dim oValue As Double
                                Dim dStr As String
                                Dim oDwrView As Inventor.DrawingView
                                ' Every view on the sheet whose name matches the group's name is
                                ' handled; a name that matches no view changes nothing.
                                For Each oDwrView In oSht.DrawingViews
                                    If oDwrView.Name = strPrts(5 * i + 1) Then
                                        ' The text fields are converted to Double implicitly, so
                                        ' they must parse under the current culture.
                                        oDwrView.Position = g_inventorApplication.TransientGeometry.CreatePoint2d(strPrts(5 * i + 2), strPrts(5 * i + 3))
                                        '要经过大量的运算之后才能得到正确的结果比例,再根据得到的结果来判断是否要修改视图比例
                                        Dim oRatioW As Double = 0
                                        Dim oRatioH As Double = 0
                                        If oRatioW = 0 Then
                                            ' Target size divided by current size, times the
                                            ' current scale, gives the scale at which the view
                                            ' would exactly fit. For example, a target width of 8
                                            ' and a view width of 4 at scale 1 give 2.
                                            oRatioW = strPrts(5 * i + 4) / oDwrView.Width * oDwrView.Scale
                                        Else
                                            If oRatioW > strPrts(5 * i + 4) / oDwrView.Width * oDwrView.Scale Then
                                                oRatioW = strPrts(5 * i + 4) / oDwrView.Width * oDwrView.Scale
                                            End If

                                        End If
                                        If oRatioH = 0 Then
                                            oRatioH = strPrts(5 * i + 5) / oDwrView.Height * oDwrView.Scale
                                        Else
                                            If oRatioH > strPrts(5 * i + 4) / oDwrView.Height * oDwrView.Scale Then
                                                oRatioH = strPrts(5 * i + 4) / oDwrView.Height * oDwrView.Scale
                                            End If
                                        End If

                                        Dim oRatioT As Double
                                        ' The smaller ratio is kept so the view fits both the
                                        ' target width and the target height; 2 for width and 1.5
                                        ' for height gives 1.5.
                                        If oRatioW < oRatioH Then
                                            oRatioT = oRatioW
                                        Else
                                            oRatioT = oRatioH
                                        End If

                                        ' Ratios of 1 and above are rounded down to a half step, so 2.7
                                        ' becomes 2.5. Ratios below 1 become 1:n with n rounded
                                        ' up, so 0.3 becomes 1:4. Either way the view stays inside
                                        ' its target box.
                                        If oRatioT >= 1 Then
                                            oRatioT = Floor(oRatioT * 2) / 2
                                            dStr = Floor(oRatioT * 2) / 2
                                        ElseIf oRatioT < 1 Then
                                            oRatioT = 1 / Ceiling(1 / oRatioT)
                                            dStr = "1:" & Ceiling(1 / oRatioT)

                                        End If
                                        ' A view with its own scale is given the new scale string
                                        ' directly.
                                        If Not oDwrView.ScaleFromBase Then
                                            oDwrView.ScaleString = dStr
                                        Else
                                            ' A view that takes its scale from its parent changes
                                            ' the parent instead, and only ever shrinks it: a
                                            ' parent already at or below the computed ratio keeps
                                            ' its scale.
                                            If Not oDwrView.ParentView.ScaleFromBase Then
                                                If oDwrView.ParentView.Scale > oRatioT Then oDwrView.ParentView.ScaleString = dStr
                                            Else
                                                ' When the parent also inherits its scale, the
                                                ' grandparent is tried; if that lookup throws, the
                                                ' view is left unchanged.
                                                Try
                                                    If oDwrView.ParentView.ParentView.Scale > oRatioT Then
                                                        oDwrView.ParentView.ParentView.ScaleString = dStr
                                                    End If
                                                Catch ex2 As Exception

                                                End Try
                                            End If
                                        End If
                                    End If
                                Next
                            Next
                        Catch ex As Exception
                            ' A failure in the layout step is reported, and the sheet still goes
                            ' on to dimension placement.
                            MsgBox(oDrwDoc.DisplayName & "修改视图比例错误：" & ex.Message)
                        End Try

PlaceDims:
                        ' Collects the linear and ordinate general dimensions visited below.
                        SetDGI = g_inventorApplication.TransientObjects.CreateObjectCollection()
                        '标注尺寸到正确的位置
                        For Each oDimT As Inventor.DrawingDimension In oSht.DrawingDimensions.GeneralDimensions
                            If oDimT.Type = ObjectTypeEnum.kLinearGeneralDimensionObject Then
                                Try
                                    '先移动尺寸到正确的位置
                                    If oDimT.DimensionLine.DistanceTo(oDimT.Text.Origin) < 0.5 Then
                                        oDimT.Text.Origin = oDimT.DimensionLine.MidPoint
                                    End If
                                    SetDGI.Add(oDimT)

                                Catch ex As Exception

                                End Try

                            ElseIf oDimT.Type = ObjectTypeEnum.kOrdinateDimensionObject Then
                                SetDGI.Add(oDimT)
                            End If
                        Next

                        '对孔径尺寸进行标注
                        AddHoleDim(oSht)
                    End If


                Next
            Catch ex As Exception
                MsgBox("修复图纸错误：" & ex.Message)
            End Try

            Try

                ' The end stamp goes into the same property as the start stamp, which is created
                ' if it is missing.
                oDrwDoc.PropertySets.Item("Inventor User Defined Properties").Item("RepairDrawing").Value = "E" & Now.ToString
            Catch ex As Exception
                Try
                    oDrwDoc.PropertySets.Item("Inventor User Defined Properties").Add("E" & Now.ToString, "RepairDrawing")
                Catch ex1 As Exception

                End Try
            End Try


        End If
        Return rValue
    End Function
    ''' <summary>
    ''' For each view with true general dimensions, picks the circle curves to dimension and orders
    ''' them. It then adds a centermark to each circle, one diameter dimension for each distinct
    ''' radius, and chained X and Y position dimensions for each distinct center coordinate.
    ''' </summary>
    Private Function AddHoleDim(ByVal oSht As Inventor.Sheet) As Boolean
        Dim rValue As Boolean = False
        Dim oHoles As Inventor.ObjectCollection
        Dim i As Integer
        ' Holds the geometry of circles that already carry an attached centermark, so that those
        ' circles can be skipped.
        oHoles = g_inventorApplication.TransientObjects.CreateObjectCollection()
        For Each oCtrT As Inventor.Centermark In oSht.Centermarks
            If oCtrT.Attached Then
                Try
                    ' Entities whose geometry is not a circle, or whose properties throw, are left
                    ' out.
                    If oCtrT.AttachedEntity.geometry.curvetype = Inventor.CurveTypeEnum.kCircleCurve Then
                        oHoles.Add(oCtrT.AttachedEntity.geometry)
                    End If
                Catch ex As Exception

                End Try
            End If
        Next

        Dim oView As Inventor.DrawingView
        For Each oView In oSht.DrawingViews
            ' Views that do not use true general dimensions are skipped by jumping to NextView.
            If Not oView.GeneralDimensionType = Inventor.GeneralDimensionTypeEnum.kTrueGeneralDimension Then GoTo NextView
            Dim oVCurves As List(Of Inventor.DrawingCurve) = New List(Of Inventor.DrawingCurve)
            Dim oCurve As Inventor.DrawingCurve
            For Each oCurve In oView.DrawingCurves

                If oCurve.CurveType = Inventor.CurveTypeEnum.kCircleCurve Then
                    If oHoles.Count > 0 Then
                        For i = 1 To oHoles.Count
                            ' A circle that is the same object as a collected entry jumps to
                            ' CurveDone and is not added.
                            If oCurve Is oHoles.Item(i) Then

                                GoTo CurveDone
                            End If
                        Next

                        oVCurves.Add(oCurve)
CurveDone:
                    Else
                        oVCurves.Add(oCurve)
                    End If
                End If
            Next
            If oVCurves.Count > 0 Then
                Dim IsVertical As Boolean = True

                ' The second Sort decides the order, and its comparer breaks ties: rows run top to
                ' bottom and, within a row, right to left.
                oVCurves.Sort(AddressOf ComparerXRE)
                oVCurves.Sort(AddressOf ComparerY)
                ' A view that is wider than it is tall is treated as horizontal and re-sorted by
                ' ComparerX: columns left to right and, within a column, bottom to top.
                If oView.Width > oView.Height Then
                    IsVertical = False
                    oVCurves.Sort(AddressOf ComparerYRE)
                    oVCurves.Sort(AddressOf ComparerX)
                End If

                Dim HLine As Inventor.DrawingCurve
                ' HLine is the top horizontal edge and LLine the left vertical edge; they start
                ' the Y and X dimension chains.
                HLine = GetHLine(oView)
                Dim LLine As Inventor.DrawingCurve
                LLine = GetLLine(oView)

                ' These lists hold the rounded radii and X and Y values already dimensioned, so
                ' each distinct value gets one dimension; rounding to 3 places merges values that
                ' differ only beyond that.
                Dim oDR As List(Of Double)
                oDR = New List(Of Double)
                Dim oDY As List(Of Double)
                oDY = New List(Of Double)
                Dim oDX As List(Of Double)
                oDX = New List(Of Double)
                '标注的时候,判断方向,如果是横向的
                Dim YPreV As Inventor.DrawingCurve
                Dim XPreV As Inventor.DrawingCurve
                XPreV = LLine
                YPreV = HLine


                If IsVertical Then
                    For i = 0 To oVCurves.Count - 1
                        ' Every selected circle gets a new centermark, even when its sizes are
                        ' already dimensioned.
                        oSht.Centermarks.Add(oSht.CreateGeometryIntent(oVCurves.Item(i)))
                        If Not oDR.Contains(Round(oVCurves.Item(i).ModelGeometry.Geometry.Radius, 3)) Then
                            oDR.Add(Round(oVCurves.Item(i).ModelGeometry.Geometry.Radius, 3))
                            DimHole(oVCurves.Item(i))
                        End If
                        If Not oDX.Contains(Round(oVCurves.Item(i).CenterPoint.X, 3)) Then
                            oDX.Add(Round(oVCurves.Item(i).CenterPoint.X, 3))
                            Try
                                ' When the hole lies in a different row from the last
                                ' Y-dimensioned curve, the X chain restarts from the left edge. If
                                ' reading CenterPoint throws, XPreV is kept.
                                If Not YPreV.CenterPoint.Y = oVCurves.Item(i).CenterPoint.Y Then XPreV = LLine
                            Catch ex As Exception

                            End Try
                            ' A hole centered on the view's middle X gets no X dimension and does
                            ' not become the next chain reference.
                            If Not Round(oVCurves.Item(i).CenterPoint.X, 3) = Round(oView.Center.X, 3) Then
                                DimXPos(oVCurves.Item(i), XPreV, IsVertical)
                                XPreV = oVCurves.Item(i)
                            End If

                        End If
                        If Not oDY.Contains(Round(oVCurves.Item(i).CenterPoint.Y, 3)) Then
                            oDY.Add(Round(oVCurves.Item(i).CenterPoint.Y, 3))
                            ' Y dimensions chain from the top edge down through each new row,
                            ' because rows are sorted top to bottom.
                            DimYPos(oVCurves.Item(i), YPreV, IsVertical)
                            YPreV = oVCurves.Item(i)
                        End If
                    Next
                Else
                    For i = 0 To oVCurves.Count - 1
                        oSht.Centermarks.Add(oSht.CreateGeometryIntent(oVCurves.Item(i)))
                        If Not oDR.Contains(Round(oVCurves.Item(i).ModelGeometry.Geometry.Radius, 3)) Then
                            oDR.Add(Round(oVCurves.Item(i).ModelGeometry.Geometry.Radius, 3))
                            DimHole(oVCurves.Item(i))
                        End If
                        If Not oDY.Contains(Round(oVCurves.Item(i).CenterPoint.Y, 3)) Then
                            Try
                                ' The horizontal layout mirrors the vertical one: the Y chain
                                ' restarts from the top edge when the column changes.
                                If Not XPreV.CenterPoint.X = oVCurves.Item(i).CenterPoint.X Then YPreV = HLine
                            Catch ex As Exception

                            End Try
                            oDY.Add(Round(oVCurves.Item(i).CenterPoint.Y, 3))
                            ' A hole centered on the view's middle Y gets no Y dimension and does
                            ' not become the next Y reference.
                            If Not Round(oVCurves.Item(i).CenterPoint.Y, 3) = Round(oView.Center.Y, 3) Or IsVertical Then
                                DimYPos(oVCurves.Item(i), YPreV, IsVertical)
                                YPreV = oVCurves.Item(i)
                            End If

                        End If

                        If Not oDX.Contains(Round(oVCurves.Item(i).CenterPoint.X, 3)) Then
                            oDX.Add(Round(oVCurves.Item(i).CenterPoint.X, 3))
                            ' X dimensions chain left to right from the left edge, because columns
                            ' are sorted that way.
                            DimXPos(oVCurves.Item(i), XPreV, IsVertical)
                            XPreV = oVCurves.Item(i)
                        End If

                    Next
                End If
            End If
NextView:
        Next


        Return rValue
    End Function
    ''' <summary>
    ''' Adds a horizontal linear dimension between the hole and the reference curve, with its text
    ''' halfway between them in X. Errors only show a message, and the result is always True.
    ''' </summary>
    Private Function DimXPos(ByVal oHole As Inventor.DrawingCurve, ByVal oLL As Inventor.DrawingCurve, ByVal bVertical As Boolean) As Boolean
        '面对X位置进行标注的时候,所识别的尺寸方向就是镜像后的方向
        Dim rValue As Boolean = False
        Try
            Dim oSht As Inventor.Sheet
            oSht = oHole.Parent.Parent
            Dim oDwrV As Inventor.DrawingView

            oDwrV = oHole.Parent
            Dim XP As Double
            Dim YP As Double
            Try
                ' A reference line's start point is used; if reading StartPoint throws, the
                ' reference's center point is used instead.
                XP = (oHole.CenterPoint.X + oLL.StartPoint.X) / 2
            Catch ex As Exception
                XP = (oHole.CenterPoint.X + oLL.CenterPoint.X) / 2
            End Try

            ' In vertical layout the text sits 1.5 above the hole. Otherwise it sits 0.5 above the
            ' view's top edge, so all X dimensions share one row.
            If bVertical Then
                YP = oHole.CenterPoint.Y + 1.5
            Else
                YP = oDwrV.Center.Y + oDwrV.Height / 2 + 0.5
            End If

            oSht.DrawingDimensions.GeneralDimensions.AddLinear(g_inventorApplication.TransientGeometry.CreatePoint2d(XP, YP), oSht.CreateGeometryIntent(oHole), oSht.CreateGeometryIntent(oLL), DimensionTypeEnum.kHorizontalDimensionType)

        Catch ex As Exception
            MsgBox("添加X标注错误")
        End Try

        rValue = True
        Return rValue
    End Function
    ''' <summary>
    ''' Mirrors DimXPos for vertical dimensions. The text is halfway between hole and reference in
    ''' Y, and sits 0.5 left of the view's left edge in vertical layout or 1.5 left of the hole
    ''' otherwise.
    ''' </summary>
    Private Function DimYPos(ByVal oHole As Inventor.DrawingCurve, ByVal oHL As Inventor.DrawingCurve, ByVal bVertical As Boolean) As Boolean
        Dim rValue As Boolean = False
        Try
            Dim oSht As Inventor.Sheet
            oSht = oHole.Parent.Parent
            Dim oDwrV As Inventor.DrawingView
            oDwrV = oHole.Parent
            Dim XP As Double
            Dim YP As Double

            If bVertical Then
                XP = oDwrV.Center.X - oDwrV.Width / 2 - 0.5
            Else
                XP = oHole.CenterPoint.X - 1.5
            End If

            Try
                YP = (oHole.CenterPoint.Y + oHL.StartPoint.Y) / 2
            Catch ex As Exception

                YP = (oHole.CenterPoint.Y + oHL.CenterPoint.Y) / 2
            End Try
            oSht.DrawingDimensions.GeneralDimensions.AddLinear(g_inventorApplication.TransientGeometry.CreatePoint2d(XP, YP), oSht.CreateGeometryIntent(oHole), oSht.CreateGeometryIntent(oHL), DimensionTypeEnum.kVerticalDimensionType)
        Catch ex As Exception
            MsgBox("添加Y标注错误")
        End Try

        rValue = True
        Return rValue
    End Function
    ''' <summary>
    ''' Adds a diameter dimension with its text 2 to the right of and 1.5 above the circle's center.
    ''' Errors only show a message, and the result is always True.
    ''' </summary>
    Private Function DimHole(ByVal oHole As Inventor.DrawingCurve) As Boolean
        Dim rValue As Boolean = False
        Try
            Dim oSht As Inventor.Sheet

            oSht = oHole.Parent.Parent

            Dim XP As Double
            Dim YP As Double
            XP = oHole.CenterPoint.X + 2
            YP = oHole.CenterPoint.Y + 1.5
            oSht.DrawingDimensions.GeneralDimensions.AddDiameter(g_inventorApplication.TransientGeometry.CreatePoint2d(XP, YP), oSht.CreateGeometryIntent(oHole), False, False)
        Catch ex As Exception
            MsgBox("添加直径标注错误")
        End Try
        rValue = True
        Return rValue
    End Function
    ''' <summary>
    ''' Starts at the view's bottom edge and keeps each horizontal line segment that lies higher
    ''' than the best so far, so it returns the topmost one. Y values are rounded to 5 places before
    ''' comparing, and Nothing is returned when no horizontal segment lies above the bottom edge.
    ''' </summary>
    Private Function GetHLine(ByVal oView As Inventor.DrawingView) As Inventor.DrawingCurve
        Dim rCurve As Inventor.DrawingCurve
        Dim YV As Double
        YV = oView.Center.Y - oView.Height / 2
        For Each dwc As Inventor.DrawingCurve In oView.DrawingCurves
            Try
                If dwc.CurveType = Inventor.CurveTypeEnum.kLineSegmentCurve Then
                    If Round(dwc.StartPoint.Y, 5) = Round(dwc.EndPoint.Y, 5) Then
                        If Round(dwc.StartPoint.Y, 5) > YV Then
                            rCurve = dwc
                            YV = Round(dwc.StartPoint.Y, 5)
                        End If
                    End If

                End If
            Catch ex As Exception
                MsgBox("获取视图边界错误：" & ex.Message)
            End Try

        Next
        Return rCurve
    End Function
    ''' <summary>
    ''' Mirrors GetHLine: starts at the view's right edge and keeps the leftmost vertical line
    ''' segment, or returns Nothing if none lies left of that edge.
    ''' </summary>
    Private Function GetLLine(ByVal oView As Inventor.DrawingView) As Inventor.DrawingCurve
        Dim rCurve As Inventor.DrawingCurve
        Dim XV As Double
        XV = oView.Center.X + oView.Width / 2
        For Each dwc As Inventor.DrawingCurve In oView.DrawingCurves
            Try
                If dwc.CurveType = Inventor.CurveTypeEnum.kLineSegmentCurve Then
                    If Round(dwc.StartPoint.X, 5) = Round(dwc.EndPoint.X, 5) Then
                        If Round(dwc.StartPoint.X, 5) < XV Then
                            rCurve = dwc
                            XV = Round(dwc.StartPoint.X, 5)
                        End If
                    End If

                End If
            Catch ex As Exception
                MsgBox("获取视图边界错误：" & ex.Message)
            End Try

        Next
        Return rCurve
    End Function

    ''' <summary>
    ''' Orders curves by ascending center X, left to right.
    ''' </summary>
    Private Function ComparerX(ByVal x As Inventor.DrawingCurve, ByVal y As Inventor.DrawingCurve) _
As Integer
        ' Sort does not keep the order of equal items, so holes of one column take ComparerYRE's.
        If x.CenterPoint.X = y.CenterPoint.X Then Return ComparerYRE(x, y)
        Return x.CenterPoint.X.CompareTo(y.CenterPoint.X)
    End Function
    ''' <summary>
    ''' Orders curves by descending center Y, top to bottom.
    ''' </summary>
    Private Function ComparerY(ByVal x As Inventor.DrawingCurve, ByVal y As Inventor.DrawingCurve) _
As Integer
        ' Sort does not keep the order of equal items, so holes of one row take ComparerXRE's.
        If x.CenterPoint.Y = y.CenterPoint.Y Then Return ComparerXRE(x, y)
        Return y.CenterPoint.Y.CompareTo(x.CenterPoint.Y)
    End Function
    ''' <summary>
    ''' Orders curves by descending center X, right to left.
    ''' </summary>
    Private Function ComparerXRE(ByVal x As Inventor.DrawingCurve, ByVal y As Inventor.DrawingCurve) _
As Integer
        Return y.CenterPoint.X.CompareTo(x.CenterPoint.X)
    End Function
    ''' <summary>
    ''' Orders curves by ascending center Y, bottom to top.
    ''' </summary>
    Private Function ComparerYRE(ByVal x As Inventor.DrawingCurve, ByVal y As Inventor.DrawingCurve) _
As Integer
        Return x.CenterPoint.Y.CompareTo(y.CenterPoint.Y)
    End Function
    ''' <summary>
    ''' Orders geometry intents by the ascending sheet X of their points.
    ''' </summary>
    Private Function ComparerDGI(ByVal x As Inventor.GeometryIntent, ByVal y As Inventor.GeometryIntent) _
As Integer
        Return x.PointOnSheet.X.CompareTo(y.PointOnSheet.X)
    End Function
End Class
