' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): a part's sketches on
' work planes with their sketch blocks, its sketch block definitions, its split features' extents
' and its range box. A block is its definition placed at a point of the sketch; the definition's
' geometry is not modelled, only its name and the parameters its dimensions drive.
'
' The part's part of the document format (see Documents.vb and Model.vb), lengths in cm:
'   "sketches": [ { "name": "水平排", "plane": "XY 平面",
'                   "blocks": [ { "definition": "AH1", "position": [0, 0] } ] } ]
'        "plane" names a work plane of the part; the sketch's origin is the plane's origin, its
'        x axis model X laid on the plane (model Y for a plane square to X), its y axis the
'        normal crossed with x (Inventor's axes on the origin planes). Blocks are named
'        "<definition>:<n>".
'   "sketchBlockDefinitions": [ { "name": "AH1", "dimensions": ["AH1_柜宽"] } ]
'        "dimensions" names the part parameters the definition's dimensions drive
'   "splitFeatures": [ { "min": [318, 100, 0], "max": [318, 101, 10] } ]
'        a split feature by the extent of the faces it made
' A part written by Save keeps the sketches that lie on work planes, the definitions and the split
' features.
Imports System.Math
Imports Newtonsoft.Json.Linq

Partial Public Class PartComponentDefinition
    Private ReadOnly _blockDefinitions As New SketchBlockDefinitions

    Public ReadOnly Property SketchBlockDefinitions As SketchBlockDefinitions
        Get
            Return _blockDefinitions
        End Get
    End Property

    ''' <summary>The box around the part's bodies (a point at the origin when it has none).</summary>
    Public ReadOnly Property RangeBox As Box
        Get
            If SurfaceBodies.Count = 0 Then Return New Box(New Point(0, 0, 0), New Point(0, 0, 0))
            Return Box.Around(SurfaceBodies.List.Select(Function(b) b.RangeBox))
        End Get
    End Property

    Friend Sub ReadSketches(j As JObject)
        If j("sketchBlockDefinitions") IsNot Nothing Then
            For Each o As JObject In j("sketchBlockDefinitions")
                Dim d As New SketchBlockDefinition With {.Name = CStr(o("name"))}
                For Each p In If(o("dimensions"), New JArray())
                    d.DimensionConstraints.List.Add(New TwoPointDistanceDimConstraint With {.Parameter = Parameters.Item(CStr(p))})
                Next
                _blockDefinitions.List.Add(d)
            Next
        End If
        If j("sketches") IsNot Nothing Then
            For Each o As JObject In j("sketches")
                Dim s = PlanarSketch.OnPlane(Me, WorkPlanes.Item(CStr(o("plane"))), CStr(o("name")))
                For Each b As JObject In If(o("blocks"), New JArray())
                    s.SketchBlocks.AddByDefinition(_blockDefinitions.Item(CStr(b("definition"))), New Point2d(CDbl(b("position")(0)), CDbl(b("position")(1))))
                Next
                CType(Sketches, PlanarSketches).List.Add(s)
            Next
        End If
        If j("splitFeatures") IsNot Nothing Then
            For Each o As JObject In j("splitFeatures")
                Dim a = Vec(o("min")), b = Vec(o("max"))
                CType(Features, PartFeatures).SplitFeatures.List.Add(New SplitFeature With {.Range = New Box(New Point(a(0), a(1), a(2)), New Point(b(0), b(1), b(2)))})
            Next
        End If
    End Sub

    Friend Sub WriteSketches(j As JObject)
        j("sketchBlockDefinitions") = New JArray(_blockDefinitions.List.Select(Function(d) New JObject From {
            {"name", d.Name}, {"dimensions", New JArray(d.DimensionConstraints.List.Select(Function(c) c.Parameter.Name))}}))
        j("sketches") = New JArray(CType(Sketches, PlanarSketches).List.Where(Function(s) TypeOf s.PlanarEntity Is WorkPlane).Select(Function(s) New JObject From {
            {"name", s.Name}, {"plane", CType(s.PlanarEntity, WorkPlane).Name},
            {"blocks", New JArray(s.SketchBlocks.List.Select(Function(b) New JObject From {{"definition", b.Definition.Name}, {"position", New JArray(b.Position.X, b.Position.Y)}}))}}))
        j("splitFeatures") = New JArray(CType(Features, PartFeatures).SplitFeatures.List.Select(Function(f) New JObject From {
            {"min", New JArray(f.Range.MinPoint.X, f.Range.MinPoint.Y, f.Range.MinPoint.Z)}, {"max", New JArray(f.Range.MaxPoint.X, f.Range.MaxPoint.Y, f.Range.MaxPoint.Z)}}))
    End Sub
End Class

' ---------------------------------------------------------------- sketches

Partial Public Class PlanarSketches
    ''' <summary>A new sketch on a work plane, named 草图n.</summary>
    Public Function Add(PlanarEntity As Object, Optional UseFaceEdges As Boolean = False) As PlanarSketch
        Dim plane = CType(PlanarEntity, WorkPlane)
        Dim n = 1
        While List.Exists(Function(s) s.Name = "草图" & n) : n += 1 : End While
        Dim sketch = PlanarSketch.OnPlane(plane.Def, plane, "草图" & n)
        List.Add(sketch)
        sketch.Def.Document.Dirty = True
        Return sketch
    End Function
End Class

Partial Public Class Sketch
    Inherits ModelEntity
    Private _name As String = ""

    ''' <summary>Renaming to a name another sketch of the part has throws, as in Inventor.</summary>
    Public Property Name As String
        Get
            Return _name
        End Get
        Set(v As String)
            If Def IsNot Nothing AndAlso CType(Def.Sketches, PlanarSketches).List.Exists(Function(s) s IsNot Me AndAlso s.Name = v) Then
                Throw New ArgumentException("The parameter is incorrect: a sketch named " & v & " exists already.")
            End If
            _name = v
        End Set
    End Property

    Public Sub Delete()
        CType(Def.Sketches, PlanarSketches).List.Remove(Me)
        Def.Document.Dirty = True
    End Sub
End Class

Partial Public Class PlanarSketch
    Public ReadOnly Property SketchBlocks As New SketchBlocks
    ''' <summary>The work plane the sketch lies on (Nothing for one on a face).</summary>
    Public Property PlanarEntity As Object

    Friend Shared Function OnPlane(def As PartComponentDefinition, plane As WorkPlane, name As String) As PlanarSketch
        Dim n As New UnitVector(plane.Normal(0), plane.Normal(1), plane.Normal(2))
        Dim x = If(Abs(n.X) > 0.999, New Vector(0, 1, 0), New Vector(1, 0, 0))
        Dim k = x.DotProduct(n)
        Dim xAxis = New Vector(x.X - n.X * k, x.Y - n.Y * k, x.Z - n.Z * k).AsUnitVector()
        Dim s As New PlanarSketch With {.Def = def, .PlanarEntity = plane, .Origin = New Point(plane.Origin(0), plane.Origin(1), plane.Origin(2)),
                                        .XAxis = xAxis, .YAxis = n.CrossProduct(xAxis), .Normal = n}
        s.Name = name
        Return s
    End Function

    Public Function ModelToSketchSpace(ModelCoordinates As Point) As Point2d
        Return ToSketch(ModelCoordinates)
    End Function
End Class

' ---------------------------------------------------------------- blocks

Public Class SketchBlocks
    Inherits InvList(Of SketchBlock)

    ''' <summary>Places the definition at a point of the sketch, as "<definition>:<n>".</summary>
    Public Function AddByDefinition(SketchBlockDefinition As SketchBlockDefinition, Position As Point2d, Optional Reserved As Object = Nothing) As SketchBlock
        Dim n = 1
        While List.Exists(Function(b) b.Name = SketchBlockDefinition.Name & ":" & n) : n += 1 : End While
        Dim block As New SketchBlock With {.Name = SketchBlockDefinition.Name & ":" & n, .Definition = SketchBlockDefinition, .Position = Position.Copy()}
        List.Add(block)
        Return block
    End Function
End Class

Partial Public Class SketchBlock
    Public Property Name As String
    Public Property Definition As SketchBlockDefinition
    Public Property Position As Point2d
End Class

Public Class SketchBlockDefinitions
    Inherits InvList(Of SketchBlockDefinition)
End Class

Partial Public Class SketchBlockDefinition
    Public Property Name As String
    Public ReadOnly Property DimensionConstraints As New DimensionConstraints

    ''' <summary>
    ''' A copy in the target part, named after this one with a number; each dimension drives a new
    ''' model parameter (d0, d1, ...) holding the same expression.
    ''' </summary>
    Public Function CopyTo(TargetDocument As Object, Optional Reserved As Object = Nothing) As SketchBlockDefinition
        Dim def = CType(TargetDocument, PartDocument).ComponentDefinition
        Dim n = 1
        While def.SketchBlockDefinitions.List.Exists(Function(d) d.Name = Name & n) : n += 1 : End While
        Dim copy As New SketchBlockDefinition With {.Name = Name & n}
        For Each c In DimensionConstraints.List
            Dim k = 0
            While def.Parameters.Find("d" & k) IsNot Nothing : k += 1 : End While
            copy.DimensionConstraints.List.Add(New TwoPointDistanceDimConstraint With {.Parameter = def.Parameters.AddNew("d" & k, c.Parameter.Expression, c.Parameter.Units, False)})
        Next
        def.SketchBlockDefinitions.List.Add(copy)
        def.Document.Dirty = True
        Return copy
    End Function
End Class

' ---------------------------------------------------------------- split features

Partial Public Class PartFeatures
    Private ReadOnly _splitFeatures As New SplitFeatures

    Public ReadOnly Property SplitFeatures As SplitFeatures
        Get
            Return _splitFeatures
        End Get
    End Property
End Class

Public Class SplitFeatures
    Inherits InvList(Of SplitFeature)
End Class

Partial Public Class SplitFeature
    Friend Range As Box

    Public ReadOnly Property RangeBox As Box
        Get
            Return Range.Copy()
        End Get
    End Property
End Class
