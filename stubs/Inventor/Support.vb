' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): assembly constraints and
' highlight sets. A flush or mate between two planes (work planes or planar faces) records its
' entities and offset and moves one occurrence along the first plane's normal until the second plane
' lies at the offset from the first (the second entity's occurrence, or the first's when the second
' is the assembly's own or grounded). Occurrences are never turned: a flush between planes facing
' opposite ways, a mate between planes facing the same way, or planes that are not parallel leave
' the constraint inconsistent and nothing moves. Constraints on other entities are only recorded.
' Highlight sets record their items and colour; nothing is drawn.
Imports System.Math

Partial Public Class AssemblyComponentDefinition
    Private ReadOnly _constraints As New AssemblyConstraints()

    Public ReadOnly Property Constraints As AssemblyConstraints
        Get
            Return _constraints
        End Get
    End Property
End Class

Public Class AssemblyConstraints
    Inherits InvList(Of AssemblyConstraint)

    Public Function AddFlushConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object) As FlushConstraint
        Return Add(New FlushConstraint(), EntityOne, EntityTwo, Offset)
    End Function

    Public Function AddMateConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object, Optional EntityOneInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference,
                                      Optional EntityTwoInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference) As MateConstraint
        Return Add(New MateConstraint(), EntityOne, EntityTwo, Offset)
    End Function

    Friend Function Add(Of T As AssemblyConstraint)(c As T, one As Object, two As Object, offset As Object) As T
        c.Owner = Me
        c.One = one
        c.Two = two
        c.OffsetValue = CDbl(offset)
        List.Add(c)
        c.Solve()
        Return c
    End Function

    Friend Sub Remove(c As AssemblyConstraint)
        List.Remove(c)
    End Sub
End Class

Partial Public Class AssemblyConstraint
    Friend Owner As AssemblyConstraints
    Friend One, Two As Object
    Friend OffsetValue As Double
    Private health As HealthStatusEnum = HealthStatusEnum.kUpToDateHealth

    Public ReadOnly Property HealthStatus As HealthStatusEnum
        Get
            Return health
        End Get
    End Property

    ''' <summary>Replaces this constraint with a mate (Inventor deletes the old one).</summary>
    Public Function ConvertToMateConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object, Optional EntityOneInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference,
                                            Optional EntityTwoInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference) As MateConstraint
        Owner.Remove(Me)
        Return Owner.Add(New MateConstraint(), EntityOne, EntityTwo, Offset)
    End Function

    ''' <summary>Replaces this constraint with a flush (Inventor deletes the old one).</summary>
    Public Function ConvertToFlushConstraint(EntityOne As Object, EntityTwo As Object, Offset As Object) As FlushConstraint
        Owner.Remove(Me)
        Return Owner.Add(New FlushConstraint(), EntityOne, EntityTwo, Offset)
    End Function

    Friend Sub Solve()
        Dim p1 = PlaneOf(One), p2 = PlaneOf(Two)
        If p1 Is Nothing OrElse p2 Is Nothing Then Return
        Dim dot = p1.Normal.DotProduct(p2.Normal)
        If Abs(Abs(dot) - 1) > 0.000001 OrElse (dot > 0) <> (TypeOf Me Is FlushConstraint) Then
            health = HealthStatusEnum.kInconsistentHealth
            Return
        End If
        Dim shift = OffsetValue - p1.SignedDistance(p2.RootPoint)
        Dim n = p1.Normal
        Dim occ = Movable(Two)
        If occ Is Nothing Then
            occ = Movable(One)
            shift = -shift
        End If
        If occ IsNot Nothing Then occ.MoveBy(New Vector(n.X * shift, n.Y * shift, n.Z * shift))
    End Sub

    Private Shared Function PlaneOf(e As Object) As Plane
        If TypeOf e Is WorkPlane Then Return CType(e, WorkPlane).Plane
        If TypeOf e Is Face Then Return TryCast(CType(e, Face).Geometry, Plane)
        Return Nothing
    End Function

    Private Shared Function Movable(e As Object) As ComponentOccurrence
        Dim m = TryCast(e, ModelEntity)
        If m Is Nothing OrElse m.Occ Is Nothing OrElse m.Occ.Grounded Then Return Nothing
        Return m.Occ
    End Function
End Class

Public Class MateConstraint
    Inherits AssemblyConstraint
End Class

Partial Public Class AssemblyDocument
    Public Function CreateHighlightSet() As HighlightSet
        Return New HighlightSet()
    End Function
End Class

Partial Public Class HighlightSet
    Friend ReadOnly Items As New List(Of Object)

    Public Property Color As Color

    Public Sub AddItem(Item As Object)
        Items.Add(Item)
    End Sub

    Public Sub Clear()
        Items.Clear()
    End Sub
End Class
