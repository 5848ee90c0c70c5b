' Lists each drawing view on the active sheet as a row in DataGridView2 and draws a rectangular
' frame around it as temporary client graphics, keeping the grid and the sheet linked. Load fills
' the grid from the views, builds one graphics node per row under "视图比例", and starts interaction
' events. Editing a cell redraws that row's frame. Picking a frame or clicking a row selects the
' matching item on the other side, by comparing the node's DisplayName with the shitumingcheng
' column. The grid holds API values multiplied by 10 and rounded up, and every conversion back to
' sheet coordinates divides by 10.
Imports Inventor
Public Class SetDrawingViews
    ''' <summary>
    ''' Stays False while Load writes the grid, so CellValueChanged ignores those writes; without it
    ''' each cell filled on load would trigger a redraw from a half-filled row.
    ''' </summary>
    Dim isLoaded As Boolean = False
    ''' <summary>
    ''' Kept at form level so Closed can stop the same interaction events that Load started.
    ''' </summary>
    Dim oIE As InteractionEvents
    ''' <summary>
    ''' Declared WithEvents so oSelEvents_OnSelect is wired; it is assigned from oIE at the end of
    ''' Load.
    ''' </summary>
    Private WithEvents oSelEvents As SelectEvents
    ''' <summary>
    ''' Captured once in Load and reused by the two selection handlers, while the other handlers
    ''' read the active document again.
    ''' </summary>
    Dim oDrwDoc As DrawingDocument

    ''' <summary>
    ''' Steps run in a fixed order: data sets and client graphics, then grid rows, then frames
    ''' computed from those rows, then selection events, because the frames are built from the grid
    ''' values rather than from the views directly.
    ''' </summary>
    Private Sub SetDrawingViews_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        oDrwDoc = g_inventorApplication.ActiveDocument
        Dim oSheet As Sheet = oDrwDoc.ActiveSheet
        Dim oView As DrawingView
        Dim oTG As TransientGeometry = g_inventorApplication.TransientGeometry
        '增加临时数据集，用于视图分界
        Try
            ' Removes a set left from an earlier run so the Add with the same name can succeed;
            ' the empty catch covers the case where none exists.
            oSheet.GraphicsDataSetsCollection("视图界限").Delete()
        Catch ex As Exception
        End Try
        Dim oGrDtS As GraphicsDataSets = oSheet.GraphicsDataSetsCollection.Add("视图界限")
        Dim oCLRS As GraphicsColorSet = oGrDtS.CreateColorSet(1)
        ' One color entry, ID 1, shared by every frame drawn in the loop below.
        oCLRS.Add(1, 250, 190, 0)
        Dim oClGrSs As ClientGraphicsCollection = oDrwDoc.ActiveSheet.ClientGraphicsCollection
        Try
            oClGrSs("视图比例").Delete()
        Catch ex As Exception
        End Try
        Dim oClGrS As ClientGraphics = oClGrSs.Add("视图比例")
        Dim i As Integer = 1
        Dim bh As Integer
        Dim shitubili As String = ""
        Try
            shitubili = oDrwDoc.PropertySets(4)("DrwStd").Value
        Catch ex As Exception
        End Try
        For Each oView In oSheet.DrawingViews
            Try
                bh = DataGridView2.Rows.Add
                DataGridView2.Rows(bh).Cells(shitumingcheng.Index).Value = oView.Name
                ' Scaled by 10 and rounded up, so Position.X 12.34 is stored as Ceiling(123.4) =
                ' 124.
                DataGridView2.Rows(bh).Cells(Xweizhi.Index).Value = Math.Ceiling(oView.Position.X * 10)
                DataGridView2.Rows(bh).Cells(Yweizhi.Index).Value = Math.Ceiling(oView.Position.Y * 10)
                ' Adds 6 grid units of margin, which is 0.3 on each side after dividing by 10; a
                ' width of 8.02 gives Ceiling(80.2) + 6 = 87.
                DataGridView2.Rows(bh).Cells(kuandu.Index).Value = Math.Ceiling(oView.Width * 10) + 6
                DataGridView2.Rows(bh).Cells(gaodu.Index).Value = Math.Ceiling(oView.Height * 10) + 6

            Catch ex As Exception
            End Try
        Next
        '设置graphic组
        i = 1
        For bh = 0 To DataGridView2.RowCount - 1
            Dim oCoordSet As GraphicsCoordinateSet
            oCoordSet = oGrDtS.CreateCoordinateSet(i)
            Dim oBounds As Double() = New Double(3) {}
            ' Bounds are the stored position plus or minus half the size, then divided by 10; with
            ' X 124 and width 87 the left edge is (124 − 43.5)/10 = 8.05 and the right edge is
            ' (124 + 43.5)/10 = 16.75.
            oBounds(0) = (DataGridView2.Rows(bh).Cells(Xweizhi.Index).Value - DataGridView2.Rows(bh).Cells(kuandu.Index).Value / 2) / 10
            oBounds(1) = (DataGridView2.Rows(bh).Cells(Yweizhi.Index).Value - DataGridView2.Rows(bh).Cells(gaodu.Index).Value / 2) / 10
            oBounds(2) = (DataGridView2.Rows(bh).Cells(Xweizhi.Index).Value + DataGridView2.Rows(bh).Cells(kuandu.Index).Value / 2) / 10
            oBounds(3) = (DataGridView2.Rows(bh).Cells(Yweizhi.Index).Value + DataGridView2.Rows(bh).Cells(gaodu.Index).Value / 2) / 10
            ' Eight points that LineGraphics reads in pairs as four separate segments (bottom,
            ' left, right, top edges), all with Z = 0 on the flat sheet.
            Dim MeshCoords(8 * 3 - 1) As Double
            MeshCoords(0) = oBounds(0)
            MeshCoords(1) = oBounds(1)
            MeshCoords(2) = 0
            MeshCoords(3) = oBounds(2)
            MeshCoords(4) = oBounds(1)
            MeshCoords(5) = 0
            MeshCoords(6) = oBounds(0)
            MeshCoords(7) = oBounds(1)
            MeshCoords(8) = 0
            MeshCoords(9) = oBounds(0)
            MeshCoords(10) = oBounds(3)
            MeshCoords(11) = 0

            MeshCoords(12) = oBounds(2)
            MeshCoords(13) = oBounds(1)
            MeshCoords(14) = 0
            MeshCoords(15) = oBounds(2)
            MeshCoords(16) = oBounds(3)
            MeshCoords(17) = 0

            MeshCoords(18) = oBounds(0)
            MeshCoords(19) = oBounds(3)
            MeshCoords(20) = 0
            MeshCoords(21) = oBounds(2)
            MeshCoords(22) = oBounds(3)
            MeshCoords(23) = 0

            oCoordSet.PutCoordinates((MeshCoords))
            ' The node ID and the coordinate set ID both come from i, starting at 1 and advancing
            ' together.
            Dim oGN As GraphicsNode = oClGrS.AddNode(i)
            ' DisplayName is the only link between a frame and its grid row, and GetGN and
            ' OnSelect both look items up by it.
            oGN.DisplayName = DataGridView2.Rows(bh).Cells(shitumingcheng.Index).Value
            Dim oCurveGraphic As LineGraphics = oGN.AddLineGraphics
            oCurveGraphic.CoordinateSet = oCoordSet
            oCurveGraphic.LineWeight = 2
            oCurveGraphic.LineScale = 2
            oCurveGraphic.ColorSet = oCLRS
            ' Lets the frames be picked on the sheet, so OnSelect can receive a GraphicsNode.
            oGN.Selectable = True
            i = i + 1
        Next
        g_inventorApplication.ActiveView.Update()
        isLoaded = True
        ' The events keep running until Closed calls Stop on oIE.
        oIE = g_inventorApplication.CommandManager.CreateInteractionEvents()
        oSelEvents = oIE.SelectEvents
        oSelEvents.SingleSelectEnabled = True
        oIE.Start()
    End Sub
    Private Sub CreateviewGN(ByRef oGN As GraphicsNode, ByVal oX As Double, ByVal oY As Double, ByVal oWid As Double, ByVal oHei As Double)
        '创建一个group
        Dim oCurveGraphic As CurveGraphics
        oCurveGraphic = oGN.AddLineGraphics
        oCurveGraphic.LineWeight = 2
        oCurveGraphic.LineScale = 2
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Builds a comma list that starts with a comma and holds five fields per row: name, X, Y,
        ' width and height, each grid value divided by 10. For example, row VIEW1 with 124, 85,
        ' 87, 60 adds "VIEW1,12.4,8.5,8.7,6,". Width and height still include the 6-unit margin
        ' added on load.
        Dim xinxi As String = ","
        For i As Integer = 0 To DataGridView2.RowCount - 1
            xinxi = xinxi & DataGridView2.Rows(i).Cells(shitumingcheng.Index).Value & "," & DataGridView2.Rows(i).Cells(Xweizhi.Index).Value / 10 & "," &
                    DataGridView2.Rows(i).Cells(Yweizhi.Index).Value / 10 & "," & DataGridView2.Rows(i).Cells(kuandu.Index).Value / 10 & "," &
                    DataGridView2.Rows(i).Cells(gaodu.Index).Value / 10 & ","
        Next
        Dim oDrwDoc As DrawingDocument = g_inventorApplication.ActiveDocument
        Try
            ' If Add throws, the catch overwrites the value of the existing "DrwStd" property
            ' instead.
            oDrwDoc.PropertySets(4).Add(xinxi, "DrwStd")
        Catch ex As Exception
            oDrwDoc.PropertySets(4)("DrwStd").Value = xinxi
        End Try
        Me.Close()
    End Sub

    Private Sub DataGridView2_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView2.CellValueChanged
        If isLoaded = True Then
            Try
            Catch ex As Exception
            End Try

            ' Redraws only the edited row's frame from its current grid values, reusing the node
            ' that carries the row's view name.
            Dim oDrwDoc As DrawingDocument = g_inventorApplication.ActiveDocument
            Dim oSheet As Sheet = oDrwDoc.ActiveSheet
            Dim iviewname As String = DataGridView2.Rows(e.RowIndex).Cells(shitumingcheng.Index).Value
            '修改graphic框
            '修改临时数据集，用于图框
            Dim oGrDtS As GraphicsDataSets = oSheet.GraphicsDataSetsCollection("视图界限")
            ' New set IDs use Count + 1, which stays above the IDs given on load and by earlier
            ' edits; superseded sets remain in the collection.
            Dim oCLRS As GraphicsColorSet = oGrDtS.CreateColorSet(oGrDtS.Count + 1)
            oCLRS.Add(1, 250, 190, 0)
            Dim oClGrS As ClientGraphics = oDrwDoc.ActiveSheet.ClientGraphicsCollection("视图比例")
            Dim bh As Integer
            bh = e.RowIndex
            Dim oCoordSet As GraphicsCoordinateSet
            oCoordSet = oGrDtS.CreateCoordinateSet(oGrDtS.Count + 1)
            Dim oBounds As Double() = New Double(3) {}
            oBounds(0) = (DataGridView2.Rows(bh).Cells(Xweizhi.Index).Value - DataGridView2.Rows(bh).Cells(kuandu.Index).Value / 2) / 10
            oBounds(1) = (DataGridView2.Rows(bh).Cells(Yweizhi.Index).Value - DataGridView2.Rows(bh).Cells(gaodu.Index).Value / 2) / 10
            oBounds(2) = (DataGridView2.Rows(bh).Cells(Xweizhi.Index).Value + DataGridView2.Rows(bh).Cells(kuandu.Index).Value / 2) / 10
            oBounds(3) = (DataGridView2.Rows(bh).Cells(Yweizhi.Index).Value + DataGridView2.Rows(bh).Cells(gaodu.Index).Value / 2) / 10
            Dim MeshCoords(8 * 3 - 1) As Double
            MeshCoords(0) = oBounds(0)
            MeshCoords(1) = oBounds(1)
            MeshCoords(2) = 0
            MeshCoords(3) = oBounds(2)
            MeshCoords(4) = oBounds(1)
            MeshCoords(5) = 0
            MeshCoords(6) = oBounds(0)
            MeshCoords(7) = oBounds(1)
            MeshCoords(8) = 0
            MeshCoords(9) = oBounds(0)
            MeshCoords(10) = oBounds(3)
            MeshCoords(11) = 0

            MeshCoords(12) = oBounds(2)
            MeshCoords(13) = oBounds(1)
            MeshCoords(14) = 0
            MeshCoords(15) = oBounds(2)
            MeshCoords(16) = oBounds(3)
            MeshCoords(17) = 0

            MeshCoords(18) = oBounds(0)
            MeshCoords(19) = oBounds(3)
            MeshCoords(20) = 0
            MeshCoords(21) = oBounds(2)
            MeshCoords(22) = oBounds(3)
            MeshCoords(23) = 0

            oCoordSet.PutCoordinates((MeshCoords))
            '标记group组
            Dim oGN As GraphicsNode = Nothing
            ' If the name cell was edited, no node matches and a new one named after the row is
            ' added; otherwise the node's old frame is cleared first.
            oGN = GetGN(oClGrS, iviewname)
            If oGN Is Nothing Then
                oGN = oClGrS.AddNode(oClGrS.Count + 1)
                oGN.DisplayName = iviewname
            Else
                Dim oCount As Integer = oGN.Count
                For i As Integer = 1 To oCount
                    Try
                        ' Always deletes the current last primitive, so oCount passes empty the
                        ' node without depending on how indices shift after each delete.
                        oGN(oGN.Count).Delete()
                    Catch ex As Exception
                    End Try
                Next
            End If
            Dim oCurveGraphic As LineGraphics = oGN.AddLineGraphics
            oCurveGraphic.CoordinateSet = oCoordSet
            oCurveGraphic.LineWeight = 2
            oCurveGraphic.LineScale = 2
            oCurveGraphic.ColorSet = oCLRS
            g_inventorApplication.ActiveView.Update()
        End If
    End Sub
    ''' <summary>
    ''' The temporary frames are removed so they do not stay on the sheet after the window closes, and
    ''' the selection started on load is stopped.
    ''' </summary>
    Private Sub SetDrawingViews_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        Dim oDrwDoc As DrawingDocument = g_inventorApplication.ActiveDocument
        Try
            oDrwDoc.ActiveSheet.GraphicsDataSetsCollection("视图界限").Delete()
        Catch ex As Exception
        End Try
        Try
            oDrwDoc.ActiveSheet.ClientGraphicsCollection("视图比例").Delete()
        Catch ex As Exception
        End Try
        Try
            ' The catch covers the case where oIE was never created because Load failed earlier.
            oIE.Stop()
        Catch ex As Exception
        End Try

        g_inventorApplication.ActiveView.Update()
    End Sub
    ''' <summary>
    ''' Linear search over the 1-based node collection that returns the first node whose DisplayName
    ''' matches, or Nothing; with duplicate view names only the first node is ever found.
    ''' </summary>
    Private Function GetGN(ByVal oCG As ClientGraphics, ByVal oGNName As String) As GraphicsNode
        Dim i As Integer
        GetGN = Nothing
        For i = 1 To oCG.Count
            If oCG(i).DisplayName = oGNName Then
                GetGN = oCG(i)
                Exit For
            End If
        Next
    End Function
    Private Sub oSelEvents_OnSelect(ByVal JustSelectedEntities As _
                                    Inventor.ObjectsEnumerator, _
                                ByVal SelectionDevice As SelectionDeviceEnum, _
                                ByVal ModelPosition As Inventor.Point, _
                                ByVal ViewPosition As Point2d, _
                                ByVal View As Inventor.View) _
                                Handles oSelEvents.OnSelect
        ' Only the first picked entity is checked; any pick that is not a frame just refreshes the
        ' view.
        If TypeOf JustSelectedEntities.Item(1) Is GraphicsNode Then
            '选择graphic框
            Dim oGN As GraphicsNode = JustSelectedEntities.Item(1)
            Try
                Dim idisplayname As String = oGN.DisplayName
                For i As Integer = 0 To DataGridView2.Rows.Count - 1
                    ' Moves the grid selection to the name cell of the first row whose view name
                    ' equals the picked frame's DisplayName.
                    If idisplayname = DataGridView2.Rows(i).Cells(shitumingcheng.Index).Value Then
                        DataGridView2.ClearSelection()
                        DataGridView2.Rows(i).Cells(shitumingcheng.Index).Selected = True
                        Exit For
                    End If
                Next
                ' Clearing first leaves the picked frame as the only item in the document's
                ' selection.
                oDrwDoc.SelectSet.Clear()
                oDrwDoc.SelectSet.Select(oGN)
            Catch ex As Exception
            End Try
        End If
        g_inventorApplication.ActiveView.Update()
    End Sub

    Private Sub DataGridView2_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView2.CellMouseClick
        Try
            ' Clicking a header gives RowIndex −1, so this lookup throws and the catch skips the
            ' selection.
            Dim idisplayname As String = DataGridView2.Rows(e.RowIndex).Cells(shitumingcheng.Index).Value
            Dim oClGrSs As ClientGraphicsCollection = oDrwDoc.ActiveSheet.ClientGraphicsCollection
            Dim oClGr As ClientGraphics = oClGrSs("视图比例")
            Dim oGN As GraphicsNode = GetGN(oClGr, idisplayname)
            oDrwDoc.SelectSet.Clear()
            ' Selects the row's frame on the sheet, the reverse of what OnSelect does for a picked
            ' frame.
            g_inventorApplication.CommandManager.DoSelect(oGN)
        Catch ex As Exception
        End Try
        g_inventorApplication.ActiveView.Update()
    End Sub

End Class
