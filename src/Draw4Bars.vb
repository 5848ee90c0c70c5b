' Splits a multi-body Inventor part into horizontal segments and builds, for each one, derived
' single-body parts, an assembly, a drawing sheet and part drawings. On load the form walks along
' X in windows of 420 (or 500 after confirmation), groups the bodies that end inside each window,
' and records each group twice: as a string attribute (sketch-derived name → "BD+body+body…") and
' as a grid row. Each group also gets its own copy of the layout sketch, named after the
' attribute. Button2 shows only the bodies of the selected row. Button1 reads the attributes back
' and produces the output files.
Imports System.IO
Imports Inventor
Public Class Draw4Bars
    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
    End Sub


    ''' <summary>
    ''' Produces the output from the attribute set that Load wrote, so Load must have run on this
    ''' part first. Sheets and dimensions for all segments go into one drawing saved beside the
    ''' part. A failing segment is reported and skipped.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Silent mode is switched off again on the no-views path and at the end. An exception
        ' escaping the Else branch would leave it on.
        g_inventorApplication.SilentOperation = True
        Dim oADoc As PartDocument
        oADoc = g_inventorApplication.ActiveDocument
        Dim oASD As PartComponentDefinition
        oASD = oADoc.ComponentDefinition


        Dim hasViews As Boolean
        hasViews = False
        Try
            ' Item throws when the set is missing, and hasViews then stays False.
            If oASD.AttributeSets.Item("水平排分割视图").Count > 0 Then
                hasViews = True
            End If
        Catch ex As Exception
        End Try
        If Not hasViews Then
            MsgBox("未找到可输出的视图，请先规划视图。")
            g_inventorApplication.SilentOperation = False
        Else
            Dim izbh As Integer
            izbh = 1
            Dim IDWpath As String
            ' IDWpath keeps the trailing backslash and FileName drops the folder and ".ipt". For
            ' example, C:\w\Frame.ipt gives "C:\w\" and "Frame".
            IDWpath = Microsoft.VisualBasic.Left(oADoc.FullFileName, InStrRev(oADoc.FullFileName, "\"))
            Dim FileName As String
            FileName = Microsoft.VisualBasic.Right(oADoc.FullFileName, Len(oADoc.FullFileName) - InStrRev(oADoc.FullFileName, "\"))
            ' Replace removes every ".ipt" in the name, not just the extension, and matches case
            ' exactly.
            FileName = Replace(FileName, ".ipt", "")
            If MsgBox("是否确认当前视图划分和实体名称正确无误？", vbYesNo) = vbYes Then
                Dim newdrawingDocument As DrawingDocument
                ' The template is opened visibly and then saved under the part's name. Every sheet
                ' added below belongs to that new .idw, not to the template file.
                newdrawingDocument = g_inventorApplication.Documents.Open("D:\BELRIZO-File\Inventor\files\Template\水平排模板.idw", True)
                newdrawingDocument.SaveAs(IDWpath & FileName & ".idw", False)
                Dim flag As Boolean = True
                ' One pass per segment attribute. izbh is not reset between passes, so part
                ' numbers keep counting across segments (T001, T002 in the first, T003 onward in
                ' the next).
                For k = 1 To oASD.AttributeSets.Item("水平排分割视图").Count
                    Try
                        ' Each entry is {part file path, part number, moment key}. The list is
                        ' rebuilt per segment, so matching identical bodies by moments only works
                        ' inside one segment.
                        Dim dsList As New List(Of String())
                        oADoc.Update()
                        Dim oSurfaceBody As SurfaceBody
                        Dim FenGeviewName As String
                        FenGeviewName = oASD.AttributeSets.Item("水平排分割视图").Item(k).Value
                        For Each oSurfaceBody In oASD.SurfaceBodies
                            Dim doc As PartDocument = Nothing
                            Try
                                ' The value has the form "BD+a+b". The "+name+" and trailing
                                ' "+name" tests keep body "a" from matching body "ab".
                                If FenGeviewName.Contains("+" & oSurfaceBody.Name & "+") Or FenGeviewName.EndsWith("+" & oSurfaceBody.Name) Then
                                    Try
                                        ' The body's part path is the source path with the body
                                        ' name inserted before ".ipt", e.g. C:\w\Frame.ipt with
                                        ' body B1 gives C:\w\FrameB1.ipt. If that document is
                                        ' already open, ItemByName succeeds and nothing else runs,
                                        ' so the body gets no dsList entry.
                                        doc = g_inventorApplication.Documents.ItemByName(Replace(oADoc.FullFileName, ".ipt", oSurfaceBody.Name & ".ipt"))
                                    Catch ex As Exception
                                        doc = g_inventorApplication.Documents.Add(DocumentTypeEnum.kPartDocumentObject, "", True)
                                        doc.SaveAs(Replace(oADoc.FullFileName, ".ipt", oSurfaceBody.Name & ".ipt"), False)
                                        Dim pteDef As DerivedPartDefinition
                                        ' The derived part starts with every solid excluded. Only
                                        ' the solid whose referenced entity is this body is
                                        ' switched back on, so the new part holds exactly one
                                        ' body.
                                        pteDef = doc.ComponentDefinition.ReferenceComponents.DerivedPartComponents.CreateCoordinateSystemDef(oADoc.FullFileName)
                                        pteDef.IncludeAllSolids = DerivedComponentOptionEnum.kDerivedIndividualDefined
                                        pteDef.ExcludeAll()
                                        pteDef.DeriveStyle = DerivedComponentStyleEnum.kDeriveAsMultipleBodies
                                        Dim Biaoji As DerivedPartEntity
                                        For Each Biaoji In pteDef.Solids
                                            If Biaoji.ReferencedEntity Is oSurfaceBody Then
                                                Biaoji.IncludeEntity = True
                                            End If
                                        Next
                                        Dim oDerivedComp As DerivedPartComponent
                                        oDerivedComp = doc.ComponentDefinition.ReferenceComponents.DerivedPartComponents.Add(pteDef)
                                        Dim moment(2) As Double
                                        ' The principal moments act as a shape fingerprint.
                                        ' Rounding to 6 decimals lets bodies with equal geometry
                                        ' produce equal keys, e.g. "12.5_40.1_40.1".
                                        doc.ComponentDefinition.MassProperties.PrincipalMomentsOfInertia(moment(0), moment(1), moment(2))
                                        Dim momentKey As String
                                        momentKey = Math.Round(moment(0), 6) & "_" & Math.Round(moment(1), 6) & "_" & Math.Round(moment(2), 6)
                                        ' When an earlier body in this segment has the same key,
                                        ' the new part takes that part number. The jump to
                                        ' ENDEXPORT skips the counter increment, so identical
                                        ' bodies share one number.
                                        If dsList.Count > 0 Then
                                            For t = 0 To dsList.Count - 1
                                                If dsList(t)(2) = momentKey Then
                                                    doc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value = dsList(t)(1)
                                                    dsList.Add(New String() {doc.FullFileName, dsList(t)(1), dsList(t)(2)})
                                                    GoTo ENDEXPORT
                                                End If
                                            Next
                                        End If
                                        ' First occurrence of a shape: the number is FileName, "T"
                                        ' and the counter padded to three digits. For Frame with
                                        ' izbh = 7 that is "FrameT007".
                                        dsList.Add(New String() {doc.FullFileName, FileName & "T" & Format(izbh, "000"), momentKey})
                                        doc.PropertySets.Item("Design Tracking Properties").Item("Part Number").Value = FileName & "T" & Format(izbh, "000")
                                        izbh = izbh + 1
ENDEXPORT:
                                        ' Both branches reach this point, so each newly created
                                        ' part is saved and closed before the next body is
                                        ' handled.
                                        doc.Save()
                                        doc.Close(True)
                                    End Try
                                End If
                            Catch ex As Exception
                                ' The body's part is closed, so that a later run builds it again
                                ' instead of finding it open and leaving it out.
                                If doc IsNot Nothing Then doc.Close(True)
                                MsgBox(oSurfaceBody.Name & "生成零件错误：" & ex.Message)
                            End Try
                        Next
                        ' A segment whose bodies all failed or were already open produces no
                        ' assembly and no sheet.
                        If dsList.Count > 0 Then
                            Try
                                Dim AddNewAss As AssemblyDocument
                                ' The assembly uses the default template and is saved beside the
                                ' part under the segment's attribute name, e.g. C:\w\Out_A_B.iam.
                                AddNewAss = g_inventorApplication.Documents.Add(DocumentTypeEnum.kAssemblyDocumentObject, g_inventorApplication.FileManager.GetTemplateFile(DocumentTypeEnum.kAssemblyDocumentObject, SystemOfMeasureEnum.kDefaultSystemOfMeasure, DraftingStandardEnum.kDefault_DraftingStandard, Type.Missing), True)
                                AddNewAss.SaveAs(IDWpath & oASD.AttributeSets.Item("水平排分割视图").Item(k).Name & ".iam", False)
                                ' The whole source part is placed at the identity matrix as a
                                ' reference component. Its only role is to carry the segment
                                ' sketch into the view. It is hidden there and kept out of BOM
                                ' quantities.
                                Dim oOcc As ComponentOccurrence = AddNewAss.ComponentDefinition.Occurrences.AddByComponentDefinition(oADoc.ComponentDefinition, g_inventorApplication.TransientGeometry.CreateMatrix)
                                oOcc.Grounded = True
                                oOcc.BOMStructure = BOMStructureEnum.kReferenceBOMStructure
                                Dim FenGeSketch As PlanarSketch
                                ' The sketch is found by the attribute name, which Load gave to
                                ' the segment sketch. If that rename failed, this throws and the
                                ' whole segment is skipped with a message.
                                FenGeSketch = oADoc.ComponentDefinition.Sketches.Item(oASD.AttributeSets.Item("水平排分割视图").Item(k).Name)

                                Dim FenGeGeo As PlanarSketchProxy
                                ' The sketch proxy in assembly context is what the drawing view
                                ' can include and show. The part-level sketch cannot be used
                                ' directly.
                                oOcc.CreateGeometryProxy(FenGeSketch, FenGeGeo)

                                Dim addpart As Integer
                                For addpart = 0 To dsList.Count - 1
                                    Dim newOcc As ComponentOccurrence
                                    ' All generated parts are placed at the identity matrix.
                                    ' Because they derive from the same source coordinate system,
                                    ' they land where their bodies sit in the source part.
                                    newOcc = AddNewAss.ComponentDefinition.Occurrences.Add(dsList(addpart)(0), g_inventorApplication.TransientGeometry.CreateMatrix())
                                    newOcc.Grounded = True
                                Next
                                AddNewAss.ComponentDefinition.BOM.StructuredViewEnabled = True
                                AddNewAss.Save()

                                ' Each segment gets a new sheet from the named sheet format, with
                                ' the assembly as its model. The format's first view is then the
                                ' one dimensioned below.
                                Dim oDrawingSht As Sheet = newdrawingDocument.Sheets.AddUsingSheetFormat(newdrawingDocument.SheetFormats.Item("水平排"), AddNewAss.FullFileName)
                                Dim oDrawingView As DrawingView = oDrawingSht.DrawingViews.Item(1)
                                oDrawingView.SetVisibility(oOcc, False)
                                oDrawingView.SetIncludeStatus(FenGeGeo, True)
                                oDrawingView.SetVisibility(FenGeGeo, True)

                                oDrawingSht.PartsLists.Add(oDrawingView, g_inventorApplication.TransientGeometry.CreatePoint2d(25.5, 3.47298243299127))
                                newdrawingDocument.Update2(True)
                                ' This loop reuses oOcc, so it also visits the hidden source part
                                ' occurrence. Any error there ends the segment through the outer
                                ' handler.
                                For Each oOcc In AddNewAss.ComponentDefinition.Occurrences
                                    Dim oDrawingCurves As DrawingCurvesEnumerator = oDrawingView.DrawingCurves(oOcc)
                                    '创建尺寸
                                    Dim oDrawingCurve As DrawingCurve
                                    ' rightX ends holding the largest X of a vertical line and leftX
                                    ' the smallest, which must lie below 60. The dimension spans
                                    ' these two lines.
                                    Dim rightX As Double
                                    rightX = 0
                                    Dim leftX As Double
                                    leftX = 60
                                    Dim lefttop As DrawingCurve = Nothing, rightbottom As DrawingCurve = Nothing
                                    Try
                                        For Each oDrawingCurve In oDrawingCurves
                                            If oDrawingCurve.CurveType = CurveTypeEnum.kLineSegmentCurve Then
                                                ' A line counts as vertical when its start and end X
                                                ' agree to 5 decimals.
                                                If Math.Round(oDrawingCurve.StartPoint.X, 5) = Math.Round(oDrawingCurve.EndPoint.X, 5) Then
                                                    If oDrawingCurve.StartPoint.X > rightX Then
                                                        rightbottom = oDrawingCurve
                                                        rightX = oDrawingCurve.StartPoint.X
                                                    End If
                                                    If oDrawingCurve.StartPoint.X < leftX Then
                                                        lefttop = oDrawingCurve
                                                        leftX = oDrawingCurve.StartPoint.X
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' With no qualifying vertical line, lefttop or rightbottom
                                        ' stays Nothing. CreateGeometryIntent then throws and this
                                        ' occurrence simply gets no overall dimension.
                                        Dim geoint1 As GeometryIntent = oDrawingSht.CreateGeometryIntent(lefttop)
                                        Dim geoint2 As GeometryIntent = oDrawingSht.CreateGeometryIntent(rightbottom)
                                        ' The text sits midway between the two lines in X and one
                                        ' unit above the midpoint of the left line in Y.
                                        oDrawingSht.DrawingDimensions.GeneralDimensions.AddLinear(g_inventorApplication.TransientGeometry.CreatePoint2d((rightX + leftX) / 2, (lefttop.StartPoint.Y + lefttop.EndPoint.Y + 2) / 2), geoint1, geoint2, DimensionTypeEnum.kAlignedDimensionType)
                                    Catch ex As Exception

                                    End Try
                                    ' Each circle of the occurrence gets a diameter dimension one
                                    ' unit left of its centre and one unit below the left line's
                                    ' midpoint. If no left line was found, each attempt throws and
                                    ' is skipped.
                                    For Each oDrawingCurve In oDrawingCurves
                                        Try
                                            If oDrawingCurve.CurveType = CurveTypeEnum.kCircleCurve Then
                                                Dim geoint3 As GeometryIntent = oDrawingSht.CreateGeometryIntent(oDrawingCurve)
                                                oDrawingSht.DrawingDimensions.GeneralDimensions.AddDiameter(g_inventorApplication.TransientGeometry.CreatePoint2d(oDrawingCurve.CenterPoint.X - 1, (lefttop.StartPoint.Y + lefttop.EndPoint.Y - 2) / 2), geoint3)
                                            End If
                                        Catch ex As Exception

                                        End Try
                                    Next

                                    oDrawingView.Position.X = 21

                                Next
                                Try
                                    ' Part drawings are made after the sheet. A failure there does
                                    ' not cancel the segment.
                                    CreatesubDraw(AddNewAss)
                                Catch ex As Exception

                                End Try
                            Catch ex As Exception
                                MsgBox(oASD.AttributeSets.Item("水平排分割视图").Item(k).Name & "出图错误：" & ex.Message)
                            End Try
                        End If
                    Catch ex As Exception

                    End Try
                Next
                ' Segment sheets are added after the template's own sheet, so sheet 1 is the
                ' template sheet. Dropping it leaves the first segment sheet active; without a
                ' segment sheet it stays.
                If newdrawingDocument.Sheets.Count > 1 Then
                    newdrawingDocument.Sheets.Item(1).Delete(False)
                    newdrawingDocument.Sheets.Item(1).Activate()
                End If
            End If
            ' Also reached when the user answers No to the confirmation, so the form closes
            ' without output in that case too.
            g_inventorApplication.SilentOperation = False
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Creates a drawing for every single-body part referenced by the assembly by copying a fixed
    ''' template next to it. A multi-body source part is skipped by the body-count test. Errors are
    ''' swallowed per part, so one bad part does not stop the rest.
    ''' </summary>
    Sub CreatesubDraw(oASDoc As AssemblyDocument)
        For Each oRefDoc As Inventor.Document In oASDoc.ReferencedDocuments
            Try
                If oRefDoc.DocumentType = DocumentTypeEnum.kPartDocumentObject Then
                    Dim oPDoc As PartDocument = oRefDoc
                    If oPDoc.ComponentDefinition.SurfaceBodies.Count = 1 Then
                        Dim strppath As String = oPDoc.FullFileName
                        Dim tpath As String = "D:\BELRIZO-File\Inventor\files\Template\TP_I.idw"
                        Dim oAutoDrawing As New AutoDrawing
                        ' The last four characters are cut from the path, e.g. C:\w\FrameB1.ipt
                        ' gives C:\w\FrameB1.idw. Any existing drawing of that name is overwritten
                        ' by the copy.
                        FileCopy(tpath, Microsoft.VisualBasic.Left(strppath, Len(strppath) - 4) & ".idw")
                        Dim oDrawingDoc As DrawingDocument = g_inventorApplication.Documents.Open(Microsoft.VisualBasic.Left(strppath, Len(strppath) - 4) & ".idw", True)
                        Try
                            ' With one reference, that reference is repointed to the part.
                            ' Otherwise the reference used by the first view of sheet 1 is looked
                            ' up by file name and repointed. A failed lookup leaves the template's
                            ' model in place.
                            If oDrawingDoc.ReferencedDocumentDescriptors.Count = 1 Then
                                oDrawingDoc.ReferencedDocumentDescriptors(1).ReferencedFileDescriptor.ReplaceReference(strppath)
                            Else
                                Try
                                    oDrawingDoc.ReferencedDocumentDescriptors(oDrawingDoc.Sheets(1).DrawingViews(1).ReferencedDocumentDescriptor.ReferencedDocument.FullFileName).ReferencedFileDescriptor.ReplaceReference(strppath)
                                Catch ex As Exception

                                End Try
                            End If
                            oDrawingDoc.Update()
                        Catch ex As Exception

                        End Try
                        Try
                            oAutoDrawing.RepairDrawing(oDrawingDoc)
                        Catch ex As Exception

                        End Try
                        ' Save2(True) also saves dependent documents before the drawing is closed.
                        oDrawingDoc.Save2(True)
                        oDrawingDoc.Close(True)
                    End If
                End If
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Shows only the bodies listed in the selected row's body column and hides the rest. The same
    ''' "+name+" / "+name" test as Button1 is used. Only the first selected cell's row counts.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim oADoc As PartDocument
        oADoc = g_inventorApplication.ActiveDocument
        Dim oASD As PartComponentDefinition
        oASD = oADoc.ComponentDefinition
        If DataGridView2.SelectedCells.Count > 0 Then
            Dim squadname As String
            squadname = DataGridView2.Rows(DataGridView2.SelectedCells(0).RowIndex).Cells(Baohanshiti.Index).Value
            Dim showBody As SurfaceBody
            For Each showBody In oASD.SurfaceBodies
                Try
                    If squadname.Contains("+" & showBody.Name & "+") Or squadname.EndsWith("+" & showBody.Name) Then
                        showBody.Visible = True
                    Else
                        showBody.Visible = False
                    End If
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs when the form opens. It rebuilds the segment attributes, the grid and the per-segment
    ''' sketches from scratch. All changes sit in one transaction, which is ended on both the normal
    ''' and the cancelled path.
    ''' </summary>
    Private Sub Draw4Bars_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' baxkuan is the window width; Xmin and Xnext bound the current window. Xmax is the
        ' farthest right edge of any body taken so far and is never reset between windows.
        Dim baxkuan As Double
        baxkuan = 420
        Dim Xmin As Double
        Xmin = 0
        Dim Xmax As Double
        Xmax = 0
        Dim Xnext As Double
        Xnext = baxkuan

        Dim oADoc As PartDocument
        oADoc = g_inventorApplication.ActiveDocument
        Dim oASD As PartComponentDefinition
        oASD = oADoc.ComponentDefinition

        Dim tran As Transaction = g_inventorApplication.TransactionManager.StartTransaction(oADoc, "分割视图")
        Dim oSourceSketch As PlanarSketch
        oSourceSketch = oASD.Sketches.Item("水平排")
        Dim oDestinationSketch As PlanarSketch
        Dim oSurfaceBody As SurfaceBody
        ' Every body is made visible first, because hiding a body is how the loop marks it as
        ' taken. Visible bodies are the ones still unassigned.
        For Each oSurfaceBody In oASD.SurfaceBodies
            oSurfaceBody.Visible = True
        Next
        g_inventorApplication.ActiveView.Update()
        Dim sht_max As Double
        sht_max = oASD.RangeBox.MaxPoint.X
        Dim elesketch As Sketch
        For Each elesketch In oASD.Sketches
            ' Sketches starting with "Out" are the per-segment copies from a previous run. They
            ' are removed before new ones are made under the same names.
            If elesketch.Name.StartsWith("Out") Then
                elesketch.Delete()
            End If
        Next
        Dim previousMax As Double
        previousMax = 0
        ' Add throws when the set already exists. The old set is then deleted and recreated, so
        ' stale segments never survive.
        Try
            oASD.AttributeSets.Add("水平排分割视图")
        Catch ex As Exception
            oASD.AttributeSets.Item("水平排分割视图").Delete()
            oASD.AttributeSets.Add("水平排分割视图")
        End Try
        DataGridView2.Rows.Clear()
        While Xmin < sht_max
            Dim Selement As ObjectCollection
            Selement = g_inventorApplication.TransientObjects.CreateObjectCollection

            Dim sketchBlock As SketchBlock
            Dim FenGeplace As String
            FenGeplace = "Out"

            For Each sketchBlock In oSourceSketch.SketchBlocks
                ' A block starting inside the window but reaching past its right edge pulls Xnext
                ' back to the block's start. For example, with Xnext = 420, a block at 380 whose
                ' width parameter is 60 ends at 440, so Xnext becomes 380. Later blocks are tested
                ' against the reduced Xnext.
                If sketchBlock.Position.X < Xnext + 0.01 And sketchBlock.Position.X >= Xmin - 0.01 Then
                    If (sketchBlock.Position.X + oASD.Parameters(Split(sketchBlock.Name, ":")(0) & "_柜宽").Value) > Xnext - 0.01 Then
                        Xnext = sketchBlock.Position.X
                    End If

                End If
            Next

            Dim addbodys As ObjectCollection
            addbodys = g_inventorApplication.TransientObjects.CreateObjectCollection
            For Each oSurfaceBody In oASD.SurfaceBodies
                If oSurfaceBody.Visible = True Then
                    ' Only still-visible bodies ending left of Xnext are taken and then hidden, so
                    ' each body joins at most one segment.
                    If oSurfaceBody.RangeBox.MaxPoint.X < Xnext Then
                        addbodys.Add(oSurfaceBody)
                        oSurfaceBody.Visible = False
                        If oSurfaceBody.RangeBox.MaxPoint.X > Xmax Then
                            Xmax = oSurfaceBody.RangeBox.MaxPoint.X
                        End If
                    End If
                End If
            Next
            For Each sketchBlock In oSourceSketch.SketchBlocks
                ' Blocks from Xmin up to the farthest body edge form the segment. Their definition
                ' names build the segment name, e.g. "Out_A_B".
                If sketchBlock.Position.X < Xmax + 0.01 And sketchBlock.Position.X >= Xmin - 0.01 Then
                    FenGeplace = FenGeplace & "_" & sketchBlock.Definition.Name
                    Selement.Add(sketchBlock)
                End If
            Next

            ' An unchanged Xmax means no body reached farther than before. On Yes the width
            ' becomes 500 and the window is recomputed without recording a segment. On No the
            ' transaction ends and loading stops.
            If Xmax = previousMax Then
                If MsgBox("4米2不够，是否加长范围", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    baxkuan = 500
                    GoTo FINDXNEXT
                Else
                    tran.End()
                    Exit Sub
                End If
            Else
                baxkuan = 420
            End If

            previousMax = Xmax

            ' squadname lists the taken bodies as "BD+name1+name2". This is the form that Button1
            ' and Button2 parse.
            If addbodys.Count > 0 Then
                Dim squadname As String
                squadname = "BD"
                For Each oSurfaceBody In addbodys
                    squadname = squadname & "+" & oSurfaceBody.Name
                Next
                ' The attribute name is the segment name and its value the body list. Two segments
                ' with the same block names would collide here and stop the load.
                oASD.AttributeSets.Item("水平排分割视图").Add(FenGeplace, ValueTypeEnum.kStringType, squadname)
                Dim addrow As Integer
                addrow = DataGridView2.Rows.Add
                DataGridView2.Rows(addrow).Cells(Shitumingcheng.Index).Value = FenGeplace
                DataGridView2.Rows(addrow).Cells(Baohanshiti.Index).Value = squadname
                ' Each segment gets its own sketch on the layout sketch's plane, holding copies of
                ' the segment's blocks. Button1 finds it later by the attribute name.
                oDestinationSketch = oASD.Sketches.Add(oSourceSketch.PlanarEntity, False)
                Dim addnum As Integer
                For addnum = 1 To Selement.Count
                    Dim nameAd As SketchBlock
                    nameAd = oDestinationSketch.SketchBlocks.AddByDefinition(Selement(addnum).Definition, Selement(addnum).Position)
                Next
                Try
                    oDestinationSketch.Name = FenGeplace
                Catch ex As Exception

                End Try
                Dim ofeature As SplitFeature
                Dim datum As Point2d
                ' A split feature belongs to this segment when the point 0.1 above its minimum
                ' corner in Y and Z lies inside a taken body's range box. A marker block is then
                ' placed 20 below that corner in sketch space.
                For Each ofeature In oADoc.ComponentDefinition.Features.SplitFeatures
                    Dim pt1 As Point
                    pt1 = ofeature.RangeBox.MinPoint
                    Dim pt2 As Point
                    pt2 = g_inventorApplication.TransientGeometry.CreatePoint(pt1.X, pt1.Y + 0.1, pt1.Z + 0.1)
                    For Each oSurfaceBody In addbodys
                        If oSurfaceBody.RangeBox.Contains(pt2) Then
                            datum = oDestinationSketch.ModelToSketchSpace(pt1)
                            datum.Y = datum.Y - 20
                            Try
                                oDestinationSketch.SketchBlocks.AddByDefinition(oADoc.ComponentDefinition.SketchBlockDefinitions("ABC搭接"), datum)
                            Catch ex As Exception
                                ' The marker definition is created on first need by copying the
                                ' base definition and renaming its thickness and width parameters.
                                ' A failure here escapes the handler.
                                Dim refBlockDef As SketchBlockDefinition = oADoc.ComponentDefinition.SketchBlockDefinitions("搭接")
                                Dim newBlockDef As SketchBlockDefinition
                                newBlockDef = refBlockDef.CopyTo(oADoc, False)
                                newBlockDef.Name = "ABC搭接"
                                Dim dimIndex As Integer
                                For dimIndex = 1 To newBlockDef.DimensionConstraints.Count
                                    If refBlockDef.DimensionConstraints.Item(dimIndex).Parameter.Name = "厚度" Then
                                        newBlockDef.DimensionConstraints.Item(dimIndex).Parameter.Name = "ABC厚度"
                                    ElseIf refBlockDef.DimensionConstraints.Item(dimIndex).Parameter.Name = "宽度" Then
                                        newBlockDef.DimensionConstraints.Item(dimIndex).Parameter.Name = "ABC宽度"
                                    End If
                                Next
                                ' The renamed parameters take the split feature's extents in Y and
                                ' Z. They are set only when the definition is first created.
                                oADoc.ComponentDefinition.Parameters.Item("ABC厚度").Value = ofeature.RangeBox.MaxPoint.Y - ofeature.RangeBox.MinPoint.Y
                                oADoc.ComponentDefinition.Parameters.Item("ABC宽度").Value = ofeature.RangeBox.MaxPoint.Z - ofeature.RangeBox.MinPoint.Z
                                oDestinationSketch.SketchBlocks.AddByDefinition(newBlockDef, datum)
                            End Try
                        End If
                    Next
                Next
            End If
FINDXNEXT:
            ' The next window starts at the old Xnext. It moves left to the minimum X of any body
            ' still visible, so bodies left behind get picked up next time.
            Xmin = Xnext
            For Each oSurfaceBody In oASD.SurfaceBodies
                If oSurfaceBody.Visible = True Then
                    If oSurfaceBody.RangeBox.MinPoint.X < Xmin Then
                        Xmin = oSurfaceBody.RangeBox.MinPoint.X
                    End If
                End If
            Next

            For Each sketchBlock In oSourceSketch.SketchBlocks
                ' A block straddling the new start pulls Xmin back to that block's start. For
                ' example, with Xmin = 375, a block at 350 of width 40 gives Xmin = 350 and then
                ' Xnext = 770.
                If sketchBlock.Position.X < Xmin + 0.01 And (sketchBlock.Position.X + oASD.Parameters(Split(sketchBlock.Name, ":")(0) & "_柜宽").Value > Xmin - 0.01) Then
                    Xmin = sketchBlock.Position.X
                End If
            Next
            Xnext = Xmin + baxkuan
        End While
        ' Ending the transaction groups all of Load's model changes under one undo entry.
        tran.End()
    End Sub
End Class
