' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): assembly constraints.
' Constraints are recorded with their entities and offsets. A mate or flush between parallel planes
' (faces, work planes) or between axes moves the second entity's occurrence (the first's when the
' second cannot move, or when the first was placed later) so that it holds; the stand-in
' translates and never rotates, so a mate whose normals point the same way, or a flush whose
' normals are opposite, is inconsistent and left as is.
'
' The assembly's part of the document format (see Documents.vb):
'   "constraints": [ { "type": "mate" | "flush", "name": "配合:1", "offset": "0 mm",
'                      "one": ref, "two": ref, "attributes": { ... } } ]
'   ref: { "occurrence": "A:1", then one of "workPlane": "name", "workAxis": "name",
'          "face": [body, box, side], "edge": [body, box, axis, sides], "hole": [body, hole] }
'        body, box and hole are 1-based; side 0..5 is -X, +X, -Y, +Y, -Z, +Z of the box
Imports System.Math
Imports Newtonsoft.Json.Linq

Public Class AssemblyConstraints
    Inherits InvList(Of AssemblyConstraint)
    Friend ReadOnly Owner As AssemblyComponentDefinition

    Friend Sub New(owner As AssemblyComponentDefinition)
        Me.Owner = owner
    End Sub

    ''' <summary>
    ''' The inferred types and both bias points are ignored in this stub. Inventor uses the inferred
    ''' types to choose which geometry of an entity the mate applies to; here Shape decides that
    ''' from the entity's kind alone.
    ''' </summary>
    Public Function AddMateConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object, Optional EntityOneInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference,
                                      Optional EntityTwoInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference, Optional BiasPointOne As Object = Nothing, Optional BiasPointTwo As Object = Nothing) As MateConstraint
        Return Add(New MateConstraint, EntityOne, EntityTwo, Offset)
    End Function

    Public Function AddFlushConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object, Optional BiasPointOne As Object = Nothing, Optional BiasPointTwo As Object = Nothing) As FlushConstraint
        Return Add(New FlushConstraint, EntityOne, EntityTwo, Offset)
    End Function

    Friend Function Add(Of T As AssemblyConstraint)(c As T, one As Object, two As Object, offset As Object) As T
        c.Owner = Me
        c.EntityOne = one
        c.EntityTwo = two
        c.Name = If(TypeOf c Is MateConstraint, "配合:", "齐平:") & (List.Count + 1)
        Dim expr = If(TypeOf offset Is String, CStr(offset), (CDbl(offset) * 10).ToString("0.######", Globalization.CultureInfo.InvariantCulture) & " mm")
        c.Offset = Owner.Parameters.AddNew("d" & Owner.Parameters.Count, expr, "mm", False)
        c.Offset.Changed = AddressOf c.Solve
        List.Add(c)
        c.Solve()
        Owner.Document.Dirty = True
        Return c
    End Function

    Friend Sub ReadJson(j As JArray)
        If j Is Nothing Then Return
        For Each o As JObject In j
            Dim c As AssemblyConstraint = If(CStr(o("type")) = "flush", New FlushConstraint, New MateConstraint)
            c.Owner = Me
            c.Name = CStr(o("name"))
            c.EntityOne = Refs.Resolve(Owner, CType(o("one"), JObject))
            c.EntityTwo = Refs.Resolve(Owner, CType(o("two"), JObject))
            c.Offset = Owner.Parameters.AddNew("d" & Owner.Parameters.Count, If(CStr(o("offset")), "0 mm"), "mm", False)
            c.Offset.Changed = AddressOf c.Solve
            c.AttributeSets.ReadJson(TryCast(o("attributes"), JObject))
            List.Add(c)
        Next
    End Sub

    Friend Function WriteJson() As JArray
        Return New JArray(List.Select(Function(c) New JObject From {
            {"type", If(TypeOf c Is FlushConstraint, "flush", "mate")}, {"name", c.Name}, {"offset", c.Offset.Expression},
            {"one", Refs.Write(c.EntityOne)}, {"two", Refs.Write(c.EntityTwo)}, {"attributes", c.AttributeSets.WriteJson()}}))
    End Function

    ''' <summary>Solves every constraint again, a few rounds, after the model changed.</summary>
    Friend Sub SolveAll()
        ' The stub gives a fixed three passes. A longer chain of constraints, each moving an
        ' occurrence that another depends on, may not settle within them.
        For pass = 1 To 3
            For Each c In List
                c.Solve()
            Next
        Next
    End Sub
End Class

''' <summary>The constraints that involve one occurrence.</summary>
Public Class AssemblyConstraintsEnumerator
    Inherits InvList(Of AssemblyConstraint)
    Friend Sub New(l As IEnumerable(Of AssemblyConstraint))
        MyBase.New(l)
    End Sub
End Class

Public Class AssemblyConstraint
    Friend Owner As AssemblyConstraints
    Public Property Name As String
    Public Property EntityOne As Object
    Public Property EntityTwo As Object
    Public Property Offset As Parameter
    Public Property Suppressed As Boolean
    Public ReadOnly Property AttributeSets As New AttributeSets
    Private consistent As Boolean = True

    Public ReadOnly Property OccurrenceOne As ComponentOccurrence
        Get
            Return Refs.OccurrenceOf(EntityOne)
        End Get
    End Property

    Public ReadOnly Property OccurrenceTwo As ComponentOccurrence
        Get
            Return Refs.OccurrenceOf(EntityTwo)
        End Get
    End Property

    ''' <summary>
    ''' Only these two values come from the stub, although Inventor's HealthStatusEnum has others,
    ''' such as kSuppressedHealth. A suppressed constraint keeps reporting what its last solve
    ''' found. A constraint whose entities were never parallel keeps the initial up-to-date value.
    ''' </summary>
    Public ReadOnly Property HealthStatus As HealthStatusEnum
        Get
            Return If(consistent, HealthStatusEnum.kUpToDateHealth, HealthStatusEnum.kInconsistentHealth)
        End Get
    End Property

    Public ReadOnly Property Parent As AssemblyComponentDefinition
        Get
            Return Owner.Owner
        End Get
    End Property

    Public Sub Delete()
        Owner.List.Remove(Me)
        Owner.Owner.Parameters.List.Remove(Offset)
    End Sub

    ''' <summary>Turns this constraint into a mate; the stand-in replaces it in the collection.</summary>
    Public Function ConvertToMateConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object, Optional EntityOneInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference,
                                            Optional EntityTwoInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference) As MateConstraint
        Dim owner = Me.Owner
        Delete()
        Return owner.Add(New MateConstraint, EntityOne, EntityTwo, Offset)
    End Function

    Public Function ConvertToFlushConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object) As FlushConstraint
        Dim owner = Me.Owner
        Delete()
        Return owner.Add(New FlushConstraint, EntityOne, EntityTwo, Offset)
    End Function

    ''' <summary>+1: the normals must point the same way (flush); -1: against each other (mate).</summary>
    Protected Overridable ReadOnly Property Facing As Integer
        Get
            Return -1
        End Get
    End Property

    Friend Sub Solve()
        If Suppressed Then Return
        Dim a = Refs.Shape(EntityOne), b = Refs.Shape(EntityTwo)
        If a Is Nothing OrElse b Is Nothing Then Return
        Dim mover = OccurrenceTwo, towards = 1.0, one = OccurrenceOne
        ' Of two free occurrences the one placed later moves: the older one is positioned already.
        Dim occs = Owner.Owner.Occurrences.List
        If mover Is Nothing OrElse mover.Grounded OrElse (one IsNot Nothing AndAlso Not one.Grounded AndAlso occs.IndexOf(one) > occs.IndexOf(mover)) Then
            mover = OccurrenceOne
            towards = -1.0
        End If
        Dim move As Vector
        If a.Normal IsNot Nothing AndAlso b.Normal IsNot Nothing Then
            Dim dot = a.Normal.DotProduct(b.Normal)
            If Abs(Abs(dot) - 1) > 0.000001 Then Return
            consistent = (Sign(dot) = Facing)
            If Not consistent Then Return
            Dim gap = a.Point.VectorTo(b.Point).DotProduct(a.Normal)
            Dim d = CDbl(Offset.Value) - gap
            move = New Vector(a.Normal.X * d, a.Normal.Y * d, a.Normal.Z * d)
        ElseIf a.Direction IsNot Nothing AndAlso b.Direction IsNot Nothing Then
            ' Axes: the second line is moved onto the first.
            Dim w = b.Point.VectorTo(a.Point)
            Dim along = w.DotProduct(a.Direction)
            move = New Vector(w.X - a.Direction.X * along, w.Y - a.Direction.Y * along, w.Z - a.Direction.Z * along)
        Else
            Return
        End If
        If mover Is Nothing OrElse move.Length < 0.0000001 Then Return
        move.ScaleBy(towards)
        mover.MoveBy(move)
    End Sub
End Class

Public Class MateConstraint
    Inherits AssemblyConstraint
End Class

Public Class FlushConstraint
    Inherits AssemblyConstraint
    Protected Overrides ReadOnly Property Facing As Integer
        Get
            Return 1
        End Get
    End Property
End Class

''' <summary>References to entities in the document format, and their solving shapes.</summary>
Friend Module Refs
    Friend Class ConstraintShape
        Public Point As Point
        Public Normal As UnitVector
        Public Direction As UnitVector
    End Class

    Function OccurrenceOf(e As Object) As ComponentOccurrence
        If TypeOf e Is ModelEntity Then Return CType(e, ModelEntity).Occ
        Return Nothing
    End Function

    Function Shape(e As Object) As ConstraintShape
        Select Case True
            Case TypeOf e Is Face
                Dim g = CType(e, Face).Geometry
                If TypeOf g Is Plane Then Return New ConstraintShape With {.Point = g.RootPoint, .Normal = g.Normal}
                Return New ConstraintShape With {.Point = g.BasePoint, .Direction = g.AxisVector}
            Case TypeOf e Is WorkPlane
                Dim g = CType(e, WorkPlane).Plane
                Return New ConstraintShape With {.Point = g.RootPoint, .Normal = g.Normal}
            Case TypeOf e Is WorkAxis
                Dim g = CType(e, WorkAxis).Line
                Return New ConstraintShape With {.Point = g.RootPoint, .Direction = g.Direction}
            Case TypeOf e Is Edge AndAlso CType(e, Edge).CurveType = CurveTypeEnum.kLineSegmentCurve
                Dim g = CType(CType(e, Edge).Geometry, LineSegment)
                Return New ConstraintShape With {.Point = g.StartPoint, .Direction = g.Direction}
        End Select
        ' Work points, edges that are not line segments and any other entity give Nothing. A
        ' constraint on them is recorded and saved, but Solve never moves anything for it, while
        ' Inventor solves mates on such entities too.
        Return Nothing
    End Function

    Function Write(e As Object) As JObject
        Dim o As New JObject
        Dim m = TryCast(e, ModelEntity)
        If m Is Nothing Then Return o
        If m.Occ IsNot Nothing Then o("occurrence") = OccurrencePath(m.Occ)
        Dim n = m.Native()
        Select Case True
            Case TypeOf n Is WorkPlane : o("workPlane") = CType(n, WorkPlane).Name
            Case TypeOf n Is WorkAxis : o("workAxis") = CType(n, WorkAxis).Name
            Case TypeOf n Is WorkPoint : o("workPoint") = CType(n, WorkPoint).Name
            Case TypeOf n Is Face
                Dim f = CType(n, Face)
                If f.HoleOf IsNot Nothing Then
                    o("hole") = New JArray(BodyIndex(f.HoleOf.Body), f.HoleOf.Body.Holes.IndexOf(f.HoleOf) + 1)
                Else
                    o("face") = New JArray(BodyIndex(f.Box.Body), f.Box.Body.Boxes.IndexOf(f.Box) + 1, f.Side)
                End If
            Case TypeOf n Is Edge
                Dim x = CType(n, Edge)
                o("edge") = New JArray(BodyIndex(x.Box.Body), x.Box.Body.Boxes.IndexOf(x.Box) + 1, x.Axis, x.Sides)
        End Select
        Return o
    End Function

    Private Function BodyIndex(b As SurfaceBody) As Integer
        Return b.Def.SurfaceBodies.List.IndexOf(b) + 1
    End Function

    Private Function OccurrencePath(o As ComponentOccurrence) As String
        If o.ParentOcc Is Nothing Then Return o.Name
        Return OccurrencePath(o.ParentOcc) & "/" & o.Name
    End Function

    Function Resolve(asm As AssemblyComponentDefinition, o As JObject) As Object
        Dim occ As ComponentOccurrence = Nothing
        Dim def As ComponentDefinition = asm
        If o("occurrence") IsNot Nothing Then
            Dim names = CStr(o("occurrence")).Split("/"c)
            occ = asm.Occurrences.Item(names(0))
            For i = 1 To names.Length - 1
                occ = occ.SubOccurrences.List.Find(Function(s) s.Name = names(i))
            Next
            def = CallByName(occ.ReferencedDocument, "ComponentDefinition", CallType.Get)
        End If
        Dim native As ModelEntity
        If o("workPlane") IsNot Nothing Then
            native = def.WorkPlanes.Item(CStr(o("workPlane")))
        ElseIf o("workAxis") IsNot Nothing Then
            native = def.WorkAxes.Item(CStr(o("workAxis")))
        ElseIf o("workPoint") IsNot Nothing Then
            native = def.WorkPoints.Item(CStr(o("workPoint")))
        Else
            Dim part = CType(def, PartComponentDefinition)
            If o("face") IsNot Nothing Then
                Dim k = o("face").Select(Function(t) CInt(t)).ToArray()
                native = part.SurfaceBodies.List(k(0) - 1).Boxes(k(1) - 1).Faces(k(2))
            ElseIf o("hole") IsNot Nothing Then
                Dim k = o("hole").Select(Function(t) CInt(t)).ToArray()
                native = part.SurfaceBodies.List(k(0) - 1).Holes(k(1) - 1).Face
            Else
                Dim k = o("edge").Select(Function(t) CInt(t)).ToArray()
                native = part.SurfaceBodies.List(k(0) - 1).Boxes(k(1) - 1).Edges.Find(Function(x) x.Axis = k(2) AndAlso x.Sides = k(3))
            End If
        End If
        If occ Is Nothing Then Return native
        Return Proxies.Create(native, occ)
    End Function
End Module
