Imports System.IO
Imports Inventor

''' <summary>
''' 水平排出图 (Drw4BarCmd) plans segments of a part's horizontal bars over the cabinet blocks
''' of its sketch 水平排 and 创建工程图 makes per segment a sheet, an assembly and a derived part and
''' a drawing per bar. Row.ipt: cabinets AH1, AH2, AH3 (160, 160, 200 cm) side by side from X 0,
''' three phase bars split at X 318 into A1, B1, C1 (5 to 318) and A2, B2 (318 to 515) and C2 (318
''' to 500), a split feature at each joint. Wide.ipt: one cabinet W of 450 cm and a bar X.
''' </summary>
Public Class Draw4BarsTests

    Private Shared Function Open(host As TestHost) As DALVEVIO.Draw4Bars
        host.Click("Drw4BarCmd")
        Return TestHost.Forms(Of DALVEVIO.Draw4Bars)().Single(Function(f) Not f.IsDisposed)
    End Function

    Private Shared Function Rows(f As Form) As String()
        Dim grid = CType(f.Controls.Find("DataGridView2", True).Single(), DataGridView)
        Return grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value & " " & r.Cells(1).Value)).ToArray()
    End Function

    Private Shared Sub CreateDrawings(f As Form)
        CType(f.Controls.Find("Button1", True).Single(), Button).PerformClick()
    End Sub

    Private Shared Function PartNumber(path As String) As String
        Dim doc As Document = New Inventor.Application().Documents.Open(path)
        Return CStr(doc.PropertySets("Design Tracking Properties")("Part Number").Value)
    End Function

    <Fact>
    Public Sub Plans_segments_by_cabinet_and_makes_their_drawings()
        Ui.Run(Sub()
                   Using host As New TestHost("rows/Row.ipt")
                       Dim row As PartDocument = host.App.ActiveDocument
                       Dim f = Open(host)
                       ' AH3 would pass 420 cm, so the first segment ends before it; the second starts
                       ' with AH2, where its bars start.
                       Assert.Equal({"Out_AH1_AH2 BD+A1+B1+C1", "Out_AH2_AH3 BD+A2+B2+C2"}, Rows(f))
                       ' Each joint in a segment gets a lap mark 搭接 sized from the split; the first
                       ' one found makes its definition ABC搭接 and is marked too.
                       Dim sketches As PlanarSketches = row.ComponentDefinition.Sketches
                       Assert.Equal({"AH1:1", "AH2:1", "ABC搭接:1", "ABC搭接:2", "ABC搭接:3"}, sketches("Out_AH1_AH2").SketchBlocks.Cast(Of SketchBlock)().Select(Function(b) b.Name))
                       Assert.Equal(3, sketches("Out_AH2_AH3").SketchBlocks.Cast(Of SketchBlock)().Count(Function(b) b.Definition.Name = "ABC搭接"))
                       Assert.Equal(1.0, CDbl(row.ComponentDefinition.Parameters("ABC厚度").Value), 6)
                       Assert.Equal(10.0, CDbl(row.ComponentDefinition.Parameters("ABC宽度").Value), 6)

                       host.Dialogs.Answers.Enqueue(DialogResult.Yes)
                       CreateDrawings(f)
                       Assert.Equal({"是否确认当前视图划分和实体名称正确无误？"}, host.Dialogs.Messages)
                       Assert.True(f.IsDisposed)

                       ' One sheet per segment, showing its assembly with a parts list.
                       Dim drw As DrawingDocument = host.App.Documents.ItemByName("D:\Work\Row.idw")
                       Assert.Equal({"D:\Work\Out_AH1_AH2.iam", "D:\Work\Out_AH2_AH3.iam"},
                                    drw.Sheets.Cast(Of Sheet)().Select(Function(s) s.DrawingViews(1).ReferencedDocumentDescriptor.FullDocumentName))
                       Assert.All(drw.Sheets.Cast(Of Sheet)(), Sub(s) Assert.Equal(1, s.PartsLists.Count))
                       Dim segment As AssemblyDocument = host.App.Documents.ItemByName("D:\Work\Out_AH1_AH2.iam")
                       Dim source = segment.ComponentDefinition.Occurrences(1)
                       Assert.Same(row, source.Definition.Document)
                       Assert.Equal(0, drw.Sheets(1).DrawingViews(1).DrawingCurves(source).Count)
                       ' The view hides the source part and dimensions each bar's length, no bar of
                       ' the sheet before.
                       Assert.All(drw.Sheets.Cast(Of Sheet)(), Sub(s) Assert.Equal(3, s.DrawingDimensions.Count))

                       ' A derived part per bar, equal bars of a segment under one number.
                       Assert.Equal({"RowA1.ipt", "RowB1.ipt", "RowC1.ipt"},
                                    segment.ComponentDefinition.Occurrences.Cast(Of ComponentOccurrence)().Skip(1).Select(Function(o) o.Definition.Document.DisplayName))
                       Assert.Equal({"RowT001", "RowT001", "RowT001", "RowT002", "RowT002", "RowT003"},
                                    {"A1", "B1", "C1", "A2", "B2", "C2"}.Select(Function(b) PartNumber("D:\Work\Row" & b & ".ipt")))
                       Dim bar As PartDocument = New Inventor.Application().Documents.Open("D:\Work\RowC2.ipt")
                       Assert.Equal(182.0, bar.ComponentDefinition.SurfaceBodies(1).RangeBox.MaxPoint.X - bar.ComponentDefinition.SurfaceBodies(1).RangeBox.MinPoint.X, 6)
                       ' Each bar's drawing is TP_I.idw pointed at its part and repaired.
                       Dim barDrawing As DrawingDocument = New Inventor.Application().Documents.Open("D:\Work\RowC2.idw")
                       Assert.Equal("D:\Work\RowC2.ipt", barDrawing.ReferencedDocumentDescriptors(1).FullDocumentName)
                       Assert.Equal("RowC2", barDrawing.PropertySets("Design Tracking Properties")("Part Number").Value)
                       Assert.False(host.App.SilentOperation)
                   End Using
               End Sub)
    End Sub

    ''' <summary>A second run in the session finds the bars' parts still open and makes no segment
    ''' sheet; it still ends, out of silent mode.</summary>
    <Fact>
    Public Sub A_run_that_makes_no_segment_sheet_ends_silent_mode()
        Ui.Run(Sub()
                   Using host As New TestHost("rows/Row.ipt")
                       Dim row As PartDocument = host.App.ActiveDocument
                       For pass = 1 To 2
                           row.Activate()
                           host.Dialogs.Answers.Enqueue(DialogResult.Yes)
                           Dim f = Open(host)
                           CreateDrawings(f)
                           Assert.True(f.IsDisposed)
                           Assert.False(host.App.SilentOperation)
                       Next
                   End Using
               End Sub)
    End Sub

    ''' <summary>A cabinet wider than 420 cm asks to widen to 500; without that nothing is planned.</summary>
    <Fact>
    Public Sub A_cabinet_wider_than_the_window_asks_to_widen_it()
        Ui.Run(Sub()
                   Using host As New TestHost("rows/Wide.ipt")
                       host.Dialogs.Answers.Enqueue(DialogResult.No)
                       Dim f = Open(host)
                       Assert.Equal({"4米2不够，是否加长范围"}, host.Dialogs.Messages)
                       Assert.Empty(Rows(f))
                       CreateDrawings(f)
                       Assert.Equal("未找到可输出的视图，请先规划视图。", host.Dialogs.Messages.Last())
                       Assert.False(File.Exists("D:\Work\Wide.idw"))
                       f.Close()

                       host.Dialogs.Answers.Enqueue(DialogResult.Yes)
                       Assert.Equal({"Out_W BD+X"}, Rows(Open(host)))
                   End Using
               End Sub)
    End Sub

End Class
