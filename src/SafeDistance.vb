' Measures the minimum clearance between groups of components in the active assembly when the form
' loads, and shows the results three ways. The load handler sorts occurrences into five groups by
' appearance name and measures every pair of groups. For each pair it keeps the smallest distance,
' its two end points and the two closest objects in five parallel lists indexed by pair. Those
' lists drive green lines and labels drawn as client graphics named 安全距离, a four-row grid, and one
' coloured highlight set per pair held in oHL. The closing handler removes the graphics and
' highlight sets, so both handlers should run with the same assembly active.
Imports Inventor
Public Class SafeDistance
    ''' <summary>
    ''' Holds one highlight set for each measured pair. The sets are created in the load handler and
    ''' deleted when the form closes.
    ''' </summary>
    Private oHL As New List(Of HighlightSet)  '存放要置亮的对象
    Private Sub SafeDistance_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The active document is cast to an assembly, so the handler assumes an assembly is
        ' active.
        Dim DataBC As AssemblyDocument = g_inventorApplication.ActiveDocument
        ' The five output lists are parallel: entry k of each describes the k-th group pair, in
        ' the order the m/n loops visit the pairs.
        Dim outD1 As New List(Of Point)
        Dim outD2 As New List(Of Point)
        Dim PartList1 As New List(Of Object)
        Dim PartList2 As New List(Of Object)
        Dim outDistance As New List(Of Double)
        Dim oList As New List(Of ObjectCollection)
        ' Groups 1 to 4 collect occurrences by appearance, and group 5 holds at most one
        ' sub-assembly occurrence.
        Dim oColl1 As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection()
        Dim oColl2 As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection()
        Dim oColl3 As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection()
        Dim oColl4 As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection()
        Dim oColl5 As ObjectCollection = g_inventorApplication.TransientObjects.CreateObjectCollection()

        Dim FlagFound As Boolean = False
        For Each oCompOcc As ComponentOccurrence In DataBC.ComponentDefinition.Occurrences
            ' Occurrences with no bodies are skipped, but if reading the bodies throws, the
            ' occurrence still goes on to grouping.
            Try
                If oCompOcc.Definition.SurfaceBodies.Count = 0 Then
                    Continue For
                End If
            Catch ex As Exception

            End Try
            ' Any error reading the appearance leaves the occurrence out of every group.
            Try
                ' Matching is by prefix of the appearance display name, tested in this order, so
                ' an occurrence lands in the first group whose prefixes match.
                If oCompOcc.Appearance.DisplayName.StartsWith("221,221,13") Or oCompOcc.Appearance.DisplayName.StartsWith("平滑 - 黄色") Then
                    oColl1.Add(oCompOcc)
                ElseIf oCompOcc.Appearance.DisplayName.StartsWith("13,157,13") Or oCompOcc.Appearance.DisplayName.StartsWith("平滑 - 深海绿色") Then
                    oColl2.Add(oCompOcc)
                ElseIf oCompOcc.Appearance.DisplayName.StartsWith("178,0,0") Or oCompOcc.Appearance.DisplayName.StartsWith("平滑 - 红色") Then
                    oColl3.Add(oCompOcc)
                ElseIf oCompOcc.Appearance.DisplayName.StartsWith("48,135,227") Or oCompOcc.Appearance.DisplayName.StartsWith("蓝色 - 墙漆 - 有光泽") Or oCompOcc.Appearance.DisplayName.StartsWith("青绿色") Then
                    oColl4.Add(oCompOcc)
                ElseIf oCompOcc.DefinitionDocumentType = DocumentTypeEnum.kAssemblyDocumentObject Then
                    ' FlagFound keeps just the first such assembly occurrence and ignores later
                    ' ones.
                    If FlagFound = False Then
                        oColl5.Add(oCompOcc)
                        FlagFound = True
                    End If
                End If
            Catch ex As Exception
            End Try
        Next
        ' The order of these adds fixes the group indices 0 to 4 used by the pair loops and the
        ' grid.
        oList.Add(oColl1)
        oList.Add(oColl2)
        oList.Add(oColl3)
        oList.Add(oColl4)
        oList.Add(oColl5)

        ' 999.9 marks "no distance found", and later steps compare against this exact value.
        Dim Dis0 As Double = 999.9   '默认的距离值。
        Dim Dis As Object = Nothing      '距离反馈值，这是一个包含6个数据类型的对象。
        Dim Pt1 As Point, Pt2 As Point
        Dim oPart1 As Object = Nothing
        Dim oPart2 As Object = Nothing
        Dim tempdis As Double = 999.9
        ' Each unordered pair of groups is visited once, giving ten pairs stored as index 0 for
        ' (0,1), 1 for (0,2), 2 for (0,3), 3 for (0,4), 4 for (1,2), 5 for (1,3), 6 for (1,4), 7
        ' for (2,3), 8 for (2,4) and 9 for (3,4).
        For m As Integer = 0 To oList.Count - 2
            For n As Integer = m + 1 To oList.Count - 1
                ' Pt1 and Pt2 are not reset per pair, so a pair with an empty group keeps the
                ' previous pair's points and is kept off the drawing only by its 999.9 distance.
                Dis0 = 999.9
                Dis = Nothing
                Try
                    oPart1 = Nothing
                    oPart2 = Nothing
                    tempdis = 999.9
                    If oList(m).Count > 0 And oList(n).Count > 0 Then

                        ' ObjectCollection is indexed from 1, hence the loop bounds.
                        For iList1 As Integer = 1 To oList(m).Count
                            For iList2 As Integer = 1 To oList(n).Count
                                ' The call that passes Dis fills it with extra result data read
                                ' below. If that call throws, the measurement is repeated without
                                ' Dis and Dis is cleared, so only the occurrences are recorded,
                                ' with no end points.
                                Try
                                    Dis0 = g_inventorApplication.MeasureTools.GetMinimumDistance(oList.Item(m).Item(iList1), oList.Item(n).Item(iList2), InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference, Dis)
                                Catch ex As Exception
                                    Dis0 = g_inventorApplication.MeasureTools.GetMinimumDistance(oList.Item(m).Item(iList1), oList.Item(n).Item(iList2), InferredTypeEnum.kNoInference, InferredTypeEnum.kNoInference)
                                    Dis = Nothing
                                End Try

                                ' Keeps the smallest distance over all member pairs; for example,
                                ' measurements of 3.2 then 1.5 leave tempdis at 1.5 with the
                                ' points and objects from the 1.5 measurement.
                                If Dis0 < tempdis Then
                                    ' Without Dis there are no end points, so this pair gets a
                                    ' grid value but no line.
                                    If Dis Is Nothing Then
                                        tempdis = Dis0
                                        Pt1 = Nothing
                                        Pt2 = Nothing
                                        oPart1 = oList(m)(iList1)
                                        oPart2 = oList(n)(iList2)
                                    Else
                                        ' A true first item of Dis is treated as touching:
                                        ' distance 0 is recorded with the two occurrences and the
                                        ' search for this pair stops.
                                        If Dis.item(1) Then '等于0的情况
                                            tempdis = 0
                                            Pt1 = Nothing
                                            Pt2 = Nothing
                                            oPart1 = oList(m)(iList1)
                                            oPart2 = oList(n)(iList2)
                                            ' Jumps past both inner loops straight to recording,
                                            ' since nothing can beat zero.
                                            GoTo PairDone
                                        Else  '不等于0
                                            tempdis = Dis0
                                            ' Items 2 and 3 supply the end points, and items 4 and
                                            ' 5 replace the occurrences as the objects highlighted
                                            ' later.
                                            Pt1 = Dis.item(2)
                                            Pt2 = Dis.item(3)
                                            oPart1 = Dis.item(4)
                                            oPart2 = Dis.item(5)
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If
                Catch ex As Exception
                    ' After an error, control still falls through to recording whatever was found
                    ' so far, so the lists stay aligned.
                    MsgBox("检查错误：" & ex.Message)
                End Try
PairDone:
                ' Exactly one entry per pair is appended on every path, which keeps the five lists
                ' the same length (ten).
                outD1.Add(Pt1)
                outD2.Add(Pt2)
                PartList1.Add(oPart1)
                PartList2.Add(oPart2)
                outDistance.Add(tempdis)

            Next
        Next
        '画图表达
        '先删除上一次的文件
        Try
            ' Item(Count) is re-read on each pass, so data sets are removed from the end for Count
            ' passes; failures are ignored.
            If DataBC.GraphicsDataSetsCollection.Count > 0 Then
                For a As Integer = 0 To DataBC.GraphicsDataSetsCollection.Count - 1
                    DataBC.GraphicsDataSetsCollection.Item(DataBC.GraphicsDataSetsCollection.Count).Delete()
                Next
            End If
        Catch ex As Exception
        End Try
        ' This data set holds the coordinate and colour sets for every line drawn below.
        Dim oGdss As GraphicsDataSets = DataBC.GraphicsDataSetsCollection.Add("安全距离")
        Try
            ' Removes earlier client graphics under the same name; a missing name throws and is
            ' ignored.
            If DataBC.ComponentDefinition.ClientGraphicsCollection.Count > 0 Then
                DataBC.ComponentDefinition.ClientGraphicsCollection.Item("安全距离").Delete()
                For m As Integer = 0 To DataBC.ComponentDefinition.ClientGraphicsCollection.Count - 1
                    DataBC.ComponentDefinition.ClientGraphicsCollection.Item("安全距离").Delete()
                Next
            End If
        Catch ex As Exception

        End Try
        ' All lines and labels hang off this one named ClientGraphics, so the closing handler can
        ' delete them by name.
        Dim oClient As ClientGraphics = DataBC.ComponentDefinition.ClientGraphicsCollection.Add("安全距离")

        For iLines As Integer = 0 To outD1.Count - 1
            Try
                ' Only pairs with end points and a real distance are drawn, so touching pairs (Pt1
                ' is Nothing) and pairs left at 999.9 get no line.
                If outD1(iLines) IsNot Nothing And outDistance(iLines) <> 999.9 Then
                    ' The id iLines+1 gives each pair its own coordinate set and colour set within
                    ' oGdss.
                    Dim oCrv As GraphicsCoordinateSet = oGdss.CreateCoordinateSet(iLines + 1)
                    ' The six values are x, y, z of the first end point followed by those of the
                    ' second, forming one two-point line strip.
                    Dim oCoords(5) As Double
                    oCoords(0) = outD1(iLines).X
                    oCoords(1) = outD1(iLines).Y
                    oCoords(2) = outD1(iLines).Z
                    oCoords(3) = outD2(iLines).X
                    oCoords(4) = outD2(iLines).Y
                    oCoords(5) = outD2(iLines).Z
                    oCrv.PutCoordinates(oCoords)

                    Dim oNode As GraphicsNode
                    oNode = oClient.AddNode(1)
                    Dim oLines As LineStripGraphics
                    oLines = oNode.AddLineStripGraphics
                    oLines.CoordinateSet = oCrv

                    oLines.BurnThrough = True
                    Dim oColorSet1 As GraphicsColorSet
                    oColorSet1 = oGdss.CreateColorSet(iLines + 1)
                    oColorSet1.Add(1, 0, 255, 0)
                    oLines.ColorSet = oColorSet1
                    'highlihgt width
                    oLines.LineWeight = 200
                    oLines.BurnThrough = True

                    ' The label is anchored at the midpoint; for example, ends at (0,0,0) and
                    ' (2,4,6) give (1,2,3).
                    Dim oPt1 As Point = g_inventorApplication.TransientGeometry.CreatePoint((outD1(iLines).X + outD2(iLines).X) / 2, (outD1(iLines).Y + outD2(iLines).Y) / 2, (outD1(iLines).Z + outD2(iLines).Z) / 2)
                    Dim ctextoNode As GraphicsNode = oClient.AddNode(4)
                    Dim oTextG As TextGraphics = ctextoNode.AddTextGraphics
                    ' The distance is rounded to three places, then multiplied by 10, so 1.2345
                    ' becomes 1.235 and then 12.35; the grid uses the same scaling.
                    oTextG.Text = Math.Round(outDistance(iLines), 3) * 10
                    oTextG.Anchor = oPt1
                    oTextG.Bold = True
                    oTextG.Font = "Arial"
                    oTextG.FontSize = 20
                    oTextG.HorizontalAlignment = HorizontalTextAlignmentEnum.kAlignTextRight
                    oTextG.Italic = True
                    oTextG.PutTextColor(0, 255, 0)
                    oTextG.VerticalAlignment = VerticalTextAlignmentEnum.kAlignTextLower
                End If
            Catch ex As Exception
                MsgBox("标注错误：" & ex.Message)
            End Try
        Next
        g_inventorApplication.ActiveView.Update()
        '输出到列表框
        Dim TempColor As New List(Of Inventor.Color)
        ' Ten colours, one per pair index, are used by the highlight sets below.
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(1, 255, 1, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(255, 1, 1, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(1, 1, 255, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(100, 100, 1, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(1, 100, 100, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(100, 1, 100, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(1, 50, 50, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(50, 1, 50, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(50, 50, 1, 1))
        TempColor.Add(g_inventorApplication.TransientObjects.CreateColor(50, 50, 50, 1))
        ' Rows are groups 0 to 3 and cells 1 to 5 are groups 0 to 4, each cell showing the pair
        ' index for its row and column group. The diagonal shows a dash, and group 4 has a column
        ' but no row.
        Dim itemno As Integer = DataGridView2.Rows.Add
        DataGridView2.Rows(itemno).Cells(0).Value = "A" '相序
        DataGridView2.Rows(itemno).Cells(1).Value = "-"
        ' Group 0's row reads pairs 0 to 3, its distances to groups 1 to 4.
        DataGridView2.Rows(itemno).Cells(2).Value = Math.Round(outDistance(0), 3) * 10
        DataGridView2.Rows(itemno).Cells(3).Value = Math.Round(outDistance(1), 3) * 10
        DataGridView2.Rows(itemno).Cells(4).Value = Math.Round(outDistance(2), 3) * 10
        DataGridView2.Rows(itemno).Cells(5).Value = Math.Round(outDistance(3), 3) * 10
        itemno = DataGridView2.Rows.Add
        DataGridView2.Rows(itemno).Cells(0).Value = "B"
        ' Cell 1 repeats pair 0, so the table mirrors across the diagonal.
        DataGridView2.Rows(itemno).Cells(1).Value = Math.Round(outDistance(0), 3) * 10
        DataGridView2.Rows(itemno).Cells(2).Value = "-"
        DataGridView2.Rows(itemno).Cells(3).Value = Math.Round(outDistance(4), 3) * 10
        DataGridView2.Rows(itemno).Cells(4).Value = Math.Round(outDistance(5), 3) * 10
        DataGridView2.Rows(itemno).Cells(5).Value = Math.Round(outDistance(6), 3) * 10
        itemno = DataGridView2.Rows.Add
        DataGridView2.Rows(itemno).Cells(0).Value = "C"
        DataGridView2.Rows(itemno).Cells(1).Value = Math.Round(outDistance(1), 3) * 10
        DataGridView2.Rows(itemno).Cells(2).Value = Math.Round(outDistance(4), 3) * 10
        DataGridView2.Rows(itemno).Cells(3).Value = "-"
        DataGridView2.Rows(itemno).Cells(4).Value = Math.Round(outDistance(7), 3) * 10
        DataGridView2.Rows(itemno).Cells(5).Value = Math.Round(outDistance(8), 3) * 10
        itemno = DataGridView2.Rows.Add
        DataGridView2.Rows(itemno).Cells(0).Value = "N"
        DataGridView2.Rows(itemno).Cells(1).Value = Math.Round(outDistance(2), 3) * 10
        DataGridView2.Rows(itemno).Cells(2).Value = Math.Round(outDistance(5), 3) * 10
        ' Cell 3 here is pair 7, groups 2 and 3.
        DataGridView2.Rows(itemno).Cells(3).Value = Math.Round(outDistance(7), 3) * 10
        DataGridView2.Rows(itemno).Cells(4).Value = "-"
        DataGridView2.Rows(itemno).Cells(5).Value = Math.Round(outDistance(9), 3) * 10
        ' Any scaled value under 14 turns its cell red; dash cells fail CDbl and the error is
        ' ignored.
        For a As Integer = 0 To DataGridView2.RowCount - 1
            For b As Integer = 1 To 5
                Try
                    If CDbl(DataGridView2.Rows(a).Cells(b).Value) < 14 Then
                        DataGridView2.Rows(a).Cells(b).Style.BackColor = System.Drawing.Color.Red
                    End If
                Catch ex As Exception

                End Try

                Try
                    ' A pair left at the 999.9 default scales to 9999 and is shown as a dash. This
                    ' runs after the colour test, which 9999 never meets.
                    If CDbl(DataGridView2.Rows(a).Cells(b).Value) = 9999 Then
                        DataGridView2.Rows(a).Cells(b).Value = "-"
                    End If
                Catch ex As Exception

                End Try
            Next
        Next
        ' One highlight set is built per pair using colour iHi. Any failure skips that set, so oHL
        ' may hold fewer than ten.
        For iHi As Integer = 0 To outD1.Count - 1
            Try
                Dim oHighlightSet As HighlightSet =
                   DataBC.CreateHighlightSet
                oHighlightSet.Color = TempColor(iHi)
                oHighlightSet.AddItem(PartList1(iHi))
                oHighlightSet.AddItem(PartList2(iHi))
                'Add it to our collection of HighlightSets
                oHL.Add(oHighlightSet)
            Catch ex As Exception

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which removes what the load handler drew.
    ''' </summary>
    Private Sub btnOK_Click(sender As Object, e As EventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Removes the data set and client graphics named 安全距离 and the highlight sets that were added on
    ''' load, then refreshes the view so they disappear.
    ''' </summary>
    Private Sub SafeDistance_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Works on whichever assembly is active at closing time.
        Dim oAS As AssemblyDocument = g_inventorApplication.ActiveDocument
        '删除掉特征符号
        Try
            If oAS.GraphicsDataSetsCollection.Count > 0 Then

                ' A missing name throws and is ignored.
                oAS.GraphicsDataSetsCollection.Item("安全距离").Delete()
            End If
        Catch ex As Exception

        End Try
        '删掉绑线。
        Try
            oAS.ComponentDefinition.ClientGraphicsCollection.Item("安全距离").Delete()
        Catch ex As Exception

        End Try
        ' Each stored highlight set is deleted, though oHL itself is not cleared.
        For Each oHighlightSet As HighlightSet In oHL
            oHighlightSet.Delete()
        Next
        g_inventorApplication.ActiveView.Update()
        oAS = Nothing
    End Sub
End Class
