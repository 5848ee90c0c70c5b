Imports Inventor

''' <summary>
''' 放置固定孔 (frmPlaceHoleGD), on holes/Bars.iam: Bar100:1 is 1000 x 100 x 10 mm along X,
''' its top face at z = 51 cm, grounded.
''' </summary>
Public Class FixHoleTests

    ''' <summary>Clicks 放置固定孔 and picks the top face of Bar100:1 at x (cm).</summary>
    Friend Shared Function Start(host As TestHost, x As Double) As DALVEVIO.frmPlaceHoleGD
        ' Exercises fixing-hole placement on a single grounded bar. Start clicks the command,
        ' takes the one form it opens, then picks the bar's top face (Faces(6)) at the given x in
        ' centimetres. The tests then set the form's combo boxes and press OK. Holes reads the
        ' cylindrical faces of the bar's part definition, so positions are compared in the part's
        ' own centimetre space. A round hole shows up as one cylinder, and a slot as two
        ' half-cylinder ends.
        host.Click("PlaceHoleGDCmd")
        Dim form = TestHost.Forms(Of DALVEVIO.frmPlaceHoleGD)().Single()
        Dim bar As ComponentOccurrence = host.App.ActiveDocument.ComponentDefinition.Occurrences.ItemByName("Bar100:1")
        ' The pick point is in cm: y 5 is the middle of the 10 cm width, and z 51 is the top face.
        ' The pick's x decides which end the hole is measured from.
        host.App.SelectEntity(bar.SurfaceBodies(1).Faces(6), New Point(x, 5, 51))
        Return form
    End Function

    Friend Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>The hole faces of a bar's part, as cylinders in the part's space.</summary>
    Friend Shared Function Holes(host As TestHost, occurrence As String) As Cylinder()
        Dim bar As ComponentOccurrence = host.App.ActiveDocument.ComponentDefinition.Occurrences.ItemByName(occurrence)
        Dim part As PartComponentDefinition = bar.Definition
        ' Only cylindrical faces are kept, so flat faces of the bar and slot sides are ignored.
        Return part.SurfaceBodies(1).Faces.Cast(Of Face)().Where(Function(f) f.SurfaceType = SurfaceTypeEnum.kCylinderSurface).
            Select(Function(f) DirectCast(f.Geometry, Cylinder)).ToArray()
    End Function

    <Theory>
    <InlineData(1.0, 15.0)>
    <InlineData(99.0, 85.0)>
    Public Sub A_round_hole_150_from_the_picked_end_centred_on_the_width(pickX As Double, holeX As Double)
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       Dim form = Start(host, pickX)
                       Ctl(Of Button)(form, "btnOK").PerformClick()

                       Dim hole = Holes(host, "Bar100:1").Single()
                       ' The default hole is 12 mm across, so its radius is 0.6 cm; the hole
                       ' centre sits on the width's middle at y 5.
                       Assert.Equal(0.6, hole.Radius, 6)
                       Assert.Equal(holeX, hole.BasePoint.X, 6)
                       Assert.Equal(5.0, hole.BasePoint.Y, 6)
                       Assert.Empty(host.Dialogs.Messages)
                       Assert.Empty(TestHost.Forms(Of DALVEVIO.frmPlaceHoleGD)())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub An_insulator_stands_under_its_hole()
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       Dim form = Start(host, 1)
                       ' Choosing the insulator support and the JYZ40X50 style changes the hole to
                       ' 10 mm across (radius 0.5 cm) and adds one insulator occurrence.
                       Ctl(Of ComboBox)(form, "cbxSupportPart").SelectedIndex = 1
                       Ctl(Of ComboBox)(form, "cbxJYZStyle").SelectedItem = "JYZ40X50"
                       Ctl(Of Button)(form, "btnOK").PerformClick()

                       Dim hole = Holes(host, "Bar100:1").Single()
                       Assert.Equal(0.5, hole.Radius, 6)
                       Dim asm As AssemblyComponentDefinition = host.App.ActiveDocument.ComponentDefinition
                       Dim jyz = asm.Occurrences.Cast(Of ComponentOccurrence)().Single(Function(o) o.Name.StartsWith("JYZ40X50"))
                       Dim axis As Object = Nothing, plane As Object = Nothing
                       ' Proxies bring the insulator's mate axis and plane into assembly space, so
                       ' their points can be compared with the bar's coordinates.
                       jyz.CreateGeometryProxy(jyz.Definition.WorkAxes.Item("WA_Mate"), axis)
                       jyz.CreateGeometryProxy(jyz.Definition.WorkPlanes.Item("WP_Mate"), plane)
                       ' On the hole's axis (x 15, y 5), its top 1 cm (the bar's thickness) below the picked face.
                       Assert.Equal(15.0, axis.Line.RootPoint.X, 6)
                       Assert.Equal(5.0, axis.Line.RootPoint.Y, 6)
                       Assert.Equal(50.0, plane.Plane.RootPoint.Z, 6)
                       Assert.Equal(2, asm.Constraints.Count)
                       Assert.Empty(host.Dialogs.Messages)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub An_array_hole_size_is_split_into_width_and_length()
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       Dim form = Start(host, 1)
                       Ctl(Of ComboBox)(form, "cbxHoleType").SelectedIndex = 3
                       ' The size "12*18" is split at the asterisk into a width of 12 and a length
                       ' of 18 mm.
                       Ctl(Of ComboBox)(form, "cbxHoleStyle").SelectedItem = "12*18"
                       Ctl(Of Button)(form, "btnOK").PerformClick()

                       ' A 12 x 18 slot along the bar: its round ends 3 mm each side of 150.
                       Dim ends = Holes(host, "Bar100:1").OrderBy(Function(h) h.BasePoint.X).ToArray()
                       Assert.Equal(2, ends.Length)
                       Assert.All(ends, Sub(h) Assert.Equal(0.6, h.Radius, 6))
                       ' The ends are 18 - 12 = 6 mm apart, centred on 150 mm: 15 - 0.3 = 14.7 and
                       ' 15 + 0.3 = 15.3 cm.
                       Assert.Equal(14.7, ends(0).BasePoint.X, 6)
                       Assert.Equal(15.3, ends(1).BasePoint.X, 6)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub OK_without_a_face_says_so_and_places_nothing()
        Ui.Run(Sub()
                   Using host As New TestHost("holes/Bars.iam")
                       host.Click("PlaceHoleGDCmd")
                       Dim form = TestHost.Forms(Of DALVEVIO.frmPlaceHoleGD)().Single()
                       ' OK is pressed with no face picked: the form reports a problem through a
                       ' message box and adds no hole.
                       Ctl(Of Button)(form, "btnOK").PerformClick()

                       Assert.Equal({"基于您的选择，放置固定孔可能存在问题，请检查后确认是否重新放置!"}, host.Dialogs.Messages)
                       Assert.Empty(Holes(host, "Bar100:1"))
                   End Using
               End Sub)
    End Sub

End Class
