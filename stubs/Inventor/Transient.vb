' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): transient geometry
' (points, vectors, matrices) and transient objects, plain math.
Imports System.Math

Public Class TransientGeometry
    Public Function CreatePoint(Optional XCoord As Double = 0, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As Point
        Return New Point(XCoord, YCoord, ZCoord)
    End Function
    Public Function CreatePoint2d(Optional XCoord As Double = 0, Optional YCoord As Double = 0) As Point2d
        Return New Point2d(XCoord, YCoord)
    End Function
    Public Function CreateVector(Optional XCoord As Double = 0, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As Vector
        Return New Vector(XCoord, YCoord, ZCoord)
    End Function
    Public Function CreateUnitVector(Optional XCoord As Double = 1, Optional YCoord As Double = 0, Optional ZCoord As Double = 0) As UnitVector
        Return New UnitVector(XCoord, YCoord, ZCoord)
    End Function
    Public Function CreateVector2d(Optional XCoord As Double = 0, Optional YCoord As Double = 0) As Vector2d
        Return New Vector2d(XCoord, YCoord)
    End Function
    Public Function CreateMatrix() As Matrix
        Return New Matrix
    End Function
End Class

Public Class TransientObjects
    Public Function CreateObjectCollection(Optional Collection As Object = Nothing) As ObjectCollection
        Dim c As New ObjectCollection
        If Collection IsNot Nothing Then
            For Each o In Collection : c.Add(o) : Next
        End If
        Return c
    End Function
    Public Function CreateNameValueMap() As NameValueMap
        Return New NameValueMap
    End Function
    Public Function CreateFaceCollection(Optional Collection As Object = Nothing) As FaceCollection
        Dim c As New FaceCollection
        If Collection IsNot Nothing Then
            For Each o In Collection : c.Add(o) : Next
        End If
        Return c
    End Function
    Public Function CreateEdgeCollection(Optional Collection As Object = Nothing) As EdgeCollection
        Dim c As New EdgeCollection
        If Collection IsNot Nothing Then
            For Each o In Collection : c.Add(o) : Next
        End If
        Return c
    End Function
    Public Function CreateColor(Red As Integer, Green As Integer, Blue As Integer, Optional Opacity As Double = 1) As Color
        Return New Color With {.Red = Red, .Green = Green, .Blue = Blue, .Opacity = Opacity}
    End Function
End Class

Public Class Color
    Public Property Red As Integer
    Public Property Green As Integer
    Public Property Blue As Integer
    Public Property Opacity As Double = 1
    Public Sub SetColor(Red As Integer, Green As Integer, Blue As Integer)
        Me.Red = Red : Me.Green = Green : Me.Blue = Blue
    End Sub
End Class

Public Class Point
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

    Public Sub New(x As Double, y As Double, z As Double)
        Me.X = x : Me.Y = y : Me.Z = z
    End Sub

    Public Function DistanceTo(p As Point) As Double
        Return Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2 + (p.Z - Z) ^ 2)
    End Function

    Public Function VectorTo(p As Point) As Vector
        Return New Vector(p.X - X, p.Y - Y, p.Z - Z)
    End Function

    Public Sub TranslateBy(v As Vector)
        X += v.X : Y += v.Y : Z += v.Z
    End Sub

    Public Sub TransformBy(m As Matrix)
        Dim r = m.Apply(X, Y, Z, 1)
        X = r(0) : Y = r(1) : Z = r(2)
    End Sub

    Public Function Copy() As Point
        Return New Point(X, Y, Z)
    End Function

    Public Function IsEqualTo(p As Point, Optional Tolerance As Double = 0.000001) As Boolean
        Return DistanceTo(p) <= Tolerance
    End Function

    Public Sub PutPointData(coords() As Double)
        X = coords(0) : Y = coords(1) : Z = coords(2)
    End Sub

    Public Sub GetPointData(ByRef coords() As Double)
        coords = {X, Y, Z}
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("({0}, {1}, {2})", X, Y, Z)
    End Function
End Class

Public Class Point2d
    Public Property X As Double
    Public Property Y As Double

    Public Sub New(x As Double, y As Double)
        Me.X = x : Me.Y = y
    End Sub

    Public Function DistanceTo(p As Point2d) As Double
        Return Sqrt((p.X - X) ^ 2 + (p.Y - Y) ^ 2)
    End Function

    Public Function Copy() As Point2d
        Return New Point2d(X, Y)
    End Function

    Public Sub TranslateBy(v As Vector2d)
        X += v.X : Y += v.Y
    End Sub

    Public Function VectorTo(p As Point2d) As Vector2d
        Return New Vector2d(p.X - X, p.Y - Y)
    End Function

    Public Function IsEqualTo(p As Point2d, Optional Tolerance As Double = 0.000001) As Boolean
        Return DistanceTo(p) <= Tolerance
    End Function
End Class

Public Class Vector2d
    Public Property X As Double
    Public Property Y As Double
    Public Sub New(x As Double, y As Double)
        Me.X = x : Me.Y = y
    End Sub
    Public ReadOnly Property Length As Double
        Get
            Return Sqrt(X * X + Y * Y)
        End Get
    End Property
End Class

''' <summary>What vectors and unit vectors share: their components and the comparisons.</summary>
Public MustInherit Class VectorBase
    Public Property X As Double
    Public Property Y As Double
    Public Property Z As Double

    Public Function DotProduct(v As Object) As Double
        Return X * v.X + Y * v.Y + Z * v.Z
    End Function

    Public Function AngleTo(v As Object) As Double
        Return Vectors.Angle(X, Y, Z, v.X, v.Y, v.Z)
    End Function

    Public Function IsParallelTo(v As Object, Optional Tolerance As Double = 0.000001) As Boolean
        Return Vectors.Parallel(X, Y, Z, v.X, v.Y, v.Z, Tolerance)
    End Function

    Public Function IsPerpendicularTo(v As Object, Optional Tolerance As Double = 0.000001) As Boolean
        Return Vectors.Perpendicular(X, Y, Z, v.X, v.Y, v.Z, Tolerance)
    End Function

    Public Function IsEqualTo(v As Object, Optional Tolerance As Double = 0.000001) As Boolean
        Return Abs(X - v.X) <= Tolerance AndAlso Abs(Y - v.Y) <= Tolerance AndAlso Abs(Z - v.Z) <= Tolerance
    End Function

    Public Sub TransformBy(m As Matrix)
        Dim r = m.Apply(X, Y, Z, 0)
        X = r(0) : Y = r(1) : Z = r(2)
    End Sub

    Public Overrides Function ToString() As String
        Return String.Format("<{0}, {1}, {2}>", X, Y, Z)
    End Function
End Class

Public Class Vector
    Inherits VectorBase

    Public Sub New(x As Double, y As Double, z As Double)
        Me.X = x : Me.Y = y : Me.Z = z
    End Sub

    Public ReadOnly Property Length As Double
        Get
            Return Sqrt(X * X + Y * Y + Z * Z)
        End Get
    End Property

    Public Function AsUnitVector() As UnitVector
        Return New UnitVector(X, Y, Z)
    End Function

    Public Sub Normalize()
        Dim l = Length
        X /= l : Y /= l : Z /= l
    End Sub

    Public Sub ScaleBy(f As Double)
        X *= f : Y *= f : Z *= f
    End Sub

    Public Sub AddVector(v As Vector)
        X += v.X : Y += v.Y : Z += v.Z
    End Sub

    Public Sub SubtractVector(v As Vector)
        X -= v.X : Y -= v.Y : Z -= v.Z
    End Sub

    Public Function Copy() As Vector
        Return New Vector(X, Y, Z)
    End Function

    Public Function CrossProduct(v As Object) As Vector
        Return New Vector(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
    End Function

End Class

Public Class UnitVector
    Inherits VectorBase

    Public Sub New(x As Double, y As Double, z As Double)
        Dim l = Sqrt(x * x + y * y + z * z)
        If l = 0 Then l = 1
        Me.X = x / l : Me.Y = y / l : Me.Z = z / l
    End Sub

    Public Function AsVector() As Vector
        Return New Vector(X, Y, Z)
    End Function

    Public Function Copy() As UnitVector
        Return New UnitVector(X, Y, Z)
    End Function

    Public Function CrossProduct(v As Object) As UnitVector
        Return New UnitVector(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X)
    End Function

End Class

Friend Module Vectors
    Function Angle(ax As Double, ay As Double, az As Double, bx As Double, by As Double, bz As Double) As Double
        Dim la = Sqrt(ax * ax + ay * ay + az * az), lb = Sqrt(bx * bx + by * by + bz * bz)
        Dim c = (ax * bx + ay * by + az * bz) / (la * lb)
        Return Acos(Max(-1, Min(1, c)))
    End Function
    Function Parallel(ax As Double, ay As Double, az As Double, bx As Double, by As Double, bz As Double, tol As Double) As Boolean
        Dim a = Angle(ax, ay, az, bx, by, bz)
        Return a < Max(tol, 0.000001) OrElse PI - a < Max(tol, 0.000001)
    End Function
    Function Perpendicular(ax As Double, ay As Double, az As Double, bx As Double, by As Double, bz As Double, tol As Double) As Boolean
        Return Abs(Angle(ax, ay, az, bx, by, bz) - PI / 2) < Max(tol, 0.000001)
    End Function
End Module

''' <summary>A 4x4 transformation matrix (rotation and translation), identity when new.</summary>
Public Class Matrix
    Friend M(3, 3) As Double

    Public Sub New()
        SetToIdentity()
    End Sub

    Public Sub SetToIdentity()
        For r = 0 To 3
            For c = 0 To 3
                M(r, c) = If(r = c, 1, 0)
            Next
        Next
    End Sub

    Public Property Cell(Row As Integer, Col As Integer) As Double
        Get
            Return M(Row - 1, Col - 1)
        End Get
        Set(v As Double)
            M(Row - 1, Col - 1) = v
        End Set
    End Property

    Friend Function Apply(x As Double, y As Double, z As Double, w As Double) As Double()
        Return {M(0, 0) * x + M(0, 1) * y + M(0, 2) * z + M(0, 3) * w,
                M(1, 0) * x + M(1, 1) * y + M(1, 2) * z + M(1, 3) * w,
                M(2, 0) * x + M(2, 1) * y + M(2, 2) * z + M(2, 3) * w}
    End Function

    Public ReadOnly Property Translation As Vector
        Get
            Return New Vector(M(0, 3), M(1, 3), M(2, 3))
        End Get
    End Property

    Public Sub SetTranslation(v As Vector, Optional ResetRotation As Boolean = False)
        If ResetRotation Then SetToIdentity()
        M(0, 3) = v.X : M(1, 3) = v.Y : M(2, 3) = v.Z
    End Sub

    ''' <summary>This matrix becomes other x this (apply this first, then other).</summary>
    Public Sub TransformBy(other As Matrix)
        Dim r(3, 3) As Double
        For i = 0 To 3
            For j = 0 To 3
                For k = 0 To 3
                    r(i, j) += other.M(i, k) * M(k, j)
                Next
            Next
        Next
        M = r
    End Sub

    Public Sub PreMultiplyBy(other As Matrix)
        TransformBy(other)
    End Sub

    Public Sub PostMultiplyBy(other As Matrix)
        Dim c = other.Copy()
        c.TransformBy(Me)
        M = c.M
    End Sub

    ''' <summary>Rotation about an axis through a point (Rodrigues).</summary>
    Public Sub SetToRotation(Angle As Double, Axis As Object, Center As Point)
        Dim u As New UnitVector(Axis.X, Axis.Y, Axis.Z)
        Dim c = Cos(Angle), s = Sin(Angle), t = 1 - c
        SetToIdentity()
        M(0, 0) = t * u.X * u.X + c : M(0, 1) = t * u.X * u.Y - s * u.Z : M(0, 2) = t * u.X * u.Z + s * u.Y
        M(1, 0) = t * u.X * u.Y + s * u.Z : M(1, 1) = t * u.Y * u.Y + c : M(1, 2) = t * u.Y * u.Z - s * u.X
        M(2, 0) = t * u.X * u.Z - s * u.Y : M(2, 1) = t * u.Y * u.Z + s * u.X : M(2, 2) = t * u.Z * u.Z + c
        Dim p = Apply(Center.X, Center.Y, Center.Z, 1)
        M(0, 3) = Center.X - p(0) : M(1, 3) = Center.Y - p(1) : M(2, 3) = Center.Z - p(2)
    End Sub

    Public Sub SetCoordinateSystem(Origin As Point, XAxis As Object, YAxis As Object, ZAxis As Object)
        SetToIdentity()
        M(0, 0) = XAxis.X : M(1, 0) = XAxis.Y : M(2, 0) = XAxis.Z
        M(0, 1) = YAxis.X : M(1, 1) = YAxis.Y : M(2, 1) = YAxis.Z
        M(0, 2) = ZAxis.X : M(1, 2) = ZAxis.Y : M(2, 2) = ZAxis.Z
        M(0, 3) = Origin.X : M(1, 3) = Origin.Y : M(2, 3) = Origin.Z
    End Sub

    Public Sub GetCoordinateSystem(ByRef Origin As Point, ByRef XAxis As Vector, ByRef YAxis As Vector, ByRef ZAxis As Vector)
        Origin = New Point(M(0, 3), M(1, 3), M(2, 3))
        XAxis = New Vector(M(0, 0), M(1, 0), M(2, 0))
        YAxis = New Vector(M(0, 1), M(1, 1), M(2, 1))
        ZAxis = New Vector(M(0, 2), M(1, 2), M(2, 2))
    End Sub

    ''' <summary>Inverse of a rigid transformation (rotation and translation).</summary>
    Public Sub Invert()
        ' Inventor's Invert returns the general inverse of the matrix. This one transposes the 3x3
        ' block, negates the rotated translation and ignores the bottom row, so it matches
        ' Inventor only when that block is a pure rotation.
        Dim r(3, 3) As Double
        For i = 0 To 2
            For j = 0 To 2
                r(i, j) = M(j, i)
            Next
        Next
        For i = 0 To 2
            r(i, 3) = -(r(i, 0) * M(0, 3) + r(i, 1) * M(1, 3) + r(i, 2) * M(2, 3))
        Next
        r(3, 3) = 1
        M = r
    End Sub

    Public Function Copy() As Matrix
        Dim c As New Matrix
        c.M = CType(M.Clone(), Double(,))
        Return c
    End Function

    Public Function IsEqualTo(other As Matrix, Optional Tolerance As Double = 0.000001) As Boolean
        For i = 0 To 3
            For j = 0 To 3
                If Abs(M(i, j) - other.M(i, j)) > Tolerance Then Return False
            Next
        Next
        Return True
    End Function
End Class
