' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): sketch blocks and
' their definitions, deleting a sketch, a sketch seen through an occurrence, the extent of split
' features and the part's range box. A block is its definition placed at a point of a sketch (see
' Split.vb for sketches); the definition's geometry is not modelled, only its name and the
' parameters its dimensions drive.
'
' The part's part of the document format (see Documents.vb and Split.vb), lengths in cm:
'   "sketches": [ { "name": "水平排", "plane": "XY 平面",
'                   "blocks": [ { "definition": "AH1", "position": [0, 0] } ] } ]
'        blocks of a sketch, at points of the sketch's coordinates, named "<definition>:<n>"
'   "sketchBlockDefinitions": [ { "name": "AH1", "dimensions": ["AH1_柜宽"] } ]
'        "dimensions" names the part parameters the definition's dimensions drive
'   "splitFeatures": [ { "min": [318, 100, 0], "max": [318, 101, 10] } ]
'        a split feature by the extent of the faces it made (all that a saved part keeps of it)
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

    ''' <summary>Reads the block definitions, then the blocks of the sketches ReadSketches read.</summary>
    Friend Sub ReadSketchBlocks(j As JObject)
        For Each o As JObject In If(j("sketchBlockDefinitions"), New JArray())
            Dim d As New SketchBlockDefinition With {.Name = CStr(o("name"))}
            For Each p In If(o("dimensions"), New JArray())
                d.DimensionConstraints.List.Add(New TwoPointDistanceDimConstraint With {.Parameter = Parameters.Item(CStr(p))})
            Next
            _blockDefinitions.List.Add(d)
        Next
        For Each o As JObject In If(j("sketches"), New JArray())
            If o("blocks") Is Nothing Then Continue For
            Dim s As PlanarSketch = Sketches.Item(CStr(o("name")))
            For Each b As JObject In o("blocks")
                s.SketchBlocks.AddByDefinition(_blockDefinitions.Item(CStr(b("definition"))), New Point2d(CDbl(b("position")(0)), CDbl(b("position")(1))))
            Next
        Next
    End Sub

    ''' <summary>Writes the block definitions and, into the sketches WriteSketches wrote, their blocks.</summary>
    Friend Sub WriteSketchBlocks(j As JObject)
        j("sketchBlockDefinitions") = New JArray(_blockDefinitions.List.Select(Function(d) New JObject From {
            {"name", d.Name}, {"dimensions", New JArray(d.DimensionConstraints.List.Select(Function(c) c.Parameter.Name))}}))
        For Each o As JObject In j("sketches")
            Dim s As PlanarSketch = Sketches.Item(CStr(o("name")))
            o("blocks") = New JArray(s.SketchBlocks.List.Select(Function(b) New JObject From {{"definition", b.Definition.Name}, {"position", New JArray(b.Position.X, b.Position.Y)}}))
        Next
    End Sub

    Friend Sub ReadSplitFeatures(j As JObject)
        For Each o As JObject In If(j("splitFeatures"), New JArray())
            Dim a = Vec(o("min")), b = Vec(o("max"))
            CType(Features, PartFeatures).SplitFeatures.List.Add(New SplitFeature With {.Range = New Box(New Point(a(0), a(1), a(2)), New Point(b(0), b(1), b(2)))})
        Next
    End Sub

    Friend Sub WriteSplitFeatures(j As JObject)
        j("splitFeatures") = New JArray(CType(Features, PartFeatures).SplitFeatures.List.Select(Function(f) f.RangeBox).Select(Function(r) New JObject From {
            {"min", New JArray(r.MinPoint.X, r.MinPoint.Y, r.MinPoint.Z)}, {"max", New JArray(r.MaxPoint.X, r.MaxPoint.Y, r.MaxPoint.Z)}}))
    End Sub
End Class

' ---------------------------------------------------------------- sketches

''' <summary>A sketch is a model entity, so that an occurrence gives its proxy.</summary>
Partial Public Class Sketch
    Inherits ModelEntity

    Public Sub Delete()
        CType(Def.Sketches, PlanarSketches).List.Remove(Me)
        Def.Document.Dirty = True
    End Sub
End Class

Partial Public Class PlanarSketch
    Public ReadOnly Property SketchBlocks As New SketchBlocks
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

Partial Public Class SplitFeature
    ''' <summary>The extent read from the file, for a feature the part was saved with.</summary>
    Friend Range As Box

    ''' <summary>The box around the faces the split made.</summary>
    Public ReadOnly Property RangeBox As Box
        Get
            If FaceList.Count = 0 Then Return Range.Copy()
            Return Box.Around(FaceList.Select(Function(f) f.LocalBox()))
        End Get
    End Property
End Class
