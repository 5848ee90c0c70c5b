Imports Inventor

''' <summary>What the tests of 放置铜排, 打断铜排 and 放置母线 do on their forms and read back from the model.</summary>
Friend Module BarForms

    Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return DirectCast(f.Controls.Find(name, True)(0), T)
    End Function

    Sub Press(f As Form, button As String)
        Ctl(Of Button)(f, button).PerformClick()
    End Sub

    ''' <summary>A pick with one of the form's pickers: its button, then the entity at a model point.</summary>
    Sub Pick(host As TestHost, f As Form, button As String, entity As Object, x As Double, y As Double, z As Double)
        Press(f, button)
        host.App.SelectEntity(entity, New Inventor.Point(x, y, z))
    End Sub

    Function Occ(host As TestHost, name As String) As ComponentOccurrence
        Return DirectCast(host.App.ActiveDocument, AssemblyDocument).ComponentDefinition.Occurrences.Item(name)
    End Function

    Function Occs(host As TestHost) As ComponentOccurrences
        Return DirectCast(host.App.ActiveDocument, AssemblyDocument).ComponentDefinition.Occurrences
    End Function

    ''' <summary>A face of an occurrence's first body: box (1-based) and side 0..5 for -X, +X, -Y, +Y, -Z, +Z.</summary>
    Function Face(o As ComponentOccurrence, side As Integer, Optional box As Integer = 1) As Face
        Return o.SurfaceBodies.Item(1).Faces.Item((box - 1) * 6 + side + 1)
    End Function

    ''' <summary>A parameter's value in cm.</summary>
    Function Param(o As ComponentOccurrence, name As String) As Double
        Return CDbl(DirectCast(o.Definition, PartComponentDefinition).Parameters.Item(name).Value)
    End Function

    ''' <summary>The names of the first attribute sets of an occurrence's constraints.</summary>
    Function Tags(o As ComponentOccurrence) As String()
        Return o.Constraints.Cast(Of AssemblyConstraint)().Where(Function(c) c.AttributeSets.Count > 0).Select(Function(c) c.AttributeSets.Item(1).Name).ToArray()
    End Function

    Sub AssertRange(o As ComponentOccurrence, min As Double(), max As Double())
        Dim r As Box = o.RangeBox
        Assert.Equal(min, {r.MinPoint.X, r.MinPoint.Y, r.MinPoint.Z}.Select(Function(v) Math.Round(v, 6)).ToArray())
        Assert.Equal(max, {r.MaxPoint.X, r.MaxPoint.Y, r.MaxPoint.Z}.Select(Function(v) Math.Round(v, 6)).ToArray())
    End Sub

    ''' <summary>Clicks 放置铜排 and chooses the bar type and the style 10*100.</summary>
    Function OpenPlaceTP(host As TestHost, type As String) As DALVEVIO.PlaceTP
        host.Click("PlaceTPCmd")
        Dim f As DALVEVIO.PlaceTP = TestHost.Forms(Of DALVEVIO.PlaceTP)().Single()
        Ctl(Of ComboBox)(f, "cbxType").SelectedItem = type
        Ctl(Of ComboBox)(f, "cbxStyle").SelectedItem = "TMY 铜 10*100"
        Return f
    End Function

    ''' <summary>
    ''' 放置铜排 on PlateZ.iam: a Z-90 bar of style 10*100 that lies on the plate from its near
    ''' edge, rises at the step's face to lie on the step, and ends at the plate's far top edge.
    ''' </summary>
    Function PlaceZ90(host As TestHost) As ComponentOccurrence
        Dim f As Form = OpenPlaceTP(host, "铜排-Z-90")
        Dim plate As ComponentOccurrence = Occ(host, "Plate:1")
        Dim stepOcc As ComponentOccurrence = Occ(host, "Step:1")
        Dim farEdge As Edge = Face(plate, 5).Edges.Cast(Of Edge)().Single(Function(e) e.Geometry.MidPoint.Y > 97 AndAlso e.Geometry.Direction.X <> 0)
        Pick(host, f, "btnStartFace", Face(plate, 5), 5, -1.5, 0)
        Pick(host, f, "btnEndFace", Face(stepOcc, 5), 5, 50, 20)
        Pick(host, f, "btnEndRef", farEdge, 5, 98, 0)
        Pick(host, f, "btnMidFace", Face(stepOcc, 2), 5, 28, 10)
        Press(f, "btnOK")
        Return Occ(host, "TP_Z-90:1")
    End Function

    ''' <summary>
    ''' 放置铜排 on PlateL.iam: an L bar of style 10*100 along the plate from its near edge to the
    ''' wall at right angles, then up the wall to its top.
    ''' </summary>
    Function PlaceL(host As TestHost) As ComponentOccurrence
        Dim f As Form = OpenPlaceTP(host, "铜排-L")
        Dim wall As ComponentOccurrence = Occ(host, "Wall:1")
        Pick(host, f, "btnStartFace", Face(Occ(host, "Plate:1"), 5), 5, -1.5, 0)
        Pick(host, f, "btnEndFace", Face(wall, 2), 5, 78, 10)
        Pick(host, f, "btnEndRef", Face(wall, 5), 5, 79, 30)
        Press(f, "btnOK")
        Return Occ(host, "TP_L:1")
    End Function

End Module
