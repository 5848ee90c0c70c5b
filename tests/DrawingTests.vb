Imports System.IO
Imports Inventor

''' <summary>创建工程图 (CreateTPDrawingCmd), 修复工程图 (RepairDraw) and 设置工程图 (SetDraw).</summary>
Public Class DrawingTests

    Private Shared Function Dimensions(sheet As Sheet) As List(Of DrawingDimension)
        ' Copies the sheet's dimensions into a list so they can be indexed and filtered.
        Return sheet.DrawingDimensions.Cast(Of DrawingDimension)().ToList()
    End Function

    ''' <summary>The rounded values of a sheet's dimensions of one kind, in the order they were added.</summary>
    Private Shared Function Values(sheet As Sheet, kind As String) As Double()
        ' Values are rounded to 3 places and kept in collection order, so the assertions also
        ' check the order the dimensions were added.
        Return Dimensions(sheet).Where(Function(d) KindOf(d) = kind).Select(Function(d) Math.Round(d.ModelValue, 3)).ToArray()
    End Function

    Private Shared Function KindOf(d As DrawingDimension) As String
        If d.Type = ObjectTypeEnum.kDiameterGeneralDimensionObject Then Return "Ø"
        Dim l = d.DimensionLine
        ' Any non-diameter dimension whose line is horizontal, with end Ys equal to 6 places,
        ' counts as "X". Every other one, not just vertical ones, counts as "Y".
        Return If(Math.Round(l.StartPoint.Y, 6) = Math.Round(l.EndPoint.Y, 6), "X", "Y")
    End Function

    <Fact>
    Public Sub CreateTPDrawing_makes_a_drawing_per_busbar_part_once()
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/Bars.iam")
                       host.Click("CreateTPDrawingCmd")
                       ' The T bar's template is missing, so only BarI and BarL get drawings,
                       ' which is where the count of 2 comes from. The bolt is not a busbar and
                       ' gets none.
                       Assert.Equal({"未找到模板D:\BELRIZO-File\Inventor\files\Template\TP_T.idw", "创建完成2张工程图"}, host.Dialogs.Messages)
                       Assert.False(File.Exists("D:\Work\BarT.idw"))
                       Assert.False(File.Exists("D:\Work\Bolt.idw"))

                       Dim drw As DrawingDocument = host.App.Documents.Open("D:\Work\BarI.idw")
                       Assert.Equal("D:\Work\BarI.ipt", drw.ReferencedDocumentDescriptors(1).FullDocumentName)
                       ' The drawing's Part Number is the part's file name without its extension.
                       Assert.Equal("BarI", drw.PropertySets("Design Tracking Properties")("Part Number").Value)
                       Dim sheet = drw.Sheets(1)
                       Assert.Equal(2, sheet.Centermarks.Count)
                       Assert.Equal({1.1}, Values(sheet, "Ø"))
                       ' The hole gets one 1.1 cm diameter. Its X dimensions are 2.5 and 25.0.
                       Assert.Equal({2.5, 25.0}, Values(sheet, "X"))
                       Assert.True(File.Exists("D:\Work\BarL.idw"))

                       host.Dialogs.Messages.Clear()
                       host.App.Documents.Open("D:\Work\Bars.iam")
                       host.Click("CreateTPDrawingCmd")
                       ' A second run on the same assembly makes no drawings, because each busbar
                       ' part already has one.
                       Assert.Equal("创建完成0张工程图", host.Dialogs.Messages.Last())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub CreateTPDrawing_with_a_part_active_makes_none_and_ends_silent_mode()
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/BarI.ipt")
                       host.Click("CreateTPDrawingCmd")
                       Assert.Equal("创建完成0张工程图", host.Dialogs.Messages.Last())
                       ' Even when nothing is made, silent mode is switched off at the end.
                       Assert.False(host.App.SilentOperation)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub RepairDrawing_lays_out_the_view_and_redoes_its_annotations()
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/Repair.idw")
                       host.Click("RepairDraw")
                       Dim drw As DrawingDocument = host.App.ActiveDocument
                       Dim view = drw.Sheets(1).DrawingViews("主视图")
                       Assert.Equal(15.0, view.Position.X)
                       Assert.Equal(10.0, view.Position.Y)
                       Assert.Equal("1:2", view.ScaleString)
                       ' The view sits at (15, 10) at scale 1:2 and fits within a 20 by 12 box.
                       Assert.True(view.Width <= 20 AndAlso view.Height <= 12)
                       Assert.Equal("Repair", drw.PropertySets("Design Tracking Properties")("Part Number").Value)
                       Assert.StartsWith("E", CStr(drw.PropertySets("Inventor User Defined Properties")("RepairDrawing").Value))

                       Dim sheet = drw.Sheets(1)
                       Assert.Empty(sheet.Balloons)
                       ' Balloons are removed and every remaining dimension is attached to
                       ' geometry.
                       Assert.All(Dimensions(sheet), Sub(d) Assert.True(d.Attached))
                       ' The length keeps its place, its text centred on its line; only the hole
                       ' without a centermark gets one and its dimensions.
                       Dim length = Dimensions(sheet)(0)
                       Assert.Equal(30.0, length.ModelValue)
                       ' The existing 30 length keeps its place, and its text origin lies on the
                       ' midpoint of its dimension line, at distance 0.
                       Assert.Equal(0.0, length.Text.Origin.DistanceTo(length.DimensionLine.MidPoint), 6)
                       Assert.Equal(2, sheet.Centermarks.Count)
                       Assert.Equal({1.1}, Values(sheet, "Ø"))
                       ' The hole that lacked a centermark gets one, and the X dimensions are the
                       ' existing 30 followed by the new 27.5.
                       Assert.Equal({30.0, 27.5}, Values(sheet, "X"))
                   End Using
               End Sub)
    End Sub

    ''' <summary>From 1 up the scale is rounded down to a half step (a view that fits exactly takes
    ''' 1), below 1 to 1:n; a view scaled from its base lowers the base's scale.</summary>
    <Theory>
    <InlineData("Short.idw", "2.5")>
    <InlineData("Exact.idw", "1")>
    <InlineData("Long.idw", "1:4")>
    <InlineData("Base.idw", "1:5")>
    Public Sub RepairDrawing_scales_each_view_to_fit_its_box(drawing As String, scale As String)
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/" & drawing)
                       host.Click("RepairDraw")
                       Dim drw As DrawingDocument = host.App.ActiveDocument
                       Assert.Equal(scale, drw.Sheets(1).DrawingViews("主视图").ScaleString)
                       ' Rescaling any of these views raises no message.
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    ''' <summary>Holes are dimensioned along the view's long side, each from the one before it; across
    ''' it each from the view's edge, holes on the middle line not at all.</summary>
    <Theory>
    <InlineData("Wide.idw", "X", "Y")>
    <InlineData("Tall.idw", "Y", "X")>
    Public Sub RepairDrawing_chains_hole_dimensions_along_the_long_side(drawing As String, along As String, across As String)
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/" & drawing)
                       host.Click("RepairDraw")
                       Dim sheet = CType(host.App.ActiveDocument, DrawingDocument).Sheets(1)
                       Assert.Equal(3, sheet.Centermarks.Count)
                       ' Three holes produce only two diameter dimensions, 1.1 and 1.4.
                       Assert.Equal({1.1, 1.4}, Values(sheet, "Ø"))
                       Assert.Equal({3.0, 7.0, 7.0}, Values(sheet, along))
                       ' Across the long side the offsets are 4.5 then 1.5 for the wide view and
                       ' the reverse order for the tall one.
                       Assert.Equal({If(along = "X", 4.5, 1.5), If(along = "X", 1.5, 4.5)}, Values(sheet, across))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Each view gets its own frame on loading, and a frame follows every later edit of its row.</summary>
    <Fact>
    Public Sub SetDrawingViews_frames_each_view_and_redraws_a_frame_on_each_edit()
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/Views.idw")
                       host.Click("SetDraw")
                       Dim form = TestHost.Forms(Of DALVEVIO.SetDrawingViews)().Single()
                       Dim grid = CType(form.Controls("DataGridView2"), DataGridView)
                       Dim sheet = CType(host.App.ActiveDocument, DrawingDocument).ActiveSheet
                       ' Reads the first point of the first line in node 2 of 视图比例, the 俯视图 frame.
                       ' It is a lambda so each call reads the frame as redrawn.
                       Dim corner = Function() CType(sheet.ClientGraphicsCollection("视图比例")(2)(1), LineGraphics).CoordinateSet(1)
                       ' The frame corner is at (x − width/2, y − height/2) / 10, turning the
                       ' grid's mm into cm. For row 1 (150, 50, 306, 11) that gives (−0.3, 4.45).
                       Assert.Equal({-0.3, 4.45}, {Math.Round(corner().X, 6), Math.Round(corner().Y, 6)})

                       grid.Rows(1).Cells(3).Value = "200"
                       grid.Rows(1).Cells(4).Value = "31"
                       ' Width 200 and height 31 give ((150 − 100) / 10, (50 − 15.5) / 10) = (5.0,
                       ' 3.45).
                       Assert.Equal({5.0, 3.45}, {Math.Round(corner().X, 6), Math.Round(corner().Y, 6)})
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub SetDrawingViews_records_the_layout_that_RepairDrawing_applies()
        Ui.Run(Sub()
                   Using host As New TestHost("drawings/Views.idw")
                       host.Click("SetDraw")
                       Dim form = TestHost.Forms(Of DALVEVIO.SetDrawingViews)().Single()
                       Dim grid = CType(form.Controls("DataGridView2"), DataGridView)
                       ' The cells after the view name are x, y, width and height in mm.
                       Assert.Equal({"主视图", 150.0, 140.0, 306.0, 46.0}, grid.Rows(0).Cells.Cast(Of DataGridViewCell)().Select(Function(c) c.Value))
                       Assert.Equal("俯视图", grid.Rows(1).Cells(0).Value)

                       Dim sheet = CType(host.App.ActiveDocument, DrawingDocument).ActiveSheet
                       Dim nodes = sheet.ClientGraphicsCollection("视图比例").Cast(Of GraphicsNode)().ToList()
                       Assert.Equal({"主视图", "俯视图"}, nodes.Select(Function(n) n.DisplayName))
                       grid.Rows(0).Cells(1).Value = "200"
                       Dim line = CType(nodes(0)(1), LineGraphics)
                       ' The new x of 200 with width 306 puts the corner at (200 − 153) / 10 =
                       ' 4.7.
                       Assert.Equal((200 - 306 / 2) / 10, line.CoordinateSet(1).X, 6)

                       host.App.SelectEntity(nodes(1))
                       ' Selecting a frame in the model selects that view's row in the grid.
                       Assert.Equal(1, grid.SelectedCells(0).RowIndex)

                       CType(form.Controls("Button1"), Button).PerformClick()
                       ' Saving writes DrwStd to property set 4 as comma-separated name, x, y,
                       ' width and height in cm (the mm values / 10), and removes the frames.
                       Assert.Equal(",主视图,20,14,30.6,4.6,俯视图,15,5,30.6,1.1,", sheet.Parent.PropertySets(4)("DrwStd").Value)
                       Assert.Empty(sheet.ClientGraphicsCollection)

                       host.Click("RepairDraw")
                       ' RepairDraw places 主视图 at the recorded x of 20 cm.
                       Assert.Equal(20.0, sheet.DrawingViews("主视图").Position.X)
                   End Using
               End Sub)
    End Sub

End Class
