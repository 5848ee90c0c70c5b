' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): client graphics.
' Parts' and assemblies' component definitions and drawing sheets hold client graphics (named
' groups of nodes of line, line strip and text graphics); documents and sheets hold graphics data
' sets (named groups of coordinate and colour sets). All of it is recorded, not drawn: the objects
' keep what the add-in put in them until it deletes them.

Partial Public Class Document
    Public ReadOnly Property GraphicsDataSetsCollection As New GraphicsDataSetsCollection
End Class

Partial Public Class ComponentDefinition
    Public ReadOnly Property ClientGraphicsCollection As New ClientGraphicsCollection
End Class

Partial Public Class Sheet
    Public ReadOnly Property GraphicsDataSetsCollection As New GraphicsDataSetsCollection
    Public ReadOnly Property ClientGraphicsCollection As New ClientGraphicsCollection
End Class

''' <summary>Named graphics data sets; Item of a missing name and Add of an existing one throw.</summary>
Public Class GraphicsDataSetsCollection
    Inherits InvList(Of GraphicsDataSets)

    Public Function Add(DataSetsId As String) As GraphicsDataSets
        If List.Exists(Function(x) x.Name = DataSetsId) Then Throw New ArgumentException("The parameter is incorrect: " & DataSetsId & " exists")
        Dim d As New GraphicsDataSets With {.Name = DataSetsId, .Owner = Me}
        List.Add(d)
        Return d
    End Function
End Class

''' <summary>The coordinate and colour sets created in it; creating a set with the ID of one of its kind throws.</summary>
Public Class GraphicsDataSets
    Inherits InvList(Of Object)
    Friend Owner As GraphicsDataSetsCollection
    Public Property Name As String

    Public Function CreateCoordinateSet(Id As Integer) As GraphicsCoordinateSet
        Return Created(New GraphicsCoordinateSet With {.Id = Id}, Id)
    End Function

    Public Function CreateColorSet(Id As Integer) As GraphicsColorSet
        Return Created(New GraphicsColorSet With {.Id = Id}, Id)
    End Function

    Private Function Created(Of T)(s As T, Id As Integer) As T
        If List.Exists(Function(x) TypeOf x Is T AndAlso CallByName(x, "Id", CallType.Get) = Id) Then Throw New ArgumentException("The parameter is incorrect: " & GetType(T).Name & " " & Id & " exists")
        List.Add(s)
        Return s
    End Function

    Public Sub Delete()
        Owner.List.Remove(Me)
    End Sub
End Class

''' <summary>Points in cm, given as x, y, z triples.</summary>
Public Class GraphicsCoordinateSet
    Inherits InvList(Of Point)
    Public Property Id As Integer

    Public Sub PutCoordinates(Coordinates As Double())
        List.Clear()
        For i = 0 To Coordinates.Length - 3 Step 3
            List.Add(New Point(Coordinates(i), Coordinates(i + 1), Coordinates(i + 2)))
        Next
    End Sub
End Class

Public Class GraphicsColorSet
    Inherits InvList(Of Color)
    Public Property Id As Integer

    Public Sub Add(Index As Integer, Red As Integer, Green As Integer, Blue As Integer)
        List.Insert(Math.Min(Index - 1, List.Count), New Color With {.Red = Red, .Green = Green, .Blue = Blue})
    End Sub
End Class

''' <summary>Named client graphics; Item of a missing name and Add of an existing one throw.</summary>
Public Class ClientGraphicsCollection
    Inherits InvList(Of ClientGraphics)

    Public Function Add(ClientId As String) As ClientGraphics
        If List.Exists(Function(x) x.Name = ClientId) Then Throw New ArgumentException("The parameter is incorrect: " & ClientId & " exists")
        Dim g As New ClientGraphics With {.Name = ClientId, .Owner = Me}
        List.Add(g)
        Return g
    End Function
End Class

Public Class ClientGraphics
    Inherits InvList(Of GraphicsNode)
    Friend Owner As ClientGraphicsCollection
    Public Property Name As String

    Public Function AddNode(Id As Integer) As GraphicsNode
        Dim n As New GraphicsNode With {.Id = Id, .Parent = Me}
        List.Add(n)
        Return n
    End Function

    Public Sub Delete()
        Owner.List.Remove(Me)
    End Sub
End Class

Public Class GraphicsNode
    Inherits InvList(Of Object)
    Public Property Id As Integer
    Public Property Parent As ClientGraphics
    Public Property DisplayName As String = ""
    Public Property Selectable As Boolean

    Public Function AddLineGraphics() As LineGraphics
        Return Added(New LineGraphics)
    End Function

    Public Function AddLineStripGraphics() As LineStripGraphics
        Return Added(New LineStripGraphics)
    End Function

    Public Function AddTextGraphics() As TextGraphics
        Return Added(New TextGraphics)
    End Function

    Private Function Added(Of T As GraphicsPrimitive)(g As T) As T
        g.Parent = Me
        List.Add(g)
        Return g
    End Function

    Public Sub Delete()
        Parent.List.Remove(Me)
    End Sub
End Class

''' <summary>What every graphics in a node has.</summary>
Public Class GraphicsPrimitive
    Public Property Parent As GraphicsNode
    Public Property BurnThrough As Boolean

    Public Sub Delete()
        Parent.List.Remove(Me)
    End Sub
End Class

Public Class CurveGraphics
    Inherits GraphicsPrimitive
    Public Property CoordinateSet As GraphicsCoordinateSet
    Public Property ColorSet As GraphicsColorSet
    Public Property LineWeight As Double = 1
    Public Property LineScale As Double = 1
End Class

''' <summary>Lines between the 1st and 2nd points of its coordinate set, the 3rd and 4th, ...</summary>
Public Class LineGraphics
    Inherits CurveGraphics
    Public ReadOnly Property Type As ObjectTypeEnum = ObjectTypeEnum.kLineGraphicsObject
End Class

''' <summary>One polyline through the points of its coordinate set.</summary>
Public Class LineStripGraphics
    Inherits CurveGraphics
End Class

Public Class TextGraphics
    Inherits GraphicsPrimitive
    Public Property Text As String = ""
    Public Property Anchor As Point
    Public Property Bold As Boolean
    Public Property Italic As Boolean
    Public Property Font As String = ""
    Public Property FontSize As Double
    Public Property HorizontalAlignment As HorizontalTextAlignmentEnum
    Public Property VerticalAlignment As VerticalTextAlignmentEnum
    Public Property Color As Color

    Public Sub PutTextColor(Red As Integer, Green As Integer, Blue As Integer)
        Color = New Color With {.Red = Red, .Green = Green, .Blue = Blue}
    End Sub
End Class
