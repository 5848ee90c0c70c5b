' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): drawing documents, their
' sheets, views, drawing curves and annotations. A view is a projection of the referenced part's or
' assembly's boxes (see Model.vb); nothing is drawn.
'
' The drawing's part of the document format (see Documents.vb), sheet lengths in cm:
'   "sheets": [ { "name": "图纸:1",
'       "views": [ { "name": "主视图", "file": "D:\Work\Bar.ipt", "orientation": "front",
'                    "position": [15, 10], "scale": "1:2", "parent": "主视图", "scaleFromBase": false,
'                    "dimensionType": "true" } ],
'       "centermarks": [ { "view": "主视图", "curve": 5 } ],
'       "centerlines": [ { "view": "主视图", "curves": [5, 6] } ],
'       "balloons":    [ { "view": "主视图", "curve": 1 } ],
'       "dimensions":  [ { "type": "linear", "direction": "horizontal", "view": "主视图", "curves": [3, 5],
'                          "text": [12, 13.5], "line": 13.5 },
'                        { "type": "diameter", "view": "主视图", "curves": [5], "text": [14, 11] } ] } ]
'   A view shows the document "file" (path used verbatim; while the file is missing the view is
'   empty, until its reference is replaced) seen from the "front" (sheet x = model X, sheet y =
'   model Y, the default), the "top" (X, -Z) or the "right" (-Z, Y), its middle at "position", at
'   "scale" (a number or "1:n", default 1). "parent" names the view it was projected from;
'   "scaleFromBase" makes it take that view's scale. "dimensionType": "true" (default) or "projected".
'   Width and Height are the model's extents in the view times the scale.
'   A view's drawing curves are numbered from 1, as annotations name them: for each body, the
'   outline lines of its boxes (for a front view each box gives bottom, top, left, right), then its
'   holes seen end-on (circles). When the model no longer has a curve of that number and kind (after
'   a reference is replaced), the curve is detached and annotations on it are not Attached.
'   A dimension's "direction" is "horizontal", "vertical" or "aligned"; "line" is where its
'   dimension line lies (y for horizontal, x for vertical, the offset from the measured points for
'   aligned), by default through the text. Annotations keep their place relative to their view.
'   Sheet formats, parts lists and what a view hides or includes: see Derived.vb.
Imports System.IO
Imports System.Math
Imports Newtonsoft.Json.Linq

Partial Public Class DrawingDocument
    Inherits Document

    Public ReadOnly Property Sheets As Sheets
    Private _activeSheet As Sheet
    ''' <summary>Empty documents standing for referenced files that are missing.</summary>
    Private ReadOnly missing As New Dictionary(Of String, Document)

    Friend Sub New(app As Application)
        MyBase.New(app, DocumentTypeEnum.kDrawingDocumentObject)
        Sheets = New Sheets(Me)
    End Sub

    Protected Overrides ReadOnly Property TypeWord As String
        Get
            Return "drawing"
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Sheet
        Get
            If _activeSheet Is Nothing OrElse Not Sheets.List.Contains(_activeSheet) Then
                _activeSheet = Sheets.List.FirstOrDefault()
            End If
            Return _activeSheet
        End Get
    End Property

    Friend Sub SetActiveSheet(sheet As Sheet)
        _activeSheet = sheet
    End Sub

    ''' <summary>The document of a file a view shows; a missing file stands as an empty document of that name.</summary>
    Friend Function Resolve(path As String) As Document
        If File.Exists(path) Then Return App.Documents.Reference(path)
        Dim d As Document = Nothing
        If Not missing.TryGetValue(path, d) Then
            d = Document.Create(App, If(path.EndsWith(".iam", StringComparison.OrdinalIgnoreCase), DocumentTypeEnum.kAssemblyDocumentObject, DocumentTypeEnum.kPartDocumentObject))
            d.FullFileName = path
            missing(path) = d
        End If
        Return d
    End Function

    Private Function Views() As IEnumerable(Of DrawingView)
        Return Sheets.List.SelectMany(Function(s) s.DrawingViews.List)
    End Function

    Friend Overrides Function ReferencedDocumentList() As List(Of Document)
        Return Views().Select(Function(v) v.Model).Distinct().ToList()
    End Function

    ''' <summary>Points the views that show old at the file newFile and reads their geometry from it.</summary>
    Friend Overrides Sub ReplaceReference(old As Document, newFile As String)
        Dim moved = Views().Where(Function(v) v.Model Is old).ToList()
        If moved.Count = 0 Then MyBase.ReplaceReference(old, newFile)
        App.Documents.Reference(newFile)
        For Each v In moved
            v.File = newFile
            v.Rebuild()
        Next
        Dirty = True
    End Sub

    ''' <summary>Reads the views' geometry again from their models.</summary>
    Public Overrides Sub Update()
        For Each v In Views()
            v.Rebuild()
        Next
    End Sub

    Protected Friend Overrides Sub ReadJson(j As JObject)
        MyBase.ReadJson(j)
        If j("sheets") Is Nothing Then Return
        For Each o As JObject In j("sheets")
            Dim s As New Sheet(Me, CStr(o("name")))
            Sheets.List.Add(s)
            s.ReadJson(o)
        Next
    End Sub

    Protected Friend Overrides Function WriteJson() As JObject
        Dim j = MyBase.WriteJson()
        j("sheets") = New JArray(Sheets.List.Select(Function(s) s.ToJson()))
        WriteSheetFormats(j)
        Return j
    End Function

    ''' <summary>What the window's tree shows, in short: views with their places and scales, graphics nodes.</summary>
    Friend Function Outline() As String
        Dim s As New Text.StringBuilder
        For Each sh In Sheets.List
            For Each v In sh.DrawingViews.List
                s.Append(v.Name).Append(v.Position.X).Append(",").Append(v.Position.Y).Append(v.ScaleString).Append(v.DrawingCurves.Count)
            Next
            For Each cg As ClientGraphics In sh.ClientGraphicsCollection
                s.Append(cg.Name).Append(cg.Count)
            Next
        Next
        Return s.ToString()
    End Function

    ''' <summary>The window's tree of a drawing: sheets, their views and curves, and client graphics nodes.</summary>
    Friend Sub FillTree(root As System.Windows.Forms.TreeNode)
        For Each s In Sheets.List
            Dim sn = root.Nodes.Add(s.Name)
            sn.Tag = s
            For Each v In s.DrawingViews.List
                Dim vn = sn.Nodes.Add(v.Name)
                vn.Tag = v
                For Each c As DrawingCurve In v.DrawingCurves
                    vn.Nodes.Add(c.Describe()).Tag = c
                Next
            Next
            For Each cg As ClientGraphics In s.ClientGraphicsCollection
                For Each n As GraphicsNode In cg
                    sn.Nodes.Add(cg.Name & ": " & n.DisplayName).Tag = n
                Next
            Next
            sn.Expand()
        Next
    End Sub
End Class

Partial Public Class Sheets
    Inherits InvList(Of Sheet)
    Friend ReadOnly Owner As DrawingDocument

    Friend Sub New(owner As DrawingDocument)
        Me.Owner = owner
    End Sub
End Class

Public Class Sheet
    Public Property Name As String
    Public ReadOnly Property Parent As DrawingDocument
    Public ReadOnly Property DrawingViews As New DrawingViews
    ''' <summary>Every annotation of the sheet; the collections below are its kinds.</summary>
    Friend ReadOnly Annotations As New List(Of SheetAnnotation)

    Friend Sub New(doc As DrawingDocument, name As String)
        Parent = doc
        Me.Name = name
    End Sub

    Public ReadOnly Property DrawingDimensions As DrawingDimensions
        Get
            Return New DrawingDimensions(Me)
        End Get
    End Property

    Public ReadOnly Property Centermarks As Centermarks
        Get
            Return New Centermarks(Me)
        End Get
    End Property

    Public ReadOnly Property Centerlines As Centerlines
        Get
            Return New Centerlines(Me)
        End Get
    End Property

    Public ReadOnly Property Balloons As Balloons
        Get
            Return New Balloons(Me)
        End Get
    End Property

    Public Function CreateGeometryIntent(Geometry As Object, Optional Intent As Object = Nothing) As GeometryIntent
        If Not TypeOf Geometry Is DrawingCurve Then Throw New ArgumentException("The parameter is incorrect: not a drawing curve")
        Return New GeometryIntent With {.Geometry = Geometry, .Intent = Intent}
    End Function

    Public Sub Activate()
        Parent.SetActiveSheet(Me)
    End Sub

    Public Sub Delete(Optional RetainDependentViews As Boolean = False)
        Parent.Sheets.List.Remove(Me)
    End Sub

    Friend Sub ReadJson(o As JObject)
        If o("views") IsNot Nothing Then
            For Each v As JObject In o("views")
                DrawingViews.List.Add(DrawingView.FromJson(Me, v))
            Next
            For Each v As JObject In o("views")
                If v("parent") IsNot Nothing Then DrawingViews.Item(CStr(v("name"))).ParentView = DrawingViews.Item(CStr(v("parent")))
            Next
        End If
        For Each kind In {"centermarks", "centerlines", "balloons", "dimensions"}
            If o(kind) Is Nothing Then Continue For
            For Each a As JObject In o(kind)
                Annotations.Add(SheetAnnotation.FromJson(Me, kind, a))
            Next
        Next
        ReadPartsLists(o)
    End Sub

    Friend Function ToJson() As JObject
        Dim o As New JObject From {{"name", Name}, {"views", New JArray(DrawingViews.List.Select(Function(v) v.ToJson()))}}
        For Each kind In {"centermarks", "centerlines", "balloons", "dimensions"}
            o(kind) = New JArray(Annotations.Where(Function(a) a.Kind = kind).Select(Function(a) a.ToJson()))
        Next
        WritePartsLists(o)
        Return o
    End Function
End Class

' ---------------------------------------------------------------- views

Partial Public Class DrawingViews
    Inherits InvList(Of DrawingView)
End Class

Partial Public Class DrawingView
    Public Property Name As String
    Public ReadOnly Property Parent As Sheet
    ''' <summary>The file the view shows.</summary>
    Friend File As String
    Public Property ParentView As DrawingView
    Public Property ScaleFromBase As Boolean
    Public Property GeneralDimensionType As GeneralDimensionTypeEnum = GeneralDimensionTypeEnum.kTrueGeneralDimension
    Friend Orientation As String = "front"
    Private _position As New Point2d(0, 0)
    Private _scale As Double = 1
    Private _scaleString As String = "1"
    Private ReadOnly curves As New List(Of DrawingCurve)
    Private built As Boolean

    Friend Sub New(sheet As Sheet, file As String)
        Parent = sheet
        Me.File = file
    End Sub

    Friend ReadOnly Property Model As Document
        Get
            Return Parent.Parent.Resolve(File)
        End Get
    End Property

    Public ReadOnly Property ReferencedDocumentDescriptor As DocumentDescriptor
        Get
            Return New DocumentDescriptor(Parent.Parent, Model)
        End Get
    End Property

    ''' <summary>The middle of the view on the sheet (a copy, as Inventor returns).</summary>
    Public Property Position As Point2d
        Get
            Return _position.Copy()
        End Get
        Set(v As Point2d)
            _position = v.Copy()
        End Set
    End Property

    Public ReadOnly Property Center As Point2d
        Get
            Return Position
        End Get
    End Property

    Public Property Scale As Double
        Get
            If ScaleFromBase AndAlso ParentView IsNot Nothing Then Return ParentView.Scale
            Return _scale
        End Get
        Set(v As Double)
            CheckOwnScale()
            If v <= 0 Then Throw New ArgumentException("The parameter is incorrect: scale " & v)
            _scale = v
            _scaleString = If(v < 1, "1:" & (1 / v), CStr(v))
        End Set
    End Property

    ''' <summary>"1:n", "n:1" or a number.</summary>
    Public Property ScaleString As String
        Get
            If ScaleFromBase AndAlso ParentView IsNot Nothing Then Return ParentView.ScaleString
            Return _scaleString
        End Get
        Set(v As String)
            CheckOwnScale()
            _scale = ParseScale(v)
            _scaleString = v
        End Set
    End Property

    Private Sub CheckOwnScale()
        If ScaleFromBase AndAlso ParentView IsNot Nothing Then Throw New InvalidOperationException("The view takes its scale from its base view.")
    End Sub

    Private Shared Function ParseScale(s As String) As Double
        Dim r As Double
        Try
            If s.Contains(":") Then
                Dim p = s.Split(":"c)
                r = CDbl(p(0)) / CDbl(p(1))
            Else
                r = CDbl(s)
            End If
        Catch ex As Exception
            Throw New ArgumentException("The parameter is incorrect: scale """ & s & """", ex)
        End Try
        If Not r > 0 OrElse Double.IsInfinity(r) Then Throw New ArgumentException("The parameter is incorrect: scale """ & s & """")
        Return r
    End Function

    Public ReadOnly Property Width As Double
        Get
            Dim r = Range()
            Return If(r Is Nothing, 0, (r(1) - r(0)) * Scale)
        End Get
    End Property

    Public ReadOnly Property Height As Double
        Get
            Dim r = Range()
            Return If(r Is Nothing, 0, (r(3) - r(2)) * Scale)
        End Get
    End Property

    ''' <summary>The view's curves that are attached to the model (of one occurrence when given).</summary>
    Public ReadOnly Property DrawingCurves(Optional ModelObject As Object = Nothing) As DrawingCurvesEnumerator
        Get
            Build()
            Return New DrawingCurvesEnumerator(curves.Where(Function(c) c.Entity IsNot Nothing AndAlso
                (ModelObject Is Nothing OrElse ModelObject.Equals(c.Entity.ContainingOccurrence))))
        End Get
    End Property

    ''' <summary>The curve of that number (1-based), made detached when the model has none.</summary>
    Friend Function Curve(number As Integer) As DrawingCurve
        Build()
        While curves.Count < number
            curves.Add(New DrawingCurve(Me, curves.Count + 1, Nothing))
        End While
        Return curves(number - 1)
    End Function

    Friend Sub Build()
        If Not built Then Rebuild()
    End Sub

    ''' <summary>Gives each curve number the model's entity of that number; a curve whose kind changed is replaced.</summary>
    Friend Sub Rebuild()
        built = True
        Dim ents = ModelCurves()
        For i = 0 To Max(ents.Count, curves.Count) - 1
            Dim e = If(i < ents.Count, ents(i), Nothing)
            If i >= curves.Count Then
                curves.Add(New DrawingCurve(Me, i + 1, e))
            ElseIf e IsNot Nothing AndAlso curves(i).Entity IsNot Nothing AndAlso curves(i).Entity.CurveType <> e.CurveType Then
                curves(i).Entity = Nothing
                curves(i) = New DrawingCurve(Me, i + 1, e)
            Else
                curves(i).Entity = e
            End If
        Next
    End Sub

    ''' <summary>Sheet x, sheet y and toward-the-viewer directions in model space.</summary>
    Private Function Axes() As Double()()
        Select Case Orientation
            Case "top" : Return {New Double() {1, 0, 0}, New Double() {0, 0, -1}, New Double() {0, 1, 0}}
            Case "right" : Return {New Double() {0, 0, -1}, New Double() {0, 1, 0}, New Double() {1, 0, 0}}
            Case Else : Return {New Double() {1, 0, 0}, New Double() {0, 1, 0}, New Double() {0, 0, 1}}
        End Select
    End Function

    Private Shared Function Dot(a As Double(), x As Double, y As Double, z As Double) As Double
        Return a(0) * x + a(1) * y + a(2) * z
    End Function

    Private Function Bodies() As List(Of SurfaceBody)
        Return CType(CallByName(CallByName(Model, "ComponentDefinition", CallType.Get), "SurfaceBodies", CallType.Get), SurfaceBodies).List.Where(AddressOf Shows).ToList()
    End Function

    ''' <summary>The model's extents seen in the view: min and max of sheet x, then of sheet y (Nothing when empty).</summary>
    Private Function Range() As Double()
        Dim ax = Axes()
        Dim r As Double() = Nothing
        For Each b In Bodies()
            For Each v As Vertex In b.Vertices
                Dim p = v.Point
                Dim u = Dot(ax(0), p.X, p.Y, p.Z), w = Dot(ax(1), p.X, p.Y, p.Z)
                If r Is Nothing Then r = {u, u, w, w}
                r = {Min(r(0), u), Max(r(1), u), Min(r(2), w), Max(r(3), w)}
            Next
        Next
        Return r
    End Function

    ''' <summary>Where a model point appears on the sheet.</summary>
    Friend Function ToSheet(p As Point) As Point2d
        Dim ax = Axes()
        Dim r = Range()
        Dim s = Scale
        Return New Point2d(_position.X + (Dot(ax(0), p.X, p.Y, p.Z) - (r(0) + r(1)) / 2) * s,
                           _position.Y + (Dot(ax(1), p.X, p.Y, p.Z) - (r(2) + r(3)) / 2) * s)
    End Function

    ''' <summary>The edges the view shows, in curve-number order (see the top of this file).</summary>
    Private Function ModelCurves() As List(Of Edge)
        Dim ax = Axes()
        Dim result As New List(Of Edge)
        For Each b In Bodies()
            Dim keys As New List(Of String)
            Dim shown As New List(Of Edge)
            Dim depth As New List(Of Double)
            For Each e As Edge In b.Edges
                Dim key As String = Nothing, d As Double
                Dim g = e.Geometry
                If TypeOf g Is LineSegment Then
                    Dim l = CType(g, LineSegment)
                    Dim dir = l.StartPoint.VectorTo(l.EndPoint)
                    If Abs(Dot(ax(2), dir.X, dir.Y, dir.Z)) > 0.000001 Then Continue For
                    Dim a = ToUV(ax, l.StartPoint), c = ToUV(ax, l.EndPoint)
                    key = If(String.CompareOrdinal(a, c) < 0, a & c, c & a)
                    d = Dot(ax(2), l.StartPoint.X, l.StartPoint.Y, l.StartPoint.Z)
                Else
                    Dim c = CType(g, Circle)
                    If Abs(Dot(ax(2), c.Normal.X, c.Normal.Y, c.Normal.Z)) < 0.999 Then Continue For
                    key = "o" & ToUV(ax, c.Center) & Round(c.Radius, 6)
                    d = Dot(ax(2), c.Center.X, c.Center.Y, c.Center.Z)
                End If
                Dim k = keys.IndexOf(key)
                If k < 0 Then
                    keys.Add(key) : shown.Add(e) : depth.Add(d)
                ElseIf d > depth(k) Then
                    shown(k) = e : depth(k) = d
                End If
            Next
            result.AddRange(shown)
        Next
        Return result
    End Function

    Private Shared Function ToUV(ax As Double()(), p As Point) As String
        Return Round(Dot(ax(0), p.X, p.Y, p.Z), 6) & ";" & Round(Dot(ax(1), p.X, p.Y, p.Z), 6) & ";"
    End Function

    Friend Shared Function FromJson(sheet As Sheet, o As JObject) As DrawingView
        Dim v As New DrawingView(sheet, CStr(o("file")))
        v.Name = CStr(o("name"))
        v.Orientation = If(CStr(o("orientation")), "front")
        If o("position") IsNot Nothing Then v._position = New Point2d(CDbl(o("position")(0)), CDbl(o("position")(1)))
        If o("scale") IsNot Nothing Then v.ScaleString = CStr(o("scale"))
        v.ScaleFromBase = CBool(If(o("scaleFromBase"), False))
        If CStr(o("dimensionType")) = "projected" Then v.GeneralDimensionType = GeneralDimensionTypeEnum.kProjectedGeneralDimension
        v.ReadShown(o)
        Return v
    End Function

    Friend Function ToJson() As JObject
        Dim o As New JObject From {{"name", Name}, {"file", File}, {"orientation", Orientation},
                                   {"position", New JArray(_position.X, _position.Y)}, {"scale", _scaleString}}
        If ParentView IsNot Nothing Then o("parent") = ParentView.Name
        If ScaleFromBase Then o("scaleFromBase") = True
        If GeneralDimensionType = GeneralDimensionTypeEnum.kProjectedGeneralDimension Then o("dimensionType") = "projected"
        WriteShown(o)
        Return o
    End Function
End Class

Partial Public Class DrawingCurvesEnumerator
    Friend Sub New(l As IEnumerable(Of DrawingCurve))
        MyBase.New(l)
    End Sub
End Class

''' <summary>A line or circle of a view, on the model edge it shows; its points follow the view.</summary>
Partial Public Class DrawingCurve
    Public ReadOnly Property Parent As DrawingView
    Friend ReadOnly Number As Integer
    ''' <summary>The model edge; Nothing once detached.</summary>
    Friend Entity As Edge

    Friend Sub New(view As DrawingView, number As Integer, entity As Edge)
        Parent = view
        Me.Number = number
        Me.Entity = entity
    End Sub

    Private ReadOnly Property Model As Edge
        Get
            If Entity Is Nothing Then Throw New InvalidOperationException("The drawing curve is no longer attached to the model.")
            Return Entity
        End Get
    End Property

    Friend ReadOnly Property Attached As Boolean
        Get
            Parent.Build()
            Return Entity IsNot Nothing AndAlso Parent.Parent.DrawingViews.List.Contains(Parent)
        End Get
    End Property

    Public ReadOnly Property CurveType As CurveTypeEnum
        Get
            Return Model.CurveType
        End Get
    End Property

    Public ReadOnly Property ModelGeometry As Object
        Get
            Return Model
        End Get
    End Property

    Public ReadOnly Property StartPoint As Point2d
        Get
            Return Parent.ToSheet(Line().StartPoint)
        End Get
    End Property

    Public ReadOnly Property EndPoint As Point2d
        Get
            Return Parent.ToSheet(Line().EndPoint)
        End Get
    End Property

    Public ReadOnly Property CenterPoint As Point2d
        Get
            Dim c = TryCast(Model.Geometry, Circle)
            If c Is Nothing Then Throw New InvalidOperationException("A line has no center point.")
            Return Parent.ToSheet(c.Center)
        End Get
    End Property

    Private Function Line() As LineSegment
        Dim l = TryCast(Model.Geometry, LineSegment)
        If l Is Nothing Then Throw New InvalidOperationException("A circle has no start or end point.")
        Return l
    End Function

    ''' <summary>The point a dimension measures from: a circle's center, a line's middle.</summary>
    Friend Function Anchor() As Point2d
        If CurveType = CurveTypeEnum.kCircleCurve Then Return CenterPoint
        Dim a = StartPoint, b = EndPoint
        Return New Point2d((a.X + b.X) / 2, (a.Y + b.Y) / 2)
    End Function

    Friend Function Describe() As String
        If CurveType = CurveTypeEnum.kCircleCurve Then
            Return String.Format("{0} 圆 ({1:0.##}, {2:0.##})", Number, CenterPoint.X, CenterPoint.Y)
        End If
        Return String.Format("{0} 线 ({1:0.##}, {2:0.##})-({3:0.##}, {4:0.##})", Number, StartPoint.X, StartPoint.Y, EndPoint.X, EndPoint.Y)
    End Function
End Class

Partial Public Class GeometryIntent
    Public Property Geometry As Object
    Public Property Intent As Object

    Friend ReadOnly Property Curve As DrawingCurve
        Get
            Return CType(Geometry, DrawingCurve)
        End Get
    End Property
End Class

' ---------------------------------------------------------------- annotations

''' <summary>What centermarks, centerlines, balloons and dimensions share: the curves they sit on.</summary>
Public MustInherit Class SheetAnnotation
    Friend Sheet As Sheet
    Friend ReadOnly Intents As New List(Of GeometryIntent)
    Friend MustOverride ReadOnly Property Kind As String

    Public ReadOnly Property Attached As Boolean
        Get
            Return Intents.Count > 0 AndAlso Intents.All(Function(i) i.Curve.Attached)
        End Get
    End Property

    Public Sub Delete()
        Sheet.Annotations.Remove(Me)
    End Sub

    Friend ReadOnly Property View As DrawingView
        Get
            Return Intents(0).Curve.Parent
        End Get
    End Property

    Friend Shared Function FromJson(sheet As Sheet, kind As String, o As JObject) As SheetAnnotation
        Dim a As SheetAnnotation
        Select Case kind
            Case "centermarks" : a = New Centermark
            Case "centerlines" : a = New Centerline
            Case "balloons" : a = New Balloon
            Case Else : a = New DrawingDimension
        End Select
        a.Sheet = sheet
        Dim view = sheet.DrawingViews.Item(CStr(o("view")))
        Dim numbers = If(o("curves"), New JArray(o("curve")))
        For Each n In numbers
            a.Intents.Add(New GeometryIntent With {.Geometry = view.Curve(CInt(n))})
        Next
        a.ReadJson(o)
        Return a
    End Function

    Friend Overridable Sub ReadJson(o As JObject)
    End Sub

    Friend Overridable Function ToJson() As JObject
        Return New JObject From {{"view", View.Name}, {"curves", New JArray(Intents.Select(Function(i) i.Curve.Number))}}
    End Function
End Class

Public Class Centermarks
    Inherits InvList(Of Centermark)
    Private ReadOnly sheet As Sheet

    Friend Sub New(sheet As Sheet)
        MyBase.New(sheet.Annotations.OfType(Of Centermark)())
        Me.sheet = sheet
    End Sub

    Public Function Add(Entity As GeometryIntent, Optional ExtensionLinesVisible As Boolean = True) As Centermark
        Dim c As New Centermark With {.Sheet = sheet}
        c.Intents.Add(Entity)
        sheet.Annotations.Add(c)
        Return c
    End Function
End Class

Partial Public Class Centermark
    Inherits SheetAnnotation

    Friend Overrides ReadOnly Property Kind As String
        Get
            Return "centermarks"
        End Get
    End Property

    Public ReadOnly Property AttachedEntity As GeometryIntent
        Get
            Return Intents(0)
        End Get
    End Property
End Class

Public Class Centerlines
    Inherits InvList(Of Centerline)
    Friend Sub New(sheet As Sheet)
        MyBase.New(sheet.Annotations.OfType(Of Centerline)())
    End Sub
End Class

Partial Public Class Centerline
    Inherits SheetAnnotation

    Friend Overrides ReadOnly Property Kind As String
        Get
            Return "centerlines"
        End Get
    End Property
End Class

Public Class Balloons
    Inherits InvList(Of Balloon)
    Friend Sub New(sheet As Sheet)
        MyBase.New(sheet.Annotations.OfType(Of Balloon)())
    End Sub
End Class

Partial Public Class Balloon
    Inherits SheetAnnotation

    Friend Overrides ReadOnly Property Kind As String
        Get
            Return "balloons"
        End Get
    End Property
End Class

''' <summary>All dimensions of a sheet; here they are all general dimensions.</summary>
Public Class DrawingDimensions
    Inherits InvList(Of DrawingDimension)
    Public ReadOnly Property GeneralDimensions As GeneralDimensions

    Friend Sub New(sheet As Sheet)
        MyBase.New(sheet.Annotations.OfType(Of DrawingDimension)())
        GeneralDimensions = New GeneralDimensions(sheet)
    End Sub
End Class

Public Class GeneralDimensions
    Inherits InvList(Of DrawingDimension)
    Private ReadOnly sheet As Sheet

    Friend Sub New(sheet As Sheet)
        MyBase.New(sheet.Annotations.OfType(Of DrawingDimension)())
        Me.sheet = sheet
    End Sub

    ''' <summary>A linear dimension between two curves, its text (and dimension line) at TextOrigin.</summary>
    Public Function AddLinear(TextOrigin As Point2d, IntentOne As GeometryIntent, Optional IntentTwo As Object = Nothing,
                              Optional DimensionType As DimensionTypeEnum = DimensionTypeEnum.kAlignedDimensionType) As DrawingDimension
        If IntentTwo Is Nothing Then Throw New ArgumentException("The parameter is incorrect: a linear dimension needs two curves")
        Dim d As New DrawingDimension With {.Sheet = sheet, .Linear = True, .Direction = DimensionType}
        d.Intents.Add(IntentOne)
        d.Intents.Add(IntentTwo)
        d.Text.Origin = TextOrigin
        d.PlaceLine(TextOrigin)
        sheet.Annotations.Add(d)
        Return d
    End Function

    Public Function AddDiameter(TextOrigin As Point2d, Intent As GeometryIntent, Optional ArrowheadsInside As Boolean = True,
                                Optional SingleDimensionLine As Boolean = False) As DrawingDimension
        If Intent.Curve.CurveType <> CurveTypeEnum.kCircleCurve Then Throw New ArgumentException("The parameter is incorrect: a diameter needs a circle")
        Dim d As New DrawingDimension With {.Sheet = sheet}
        d.Intents.Add(Intent)
        d.Text.Origin = TextOrigin
        sheet.Annotations.Add(d)
        Return d
    End Function
End Class

Partial Public Class DrawingDimension
    Inherits SheetAnnotation
    ''' <summary>Linear (between two curves) or else a diameter.</summary>
    Friend Linear As Boolean
    Friend Direction As DimensionTypeEnum
    ''' <summary>The dimension line's place: y (horizontal) or x (vertical) from the view's middle; offset (aligned).</summary>
    Friend LineOffset As Double
    Public ReadOnly Property Text As DimensionText

    Public Sub New()
        Text = New DimensionText(Me)
    End Sub

    Friend Overrides ReadOnly Property Kind As String
        Get
            Return "dimensions"
        End Get
    End Property

    Public ReadOnly Property Type As ObjectTypeEnum
        Get
            Return If(Linear, ObjectTypeEnum.kLinearGeneralDimensionObject, ObjectTypeEnum.kDiameterGeneralDimensionObject)
        End Get
    End Property

    ''' <summary>The measured value in model units (cm).</summary>
    Public ReadOnly Property ModelValue As Double
        Get
            If Not Linear Then Return 2 * CType(Intents(0).Curve.ModelGeometry.Geometry, Circle).Radius
            Dim a = Intents(0).Curve.Anchor(), b = Intents(1).Curve.Anchor()
            Select Case Direction
                Case DimensionTypeEnum.kHorizontalDimensionType : Return Abs(a.X - b.X) / View.Scale
                Case DimensionTypeEnum.kVerticalDimensionType : Return Abs(a.Y - b.Y) / View.Scale
                Case Else : Return a.DistanceTo(b) / View.Scale
            End Select
        End Get
    End Property

    ''' <summary>The line a linear dimension is drawn on, between its measured points.</summary>
    Public ReadOnly Property DimensionLine As LineSegment2d
        Get
            If Not Linear Then Throw New InvalidOperationException("Only a linear dimension has a dimension line.")
            Dim a = Intents(0).Curve.Anchor(), b = Intents(1).Curve.Anchor()
            Dim c = View.Position
            Select Case Direction
                Case DimensionTypeEnum.kHorizontalDimensionType
                    Return New LineSegment2d With {.StartPoint = New Point2d(a.X, c.Y + LineOffset), .EndPoint = New Point2d(b.X, c.Y + LineOffset)}
                Case DimensionTypeEnum.kVerticalDimensionType
                    Return New LineSegment2d With {.StartPoint = New Point2d(c.X + LineOffset, a.Y), .EndPoint = New Point2d(c.X + LineOffset, b.Y)}
                Case Else
                    Dim n = Normal(a, b)
                    Return New LineSegment2d With {.StartPoint = New Point2d(a.X + n.X * LineOffset, a.Y + n.Y * LineOffset), .EndPoint = New Point2d(b.X + n.X * LineOffset, b.Y + n.Y * LineOffset)}
            End Select
        End Get
    End Property

    Private Shared Function Normal(a As Point2d, b As Point2d) As Vector2d
        Dim l = a.DistanceTo(b)
        If l = 0 Then Return New Vector2d(0, 1)
        Return New Vector2d(-(b.Y - a.Y) / l, (b.X - a.X) / l)
    End Function

    ''' <summary>Puts the dimension line through a sheet point.</summary>
    Friend Sub PlaceLine(p As Point2d)
        Dim c = View.Position
        Select Case Direction
            Case DimensionTypeEnum.kHorizontalDimensionType : LineOffset = p.Y - c.Y
            Case DimensionTypeEnum.kVerticalDimensionType : LineOffset = p.X - c.X
            Case Else
                Dim a = Intents(0).Curve.Anchor(), n = Normal(a, Intents(1).Curve.Anchor())
                LineOffset = (p.X - a.X) * n.X + (p.Y - a.Y) * n.Y
        End Select
    End Sub

    Friend Overrides Sub ReadJson(o As JObject)
        Linear = CStr(o("type")) <> "diameter"
        Select Case CStr(o("direction"))
            Case "horizontal" : Direction = DimensionTypeEnum.kHorizontalDimensionType
            Case "vertical" : Direction = DimensionTypeEnum.kVerticalDimensionType
            Case Else : Direction = DimensionTypeEnum.kAlignedDimensionType
        End Select
        Dim t As New Point2d(CDbl(o("text")(0)), CDbl(o("text")(1)))
        Text.Origin = t
        If Linear Then
            Dim c = View.Position
            If o("line") Is Nothing Then
                PlaceLine(t)
            ElseIf Direction = DimensionTypeEnum.kHorizontalDimensionType Then
                LineOffset = CDbl(o("line")) - c.Y
            ElseIf Direction = DimensionTypeEnum.kVerticalDimensionType Then
                LineOffset = CDbl(o("line")) - c.X
            Else
                LineOffset = CDbl(o("line"))
            End If
        End If
    End Sub

    Friend Overrides Function ToJson() As JObject
        Dim o = MyBase.ToJson()
        o("type") = If(Linear, "linear", "diameter")
        Dim t = Text.Origin
        o("text") = New JArray(t.X, t.Y)
        If Linear Then
            Dim c = View.Position
            Select Case Direction
                Case DimensionTypeEnum.kHorizontalDimensionType : o("direction") = "horizontal" : o("line") = c.Y + LineOffset
                Case DimensionTypeEnum.kVerticalDimensionType : o("direction") = "vertical" : o("line") = c.X + LineOffset
                Case Else : o("direction") = "aligned" : o("line") = LineOffset
            End Select
        End If
        Return o
    End Function
End Class

''' <summary>A dimension's text; its Origin is kept relative to the dimension's view.</summary>
Public Class DimensionText
    Private ReadOnly owner As DrawingDimension
    Private offset As New Vector2d(0, 0)

    Friend Sub New(owner As DrawingDimension)
        Me.owner = owner
    End Sub

    Public Property Origin As Point2d
        Get
            Dim c = owner.View.Position
            Return New Point2d(c.X + offset.X, c.Y + offset.Y)
        End Get
        Set(v As Point2d)
            Dim c = owner.View.Position
            offset = New Vector2d(v.X - c.X, v.Y - c.Y)
        End Set
    End Property
End Class

Partial Public Class LineSegment2d
    ''' <summary>The distance from a point to the nearest point of the segment.</summary>
    Public Function DistanceTo(Point As Point2d) As Double
        Dim dx = EndPoint.X - StartPoint.X, dy = EndPoint.Y - StartPoint.Y
        Dim l2 = dx * dx + dy * dy
        Dim t = If(l2 = 0, 0, Max(0, Min(1, ((Point.X - StartPoint.X) * dx + (Point.Y - StartPoint.Y) * dy) / l2)))
        Return Point.DistanceTo(New Point2d(StartPoint.X + t * dx, StartPoint.Y + t * dy))
    End Function
End Class
