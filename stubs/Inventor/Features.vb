' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): part features, sketches
' and work axes made on a part. An iFeature read from a .ide file adds its holes to the part's body
' (cylinder faces, see Hole in Geometry.vb), its parameters to the part's parameters and its sketch,
' with a hole-centre point per hole, as the part's last sketch. They live in memory: a saved part
' keeps the holes and the parameters.
'
' The .ide file (the stand-in's iFeature format), JSON, lengths in mm:
' {
'   "type": "iFeature",
'   "inputs": [ { "name": "草图平面1", "kind": "plane" },         the planar face the sketch lies on
'               { "name": "参考直线1", "kind": "line" },          a straight edge: the reference line
'               { "name": "距离", "expression": "150 mm" } ],     a parameter input, with its default
'   "holeCenters": [ { "along": "距离", "across": "Width / 2" } ],
'   "hole": { "diameter": "孔径", "length": "孔长" }
' }
' A hole centre lies on the sketch plane at "along" from the reference line (square to it, towards
' the face's middle) and "across" along the reference line from its start point; both are
' expressions over the parameter inputs. Each centre is a round hole of "diameter" through the box
' the face belongs to. With "length" larger than the diameter it is a slot running "along", whose
' two round ends are its hole faces (the straight walls are not modelled); the sketch keeps one
' hole-centre point, the slot's middle.
' Placed as "<file name>:<n>" (HoleX1:1), its parameters are named "<feature name>:<input>"
' (HoleX1:1:距离) and moving one of them moves the holes.
Imports System.Globalization
Imports Newtonsoft.Json.Linq

Partial Public Class PartComponentDefinition
    Private _features As PartFeatures
    Private ReadOnly _sketches As New PlanarSketches

    ''' <summary>The part's features (PartFeatures); Object, as the add-in also reaches members the stand-in lacks.</summary>
    Public ReadOnly Property Features As Object
        Get
            If _features Is Nothing Then _features = New PartFeatures With {.Def = Me}
            Return _features
        End Get
    End Property

    ''' <summary>The part's sketches (PlanarSketches), the newest last.</summary>
    Public ReadOnly Property Sketches As Object
        Get
            Return _sketches
        End Get
    End Property
End Class

Partial Public Class PartFeatures
    Friend Def As PartComponentDefinition
    Private _iFeatures As iFeatures

    Public ReadOnly Property iFeatures As iFeatures
        Get
            If _iFeatures Is Nothing Then _iFeatures = New iFeatures With {.Def = Def}
            Return _iFeatures
        End Get
    End Property
End Class

Public Class PlanarSketches
    Inherits InvList(Of PlanarSketch)
End Class

' ---------------------------------------------------------------- iFeatures

Public Class iFeatures
    Inherits InvList(Of iFeature)
    Friend Def As PartComponentDefinition

    ''' <summary>Reads the .ide file; its inputs start with their defaults.</summary>
    Public Function CreateiFeatureDefinition(FileName As String) As iFeatureDefinition
        If Not IO.File.Exists(FileName) Then Throw New IO.FileNotFoundException("The iFeature does not exist: " & FileName, FileName)
        Dim j = JObject.Parse(IO.File.ReadAllText(FileName))
        Dim d As New iFeatureDefinition With {.FileName = FileName, .Json = j}
        For Each o As JObject In j("inputs")
            Dim input As iFeatureInput
            Select Case CStr(o("kind"))
                Case "plane" : input = New iFeatureSketchPlaneInput
                Case "line" : input = New iFeatureEntityInput
                Case Else : input = New iFeatureParameterInput With {.Expression = CStr(o("expression"))}
            End Select
            input.Name = CStr(o("name"))
            d.iFeatureInputs.List.Add(input)
        Next
        Return d
    End Function

    ''' <summary>Places the definition with its inputs as they are set: parameters, sketch and holes.</summary>
    Public Function Add(Definition As iFeatureDefinition) As iFeature
        Dim baseName = IO.Path.GetFileNameWithoutExtension(Definition.FileName.Substring(Definition.FileName.LastIndexOf("\"c) + 1))
        Dim n = 1
        While List.Exists(Function(x) x.Name = baseName & ":" & n) : n += 1 : End While
        Dim f As New iFeature With {.Name = baseName & ":" & n, .Def = Def}
        Dim face As Face = Nothing, line As Edge = Nothing
        ' As in Inventor, the sketch plane and the line are the part's own face and edge: an assembly's proxy is refused.
        Dim entities = Definition.iFeatureInputs.List.Select(Function(i) If(TypeOf i Is iFeatureSketchPlaneInput, CType(i, iFeatureSketchPlaneInput).PlaneInput, TryCast(i, iFeatureEntityInput)?.Entity))
        If entities.Any(Function(e) TypeOf e Is ModelEntity AndAlso CType(e, ModelEntity).ContainingOccurrence IsNot Nothing) Then Throw New ArgumentException("The parameter is incorrect.")
        For Each input As iFeatureInput In Definition.iFeatureInputs
            Select Case True
                Case TypeOf input Is iFeatureSketchPlaneInput
                    face = CType(CType(input, iFeatureSketchPlaneInput).PlaneInput, Face).Native()
                Case TypeOf input Is iFeatureEntityInput
                    line = CType(CType(input, iFeatureEntityInput).Entity, Edge).Native()
                Case Else
                    Dim p = Def.Parameters.AddNew(f.Name & ":" & input.Name, CType(input, iFeatureParameterInput).Expression, "mm", False)
                    f.InputNames.Add(input.Name)
                    f.Params.Add(p)
            End Select
        Next
        f.Build(face, line, Definition.Json)
        List.Add(f)
        CType(Def.Sketches, PlanarSketches).List.Add(f.Sketch)
        Def.Document.Dirty = True
        Return f
    End Function
End Class

Partial Public Class iFeatureDefinition
    Friend FileName As String
    Friend Json As JObject
    Public ReadOnly Property iFeatureInputs As New iFeatureInputs
End Class

Public Class iFeatureInputs
    Inherits InvList(Of iFeatureInput)
End Class

Partial Public Class iFeatureInput
    Public Property Name As String
End Class

Partial Public Class iFeatureSketchPlaneInput
    Public Property PlaneInput As Object
End Class

Partial Public Class iFeatureEntityInput
    Public Property Entity As Object
End Class

Partial Public Class iFeatureParameterInput
    Public Property Expression As String
End Class

Partial Public Class iFeature
    Public Property Name As String
    Friend Def As PartComponentDefinition
    Friend ReadOnly InputNames As New List(Of String)
    Friend ReadOnly Params As New List(Of Parameter)
    Friend Sketch As PlanarSketch
    Private along, across As New List(Of String)
    Private diameter, slotLength As String
    Private ReadOnly centres As New List(Of SketchPoint)
    Private ReadOnly holes As New List(Of Hole)

    ''' <summary>The feature's parameters (in the part's parameters too).</summary>
    Public ReadOnly Property Parameters As InvList(Of Parameter)
        Get
            Return New InvList(Of Parameter)(Params)
        End Get
    End Property

    Public ReadOnly Property Sketches As PlanarSketches
        Get
            Dim s As New PlanarSketches
            s.List.Add(Sketch)
            Return s
        End Get
    End Property

    ''' <summary>The sketch on the face with the reference line's start as origin, and one hole per centre.</summary>
    Friend Sub Build(face As Face, line As Edge, j As JObject)
        Dim n = face.LocalNormal
        Dim normal As New UnitVector(n(0), n(1), n(2))
        Dim onFace = face.PointOnFace
        Dim start = line.StartVertex.Point, [stop] = line.StopVertex.Point
        Dim lift = onFace.VectorTo(start).DotProduct(normal)
        start.TranslateBy(New Vector(-normal.X * lift, -normal.Y * lift, -normal.Z * lift))
        Dim u = start.VectorTo([stop]).AsUnitVector()
        Dim w = start.VectorTo(onFace)
        Dim k = w.DotProduct(u)
        Dim v = New Vector(w.X - u.X * k, w.Y - u.Y * k, w.Z - u.Z * k).AsUnitVector()
        Sketch = New PlanarSketch With {.Def = Def, .Origin = start, .XAxis = u, .YAxis = v, .Normal = normal}

        For Each c As JObject In j("holeCenters")
            along.Add(CStr(c("along")))
            across.Add(CStr(c("across")))
        Next
        diameter = CStr(j("hole")("diameter"))
        slotLength = CStr(j("hole")("length"))
        Dim local = Values()
        Dim ends = If(slotLength IsNot Nothing AndAlso local.Evaluate(slotLength, "mm") > local.Evaluate(diameter, "mm"), 2, 1)
        Dim box = face.Box.Local()
        Dim depth = box.Hi(face.Side \ 2) - box.Lo(face.Side \ 2)
        For i = 0 To along.Count - 1
            Dim p As New SketchPoint With {.Sketch = Sketch, .HoleCenter = True}
            Sketch.PointList.List.Add(p)
            centres.Add(p)
            For e = 1 To ends
                Dim h As New Hole(face.Box.Body, {0, 0, 0}, {-normal.X, -normal.Y, -normal.Z}, 0, depth)
                face.Box.Body.Holes.Add(h)
                holes.Add(h)
            Next
        Next
        Place()
        For Each p In Params
            p.Changed = AddressOf Place
        Next
    End Sub

    ''' <summary>The parameters' current values under their input names, for the hole expressions.</summary>
    Private Function Values() As Parameters
        Dim local As New Parameters
        For i = 0 To Params.Count - 1
            local.AddNew(InputNames(i), CDbl(Params(i).Value).ToString("0.##########", CultureInfo.InvariantCulture) & " cm", "cm", False)
        Next
        Return local
    End Function

    ''' <summary>Puts the hole centres and the holes where the parameters say.</summary>
    Private Sub Place()
        Dim local = Values()
        Dim r = local.Evaluate(diameter, "mm") / 2
        Dim ends = holes.Count \ centres.Count
        Dim half = If(ends = 2, Math.Max(0, local.Evaluate(slotLength, "mm") / 2 - r), 0)
        Dim s = Sketch
        For i = 0 To centres.Count - 1
            Dim a = local.Evaluate(along(i), "mm"), c = local.Evaluate(across(i), "mm")
            Dim p = New Point(s.Origin.X + s.YAxis.X * a + s.XAxis.X * c, s.Origin.Y + s.YAxis.Y * a + s.XAxis.Y * c, s.Origin.Z + s.YAxis.Z * a + s.XAxis.Z * c)
            centres(i).Position = p
            For e = 0 To ends - 1
                Dim off = If(ends = 2, If(e = 0, -half, half), 0)
                Dim h = holes(i * ends + e)
                h.Center = {p.X + s.YAxis.X * off, p.Y + s.YAxis.Y * off, p.Z + s.YAxis.Z * off}
                h.Radius = r
            Next
        Next
    End Sub
End Class

' ---------------------------------------------------------------- sketches

''' <summary>A sketch: a plane in the part's space with an origin and two in-plane axes.</summary>
Partial Public Class Sketch
    Friend Def As PartComponentDefinition
    Friend Origin As Point
    Friend XAxis, YAxis, Normal As UnitVector
    Friend ReadOnly PointList As New SketchPoints With {.Sketch = Me}
    Private ReadOnly _dimensions As New DimensionConstraints With {.Sketch = Me}

    ''' <summary>The sketch's points (SketchPoints).</summary>
    Public ReadOnly Property SketchPoints As Object
        Get
            Return PointList
        End Get
    End Property

    Public ReadOnly Property DimensionConstraints As DimensionConstraints
        Get
            Return _dimensions
        End Get
    End Property

    ''' <summary>A straight edge (or another sketch's line) projected onto the sketch plane: a sketch line between two new sketch points.</summary>
    Public Function AddByProjectingEntity(Entity As Object) As SketchLine
        Dim a As Point, b As Point
        If TypeOf Entity Is SketchLine Then
            a = CType(Entity, SketchLine).StartPoint.Position : b = CType(Entity, SketchLine).EndPoint.Position
        Else
            Dim e = CType(CType(Entity, Edge).Native(), Edge)
            a = e.StartVertex.Point : b = e.StopVertex.Point
        End If
        Dim l As New SketchLine With {.StartPoint = Project(a), .EndPoint = Project(b), .Referenced = Entity}
        PointList.List.Add(l.StartPoint)
        PointList.List.Add(l.EndPoint)
        LineList.List.Add(l)
        Return l
    End Function

    Private Function Project(p As Point) As SketchPoint
        Dim d = Origin.VectorTo(p).DotProduct(Normal)
        Return New SketchPoint With {.Sketch = Me, .Position = New Point(p.X - Normal.X * d, p.Y - Normal.Y * d, p.Z - Normal.Z * d)}
    End Function

    ''' <summary>A point of the part's space in the sketch's coordinates.</summary>
    Friend Function ToSketch(p As Point) As Point2d
        Dim w = Origin.VectorTo(p)
        Return New Point2d(w.DotProduct(XAxis), w.DotProduct(YAxis))
    End Function
End Class

Public Class SketchPoints
    Inherits InvList(Of SketchPoint)
End Class

Partial Public Class SketchPoint
    Friend Sketch As Sketch
    ''' <summary>Where the point is, in the part's space.</summary>
    Friend Position As Point
    Public Property HoleCenter As Boolean
End Class

Partial Public Class SketchLine
    Friend StartPoint, EndPoint As SketchPoint

    Public ReadOnly Property StartSketchPoint As SketchPoint
        Get
            Return StartPoint
        End Get
    End Property

    Public ReadOnly Property EndSketchPoint As SketchPoint
        Get
            Return EndPoint
        End Get
    End Property

    ''' <summary>The line in the sketch's coordinates.</summary>
    Public ReadOnly Property Geometry As LineSegment2d
        Get
            Return New LineSegment2d With {.StartPoint = StartPoint.Sketch.ToSketch(StartPoint.Position), .EndPoint = EndPoint.Sketch.ToSketch(EndPoint.Position)}
        End Get
    End Property
End Class

Public Class LineSegment2d
    Public Property StartPoint As Point2d
    Public Property EndPoint As Point2d
    Public ReadOnly Property MidPoint As Point2d
        Get
            Return New Point2d((StartPoint.X + EndPoint.X) / 2, (StartPoint.Y + EndPoint.Y) / 2)
        End Get
    End Property
End Class

Public Class DimensionConstraints
    Inherits InvList(Of TwoPointDistanceDimConstraint)
    Friend Sketch As Sketch

    ''' <summary>
    ''' A dimension between two sketch points. Its parameter (a new model parameter d0, d1, ... of
    ''' the part) holds the distance between them when it is added (a horizontal or vertical one
    ''' along the sketch's X or Y axis).
    ''' </summary>
    Public Function AddTwoPointDistance(PointOne As SketchPoint, PointTwo As SketchPoint, Orientation As DimensionOrientationEnum, TextPoint As Point2d, Optional Driven As Boolean = False) As TwoPointDistanceDimConstraint
        Dim params = Sketch.Def.Parameters
        Dim k = 0
        While params.Find("d" & k) IsNot Nothing : k += 1 : End While
        Dim mm = PointOne.Position.DistanceTo(PointTwo.Position) * 10
        Dim p1 = Sketch.ToSketch(PointOne.Position), p2 = Sketch.ToSketch(PointTwo.Position)
        If Orientation = DimensionOrientationEnum.kHorizontalDim Then mm = Math.Abs(p2.X - p1.X) * 10
        If Orientation = DimensionOrientationEnum.kVerticalDim Then mm = Math.Abs(p2.Y - p1.Y) * 10
        Dim c As New TwoPointDistanceDimConstraint With {.Parameter = params.AddNew("d" & k, mm.ToString("0.######", CultureInfo.InvariantCulture) & " mm", "mm", False)}
        List.Add(c)
        Return c
    End Function
End Class

Partial Public Class TwoPointDistanceDimConstraint
    Public Property Parameter As Parameter
End Class

' ---------------------------------------------------------------- work axes

Partial Public Class WorkAxes
    ''' <summary>A work axis through the point (a sketch point), along the planar face's normal.</summary>
    Public Function AddByNormalToSurface(Surface As Object, Point As Object, Optional Construction As Boolean = False) As WorkAxis
        Dim f = CType(CType(Surface, Face).Native(), Face)
        Dim p = CType(Point, SketchPoint).Position
        Dim n = 1
        While List.Exists(Function(a) a.Name = "工作轴" & n) : n += 1 : End While
        Dim axis As New WorkAxis(f.Box.Body.Def, "工作轴" & n, {p.X, p.Y, p.Z}, f.LocalNormal)
        List.Add(axis)
        Return axis
    End Function
End Class
