' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): measuring. Entities
' become axis-aligned boxes (faces and edges flat ones, points empty ones) or planes in the
' assembly's space, and the distance is the real minimum distance between them. As in Inventor, a
' suppressed occurrence cannot be measured.
Imports System.Math

Public Class MeasureTools
    ''' <summary>
    ''' The minimum distance in cm. Context, when asked for, is filled with (touching, closest point
    ''' 1, closest point 2, entity 1, entity 2).
    ''' </summary>
    Public Function GetMinimumDistance(EntityOne As Object, EntityTwo As Object, Optional EntityOneInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference,
                                       Optional EntityTwoInferredType As InferredTypeEnum = InferredTypeEnum.kNoInference, Optional ByRef Context As Object = Nothing) As Double
        Dim best = Double.MaxValue
        Dim bp1 As Point = Nothing, bp2 As Point = Nothing
        ' Distances are measured to each entity's boxes or planes, so a curved face or edge counts
        ' from its whole bounding box, and the result can be smaller than the true minimum
        ' distance Inventor reports.
        For Each a In Shapes(EntityOne)
            For Each b In Shapes(EntityTwo)
                Dim p1 As Point = Nothing, p2 As Point = Nothing
                Dim d = Distance(a, b, p1, p2)
                If d < best Then best = d : bp1 = p1 : bp2 = p2
            Next
        Next
        Dim c As New ObjectCollection
        c.Add(best < 0.000001)
        c.Add(bp1)
        c.Add(bp2)
        c.Add(EntityOne)
        c.Add(EntityTwo)
        Context = c
        Return best
    End Function

    Public Function GetAngle(AnglePointOne As Object, AnglePointTwo As Object, Optional AnglePointThree As Object = Nothing) As Double
        ' AnglePointThree is ignored here, and only planes, work planes, lines and line segments
        ' are accepted; Inventor also measures an angle given by three points.
        Return Normal(AnglePointOne).AngleTo(Normal(AnglePointTwo))
    End Function

    Private Shared Function Normal(e As Object) As UnitVector
        Dim g = If(TypeOf e Is WorkPlane, CType(e, WorkPlane).Plane, e.Geometry)
        If TypeOf g Is Plane Then Return CType(g, Plane).Normal
        If TypeOf g Is Line Then Return CType(g, Line).Direction
        Return CType(g, LineSegment).Direction
    End Function

    ''' <summary>A box (min and max) or a plane (point and normal) in the top assembly's space.</summary>
    Private Class Shape
        Public Box As Box
        Public Plane As Plane
    End Class

    Private Shared Function Shapes(e As Object) As List(Of Shape)
        Dim l As New List(Of Shape)
        Select Case True
            Case TypeOf e Is Face
                l.Add(New Shape With {.Box = CType(e, Face).LocalBox().Transformed(CType(e, Face).Xform)})
            Case TypeOf e Is Edge
                l.Add(New Shape With {.Box = CType(e, Edge).LocalBox().Transformed(CType(e, Edge).Xform)})
            Case TypeOf e Is Vertex
                Dim p = CType(e, Vertex).Point
                l.Add(New Shape With {.Box = New Box(p, p)})
            Case TypeOf e Is Point
                l.Add(New Shape With {.Box = New Box(e, e)})
            Case TypeOf e Is WorkPoint
                Dim p = CType(e, WorkPoint).Point
                l.Add(New Shape With {.Box = New Box(p, p)})
            Case TypeOf e Is WorkPlane
                l.Add(New Shape With {.Plane = CType(e, WorkPlane).Plane})
            Case TypeOf e Is SurfaceBody
                Dim b = CType(e, SurfaceBody)
                For Each x In CType(b.Native(), SurfaceBody).Boxes
                    l.Add(New Shape With {.Box = x.Local().Transformed(b.Xform)})
                Next
            Case TypeOf e Is ComponentOccurrence
                If CType(e, ComponentOccurrence).Suppressed Then Throw New ArgumentException("Cannot measure a suppressed occurrence")
                For Each b As SurfaceBody In CType(e, ComponentOccurrence).SurfaceBodies
                    l.AddRange(Shapes(b))
                Next
            Case Else
                Throw New ArgumentException("Cannot measure " & e.GetType().Name)
        End Select
        Return l
    End Function

    Private Shared Function Distance(a As Shape, b As Shape, ByRef p1 As Point, ByRef p2 As Point) As Double
        If a.Plane IsNot Nothing AndAlso b.Plane IsNot Nothing Then
            p1 = a.Plane.RootPoint : p2 = b.Plane.RootPoint
            If Not a.Plane.IsParallelTo(b.Plane) Then Return 0
            Return a.Plane.DistanceTo(b.Plane.RootPoint)
        End If
        If a.Plane IsNot Nothing Then Return Distance(b, a, p2, p1)
        If b.Plane IsNot Nothing Then
            ' The box corner nearest the plane; zero when the plane cuts the box.
            Dim ds As New List(Of Double)
            Dim corners As New List(Of Point)
            For Each x In {a.Box.MinPoint.X, a.Box.MaxPoint.X}
                For Each y In {a.Box.MinPoint.Y, a.Box.MaxPoint.Y}
                    For Each z In {a.Box.MinPoint.Z, a.Box.MaxPoint.Z}
                        Dim c As New Point(x, y, z)
                        corners.Add(c)
                        ds.Add(b.Plane.SignedDistance(c))
                    Next
                Next
            Next
            Dim i = ds.IndexOf(ds.OrderBy(Function(d) Abs(d)).First())
            p1 = corners(i)
            Dim n = b.Plane.Normal
            p2 = New Point(p1.X - n.X * ds(i), p1.Y - n.Y * ds(i), p1.Z - n.Z * ds(i))
            If ds.Min() <= 0 AndAlso ds.Max() >= 0 Then Return 0
            Return Abs(ds(i))
        End If
        Dim q1(2), q2(2) As Double
        Dim sum = 0.0
        For k = 0 To 2
            Dim alo = a.Box.Lo(k), ahi = a.Box.Hi(k), blo = b.Box.Lo(k), bhi = b.Box.Hi(k)
            If ahi < blo Then
                q1(k) = ahi : q2(k) = blo
            ElseIf bhi < alo Then
                q1(k) = alo : q2(k) = bhi
            Else
                Dim m = (Max(alo, blo) + Min(ahi, bhi)) / 2
                q1(k) = m : q2(k) = m
            End If
            sum += (q2(k) - q1(k)) ^ 2
        Next
        p1 = New Point(q1(0), q1(1), q1(2))
        p2 = New Point(q2(0), q2(1), q2(2))
        Return Sqrt(sum)
    End Function
End Class
