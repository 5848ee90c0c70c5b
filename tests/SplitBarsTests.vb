Imports Inventor

''' <summary>
''' 打断母线 (SplitBars), on split/Phases.ipt: bars A, B, C (2000 mm along X, 10 mm thick, 80
''' mm high) and N (70 mm high, a width the 搭接孔 table lacks), coloured by phase, and a sketch line
''' across them at X = 0.
''' </summary>
Public Class SplitBarsTests

    ''' <summary>Clicks 打断母线; the reference line answers its pick.</summary>
    Private Shared Function Open(host As TestHost) As DALVEVIO.SplitBars
        Dim part As PartComponentDefinition = host.App.ActiveDocument.ComponentDefinition
        host.App.CommandManager.PickAnswer = part.Sketches.Item(1).SketchLines.Item(1)
        host.Click("PlaceBreakMXCmd")
        ' Shown picks the line and draws the preview.
        System.Windows.Forms.Application.DoEvents()
        Return TestHost.Forms(Of DALVEVIO.SplitBars)().Single()
    End Function

    ''' <summary>Clicks 打断母线 (the reference line answers its pick), checks the phases and presses OK.</summary>
    Friend Shared Function Split(host As TestHost, ParamArray phases() As String) As PartComponentDefinition
        Dim part As PartComponentDefinition = host.App.ActiveDocument.ComponentDefinition
        Dim form = Open(host)
        For Each phase In {"A", "B", "C", "N", "P"}
            BarForms.Ctl(Of CheckBox)(form, "cbXS" & phase).Checked = phases.Contains(phase)
        Next
        BarForms.Press(form, "btnOK")
        Return part
    End Function

    ''' <summary>The bodies whose first face has the appearance, as "min X..max X (cm), holes".</summary>
    Friend Shared Function Pieces(part As PartComponentDefinition, appearance As String) As String()
        Return part.SurfaceBodies.Cast(Of SurfaceBody)().Where(Function(b) b.Faces.Item(1).Appearance.DisplayName = appearance).
            Select(Function(b) String.Format(Globalization.CultureInfo.InvariantCulture, "{0}..{1}, {2}", Math.Round(b.RangeBox.MinPoint.X, 6), Math.Round(b.RangeBox.MaxPoint.X, 6),
                                             b.Faces.Cast(Of Face)().Count(Function(f) f.SurfaceType = SurfaceTypeEnum.kCylinderSurface))).ToArray()
    End Function

    ''' <summary>
    ''' Each checked phase splits at its offset (A 300, B 500, C 700 mm): the first piece is cut back
    ''' 55 mm and joggles one thickness aside into a lap 90 mm long that overlaps the second piece by
    ''' 80 mm, and the four slots of the width-80 row (13 × 20, 40 apart) go through both.
    ''' </summary>
    <Fact>
    Public Sub Splits_each_checked_phase_at_its_offset_with_a_lap_and_the_holes_of_its_width()
        Ui.Run(Sub()
                   Using host As New TestHost("split/Phases.ipt")
                       Dim part = Split(host, "A", "B", "C")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal({"0..38, 8", "30..200, 8"}, Pieces(part, "221,221,13"))
                       Assert.Equal({"0..58, 8", "50..200, 8"}, Pieces(part, "13,157,13"))
                       Assert.Equal({"0..78, 8", "70..200, 8"}, Pieces(part, "178,0,0"))
                       Assert.Equal({"0..200, 0"}, Pieces(part, "48,135,227"))

                       ' A's lap lies beside its second piece (y 1..2 against 0..1); the slots' round ends.
                       Dim lap = part.SurfaceBodies.Item(1)
                       Assert.Equal(2.0, lap.RangeBox.MaxPoint.Y, 6)
                       Dim ends = lap.Faces.Cast(Of Face)().Where(Function(f) f.SurfaceType = SurfaceTypeEnum.kCylinderSurface).Select(Function(f) DirectCast(f.Geometry, Cylinder)).ToArray()
                       Assert.All(ends, Sub(c) Assert.Equal(0.65, c.Radius, 6))
                       Assert.Equal({31.65, 32.35, 35.65, 36.35}, ends.Select(Function(c) Math.Round(c.BasePoint.X, 6)).Distinct().OrderBy(Function(x) x))
                       Assert.Equal({2.0, 6.0}, ends.Select(Function(c) Math.Round(c.BasePoint.Z, 6)).Distinct().OrderBy(Function(z) z))

                       ' The preview is gone, the work is one transaction.
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.SplitBars)())
                       Assert.Equal(0, part.ClientGraphicsCollection.Count)
                       Assert.Equal("ended", host.App.TransactionManager.Transactions.Single(Function(t) t.DisplayName = "分割水平排").State)
                   End Using
               End Sub)
    End Sub

    ''' <summary>N's bars, named "48,135,227" as elsewhere, split too; the table has no row for 70 mm, so the lap has no holes.</summary>
    <Fact>
    Public Sub A_width_the_table_lacks_keeps_the_lap_without_holes()
        Ui.Run(Sub()
                   Using host As New TestHost("split/Phases.ipt")
                       Dim part = Split(host, "N")

                       Assert.Equal({"未找到参数值"}, host.Dialogs.Messages)
                       Assert.Equal({"0..57, 0", "50..200, 0"}, Pieces(part, "48,135,227"))
                       Assert.Equal({"0..200, 0"}, Pieces(part, "178,0,0"))
                       Assert.Equal(5, part.SurfaceBodies.Count)
                   End Using
               End Sub)
    End Sub

    ''' <summary>After the first preview B is unchecked and N checked: each redraw shows the lines of the checked phases at their offsets.</summary>
    <Fact>
    Public Sub Each_redraw_of_the_preview_shows_the_checked_phases()
        Ui.Run(Sub()
                   Using host As New TestHost("split/Phases.ipt")
                       Dim form = Open(host)
                       BarForms.Ctl(Of CheckBox)(form, "cbXSB").Checked = False
                       BarForms.Ctl(Of CheckBox)(form, "cbXSN").Checked = True

                       Dim node As GraphicsNode = host.App.ActiveDocument.ComponentDefinition.ClientGraphicsCollection.Item("SplitLine").Item(1)
                       Assert.Equal({30.0, 70.0, 50.0}, node.Cast(Of LineGraphics)().Select(Function(l) l.CoordinateSet.Item(1).X))
                   End Using
               End Sub)
    End Sub

    ''' <summary>P's bar (split/P.ipt: one bar like B, coloured "221,124,15") splits at P's offset, 500 mm.</summary>
    <Fact>
    Public Sub The_P_phase_splits_its_bar()
        Ui.Run(Sub()
                   Using host As New TestHost("split/P.ipt")
                       Dim part = Split(host, "P")

                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Equal({"0..58, 8", "50..200, 8"}, Pieces(part, "221,124,15"))
                   End Using
               End Sub)
    End Sub

    ''' <summary>Esc at the pick leaves no reference line: OK reports it and aborts the transaction it started.</summary>
    <Fact>
    Public Sub OK_without_a_reference_line_aborts_its_transaction()
        Ui.Run(Sub()
                   Using host As New TestHost("split/Phases.ipt")
                       host.Click("PlaceBreakMXCmd")
                       System.Windows.Forms.Application.DoEvents()
                       BarForms.Press(TestHost.Forms(Of DALVEVIO.SplitBars)().Single(), "btnOK")

                       Assert.StartsWith("为找到草图线:", host.Dialogs.Messages.Single())
                       Assert.Equal("aborted", host.App.TransactionManager.Transactions.Single(Function(t) t.DisplayName = "分割水平排").State)
                   End Using
               End Sub)
    End Sub

End Class
