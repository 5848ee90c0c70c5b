' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): bodies, faces, edges,
' vertices and work features from boxes, their proxies in assemblies, and measuring. Every entity
' keeps its local geometry; a proxy applies its occurrence's matrix (Xform) to it.
Imports System.Math
Imports Newtonsoft.Json.Linq

''' <summary>An axis-aligned box in some space; also the RangeBox of entities.</summary>
Public Class Box
    Public Property MinPoint As Point
    Public Property MaxPoint As Point

    Public Sub New(min As Point, max As Point)
        MinPoint = New Point(Math.Min(min.X, max.X), Math.Min(min.Y, max.Y), Math.Min(min.Z, max.Z))
        MaxPoint = New Point(Math.Max(min.X, max.X), Math.Max(min.Y, max.Y), Math.Max(min.Z, max.Z))
    End Sub

    Public Function Contains(p As Point) As Boolean
        Const t = 0.000001
        Return p.X >= MinPoint.X - t AndAlso p.X <= MaxPoint.X + t AndAlso p.Y >= MinPoint.Y - t AndAlso p.Y <= MaxPoint.Y + t AndAlso p.Z >= MinPoint.Z - t AndAlso p.Z <= MaxPoint.Z + t
    End Function

    Public Function Copy() As Box
        Return New Box(MinPoint, MaxPoint)
    End Function

    Friend Function Transformed(m As Matrix) As Box
        Dim pts As New List(Of Point)
        For Each x In {MinPoint.X, MaxPoint.X}
            For Each y In {MinPoint.Y, MaxPoint.Y}
                For Each z In {MinPoint.Z, MaxPoint.Z}
                    Dim p As New Point(x, y, z)
                    p.TransformBy(m)
                    pts.Add(p)
                Next
            Next
        Next
        Return New Box(New Point(pts.Min(Function(p) p.X), pts.Min(Function(p) p.Y), pts.Min(Function(p) p.Z)),
                       New Point(pts.Max(Function(p) p.X), pts.Max(Function(p) p.Y), pts.Max(Function(p) p.Z)))
    End Function

    Friend Shared Function Around(boxes As IEnumerable(Of Box)) As Box
        Dim l = boxes.ToList()
        Return New Box(New Point(l.Min(Function(b) b.MinPoint.X), l.Min(Function(b) b.MinPoint.Y), l.Min(Function(b) b.MinPoint.Z)),
                       New Point(l.Max(Function(b) b.MaxPoint.X), l.Max(Function(b) b.MaxPoint.Y), l.Max(Function(b) b.MaxPoint.Z)))
    End Function

    Friend Function Lo(axis As Integer) As Double
        Return {MinPoint.X, MinPoint.Y, MinPoint.Z}(axis)
    End Function

    Friend Function Hi(axis As Integer) As Double
        Return {MaxPoint.X, MaxPoint.Y, MaxPoint.Z}(axis)
    End Function
End Class

Public Class Box2d
    Public Property MinPoint As Point2d
    Public Property MaxPoint As Point2d
End Class

' ---------------------------------------------------------------- analytic geometry

Public Class Plane
    Public Property RootPoint As Point
    Public Property Normal As UnitVector
    Public Function DistanceTo(p As Point) As Double
        Return Abs(SignedDistance(p))
    End Function
    Friend Function SignedDistance(p As Point) As Double
        Return (p.X - RootPoint.X) * Normal.X + (p.Y - RootPoint.Y) * Normal.Y + (p.Z - RootPoint.Z) * Normal.Z
    End Function
    Public Function IsParallelTo(other As Object, Optional Tolerance As Double = 0.000001) As Boolean
        Return Normal.IsParallelTo(other.Normal, Tolerance)
    End Function
End Class

Public Class Cylinder
    Public Property BasePoint As Point
    Public Property AxisVector As UnitVector
    Public Property Radius As Double
End Class

Public Class LineSegment
    Public Property StartPoint As Point
    Public Property EndPoint As Point
    Public ReadOnly Property Direction As UnitVector
        Get
            Return StartPoint.VectorTo(EndPoint).AsUnitVector()
        End Get
    End Property
    Public ReadOnly Property MidPoint As Point
        Get
            Return New Point((StartPoint.X + EndPoint.X) / 2, (StartPoint.Y + EndPoint.Y) / 2, (StartPoint.Z + EndPoint.Z) / 2)
        End Get
    End Property
    Public ReadOnly Property Length As Double
        Get
            Return StartPoint.DistanceTo(EndPoint)
        End Get
    End Property
End Class

Public Class Line
    Public Property RootPoint As Point
    Public Property Direction As UnitVector
End Class

Public Class Circle
    Public Property Center As Point
    Public Property Normal As UnitVector
    Public Property Radius As Double
End Class

' ---------------------------------------------------------------- entities

''' <summary>What faces, edges, vertices, bodies and work features share: their occurrence.</summary>
Public MustInherit Class ModelEntity
    ''' <summary>For a proxy: the occurrence; Nothing for the definition's own entity.</summary>
    Friend Occ As ComponentOccurrence
    Friend NativeEntity As ModelEntity
    Friend ReadOnly Key As Integer = NextKey()
    Private Shared counter As Integer
    Private Shared Function NextKey() As Integer
        counter += 1
        Return counter
    End Function

    Friend ReadOnly Property Xform As Matrix
        Get
            If Occ Is Nothing Then Return New Matrix
            Return Occ.Transformation
        End Get
    End Property

    Friend Function Native() As ModelEntity
        Return If(NativeEntity Is Nothing, Me, NativeEntity.Native())
    End Function

    Friend Function P(local As Point) As Point
        Dim c = local.Copy()
        If Occ IsNot Nothing Then c.TransformBy(Xform)
        Return c
    End Function

    Friend Function V(x As Double, y As Double, z As Double) As UnitVector
        Dim u As New UnitVector(x, y, z)
        If Occ IsNot Nothing Then u.TransformBy(Xform)
        Return u
    End Function

    Friend Function Wrap(Of T As ModelEntity)(e As T) As T
        If Occ Is Nothing Then Return e
        Return Proxies.Create(e, Occ)
    End Function

    Public ReadOnly Property ContainingOccurrence As ComponentOccurrence
        Get
            Return Occ
        End Get
    End Property

    Public ReadOnly Property NativeObject As Object
        Get
            Return NativeEntity
        End Get
    End Property

    Public ReadOnly Property TransientKey As Integer
        Get
            Return Native().Key
        End Get
    End Property

    Public ReadOnly Property AttributeSets As AttributeSets
        Get
            Dim n = Native()
            If n.attrs Is Nothing Then n.attrs = New AttributeSets
            Return n.attrs
        End Get
    End Property
    Private attrs As AttributeSets
End Class

Public Class SurfaceBodies
    Inherits InvList(Of SurfaceBody)
    Friend ReadOnly Owner As PartComponentDefinition
    Friend Sub New(owner As PartComponentDefinition)
        Me.Owner = owner
    End Sub
End Class

Public Class SurfaceBody
    Inherits ModelEntity
    Friend Def As PartComponentDefinition
    Public Property Name As String
    Public Property Visible As Boolean = True
    Friend AppearanceName As String
    Friend ReadOnly Boxes As New List(Of BodyBox)
    Friend ReadOnly Holes As New List(Of Hole)

    Friend Shared Function FromJson(def As PartComponentDefinition, o As JObject) As SurfaceBody
        Dim b As New SurfaceBody With {.Def = def, .Name = CStr(o("name")), .AppearanceName = CStr(o("appearance"))}
        If o("boxes") IsNot Nothing Then
            For Each x As JObject In o("boxes")
                b.Boxes.Add(New BodyBox(b, x("min").Select(Function(t) PropertySets.JsonValue(t)).ToArray(),
                                       x("max").Select(Function(t) PropertySets.JsonValue(t)).ToArray(), CStr(x("appearance"))))
            Next
        End If
        If o("holes") IsNot Nothing Then
            For Each h As JObject In o("holes")
                b.Holes.Add(New Hole(b, ComponentDefinition.Vec(h("center")), ComponentDefinition.Vec(h("axis")), CDbl(h("radius")), CDbl(If(h("depth"), 1))))
            Next
        End If
        Return b
    End Function

    Friend Function ToJson() As JObject
        Dim o As New JObject From {{"name", Name}}
        If AppearanceName IsNot Nothing Then o("appearance") = AppearanceName
        o("boxes") = New JArray(Boxes.Select(Function(x) New JObject From {{"min", New JArray(x.MinSpec)}, {"max", New JArray(x.MaxSpec)}, {"appearance", x.AppearanceName}}))
        o("holes") = New JArray(Holes.Select(Function(h) New JObject From {{"center", ComponentDefinition.Arr(h.Center)}, {"axis", ComponentDefinition.Arr(h.Axis)}, {"radius", h.Radius}, {"depth", h.Depth}}))
        Return o
    End Function

    Private ReadOnly Property NativeBody As SurfaceBody
        Get
            Return CType(Native(), SurfaceBody)
        End Get
    End Property

    Public ReadOnly Property Faces As Faces
        Get
            Dim l As New List(Of Face)
            For Each b In NativeBody.Boxes : l.AddRange(b.Faces) : Next
            For Each h In NativeBody.Holes : l.Add(h.Face) : Next
            ' Each box gives its own six faces and each hole one cylinder face, so a body of two
            ' touching boxes lists twelve planar faces here; Inventor would present one solid
            ' whose coincident faces are merged and whose hidden ones are gone.
            Return New Faces(l.Select(Function(f) Wrap(f)))
        End Get
    End Property

    Public ReadOnly Property Edges As Edges
        Get
            Dim l As New List(Of Edge)
            For Each b In NativeBody.Boxes : l.AddRange(b.Edges) : Next
            For Each h In NativeBody.Holes : l.AddRange(h.Edges) : Next
            Return New Edges(l.Select(Function(e) Wrap(e)))
        End Get
    End Property

    Public ReadOnly Property Vertices As Vertices
        Get
            Dim l As New List(Of Vertex)
            For Each b In NativeBody.Boxes : l.AddRange(b.Vertices) : Next
            Return New Vertices(l.Select(Function(v) Wrap(v)))
        End Get
    End Property

    Public ReadOnly Property RangeBox As Box
        Get
            Return Box.Around(NativeBody.Boxes.Select(Function(b) b.Local().Transformed(Xform)))
        End Get
    End Property

    ''' <summary>The definition for a part's own body, the occurrence for a proxy (as in Inventor).</summary>
    Public ReadOnly Property Parent As Object
        Get
            If Occ IsNot Nothing Then Return Occ
            Return NativeBody.Def
        End Get
    End Property

    Public ReadOnly Property ComponentDefinition As ComponentDefinition
        Get
            Return NativeBody.Def
        End Get
    End Property

    Public Property Appearance As Asset
        Get
            Return If(NativeBody.AppearanceName Is Nothing, Nothing, New Asset(NativeBody.AppearanceName))
        End Get
        Set(v As Asset)
            NativeBody.AppearanceName = v.DisplayName
            For Each b In NativeBody.Boxes : b.AppearanceName = Nothing : Next
        End Set
    End Property
End Class

Public Class SurfaceBodyProxy
    Inherits SurfaceBody
    Friend Sub New(native As SurfaceBody, occ As ComponentOccurrence)
        NativeEntity = native
        Me.Occ = occ
        Name = native.Name
    End Sub
End Class

''' <summary>One box of a body; its extents may name parameters of the part.</summary>
Friend Class BodyBox
    Friend ReadOnly Body As SurfaceBody
    Friend MinSpec As Object()
    Friend MaxSpec As Object()
    Friend AppearanceName As String
    Friend ReadOnly Faces As New List(Of Face)
    Friend ReadOnly Edges As New List(Of Edge)
    Friend ReadOnly Vertices As New List(Of Vertex)

    Friend Sub New(body As SurfaceBody, min As Object(), max As Object(), appearance As String)
        Me.Body = body
        MinSpec = min
        MaxSpec = max
        AppearanceName = appearance
        For s = 0 To 7 : Vertices.Add(New Vertex With {.Box = Me, .Corner = s}) : Next
        For a = 0 To 2
            For s = 0 To 3 : Edges.Add(New Edge With {.Box = Me, .Axis = a, .Sides = s}) : Next
        Next
        For s = 0 To 5 : Faces.Add(New Face With {.Box = Me, .Side = s}) : Next
    End Sub

    Private Function Eval(spec As Object) As Double
        If TypeOf spec Is String Then Return Body.Def.Parameters.Evaluate(CStr(spec), "cm")
        Return CDbl(spec)
    End Function

    Friend Function Local() As Box
        Return New Box(New Point(Eval(MinSpec(0)), Eval(MinSpec(1)), Eval(MinSpec(2))), New Point(Eval(MaxSpec(0)), Eval(MaxSpec(1)), Eval(MaxSpec(2))))
    End Function

    ''' <summary>The local corner point for the side bits (x, y, z: 0 low, 1 high).</summary>
    Friend Function Corner(sx As Integer, sy As Integer, sz As Integer) As Point
        Dim b = Local()
        Return New Point(If(sx = 0, b.MinPoint.X, b.MaxPoint.X), If(sy = 0, b.MinPoint.Y, b.MaxPoint.Y), If(sz = 0, b.MinPoint.Z, b.MaxPoint.Z))
    End Function
End Class

''' <summary>A round hole through a body: a cylinder face and its two circular edges.</summary>
Friend Class Hole
    Friend ReadOnly Body As SurfaceBody
    Friend Center, Axis As Double()
    Friend Radius, Depth As Double
    Friend ReadOnly Face As Face
    Friend ReadOnly Edges As New List(Of Edge)

    Friend Sub New(body As SurfaceBody, center As Double(), axis As Double(), radius As Double, depth As Double)
        Me.Body = body : Me.Center = center : Me.Axis = axis : Me.Radius = radius : Me.Depth = depth
        Face = New Face With {.HoleOf = Me}
        Edges.Add(New Edge With {.HoleOf = Me, .Sides = 0})
        Edges.Add(New Edge With {.HoleOf = Me, .Sides = 1})
    End Sub
End Class

Public Class Faces
    Inherits InvList(Of Face)
    Friend Sub New(l As IEnumerable(Of Face))
        MyBase.New(l)
    End Sub
End Class

Public Class Edges
    Inherits InvList(Of Edge)
    Friend Sub New(l As IEnumerable(Of Edge))
        MyBase.New(l)
    End Sub
End Class

Public Class Vertices
    Inherits InvList(Of Vertex)
    Friend Sub New(l As IEnumerable(Of Vertex))
        MyBase.New(l)
    End Sub
End Class

Public Class Face
    Inherits ModelEntity
    Friend Box As BodyBox
    ''' <summary>0..5: -X, +X, -Y, +Y, -Z, +Z of the box.</summary>
    Friend Side As Integer
    Friend HoleOf As Hole

    Private ReadOnly Property N As Face
        Get
            Return CType(Native(), Face)
        End Get
    End Property

    Public ReadOnly Property SurfaceType As SurfaceTypeEnum
        Get
            Return If(N.HoleOf Is Nothing, SurfaceTypeEnum.kPlaneSurface, SurfaceTypeEnum.kCylinderSurface)
        End Get
    End Property

    Friend ReadOnly Property LocalNormal As Double()
        Get
            Dim v = {0.0, 0.0, 0.0}
            v(N.Side \ 2) = If(N.Side Mod 2 = 0, -1, 1)
            Return v
        End Get
    End Property

    ''' <summary>The face's local rectangle (a flat box) or, for a hole, its cylinder's box.</summary>
    Friend Function LocalBox() As Box
        Dim f = N
        If f.HoleOf IsNot Nothing Then
            Dim h = f.HoleOf
            Dim lo = New Point(h.Center(0) - h.Radius, h.Center(1) - h.Radius, h.Center(2) - h.Radius)
            Dim hi = New Point(h.Center(0) + h.Radius, h.Center(1) + h.Radius, h.Center(2) + h.Radius)
            Return New Box(lo, hi)
        End If
        Dim b = f.Box.Local()
        Dim a = f.Side \ 2
        Dim v = If(f.Side Mod 2 = 0, b.Lo(a), b.Hi(a))
        Dim mn = {b.MinPoint.X, b.MinPoint.Y, b.MinPoint.Z}, mx = {b.MaxPoint.X, b.MaxPoint.Y, b.MaxPoint.Z}
        mn(a) = v : mx(a) = v
        Return New Box(New Point(mn(0), mn(1), mn(2)), New Point(mx(0), mx(1), mx(2)))
    End Function

    Public ReadOnly Property Geometry As Object
        Get
            Dim f = N
            If f.HoleOf IsNot Nothing Then
                Dim h = f.HoleOf
                Return New Cylinder With {.BasePoint = P(New Point(h.Center(0), h.Center(1), h.Center(2))), .AxisVector = V(h.Axis(0), h.Axis(1), h.Axis(2)), .Radius = h.Radius}
            End If
            Dim nv = LocalNormal
            Return New Plane With {.RootPoint = P(LocalBox().MinPoint), .Normal = V(nv(0), nv(1), nv(2))}
        End Get
    End Property

    ''' <summary>The centre of the face (on a hole: a point on its wall).</summary>
    Public ReadOnly Property PointOnFace As Point
        Get
            Dim f = N
            If f.HoleOf IsNot Nothing Then
                Dim h = f.HoleOf
                Dim c = New Point(h.Center(0), h.Center(1), h.Center(2))
                Dim perp = New UnitVector(h.Axis(0), h.Axis(1), h.Axis(2)).CrossProduct(If(Abs(h.Axis(0)) < 0.9, New UnitVector(1, 0, 0), New UnitVector(0, 1, 0)))
                c.TranslateBy(New Vector(perp.X * h.Radius, perp.Y * h.Radius, perp.Z * h.Radius))
                Return P(c)
            End If
            Dim b = LocalBox()
            Return P(New Point((b.MinPoint.X + b.MaxPoint.X) / 2, (b.MinPoint.Y + b.MaxPoint.Y) / 2, (b.MinPoint.Z + b.MaxPoint.Z) / 2))
        End Get
    End Property

    Public ReadOnly Property Edges As Edges
        Get
            Dim f = N
            If f.HoleOf IsNot Nothing Then Return New Edges(f.HoleOf.Edges.Select(Function(e) Wrap(e)))
            Dim a = f.Side \ 2, s = f.Side Mod 2
            ' Only the four edges of the face's rectangle come back; the circular edges of holes
            ' that open inner loops on the face (see EdgeLoops) are left out, whereas Inventor's
            ' Face.Edges holds the edges of every loop.
            Return New Edges(f.Box.Edges.Where(Function(e) e.Axis <> a AndAlso e.SideOn(a) = s).Select(Function(e) Wrap(e)))
        End Get
    End Property

    Public ReadOnly Property Vertices As Vertices
        Get
            Dim f = N
            If f.HoleOf IsNot Nothing Then Return New Vertices(New List(Of Vertex))
            Dim a = f.Side \ 2, s = f.Side Mod 2
            Return New Vertices(f.Box.Vertices.Where(Function(x) x.Bit(a) = s).Select(Function(x) Wrap(x)))
        End Get
    End Property

    Public ReadOnly Property EdgeLoops As EdgeLoops
        Get
            Dim f = N
            If f.HoleOf IsNot Nothing Then
                Return New EdgeLoops({New EdgeLoop With {.Edges = New Edges({Wrap(f.HoleOf.Edges(0))}), .IsOuterEdgeLoop = True},
                                      New EdgeLoop With {.Edges = New Edges({Wrap(f.HoleOf.Edges(1))}), .IsOuterEdgeLoop = True}})
            End If
            Dim loops As New List(Of EdgeLoop) From {New EdgeLoop With {.Edges = Edges, .IsOuterEdgeLoop = True}}
            ' Holes whose axis is along this face's normal and that lie in its rectangle open inner loops.
            Dim rb = LocalBox()
            Dim a = f.Side \ 2
            For Each h In f.Box.Body.Holes
                If Abs(h.Axis(a)) > 0.99 Then
                    Dim onFace = True
                    For k = 0 To 2
                        If k <> a AndAlso (h.Center(k) < rb.Lo(k) OrElse h.Center(k) > rb.Hi(k)) Then onFace = False
                    Next
                    If onFace Then
                        Dim e = h.Edges(If(Abs(h.Center(a) - rb.Lo(a)) < Abs(h.Center(a) + h.Axis(a) * h.Depth - rb.Lo(a)), 0, 1))
                        loops.Add(New EdgeLoop With {.Edges = New Edges({Wrap(e)}), .IsOuterEdgeLoop = False})
                    End If
                End If
            Next
            Return New EdgeLoops(loops)
        End Get
    End Property

    Public ReadOnly Property Evaluator As SurfaceEvaluator
        Get
            Return New SurfaceEvaluator(Me)
        End Get
    End Property

    Public ReadOnly Property Parent As SurfaceBody
        Get
            Dim f = N
            Dim body = If(f.HoleOf IsNot Nothing, f.HoleOf.Body, f.Box.Body)
            If Occ Is Nothing Then Return body
            Return Proxies.Create(body, Occ)
        End Get
    End Property

    Public ReadOnly Property SurfaceBody As SurfaceBody
        Get
            Return Parent
        End Get
    End Property

    Public Property Appearance As Asset
        Get
            ' An occurrence's own appearance overrides its part's.
            If Occ IsNot Nothing AndAlso Occ._appearance IsNot Nothing Then Return Occ._appearance
            Dim f = N
            Dim body = If(f.HoleOf IsNot Nothing, f.HoleOf.Body, f.Box.Body)
            Dim name = If(f.Box IsNot Nothing AndAlso f.Box.AppearanceName IsNot Nothing, f.Box.AppearanceName, body.AppearanceName)
            Return If(name Is Nothing, Nothing, New Asset(name))
        End Get
        Set(value As Asset)
            ' A hole face has no box, so setting its appearance changes nothing here; on a box
            ' face the name goes on the whole box, so all six of that box's faces take it, unlike
            ' Inventor, which colours just this face.
            If N.Box IsNot Nothing Then N.Box.AppearanceName = value.DisplayName
        End Set
    End Property

    ''' <summary>The faces sharing an edge with this one.</summary>
    Public ReadOnly Property TangentiallyConnectedFaces As Faces
        Get
            ' Always empty in this stub; Inventor returns the faces that meet this one
            ' tangentially.
            Return New Faces(New List(Of Face))
        End Get
    End Property
End Class

Public Class FaceProxy
    Inherits Face
End Class

Public Class EdgeLoops
    Inherits InvList(Of EdgeLoop)
    Friend Sub New(l As IEnumerable(Of EdgeLoop))
        MyBase.New(l)
    End Sub
End Class

Public Class EdgeLoop
    Public Property Edges As Edges
    Public Property IsOuterEdgeLoop As Boolean
End Class

Public Class SurfaceEvaluator
    Private ReadOnly face As Face
    Friend Sub New(face As Face)
        Me.face = face
    End Sub

    Public ReadOnly Property RangeBox As Box
        Get
            Return face.LocalBox().Transformed(face.Xform)
        End Get
    End Property

    ''' <summary>The face's extent in its own two in-plane directions (u along the lower axis).</summary>
    Public ReadOnly Property ParamRangeRect As Box2d
        Get
            Dim b = face.LocalBox()
            Dim a = {0, 1, 2}.Where(Function(k) b.Hi(k) - b.Lo(k) > 0.0000001 OrElse k <> CType(face.Native(), Face).Side \ 2).Take(2).ToArray()
            Return New Box2d With {.MinPoint = New Point2d(b.Lo(a(0)), b.Lo(a(1))), .MaxPoint = New Point2d(b.Hi(a(0)), b.Hi(a(1)))}
        End Get
    End Property

    Public Sub GetNormalAtPoint(Points() As Double, ByRef Normals() As Double)
        Dim g = face.Geometry
        If TypeOf g Is Plane Then
            Dim nv = CType(g, Plane).Normal
            Dim r As New List(Of Double)
            For i = 0 To Points.Length \ 3 - 1
                r.AddRange({nv.X, nv.Y, nv.Z})
            Next
            Normals = r.ToArray()
        Else
            ' Cylinder (hole) faces throw here, where Inventor returns their normals; for a planar
            ' face the point coordinates are never read, only how many points there are.
            Throw New NotImplementedException("Normals of curved faces")
        End If
    End Sub

    Public Sub GetNormal(Params() As Double, ByRef Normals() As Double)
        ' The parameter values are ignored and only their count is used, two per point: 4
        ' parameters give an array of 6, so a planar face gets its one normal twice and a hole
        ' face throws as above, unlike Inventor, which evaluates each parameter pair.
        GetNormalAtPoint(New Double(Params.Length \ 2 * 3 - 1) {}, Normals)
    End Sub
End Class

Public Class Edge
    Inherits ModelEntity
    Friend Box As BodyBox
    ''' <summary>The axis the edge runs along.</summary>
    Friend Axis As Integer
    ''' <summary>Bits: the side (0/1) on the first and second other axes; for a hole edge: 0 entry, 1 exit.</summary>
    Friend Sides As Integer
    Friend HoleOf As Hole

    Private ReadOnly Property N As Edge
        Get
            Return CType(Native(), Edge)
        End Get
    End Property

    Friend Function Others() As Integer()
        Return {0, 1, 2}.Where(Function(k) k <> N.Axis).ToArray()
    End Function

    ''' <summary>The side (0/1) the edge lies on for another axis.</summary>
    Friend Function SideOn(a As Integer) As Integer
        Dim o = Others()
        Return If(a = o(0), Sides And 1, (Sides >> 1) And 1)
    End Function

    Private Function EndCorner(high As Integer) As Vertex
        Dim e = N
        Dim bits(2) As Integer
        bits(e.Axis) = high
        Dim o = Others()
        bits(o(0)) = e.Sides And 1
        bits(o(1)) = (e.Sides >> 1) And 1
        Return e.Box.Vertices(bits(0) + 2 * bits(1) + 4 * bits(2))
    End Function

    Public ReadOnly Property CurveType As CurveTypeEnum
        Get
            Return If(N.HoleOf Is Nothing, CurveTypeEnum.kLineSegmentCurve, CurveTypeEnum.kCircleCurve)
        End Get
    End Property

    Public ReadOnly Property GeometryType As CurveTypeEnum
        Get
            Return CurveType
        End Get
    End Property

    Public ReadOnly Property Geometry As Object
        Get
            Dim e = N
            If e.HoleOf IsNot Nothing Then
                Dim h = e.HoleOf
                Dim c = New Point(h.Center(0) + h.Axis(0) * h.Depth * e.Sides, h.Center(1) + h.Axis(1) * h.Depth * e.Sides, h.Center(2) + h.Axis(2) * h.Depth * e.Sides)
                Return New Circle With {.Center = P(c), .Normal = V(h.Axis(0), h.Axis(1), h.Axis(2)), .Radius = h.Radius}
            End If
            Return New LineSegment With {.StartPoint = StartVertex.Point, .EndPoint = StopVertex.Point}
        End Get
    End Property

    Public ReadOnly Property StartVertex As Vertex
        Get
            If N.HoleOf IsNot Nothing Then Return Nothing
            Return Wrap(EndCorner(0))
        End Get
    End Property

    Public ReadOnly Property StopVertex As Vertex
        Get
            If N.HoleOf IsNot Nothing Then Return Nothing
            Return Wrap(EndCorner(1))
        End Get
    End Property

    Public ReadOnly Property PointOnEdge As Point
        Get
            Dim g = Geometry
            If TypeOf g Is LineSegment Then Return CType(g, LineSegment).MidPoint
            Dim c = CType(g, Circle)
            Dim perp = c.Normal.CrossProduct(If(Abs(c.Normal.X) < 0.9, New UnitVector(1, 0, 0), New UnitVector(0, 1, 0)))
            Return New Point(c.Center.X + perp.X * c.Radius, c.Center.Y + perp.Y * c.Radius, c.Center.Z + perp.Z * c.Radius)
        End Get
    End Property

    Public ReadOnly Property Faces As Faces
        Get
            Dim e = N
            ' A hole edge reports only its cylinder face; Inventor also gives the planar face the
            ' circle lies on, as each edge of a closed solid borders two faces.
            If e.HoleOf IsNot Nothing Then Return New Faces({Wrap(e.HoleOf.Face)})
            Dim o = Others()
            ' Oldest first: a face a feature makes (an end cut back, a split) comes after the faces it meets.
            Return New Faces(e.Box.Faces.Where(Function(f) (f.Side \ 2 = o(0) AndAlso f.Side Mod 2 = (e.Sides And 1)) OrElse
                                                          (f.Side \ 2 = o(1) AndAlso f.Side Mod 2 = ((e.Sides >> 1) And 1))).OrderBy(Function(f) f.Key).Select(Function(f) Wrap(f)))
        End Get
    End Property

    Public ReadOnly Property Evaluator As CurveEvaluator
        Get
            Return New CurveEvaluator(Me)
        End Get
    End Property

    Friend Function LocalBox() As Box
        Dim e = N
        If e.HoleOf IsNot Nothing Then Return e.HoleOf.Face.LocalBox()
        Dim a = EndCorner(0).LocalPoint(), b = EndCorner(1).LocalPoint()
        Return New Box(a, b)
    End Function
End Class

Public Class EdgeProxy
    Inherits Edge
End Class

Public Class CurveEvaluator
    Private ReadOnly edge As Edge
    Friend Sub New(edge As Edge)
        Me.edge = edge
    End Sub
    Public ReadOnly Property RangeBox As Box
        Get
            Return edge.LocalBox().Transformed(edge.Xform)
        End Get
    End Property
    Public Sub GetEndPoints(ByRef StartPoint() As Double, ByRef EndPoint() As Double)
        ' The cast limits this to straight edges: a hole's circular edge throws
        ' InvalidCastException here, where Inventor's evaluator also returns a curved edge's end
        ' points.
        Dim g = CType(edge.Geometry, LineSegment)
        StartPoint = {g.StartPoint.X, g.StartPoint.Y, g.StartPoint.Z}
        EndPoint = {g.EndPoint.X, g.EndPoint.Y, g.EndPoint.Z}
    End Sub
    Public Sub GetLengthAtParam(FromParam As Double, ToParam As Double, ByRef Length As Double)
        ' Straight edges only, as above; the result is the segment's length scaled by the
        ' parameter span, so 0 to 1 gives the whole edge and 0 to 0.5 half of it.
        Length = CType(edge.Geometry, LineSegment).Length * Abs(ToParam - FromParam)
    End Sub
End Class

Public Class Vertex
    Inherits ModelEntity
    Friend Box As BodyBox
    ''' <summary>Bits x + 2y + 4z: 0 low, 1 high.</summary>
    Friend Corner As Integer

    Friend Function Bit(a As Integer) As Integer
        Return (CType(Native(), Vertex).Corner >> a) And 1
    End Function

    Friend Function LocalPoint() As Point
        Dim v = CType(Native(), Vertex)
        Return v.Box.Corner(v.Corner And 1, (v.Corner >> 1) And 1, (v.Corner >> 2) And 1)
    End Function

    Public ReadOnly Property Point As Point
        Get
            Return P(LocalPoint())
        End Get
    End Property
End Class

Public Class VertexProxy
    Inherits Vertex
End Class

' ---------------------------------------------------------------- work features

Public Class WorkFeatures(Of T As WorkFeature)
    Inherits InvList(Of T)
End Class

Public Class WorkPlanes
    Inherits WorkFeatures(Of WorkPlane)
End Class

Public Class WorkAxes
    Inherits WorkFeatures(Of WorkAxis)
End Class

Public Class WorkPoints
    Inherits WorkFeatures(Of WorkPoint)
End Class

Public MustInherit Class WorkFeature
    Inherits ModelEntity
    Friend Def As ComponentDefinition
    Public Property Name As String
    Public Property Visible As Boolean = True
    Friend Origin As Double()

    Public ReadOnly Property Parent As ComponentDefinition
        Get
            Return CType(Native(), WorkFeature).Def
        End Get
    End Property

    ''' <summary>
    ''' RetainDependents is not read: the native feature is only taken off its definition's list,
    ''' and nothing built on it is changed or deleted, unlike Inventor, where this option decides
    ''' what happens to dependent features.
    ''' </summary>
    Public Sub Delete(Optional RetainDependents As Boolean = False)
        Dim n = CType(Native(), WorkFeature)
        If TypeOf n Is WorkPlane Then n.Def.WorkPlanes.List.Remove(n)
        If TypeOf n Is WorkAxis Then n.Def.WorkAxes.List.Remove(n)
        If TypeOf n Is WorkPoint Then n.Def.WorkPoints.List.Remove(n)
    End Sub
End Class

Public Class WorkPlane
    Inherits WorkFeature
    Friend Normal As Double()

    Friend Sub New(def As ComponentDefinition, name As String, origin As Double(), normal As Double())
        Me.Def = def : Me.Name = name : Me.Origin = origin : Me.Normal = normal
    End Sub

    Public ReadOnly Property Plane As Plane
        Get
            Dim w = CType(Native(), WorkPlane)
            Return New Plane With {.RootPoint = P(New Point(w.Origin(0), w.Origin(1), w.Origin(2))), .Normal = V(w.Normal(0), w.Normal(1), w.Normal(2))}
        End Get
    End Property

    Public ReadOnly Property Geometry As Object
        Get
            Return Plane
        End Get
    End Property
End Class

Public Class WorkPlaneProxy
    Inherits WorkPlane
    Friend Sub New(native As WorkPlane, occ As ComponentOccurrence)
        MyBase.New(native.Def, native.Name, native.Origin, native.Normal)
        NativeEntity = native
        Me.Occ = occ
    End Sub
End Class

Public Class WorkAxis
    Inherits WorkFeature
    Friend Direction As Double()

    Friend Sub New(def As ComponentDefinition, name As String, origin As Double(), direction As Double())
        Me.Def = def : Me.Name = name : Me.Origin = origin : Me.Direction = direction
    End Sub

    Public ReadOnly Property Line As Line
        Get
            Dim w = CType(Native(), WorkAxis)
            Return New Line With {.RootPoint = P(New Point(w.Origin(0), w.Origin(1), w.Origin(2))), .Direction = V(w.Direction(0), w.Direction(1), w.Direction(2))}
        End Get
    End Property

    Public ReadOnly Property Geometry As Object
        Get
            Return Line
        End Get
    End Property
End Class

Public Class WorkAxisProxy
    Inherits WorkAxis
    Friend Sub New(native As WorkAxis, occ As ComponentOccurrence)
        MyBase.New(native.Def, native.Name, native.Origin, native.Direction)
        NativeEntity = native
        Me.Occ = occ
    End Sub
End Class

Public Class WorkPoint
    Inherits WorkFeature

    Friend Sub New(def As ComponentDefinition, name As String, position As Double())
        Me.Def = def : Me.Name = name : Me.Origin = position
    End Sub

    Friend ReadOnly Property Position As Double()
        Get
            Return Origin
        End Get
    End Property

    Public ReadOnly Property Point As Point
        Get
            Dim w = CType(Native(), WorkPoint)
            Return P(New Point(w.Origin(0), w.Origin(1), w.Origin(2)))
        End Get
    End Property
End Class

Public Class WorkPointProxy
    Inherits WorkPoint
    Friend Sub New(native As WorkPoint, occ As ComponentOccurrence)
        MyBase.New(native.Def, native.Name, native.Origin)
        NativeEntity = native
        Me.Occ = occ
    End Sub
End Class

' ---------------------------------------------------------------- proxies

''' <summary>Creates and caches proxies, so that one entity seen through one occurrence is one object.</summary>
Friend Module Proxies
    Private ReadOnly cache As New Runtime.CompilerServices.ConditionalWeakTable(Of ComponentOccurrence, Dictionary(Of ModelEntity, ModelEntity))

    Function Create(Of T)(entity As T, occ As ComponentOccurrence) As T
        Dim e = CType(CObj(entity), ModelEntity)
        Dim d = cache.GetOrCreateValue(occ)
        Dim p As ModelEntity = Nothing
        If d.TryGetValue(e, p) Then Return CType(CObj(p), T)
        Select Case True
            Case TypeOf e Is Face
                Dim f = CType(e, Face)
                p = New FaceProxy With {.Box = f.Box, .Side = f.Side, .HoleOf = f.HoleOf}
            Case TypeOf e Is Edge
                Dim x = CType(e, Edge)
                p = New EdgeProxy With {.Box = x.Box, .Axis = x.Axis, .Sides = x.Sides, .HoleOf = x.HoleOf}
            Case TypeOf e Is Vertex
                Dim x = CType(e, Vertex)
                p = New VertexProxy With {.Box = x.Box, .Corner = x.Corner}
            Case TypeOf e Is SurfaceBody
                p = New SurfaceBodyProxy(CType(e, SurfaceBody), occ)
            Case TypeOf e Is WorkPlane
                p = New WorkPlaneProxy(CType(e, WorkPlane), occ)
            Case TypeOf e Is WorkAxis
                p = New WorkAxisProxy(CType(e, WorkAxis), occ)
            Case TypeOf e Is WorkPoint
                p = New WorkPointProxy(CType(e, WorkPoint), occ)
            Case TypeOf e Is PlanarSketch
                p = New PlanarSketchProxy With {.Name = CType(e, PlanarSketch).Name}
            Case Else
                Throw New ArgumentException("No proxy for " & e.GetType().Name)
        End Select
        p.NativeEntity = e
        p.Occ = occ
        d(e) = p
        Return CType(CObj(p), T)
    End Function
End Module
