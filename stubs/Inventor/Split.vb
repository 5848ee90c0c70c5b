' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): what splitting the
' horizontal bars of a part needs (打断母线). Sketches on a work plane or a planar face, their lines,
' points, circles and straight slots, dimensions and geometric constraints, profiles, and the part
' features that act on the part's box bodies: split a body by a sketch line, extrude (join or cut)
' and rectangular patterns of round cuts. Geometric constraints are recorded, not solved: the add-in
' draws its lines so that they hold.
'
' A sketch has an origin, X and Y axes and a normal (X × Y = normal). On a work plane: the plane's
' origin and normal; on a face: the face's maximum corner and its outward normal. The X axis is the
' first model axis (X, Y, Z) in the plane, Y = normal × X. AxisEntity (an edge), AxisIsX and
' NaturalAxisDirection turn the axes to the edge. Sketches.Add(face, True) projects the face's four
' edges: a closed loop of lines, anticlockwise from the corner of lowest sketch X and Y.
'
' Bodies are boxes (Geometry.vb), so the features act on boxes:
' - a profile is the closed loops of the sketch's lines (construction lines left out), its circles
'   and its slots. A loop becomes boxes slab by slab along the sketch's X axis; a slab whose sides
'   slant becomes its bounding box. A circle is a round hole; a slot is its two round ends (its
'   straight walls are not modelled, as for the iFeatures of Features.vb).
' - a join adds the loops' boxes to the first affected body. Its faces are listed by the profile
'   line they lie along, in the sketch's order, then the others (the caps, the sides of a slab
'   that stands for slanted lines).
' - a cut takes its boxes out of the affected bodies (a box cut back at one end keeps its other
'   faces and gets a new face there) and bores its round holes through them; its faces are the
'   faces it leaves at the cut (for round holes: the holes).
' - SplitBody cuts a body with the plane its sketch line sweeps along the sketch's normal: the body
'   keeps what lies before the plane, a new body (next in SurfaceBodies) takes what lies past it;
'   both get new faces at the plane.
' - a rectangular pattern bores its parent cuts' round holes again at each element (directions from
'   faces' normals or edges); suppressing an element takes its holes out.
' Fillets are not modelled: a box body has no sloped face, and sloped faces are all that 打断母线
' fillets.
'
' A part document's sketches (Documents.vb format), in cm, points in the sketch's coordinates:
'   "sketches": [ { "name": "草图1", "plane": "XY 平面", "lines": [ { "start": [0, -2], "end": [0, 12] } ] } ]
'        "plane" names a work plane of the part; sketches on faces are not written back
Imports System.Math
Imports Newtonsoft.Json.Linq

Partial Public Class PartComponentDefinition
    Friend Sub ReadSketches(j As JObject)
        If j("sketches") Is Nothing Then Return
        For Each o As JObject In j("sketches")
            Dim s = CType(Sketches, PlanarSketches).Add(WorkPlanes.Item(CStr(o("plane"))))
            If o("name") IsNot Nothing Then s.Name = CStr(o("name"))
            If o("lines") IsNot Nothing Then
                For Each l As JObject In o("lines")
                    s.SketchLines.AddByTwoPoints(New Point2d(CDbl(l("start")(0)), CDbl(l("start")(1))), New Point2d(CDbl(l("end")(0)), CDbl(l("end")(1))))
                Next
            End If
        Next
    End Sub

    Friend Sub WriteSketches(j As JObject)
        Dim a As New JArray
        For Each s As PlanarSketch In CType(Sketches, PlanarSketches).List
            If TypeOf s.PlanarEntity IsNot WorkPlane Then Continue For
            Dim lines As New JArray
            For Each l In s.LineList.List
                Dim g = l.Geometry
                lines.Add(New JObject From {{"start", New JArray(g.StartPoint.X, g.StartPoint.Y)}, {"end", New JArray(g.EndPoint.X, g.EndPoint.Y)}})
            Next
            a.Add(New JObject From {{"name", s.Name}, {"plane", CType(s.PlanarEntity, WorkPlane).Name}, {"lines", lines}})
        Next
        j("sketches") = a
    End Sub
End Class

' ---------------------------------------------------------------- sketches

Partial Public Class PlanarSketches
    ''' <summary>A new sketch on a work plane or a planar face; with UseFaceEdges the face's edges are projected into it.</summary>
    Public Function Add(PlanarEntity As Object, Optional UseFaceEdges As Boolean = False) As PlanarSketch
        Dim s As New PlanarSketch With {.OnEntity = PlanarEntity}
        If TypeOf PlanarEntity Is WorkPlane Then
            Dim w = CType(PlanarEntity, WorkPlane)
            s.Def = CType(w.Parent, PartComponentDefinition)
            s.Origin = w.Plane.RootPoint
            s.Normal = w.Plane.Normal
        Else
            Dim f = CType(CType(PlanarEntity, Face).Native(), Face)
            s.Def = f.Box.Body.Def
            s.Origin = f.LocalBox().MaxPoint
            Dim v = f.LocalNormal
            s.Normal = New UnitVector(v(0), v(1), v(2))
        End If
        Dim n = s.Normal
        For Each m In {New UnitVector(1, 0, 0), New UnitVector(0, 1, 0), New UnitVector(0, 0, 1)}
            Dim k = m.DotProduct(n)
            If Abs(k) < 0.999 Then
                s.XAxis = New UnitVector(m.X - n.X * k, m.Y - n.Y * k, m.Z - n.Z * k)
                Exit For
            End If
        Next
        s.YAxis = n.CrossProduct(s.XAxis)
        Dim i = List.Count + 1
        While List.Exists(Function(x) x.Name = "草图" & i) : i += 1 : End While
        s.Name = "草图" & i
        List.Add(s)
        If UseFaceEdges Then s.ProjectFace(CType(CType(PlanarEntity, Face).Native(), Face))
        Return s
    End Function
End Class

Partial Public Class Sketch
    Public Property Name As String
    Friend ReadOnly LineList As New SketchLines With {.Sketch = Me}

    ''' <summary>A point of the sketch's coordinates in the part's space.</summary>
    Friend Function ToModel(p As Point2d) As Point
        Return New Point(Origin.X + XAxis.X * p.X + YAxis.X * p.Y, Origin.Y + XAxis.Y * p.X + YAxis.Y * p.Y, Origin.Z + XAxis.Z * p.X + YAxis.Z * p.Y)
    End Function
End Class

Partial Public Class PlanarSketch
    Friend OnEntity As Object
    Private ReadOnly _circles As New SketchCircles With {.Sketch = Me}
    Friend ReadOnly Slots As New List(Of SketchSlot)
    Private ReadOnly _geometric As New GeometricConstraints
    Private ReadOnly _profiles As New Profiles With {.Sketch = Me}
    Private _axisEntity As Object
    Private _axisIsX As Boolean = True
    Private _natural As Boolean = True

    Public Property [Shared] As Boolean
    Public Property Visible As Boolean = True

    ''' <summary>The work plane or face the sketch lies on.</summary>
    Public ReadOnly Property PlanarEntity As Object
        Get
            Return OnEntity
        End Get
    End Property

    Public ReadOnly Property SketchLines As SketchLines
        Get
            Return LineList
        End Get
    End Property

    Public ReadOnly Property SketchCircles As SketchCircles
        Get
            Return _circles
        End Get
    End Property

    Public ReadOnly Property GeometricConstraints As GeometricConstraints
        Get
            Return _geometric
        End Get
    End Property

    Public ReadOnly Property Profiles As Profiles
        Get
            Return _profiles
        End Get
    End Property

    Public Function ModelToSketchSpace(ModelPoint As Point) As Point2d
        Return ToSketch(ModelPoint)
    End Function

    ''' <summary>An edge that gives the sketch's X axis (or Y axis when AxisIsX is False).</summary>
    Public Property AxisEntity As Object
        Get
            Return _axisEntity
        End Get
        Set(v As Object)
            _axisEntity = v
            Orient()
        End Set
    End Property

    Public Property AxisIsX As Boolean
        Get
            Return _axisIsX
        End Get
        Set(v As Boolean)
            _axisIsX = v
            Orient()
        End Set
    End Property

    ''' <summary>True: the axis runs the way the edge runs; False: against it.</summary>
    Public Property NaturalAxisDirection As Boolean
        Get
            Return _natural
        End Get
        Set(v As Boolean)
            _natural = v
            Orient()
        End Set
    End Property

    Private Sub Orient()
        If _axisEntity Is Nothing Then Return
        Dim d = CType(CType(_axisEntity, Edge).Geometry, LineSegment).Direction
        Dim k = d.DotProduct(Normal)
        d = New UnitVector(d.X - Normal.X * k, d.Y - Normal.Y * k, d.Z - Normal.Z * k)
        If Not _natural Then d = New UnitVector(-d.X, -d.Y, -d.Z)
        If _axisIsX Then
            XAxis = d
            YAxis = Normal.CrossProduct(d)
        Else
            YAxis = d
            XAxis = d.CrossProduct(Normal)
        End If
    End Sub

    ''' <summary>The face's four edges as a closed loop of lines.</summary>
    Friend Sub ProjectFace(face As Face)
        Dim b = face.LocalBox()
        Dim p = ToSketch(b.MinPoint), q = ToSketch(b.MaxPoint)
        Dim x0 = Min(p.X, q.X), x1 = Max(p.X, q.X), y0 = Min(p.Y, q.Y), y1 = Max(p.Y, q.Y)
        Dim corners = {New Point2d(x0, y0), New Point2d(x1, y0), New Point2d(x1, y1), New Point2d(x0, y1)}.Select(Function(c) PointList.Add(c)).ToArray()
        For i = 0 To 3
            Dim a = corners(i), c = corners((i + 1) Mod 4)
            Dim edge = face.Edges.List.First(Function(e) (e.StartVertex.Point.IsEqualTo(a.Position) AndAlso e.StopVertex.Point.IsEqualTo(c.Position)) OrElse
                                                         (e.StartVertex.Point.IsEqualTo(c.Position) AndAlso e.StopVertex.Point.IsEqualTo(a.Position)))
            LineList.List.Add(New SketchLine With {.StartPoint = a, .EndPoint = c, .Referenced = edge})
        Next
    End Sub

    ''' <summary>A straight slot: its centre, the centre of one end arc and its width.</summary>
    Public Function AddStraightSlotBySlotCenter(CenterPoint As Point2d, EndPoint As Point2d, Width As Double) As SketchEntitiesEnumerator
        Dim c = PointList.Add(CenterPoint), e = PointList.Add(EndPoint)
        Slots.Add(New SketchSlot With {.Center = c, .EndCenter = e, .Width = Width})
        Dim r As New SketchEntitiesEnumerator
        r.List.Add(c)
        r.List.Add(e)
        Return r
    End Function
End Class

Friend Class SketchSlot
    Friend Center, EndCenter As SketchPoint
    Friend Width As Double
End Class

Partial Public Class SketchEntitiesEnumerator
    Inherits InvList(Of SketchEntity)
End Class

Partial Public Class SketchPoints
    Friend Sketch As Sketch

    Public Function Add(Point As Point2d, Optional Fixed As Boolean = False) As SketchPoint
        Dim p As New SketchPoint With {.Sketch = Sketch, .Position = Sketch.ToModel(Point)}
        List.Add(p)
        Return p
    End Function
End Class

Partial Public Class SketchPoint
    ''' <summary>The point in the sketch's coordinates.</summary>
    Public ReadOnly Property Geometry As Point2d
        Get
            Return Sketch.ToSketch(Position)
        End Get
    End Property
End Class

Public Class SketchLines
    Inherits InvList(Of SketchLine)
    Friend Sketch As Sketch

    ''' <summary>A line between two sketch points or two points of the sketch's coordinates (new sketch points).</summary>
    Public Function AddByTwoPoints(StartPoint As Object, EndPoint As Object) As SketchLine
        Dim l As New SketchLine With {.StartPoint = PointOf(StartPoint), .EndPoint = PointOf(EndPoint)}
        List.Add(l)
        Return l
    End Function

    Private Function PointOf(p As Object) As SketchPoint
        If TypeOf p Is SketchPoint Then Return p
        Return Sketch.PointList.Add(CType(p, Point2d))
    End Function
End Class

Partial Public Class SketchLine
    Friend Referenced As Object
    Public Property Construction As Boolean
    Public Property OverrideColor As Color

    Public ReadOnly Property Parent As PlanarSketch
        Get
            Return CType(StartPoint.Sketch, PlanarSketch)
        End Get
    End Property

    ''' <summary>The line in the part's space.</summary>
    Public ReadOnly Property Geometry3d As LineSegment
        Get
            Return New LineSegment With {.StartPoint = StartPoint.Position.Copy(), .EndPoint = EndPoint.Position.Copy()}
        End Get
    End Property

    ''' <summary>What a projected line was projected from (an edge, a sketch line); empty for a drawn line.</summary>
    Public ReadOnly Property ReferencedEntity As ObjectsEnumerator
        Get
            Return New ObjectsEnumerator(If(Referenced Is Nothing, New Object() {}, {Referenced}))
        End Get
    End Property
End Class

Public Class SketchCircles
    Inherits InvList(Of SketchCircle)
    Friend Sketch As Sketch

    Public Function AddByCenterRadius(CenterPoint As Object, Radius As Double) As SketchCircle
        Dim c As New SketchCircle With {.Center = If(TypeOf CenterPoint Is SketchPoint, CenterPoint, Sketch.PointList.Add(CType(CenterPoint, Point2d))), .Radius = Radius}
        List.Add(c)
        Return c
    End Function
End Class

Partial Public Class SketchCircle
    Friend Center As SketchPoint
    Friend Radius As Double
End Class

''' <summary>Horizontal, vertical and equal-length constraints, recorded.</summary>
Public Class GeometricConstraints
    Inherits InvList(Of GeometricConstraint)

    Public Function AddHorizontal(Line As SketchLine, Optional CheckForCoincidentConstraints As Boolean = True) As GeometricConstraint
        Return Added("Horizontal", Line)
    End Function

    Public Function AddVertical(Line As SketchLine, Optional CheckForCoincidentConstraints As Boolean = True) As GeometricConstraint
        Return Added("Vertical", Line)
    End Function

    Public Function AddEqualLength(LineOne As SketchLine, LineTwo As SketchLine) As GeometricConstraint
        Return Added("EqualLength", LineOne, LineTwo)
    End Function

    Private Function Added(kind As String, ParamArray lines() As SketchLine) As GeometricConstraint
        Dim c As New GeometricConstraint With {.Kind = kind, .Lines = lines}
        List.Add(c)
        Return c
    End Function
End Class

Public Class GeometricConstraint
    Friend Kind As String
    Friend Lines As SketchLine()
End Class

' ---------------------------------------------------------------- profiles

Public Class Profiles
    Inherits InvList(Of Profile)
    Friend Sketch As PlanarSketch

    ''' <summary>The closed loops of the sketch's lines, its circles and its slots.</summary>
    Public Function AddForSolid(Optional Combine As Boolean = True) As Profile
        Dim p As New Profile With {.Sketch = Sketch}
        Dim free = Sketch.LineList.List.Where(Function(l) Not l.Construction).ToList()
        While free.Count > 0
            Dim first = free(0)
            free.RemoveAt(0)
            Dim chain As New List(Of SketchLine) From {first}
            Dim start = first.StartPoint.Position, cur = first.EndPoint.Position
            Dim polygon As New List(Of Point2d) From {Sketch.ToSketch(start)}
            Do Until cur.IsEqualTo(start)
                polygon.Add(Sketch.ToSketch(cur))
                Dim c = cur
                Dim [next] = free.FirstOrDefault(Function(l) l.StartPoint.Position.IsEqualTo(c) OrElse l.EndPoint.Position.IsEqualTo(c))
                If [next] Is Nothing Then Exit Do
                free.Remove([next])
                chain.Add([next])
                cur = If([next].StartPoint.Position.IsEqualTo(c), [next].EndPoint.Position, [next].StartPoint.Position)
            Loop
            If cur.IsEqualTo(start) Then
                p.Polygons.Add(polygon)
                p.Lines.AddRange(chain)
            End If
        End While
        p.Lines.Sort(Function(a, b) Sketch.LineList.List.IndexOf(a).CompareTo(Sketch.LineList.List.IndexOf(b)))
        For Each c As SketchCircle In Sketch.SketchCircles
            p.Rounds.Add(New KeyValuePair(Of Point, Double)(c.Center.Position, c.Radius))
        Next
        For Each s In Sketch.Slots
            Dim c = s.Center.Position, e = s.EndCenter.Position
            p.Rounds.Add(New KeyValuePair(Of Point, Double)(e, s.Width / 2))
            p.Rounds.Add(New KeyValuePair(Of Point, Double)(New Point(2 * c.X - e.X, 2 * c.Y - e.Y, 2 * c.Z - e.Z), s.Width / 2))
        Next
        List.Add(p)
        Return p
    End Function
End Class

Partial Public Class Profile
    Friend Sketch As PlanarSketch
    ''' <summary>The closed loops, as polygons in the sketch's coordinates.</summary>
    Friend ReadOnly Polygons As New List(Of List(Of Point2d))
    ''' <summary>The loops' lines in the sketch's order.</summary>
    Friend ReadOnly Lines As New List(Of SketchLine)
    ''' <summary>Round regions: centre in the part's space and radius.</summary>
    Friend ReadOnly Rounds As New List(Of KeyValuePair(Of Point, Double))

    ''' <summary>The loops as rectangles {x0, x1, y0, y1} of the sketch, slab by slab along X.</summary>
    Friend Function Rectangles() As List(Of Double())
        Dim r As New List(Of Double())
        For Each poly In Polygons
            Dim xs = poly.Select(Function(p) Math.Round(p.X, 9)).Distinct().OrderBy(Function(x) x).ToList()
            For k = 0 To xs.Count - 2
                Dim xa = xs(k), xb = xs(k + 1), xm = (xa + xb) / 2
                ' The sides crossing the slab, each as its Y at xa and at xb, from the bottom up.
                Dim sides As New List(Of Double())
                For i = 0 To poly.Count - 1
                    Dim p = poly(i), q = poly((i + 1) Mod poly.Count)
                    If Min(p.X, q.X) < xm AndAlso Max(p.X, q.X) > xm Then
                        Dim at = Function(x As Double) p.Y + (q.Y - p.Y) * (x - p.X) / (q.X - p.X)
                        sides.Add({at(xa), at(xb), at(xm)})
                    End If
                Next
                sides.Sort(Function(a, b) a(2).CompareTo(b(2)))
                For i = 0 To sides.Count - 2 Step 2
                    r.Add({xa, xb, Min(sides(i)(0), sides(i)(1)), Max(sides(i + 1)(0), sides(i + 1)(1))})
                Next
            Next
        Next
        Return r
    End Function
End Class

' ---------------------------------------------------------------- features

Partial Public Class PartFeatures
    Private _extrudeFeatures As ExtrudeFeatures
    Private _splitFeatures As SplitFeatures
    Private _patterns As RectangularPatternFeatures

    Public ReadOnly Property ExtrudeFeatures As ExtrudeFeatures
        Get
            If _extrudeFeatures Is Nothing Then _extrudeFeatures = New ExtrudeFeatures With {.Def = Def}
            Return _extrudeFeatures
        End Get
    End Property

    Public ReadOnly Property SplitFeatures As SplitFeatures
        Get
            If _splitFeatures Is Nothing Then _splitFeatures = New SplitFeatures With {.Def = Def}
            Return _splitFeatures
        End Get
    End Property

    Public ReadOnly Property RectangularPatternFeatures As RectangularPatternFeatures
        Get
            If _patterns Is Nothing Then _patterns = New RectangularPatternFeatures With {.Def = Def}
            Return _patterns
        End Get
    End Property

    ''' <summary>A path along the given sketch lines.</summary>
    Public Function CreateSpecifiedPath(Curves As ObjectCollection) As Path
        Return New Path With {.Curves = Curves.List.ToList()}
    End Function
End Class

Partial Public Class Path
    Friend Curves As List(Of Object)
End Class

Public Class ExtrudeFeatures
    Inherits InvList(Of ExtrudeFeature)
    Friend Def As PartComponentDefinition

    Public Function CreateExtrudeDefinition(Profile As Profile, Operation As PartFeatureOperationEnum) As ExtrudeDefinition
        Return New ExtrudeDefinition With {.Profile = Profile, .Operation = Operation}
    End Function

    Public Function Add(Definition As ExtrudeDefinition) As ExtrudeFeature
        Dim d = Definition
        Dim s = d.Profile.Sketch
        Dim dist As Double = If(TypeOf d.Distance Is String, Def.Parameters.Evaluate(CStr(d.Distance), "cm"), CDbl(d.Distance))
        Dim f As New ExtrudeFeature With {.Name = "拉伸" & (List.Count + 1), .Normal = s.Normal, .T0 = 0, .T1 = dist}
        If d.Direction = PartFeatureExtentDirectionEnum.kNegativeExtentDirection Then f.T0 = -dist : f.T1 = 0
        If d.Direction = PartFeatureExtentDirectionEnum.kSymmetricExtentDirection Then f.T0 = -dist / 2 : f.T1 = dist / 2
        f.Bodies = If(d.AffectedBodies Is Nothing, Def.SurfaceBodies.List.ToList(), d.AffectedBodies.List.Select(Function(b) CType(CType(b, SurfaceBody).Native(), SurfaceBody)).ToList())
        f.Rounds.AddRange(d.Profile.Rounds)
        For Each r In d.Profile.Rectangles()
            Dim corners = {s.ToModel(New Point2d(r(0), r(2))), s.ToModel(New Point2d(r(1), r(3)))}
            If {s.XAxis, s.YAxis}.Any(Function(a) Abs(Abs(a.X) + Abs(a.Y) + Abs(a.Z) - 1) > 0.000001) Then Throw New NotSupportedException("A sketch whose axes are not the model's makes no boxes.")
            Dim pts = corners.SelectMany(Function(c) {f.T0, f.T1}.Select(Function(t) New Point(c.X + f.Normal.X * t, c.Y + f.Normal.Y * t, c.Z + f.Normal.Z * t))).ToList()
            f.Boxes.Add(Box.Around(pts.Select(Function(p) New Box(p, p))))
        Next

        If d.Operation = PartFeatureOperationEnum.kJoinOperation Then
            If f.Rounds.Count > 0 Then Throw New NotSupportedException("A round profile joined makes no box.")
            Dim body = f.Bodies(0)
            Dim added As New List(Of Face)
            For Each b In f.Boxes
                Dim x As New BodyBox(body, {b.MinPoint.X, b.MinPoint.Y, b.MinPoint.Z}, {b.MaxPoint.X, b.MaxPoint.Y, b.MaxPoint.Z}, Nothing)
                body.Boxes.Add(x)
                added.AddRange(x.Faces)
            Next
            ' The faces along the profile's lines, line by line, then the rest.
            For Each l In d.Profile.Lines
                Dim g = l.Geometry3d, mid = l.Geometry3d.MidPoint
                Dim along = g.StartPoint.VectorTo(g.EndPoint)
                For Each x In added.ToList()
                    Dim n = x.LocalNormal
                    Dim nv As New Vector(n(0), n(1), n(2))
                    If Abs(nv.DotProduct(f.Normal)) < 0.000001 AndAlso Abs(nv.DotProduct(along)) < 0.000001 AndAlso x.LocalBox().Contains(mid) Then
                        f.FaceList.Add(x)
                        added.Remove(x)
                    End If
                Next
            Next
            f.FaceList.AddRange(added)
        Else
            For Each body In f.Bodies
                For Each b In f.Boxes
                    f.FaceList.AddRange(Solids.CutBox(body, b))
                Next
                For Each r In f.Rounds
                    f.FaceList.AddRange(Solids.Bore(body, r.Key, f.Normal, r.Value, f.T0, f.T1).Select(Function(h) h.Face))
                Next
            Next
        End If
        List.Add(f)
        Def.Document.Dirty = True
        Return f
    End Function
End Class

Partial Public Class ExtrudeDefinition
    Friend Profile As Profile
    Friend Operation As PartFeatureOperationEnum
    Friend Distance As Object = 0.0
    ''' <summary>0: along the sketch's normal.</summary>
    Friend Direction As PartFeatureExtentDirectionEnum

    ''' <summary>The bodies the feature acts on (Nothing: all of the part's).</summary>
    Public Property AffectedBodies As ObjectCollection

    ''' <summary>The extent: a distance in cm or an expression.</summary>
    Public Sub SetDistanceExtent(Distance As Object, Direction As PartFeatureExtentDirectionEnum)
        Me.Distance = Distance
        Me.Direction = Direction
    End Sub
End Class

Partial Public Class ExtrudeFeature
    Public Property Name As String
    Friend Normal As UnitVector
    ''' <summary>The extent along the normal, from the sketch plane.</summary>
    Friend T0, T1 As Double
    Friend Bodies As List(Of SurfaceBody)
    Friend ReadOnly Boxes As New List(Of Box)
    Friend ReadOnly Rounds As New List(Of KeyValuePair(Of Point, Double))
    Friend ReadOnly FaceList As New List(Of Face)

    Public ReadOnly Property Faces As Faces
        Get
            Return New Faces(FaceList)
        End Get
    End Property
End Class

Public Class SplitFeatures
    Inherits InvList(Of SplitFeature)
    Friend Def As PartComponentDefinition

    ''' <summary>Cuts the body in two with the plane the path's sketch line sweeps along its sketch's normal.</summary>
    Public Function SplitBody(SplittingEntity As Object, Body As SurfaceBody) As SplitFeature
        Dim line = CType(CType(SplittingEntity, Path).Curves(0), SketchLine)
        Dim g = line.Geometry3d
        Dim a = Solids.AxisOf(g.Direction.CrossProduct(line.Parent.Normal))
        Dim at = {g.StartPoint.X, g.StartPoint.Y, g.StartPoint.Z}(a)
        Dim src = CType(Body.Native(), SurfaceBody)
        If Not (src.Boxes.Any(Function(x) x.Local().Lo(a) < at - Solids.Tol) AndAlso src.Boxes.Any(Function(x) x.Local().Hi(a) > at + Solids.Tol)) Then
            Throw New InvalidOperationException("The splitting plane does not cross the body.")
        End If
        Dim i = Def.SurfaceBodies.Count + 1
        While Def.SurfaceBodies.List.Exists(Function(b) b.Name = "实体" & i) : i += 1 : End While
        Dim other As New SurfaceBody With {.Def = Def, .Name = "实体" & i, .AppearanceName = src.AppearanceName}
        Dim f As New SplitFeature With {.Name = "分割" & (List.Count + 1)}
        For Each x In src.Boxes.ToList()
            Dim b = x.Local()
            If b.Hi(a) <= at + Solids.Tol Then
                If b.Hi(a) > at - Solids.Tol Then f.FaceList.Add(Solids.NewFace(x, 2 * a + 1))
            ElseIf b.Lo(a) >= at - Solids.Tol Then
                src.Boxes.Remove(x)
                Dim y As New BodyBox(other, CType(x.MinSpec.Clone(), Object()), CType(x.MaxSpec.Clone(), Object()), x.AppearanceName)
                other.Boxes.Add(y)
                If b.Lo(a) < at + Solids.Tol Then f.FaceList.Add(y.Faces(2 * a))
            Else
                Dim mn = CType(x.MinSpec.Clone(), Object())
                mn(a) = at
                Dim y As New BodyBox(other, mn, CType(x.MaxSpec.Clone(), Object()), x.AppearanceName)
                other.Boxes.Add(y)
                x.MaxSpec(a) = at
                f.FaceList.Add(Solids.NewFace(x, 2 * a + 1))
                f.FaceList.Add(y.Faces(2 * a))
            End If
        Next
        For Each h In src.Holes.ToList()
            If h.Center(a) > at Then
                src.Holes.Remove(h)
                other.Holes.Add(New Hole(other, h.Center, h.Axis, h.Radius, h.Depth))
            End If
        Next
        Def.SurfaceBodies.List.Insert(Def.SurfaceBodies.List.IndexOf(src) + 1, other)
        f.Bodies = {src, other}
        List.Add(f)
        Def.Document.Dirty = True
        Return f
    End Function
End Class

Partial Public Class SplitFeature
    Public Property Name As String
    Friend ReadOnly FaceList As New List(Of Face)
    Friend Bodies As SurfaceBody()

    ''' <summary>The new faces at the splitting plane.</summary>
    Public ReadOnly Property Faces As Faces
        Get
            Return New Faces(FaceList)
        End Get
    End Property

    ''' <summary>The two bodies, the one before the plane first.</summary>
    Public ReadOnly Property SurfaceBodies As SurfaceBodies
        Get
            Dim s As New SurfaceBodies(Nothing)
            s.List.AddRange(Bodies)
            Return s
        End Get
    End Property
End Class

Public Class RectangularPatternFeatures
    Inherits InvList(Of RectangularPatternFeature)
    Friend Def As PartComponentDefinition

    Public Function CreateDefinition(ParentFeatures As ObjectCollection, XDirectionEntity As Object, NaturalXDirection As Boolean, XCount As Object, XSpacing As Object, Optional XSpacingType As PatternSpacingTypeEnum = PatternSpacingTypeEnum.kDefault) As RectangularPatternFeatureDefinition
        Return New RectangularPatternFeatureDefinition With {.Parents = ParentFeatures.List.ToList(), .XDirectionEntity = XDirectionEntity, .NaturalXDirection = NaturalXDirection, .XCount = XCount, .XSpacing = XSpacing}
    End Function

    ''' <summary>Element (i, j), numbered along X first, bores the parents' round holes moved i X spacings and j Y spacings.</summary>
    Public Function AddByDefinition(Definition As RectangularPatternFeatureDefinition) As RectangularPatternFeature
        Dim d = Definition
        Dim u = Direction(d.XDirectionEntity, d.NaturalXDirection), xs = Length(d.XSpacing)
        Dim v = If(d.YDirectionEntity Is Nothing, New UnitVector(0, 0, 0), Direction(d.YDirectionEntity, d.NaturalYDirection)), ys = Length(d.YSpacing)
        Dim f As New RectangularPatternFeature With {.Name = "矩形阵列" & (List.Count + 1)}
        For j = 0 To CInt(d.YCount) - 1
            For i = 0 To CInt(d.XCount) - 1
                Dim e As New FeaturePatternElement
                If i > 0 OrElse j > 0 Then
                    For Each p As ExtrudeFeature In d.Parents
                        If p.Boxes.Count > 0 Then Throw New NotSupportedException("Only round cuts are patterned.")
                        Dim bodies = If(d.AffectedBodies Is Nothing, p.Bodies, d.AffectedBodies.List.Select(Function(b) CType(CType(b, SurfaceBody).Native(), SurfaceBody)).ToList())
                        For Each r In p.Rounds
                            Dim c As New Point(r.Key.X + u.X * xs * i + v.X * ys * j, r.Key.Y + u.Y * xs * i + v.Y * ys * j, r.Key.Z + u.Z * xs * i + v.Z * ys * j)
                            For Each b In bodies
                                e.Holes.AddRange(Solids.Bore(b, c, p.Normal, r.Value, p.T0, p.T1))
                            Next
                        Next
                    Next
                End If
                f.PatternElements.List.Add(e)
            Next
        Next
        List.Add(f)
        Def.Document.Dirty = True
        Return f
    End Function

    ''' <summary>A face's normal or an edge's direction, reversed when not natural.</summary>
    Private Shared Function Direction(entity As Object, natural As Boolean) As UnitVector
        Dim d As UnitVector
        If TypeOf entity Is Face Then
            Dim n = CType(CType(entity, Face).Native(), Face).LocalNormal
            d = New UnitVector(n(0), n(1), n(2))
        Else
            d = CType(CType(entity, Edge).Geometry, LineSegment).Direction
        End If
        Return If(natural, d, New UnitVector(-d.X, -d.Y, -d.Z))
    End Function

    Private Function Length(value As Object) As Double
        If TypeOf value Is String Then Return Def.Parameters.Evaluate(CStr(value), "cm")
        Return CDbl(value)
    End Function
End Class

Partial Public Class RectangularPatternFeatureDefinition
    Friend Parents As List(Of Object)
    Friend XDirectionEntity As Object
    Friend NaturalXDirection As Boolean
    Friend XCount, XSpacing As Object
    Public Property YDirectionEntity As Object
    Public Property NaturalYDirection As Boolean = True
    Public Property YCount As Object = 1
    Public Property YSpacing As Object = 0.0
    Public Property AffectedBodies As ObjectCollection
End Class

Partial Public Class RectangularPatternFeature
    Public Property Name As String
    Public ReadOnly Property PatternElements As New FeaturePatternElements

    ''' <summary>The holes of its elements that are not suppressed.</summary>
    Public ReadOnly Property Faces As Faces
        Get
            Return New Faces(PatternElements.List.Where(Function(e) Not e.Suppressed).SelectMany(Function(e) e.Holes).Select(Function(h) h.Face))
        End Get
    End Property
End Class

Public Class FeaturePatternElements
    Inherits InvList(Of FeaturePatternElement)
End Class

Public Class FeaturePatternElement
    Friend ReadOnly Holes As New List(Of Hole)
    Private _suppressed As Boolean

    ''' <summary>Suppressing takes the element's holes out of their bodies; unsuppressing puts them back.</summary>
    Public Property Suppressed As Boolean
        Get
            Return _suppressed
        End Get
        Set(v As Boolean)
            If v = _suppressed Then Return
            _suppressed = v
            For Each h In Holes
                If v Then h.Body.Holes.Remove(h) Else h.Body.Holes.Add(h)
            Next
        End Set
    End Property
End Class

''' <summary>Cutting a body's boxes.</summary>
Friend Module Solids
    Friend Const Tol As Double = 0.000001

    ''' <summary>The model axis (0, 1, 2) the vector runs along.</summary>
    Function AxisOf(v As UnitVector) As Integer
        Dim c = {Abs(v.X), Abs(v.Y), Abs(v.Z)}
        For a = 0 To 2
            If c(a) > 0.999999 Then Return a
        Next
        Throw New NotSupportedException("Box bodies are cut only square to a model axis.")
    End Function

    ''' <summary>Gives the box a new face on that side (0..5: -X, +X, -Y, +Y, -Z, +Z).</summary>
    Function NewFace(x As BodyBox, side As Integer) As Face
        Dim f As New Face With {.Box = x, .Side = side}
        x.Faces(side) = f
        Return f
    End Function

    ''' <summary>Takes the box cut out of the body; returns the body's faces on the cut's sides.</summary>
    Function CutBox(body As SurfaceBody, cut As Box) As List(Of Face)
        For Each x In body.Boxes.ToList()
            Dim b = x.Local()
            If {0, 1, 2}.Any(Function(k) Min(b.Hi(k), cut.Hi(k)) - Max(b.Lo(k), cut.Lo(k)) <= Tol) Then Continue For
            Dim within = {0, 1, 2}.Where(Function(k) cut.Lo(k) > b.Lo(k) + Tol OrElse cut.Hi(k) < b.Hi(k) - Tol).ToList()
            If within.Count = 0 Then
                body.Boxes.Remove(x)
            ElseIf within.Count = 1 AndAlso cut.Lo(within(0)) <= b.Lo(within(0)) + Tol Then
                x.MinSpec(within(0)) = cut.Hi(within(0))
                NewFace(x, 2 * within(0))
            ElseIf within.Count = 1 AndAlso cut.Hi(within(0)) >= b.Hi(within(0)) - Tol Then
                x.MaxSpec(within(0)) = cut.Lo(within(0))
                NewFace(x, 2 * within(0) + 1)
            Else
                ' What is left, in pieces.
                body.Boxes.Remove(x)
                Dim lo = {b.Lo(0), b.Lo(1), b.Lo(2)}, hi = {b.Hi(0), b.Hi(1), b.Hi(2)}
                For k = 0 To 2
                    If cut.Lo(k) > lo(k) + Tol Then
                        Dim h = CType(hi.Clone(), Double())
                        h(k) = cut.Lo(k)
                        body.Boxes.Add(New BodyBox(body, lo.Cast(Of Object).ToArray(), h.Cast(Of Object).ToArray(), x.AppearanceName))
                        lo(k) = cut.Lo(k)
                    End If
                    If cut.Hi(k) < hi(k) - Tol Then
                        Dim l = CType(lo.Clone(), Double())
                        l(k) = cut.Hi(k)
                        body.Boxes.Add(New BodyBox(body, l.Cast(Of Object).ToArray(), hi.Cast(Of Object).ToArray(), x.AppearanceName))
                        hi(k) = cut.Hi(k)
                    End If
                Next
            End If
        Next
        Dim r As New List(Of Face)
        For Each x In body.Boxes
            Dim b = x.Local()
            For Each f In x.Faces
                Dim a = f.Side \ 2
                Dim onSide = If(f.Side Mod 2 = 1, Abs(b.Hi(a) - cut.Lo(a)), Abs(b.Lo(a) - cut.Hi(a))) < Tol
                If onSide AndAlso {0, 1, 2}.All(Function(k) k = a OrElse Min(b.Hi(k), cut.Hi(k)) - Max(b.Lo(k), cut.Lo(k)) > Tol) Then r.Add(f)
            Next
        Next
        Return r
    End Function

    ''' <summary>
    ''' Round holes about the line through the centre along n, from t0 to t1 along n: one through
    ''' each box of the body whose cross-section holds the line, entering on the side n points to.
    ''' </summary>
    Function Bore(body As SurfaceBody, centre As Point, n As UnitVector, radius As Double, t0 As Double, t1 As Double) As List(Of Hole)
        Dim a = AxisOf(n)
        Dim c = {centre.X, centre.Y, centre.Z}, s = Sign({n.X, n.Y, n.Z}(a))
        Dim lo = Min(c(a) + s * t0, c(a) + s * t1), hi = Max(c(a) + s * t0, c(a) + s * t1)
        Dim r As New List(Of Hole)
        For Each x In body.Boxes
            Dim b = x.Local()
            If {0, 1, 2}.Any(Function(k) k <> a AndAlso (c(k) < b.Lo(k) - Tol OrElse c(k) > b.Hi(k) + Tol)) Then Continue For
            Dim l = Max(lo, b.Lo(a)), h = Min(hi, b.Hi(a))
            If h - l <= Tol Then Continue For
            Dim e = CType(c.Clone(), Double())
            e(a) = If(s > 0, h, l)
            Dim hole As New Hole(body, e, {-n.X, -n.Y, -n.Z}, radius, h - l)
            body.Holes.Add(hole)
            r.Add(hole)
        Next
        Return r
    End Function
End Module
