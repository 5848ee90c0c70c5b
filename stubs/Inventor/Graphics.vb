' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): client graphics, the
' temporary lines and texts an add-in shows over a model or a drawing sheet. They are recorded, not
' drawn: a document (and a drawing sheet) holds named graphics data sets (coordinate and colour
' sets), a component definition (and a sheet) holds named client graphics, whose nodes hold line,
' line strip and text graphics. A node can be picked (Application.SelectEntity) like an entity.
' Data set and node ids are kept as given; nothing checks that they are unique.

Partial Public Class Document
    Public ReadOnly Property GraphicsDataSetsCollection As New GraphicsDataSetsCollection
End Class

Partial Public Class ComponentDefinition
    Public ReadOnly Property ClientGraphicsCollection As New ClientGraphicsCollection
End Class

Public Class GraphicsDataSetsCollection
    Inherits InvList(Of GraphicsDataSets)

    Public Function Add(Name As String) As GraphicsDataSets
        If List.Exists(Function(x) x.Name = Name) Then Throw New ArgumentException("The parameter is incorrect: a data set named " & Name & " exists already")
        Dim s As New GraphicsDataSets(Me, Name)
        List.Add(s)
        Return s
    End Function
End Class

Partial Public Class GraphicsDataSets
    Private ReadOnly owner As GraphicsDataSetsCollection
    Public ReadOnly Property Name As String
    ''' <summary>The coordinate and colour sets created in it, in order.</summary>
    Friend ReadOnly Sets As New List(Of Object)

    Friend Sub New(owner As GraphicsDataSetsCollection, name As String)
        Me.owner = owner
        Me.Name = name
    End Sub

    Public Function CreateCoordinateSet(DataSetId As Integer) As GraphicsCoordinateSet
        Dim s As New GraphicsCoordinateSet With {.Id = DataSetId}
        Sets.Add(s)
        Return s
    End Function

    Public Function CreateColorSet(DataSetId As Integer) As GraphicsColorSet
        Dim s As New GraphicsColorSet With {.Id = DataSetId}
        Sets.Add(s)
        Return s
    End Function

    Public Sub Delete()
        owner.List.Remove(Me)
    End Sub
End Class

''' <summary>Points given as x, y, z triples; Item is 1-based.</summary>
Partial Public Class GraphicsCoordinateSet
    Public Property Id As Integer
    Private ReadOnly points As New List(Of Point)

    Public Sub PutCoordinates(Coordinates As Double())
        points.Clear()
        For i = 0 To Coordinates.Length \ 3 - 1
            points.Add(New Point(Coordinates(3 * i), Coordinates(3 * i + 1), Coordinates(3 * i + 2)))
        Next
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return points.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Integer) As Point
        Get
            Return points(Index - 1).Copy()
        End Get
    End Property
End Class

Partial Public Class GraphicsColorSet
    Public Property Id As Integer
    Private ReadOnly colors As New SortedDictionary(Of Integer, Color)

    Public Sub Add(Index As Integer, Red As Integer, Green As Integer, Blue As Integer)
        colors(Index) = New Color With {.Red = Red, .Green = Green, .Blue = Blue}
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return colors.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Integer) As Color
        Get
            Return colors(Index)
        End Get
    End Property
End Class

Partial Public Class ClientGraphicsCollection
    Protected Overrides Function KeyOf(value As ClientGraphics) As String
        Return value.ClientId
    End Function

    Public Function Add(ClientId As String) As ClientGraphics
        If List.Exists(Function(x) x.ClientId = ClientId) Then Throw New ArgumentException("The parameter is incorrect: client graphics " & ClientId & " exist already")
        Dim g As New ClientGraphics(Me, ClientId)
        List.Add(g)
        Return g
    End Function
End Class

Partial Public Class ClientGraphics
    Private ReadOnly owner As ClientGraphicsCollection
    Public ReadOnly Property ClientId As String

    Friend Sub New(owner As ClientGraphicsCollection, clientId As String)
        Me.owner = owner
        Me.ClientId = clientId
    End Sub

    Public Function AddNode(Id As Integer) As GraphicsNode
        Dim n As New GraphicsNode(Me, Id)
        List.Add(n)
        Return n
    End Function

    Friend Sub Remove(n As GraphicsNode)
        List.Remove(n)
    End Sub

    Public Sub Delete()
        owner.List.Remove(Me)
    End Sub
End Class

Partial Public Class GraphicsNode
    Private ReadOnly owner As ClientGraphics
    Public ReadOnly Property Id As Integer
    Public Property DisplayName As String = ""
    Public Property Selectable As Boolean

    Friend Sub New(owner As ClientGraphics, id As Integer)
        Me.owner = owner
        Me.Id = id
    End Sub

    ''' <summary>As Object: the add-in also assigns it to a CurveGraphics variable, which compiles against
    ''' Inventor's interfaces and would fail only when run.</summary>
    Public Function AddLineGraphics() As Object
        Return Added(New LineGraphics)
    End Function

    Public Function AddLineStripGraphics() As LineStripGraphics
        Return Added(New LineStripGraphics)
    End Function

    Public Function AddTextGraphics() As TextGraphics
        Return Added(New TextGraphics)
    End Function

    Private Function Added(Of T As GraphicsPrimitive)(p As T) As T
        p.Node = Me
        List.Add(p)
        Return p
    End Function

    Friend Sub Remove(p As GraphicsPrimitive)
        List.Remove(p)
    End Sub

    Public Sub Delete()
        owner.Remove(Me)
    End Sub
End Class

''' <summary>What line, line strip and text graphics share.</summary>
Public MustInherit Class GraphicsPrimitive
    Friend Node As GraphicsNode
    Public Property BurnThrough As Boolean
    Public MustOverride ReadOnly Property Type As ObjectTypeEnum

    Public Sub Delete()
        Node.Remove(Me)
    End Sub
End Class

''' <summary>Separate lines, one for each pair of points of its coordinate set.</summary>
Partial Public Class LineGraphics
    Inherits GraphicsPrimitive
    Public Property CoordinateSet As GraphicsCoordinateSet
    Public Property ColorSet As GraphicsColorSet
    Public Property LineWeight As Double
    Public Property LineScale As Double

    Public Overrides ReadOnly Property Type As ObjectTypeEnum
        Get
            Return ObjectTypeEnum.kLineGraphicsObject
        End Get
    End Property
End Class

''' <summary>One polyline through the points of its coordinate set.</summary>
Partial Public Class LineStripGraphics
    Inherits GraphicsPrimitive
    Public Property CoordinateSet As GraphicsCoordinateSet
    Public Property ColorSet As GraphicsColorSet
    Public Property LineWeight As Double

    Public Overrides ReadOnly Property Type As ObjectTypeEnum
        Get
            Return ObjectTypeEnum.kLineStripGraphicsObject
        End Get
    End Property
End Class

Partial Public Class TextGraphics
    Inherits GraphicsPrimitive
    Public Property Text As String
    Public Property Anchor As Point
    Public Property Font As String
    Public Property FontSize As Double
    Public Property Bold As Boolean
    Public Property Italic As Boolean
    Public Property HorizontalAlignment As HorizontalTextAlignmentEnum
    Public Property VerticalAlignment As VerticalTextAlignmentEnum
    Public ReadOnly Property TextColor As New Color

    Public Sub PutTextColor(Red As Integer, Green As Integer, Blue As Integer)
        TextColor.SetColor(Red, Green, Blue)
    End Sub

    Public Overrides ReadOnly Property Type As ObjectTypeEnum
        Get
            Return ObjectTypeEnum.kTextGraphicsObject
        End Get
    End Property
End Class
