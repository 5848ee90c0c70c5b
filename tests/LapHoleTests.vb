Imports Inventor

''' <summary>
''' 放置搭接孔 (PlaceHole), on holes/Bars.iam: bars 1000 mm long and 10 mm thick along X, 100,
''' 80, 60 and 90 mm wide; the rules table 搭接孔 (stubs/erp/erp.sql) has rows for 100 (four Ø17 holes
''' 50 apart), 80 (four 13×20 slots 40 apart) and 60 (two Ø13 holes 30 apart), none for 90.
''' </summary>
Public Class LapHoleTests

    ''' <summary>Clicks 放置搭接孔, picks the bar's top face at x (cm), types 距离 and presses OK.</summary>
    Private Shared Sub Place(host As TestHost, occurrence As String, distance As String, Optional x As Double = 1)
        ' Single throws unless the click leaves exactly one PlaceHole form open, so a form left
        ' over from an earlier click would also fail here.
        host.Click("PlaceHoleCmd")
        Dim form = TestHost.Forms(Of DALVEVIO.PlaceHole)().Single()
        Dim bar As ComponentOccurrence = host.App.ActiveDocument.ComponentDefinition.Occurrences.ItemByName(occurrence)
        ' The pick point is built from this occurrence's own translation, so one helper reaches
        ' whichever bar is named. The x value is in cm: 1 lies near the bar's start and 99 near
        ' its other end.
        host.App.SelectEntity(bar.SurfaceBodies(1).Faces(6), New Point(x, bar.Transformation.Translation.Y + 1, 51))
        ' The distance is typed in mm: 25 puts the first row of holes 2.5 cm from the end, as the
        ' asserted x values show.
        FixHoleTests.Ctl(Of TextBox)(form, "tbOffset").Text = distance
        ' PerformClick runs the OK handler at once on this UI thread, so the holes, or the
        ' message, exist by the time Place returns.
        FixHoleTests.Ctl(Of Button)(form, "btnOK").PerformClick()
    End Sub

    ''' <summary>A slot is listed as the two circles of its ends, 孔长 - 孔径 apart along the bar.</summary>
    <Theory>
    <InlineData("Bar100:1", "HoleX2:1", 0.85, New Double() {2.5, 2.5, 7.5, 7.5}, New Double() {2.5, 7.5, 2.5, 7.5})>
    <InlineData("Bar80:1", "HoleLongX2:1", 0.65, New Double() {2.15, 2.15, 2.85, 2.85, 6.15, 6.15, 6.85, 6.85}, New Double() {2, 6, 2, 6, 2, 6, 2, 6})>
    <InlineData("Bar60:1", "HoleX2:1", 0.65, New Double() {2.5, 2.5}, New Double() {1.5, 4.5})>
    Public Sub Holes_from_the_table_row_of_the_bar_width(occurrence As String, feature As String, radius As Double, xs As Double(), ys As Double())
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       Place(host, occurrence, "25")

                       Dim bar As ComponentOccurrence = host.App.ActiveDocument.ComponentDefinition.Occurrences.ItemByName(occurrence)
                       Dim part As PartComponentDefinition = bar.Definition
                       ' Only the part's first iFeature is checked. Its name shows which kind of
                       ' row was used: HoleX2 for round holes, HoleLongX2 for slots.
                       Assert.Equal(feature, part.Features.iFeatures.Item(1).Name)
                       ' X is rounded before sorting so that values such as 2.4999999 and 2.5
                       ' share one key. The holes then come out column by column, each column
                       ' ordered by Y, as in the InlineData arrays.
                       Dim holes = FixHoleTests.Holes(host, occurrence).OrderBy(Function(h) Math.Round(h.BasePoint.X, 6)).ThenBy(Function(h) h.BasePoint.Y).ToArray()
                       ' Radii are in cm: 0.85 is half of Ø17 mm, and 0.65 is half of 13 mm, which
                       ' covers both the round holes and the slot's end circles.
                       Assert.All(holes, Sub(h) Assert.Equal(radius, h.Radius, 6))
                       ' Bar80 example: a slot centred at 2.5 has its ends (20 − 13) / 2 mm = 0.35
                       ' cm on either side, giving 2.15 and 2.85. The pair 40 mm further on gives
                       ' 6.15 and 6.85.
                       Assert.Equal(xs, holes.Select(Function(h) Math.Round(h.BasePoint.X, 6)))
                       Assert.Equal(ys, holes.Select(Function(h) Math.Round(h.BasePoint.Y, 6)))
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Both_ends_of_one_bar_keep_their_holes()
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       ' The picks sit near opposite ends and the distance is taken from the
                       ' nearer end, so the holes land at 2.5 and 100 − 2.5 = 97.5.
                       Place(host, "Bar60:1", "25", 1)
                       Place(host, "Bar60:1", "25", 99)

                       Dim bar As ComponentOccurrence = host.App.ActiveDocument.ComponentDefinition.Occurrences.ItemByName("Bar60:1")
                       Dim part As PartComponentDefinition = bar.Definition
                       ' The second placement must add HoleX2:2 beside the first iFeature rather
                       ' than replace it.
                       Assert.Equal({"HoleX2:1", "HoleX2:2"}, CType(part.Features, PartFeatures).iFeatures.Cast(Of iFeature)().Select(Function(f) f.Name))
                       Dim xs = FixHoleTests.Holes(host, "Bar60:1").Select(Function(h) Math.Round(h.BasePoint.X, 6)).OrderBy(Function(x) x)
                       Assert.Equal({2.5, 2.5, 97.5, 97.5}, xs)
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub A_width_the_table_lacks_or_a_database_out_of_reach_is_reported_and_nothing_is_placed()
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       Place(host, "Bar90:1", "25")

                       Assert.Equal({"未找到参数值"}, host.Dialogs.Messages)
                       Assert.Empty(FixHoleTests.Holes(host, "Bar90:1"))
                   End Using

                   ' A loopback port where no server listens.
                   Environment.SetEnvironmentVariable("DALVEVIO_ERP", "Server=127.0.0.1;Port=1;Database=erp;User ID=dalvevio;Password=dalvevio")
                   ' The variable applies to the whole process. Finally clears it even when an
                   ' assertion fails, so later tests in the run do not meet the dead port.
                   Try
                       Using host As New TestHost("holes/Bars.iam")
                           ' Bar80 does have a table row, so only the unreachable server can
                           ' account for 查询错误 and the missing holes.
                           Place(host, "Bar80:1", "25")

                           Assert.Equal({"查询错误"}, host.Dialogs.Messages)
                           Assert.Empty(FixHoleTests.Holes(host, "Bar80:1"))
                       End Using
                   Finally
                       Environment.SetEnvironmentVariable("DALVEVIO_ERP", Nothing)
                   End Try
               End Sub)
    End Sub

End Class
