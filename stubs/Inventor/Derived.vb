' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): derived parts, mass
' properties, sheets made from a sheet format, what a drawing view shows of its model, and parts
' lists.
'
' A derived part copies the solids it includes from the source part into its own bodies, in the
' same place, their extents as numbers (the source's parameters stay behind); the link is not kept.
' Mass properties take the bodies at Inventor's default density, 1 g/cm³: boxes less their holes.
'
' The drawing's part of the document format (see Drawing.vb), sheet lengths in cm:
'   "sheetFormats": [ { "name": "水平排", "views": [ { "name": "主视图", "orientation": "front",
'                       "position": [42, 30], "scale": "1:10" } ] } ]
'        a sheet made from the format gets these views (as in "sheets", without "file") on the
'        model it is given
'   in a sheet: "partsLists": [ { "view": "主视图", "position": [25.5, 3.5] } ]
'   in a view:  "hidden": ["Row:1"]  occurrences the view does not show;
'               "sketches": ["Row:1/Out_A"]  sketches (occurrence/sketch) it includes and shows
Imports System.Math
Imports Newtonsoft.Json.Linq

' ---------------------------------------------------------------- derived parts

Partial Public Class PartComponentDefinition
    Private _referenceComponents As ReferenceComponents

    Public ReadOnly Property ReferenceComponents As ReferenceComponents
        Get
            If _referenceComponents Is Nothing Then _referenceComponents = New ReferenceComponents(Me)
            Return _referenceComponents
        End Get
    End Property

    Public ReadOnly Property MassProperties As MassProperties
        Get
            Return New MassProperties(Me)
        End Get
    End Property
End Class

Public Class ReferenceComponents
    Public ReadOnly Property DerivedPartComponents As DerivedPartComponents

    Friend Sub New(def As PartComponentDefinition)
        DerivedPartComponents = New DerivedPartComponents With {.Def = def}
    End Sub
End Class

Public Class DerivedPartComponents
    Inherits InvList(Of DerivedPartComponent)
    Friend Def As PartComponentDefinition

    ''' <summary>A definition deriving the part file in its own coordinates, every solid included.</summary>
    Public Function CreateCoordinateSystemDef(FullDocumentName As String) As DerivedPartDefinition
        Dim source As PartDocument = Def.Document.App.Documents.Reference(FullDocumentName)
        Dim d As New DerivedPartDefinition
        For Each b In source.ComponentDefinition.SurfaceBodies.List
            d.Solids.List.Add(New DerivedPartEntity With {.ReferencedEntity = b, .IncludeEntity = True})
        Next
        Return d
    End Function

    ''' <summary>Copies the included solids into the part.</summary>
    Public Function Add(DerivedPartDefinition As DerivedPartDefinition) As DerivedPartComponent
        For Each solid In DerivedPartDefinition.Solids.List
            If Not solid.IncludeEntity Then Continue For
            Dim source = CType(solid.ReferencedEntity, SurfaceBody)
            Dim body As New SurfaceBody With {.Def = Def, .Name = source.Name, .AppearanceName = source.AppearanceName}
            For Each x In source.Boxes
                Dim r = x.Local()
                body.Boxes.Add(New BodyBox(body, {r.MinPoint.X, r.MinPoint.Y, r.MinPoint.Z}, {r.MaxPoint.X, r.MaxPoint.Y, r.MaxPoint.Z}, x.AppearanceName))
            Next
            For Each h In source.Holes
                body.Holes.Add(New Hole(body, h.Center.ToArray(), h.Axis.ToArray(), h.Radius, h.Depth))
            Next
            Def.SurfaceBodies.List.Add(body)
        Next
        Dim c As New DerivedPartComponent
        List.Add(c)
        Def.Document.Dirty = True
        Return c
    End Function
End Class

Partial Public Class DerivedPartDefinition
    Public Property IncludeAllSolids As DerivedComponentOptionEnum
    Public Property DeriveStyle As DerivedComponentStyleEnum
    Public ReadOnly Property Solids As New DerivedPartEntities

    Public Sub ExcludeAll()
        For Each solid In Solids.List
            solid.IncludeEntity = False
        Next
    End Sub
End Class

Public Class DerivedPartEntities
    Inherits InvList(Of DerivedPartEntity)
End Class

Partial Public Class DerivedPartEntity
    Public Property ReferencedEntity As Object
    Public Property IncludeEntity As Boolean
End Class

' ---------------------------------------------------------------- mass properties

Public Class MassProperties
    Private ReadOnly def As PartComponentDefinition

    Friend Sub New(def As PartComponentDefinition)
        Me.def = def
    End Sub

    ''' <summary>The moments of inertia about the principal axes through the centre of mass (kg·cm²), smallest first.</summary>
    Public Sub PrincipalMomentsOfInertia(ByRef I1 As Double, ByRef I2 As Double, ByRef I3 As Double)
        ' Solids as (mass, centre, inertia about their own centre); holes have negative mass.
        Dim parts As New List(Of Tuple(Of Double, Double(), Double(,)))
        For Each b In def.SurfaceBodies.List
            For Each x In b.Boxes
                Dim r = x.Local()
                Dim a = r.MaxPoint.X - r.MinPoint.X, w = r.MaxPoint.Y - r.MinPoint.Y, t = r.MaxPoint.Z - r.MinPoint.Z
                Dim m = a * w * t * 0.001
                parts.Add(Tuple.Create(m, {(r.MinPoint.X + r.MaxPoint.X) / 2, (r.MinPoint.Y + r.MaxPoint.Y) / 2, (r.MinPoint.Z + r.MaxPoint.Z) / 2},
                                       New Double(,) {{m * (w * w + t * t) / 12, 0, 0}, {0, m * (a * a + t * t) / 12, 0}, {0, 0, m * (a * a + w * w) / 12}}))
            Next
            For Each h In b.Holes
                Dim m = -PI * h.Radius * h.Radius * h.Depth * 0.001
                Dim across = m * (3 * h.Radius * h.Radius + h.Depth * h.Depth) / 12, along = m * h.Radius * h.Radius / 2
                Dim inertia(2, 2) As Double
                For i = 0 To 2
                    For k = 0 To 2
                        inertia(i, k) = (along - across) * h.Axis(i) * h.Axis(k) + If(i = k, across, 0)
                    Next
                Next
                parts.Add(Tuple.Create(m, {h.Center(0) + h.Axis(0) * h.Depth / 2, h.Center(1) + h.Axis(1) * h.Depth / 2, h.Center(2) + h.Axis(2) * h.Depth / 2}, inertia))
            Next
        Next
        Dim mass = parts.Sum(Function(p) p.Item1)
        Dim c(2) As Double
        For i = 0 To 2
            c(i) = If(mass = 0, 0, parts.Sum(Function(p) p.Item1 * p.Item2(i)) / mass)
        Next
        ' The inertia tensor about the centre of mass (parallel axis theorem).
        Dim tensor(2, 2) As Double
        For Each p In parts
            Dim d = {p.Item2(0) - c(0), p.Item2(1) - c(1), p.Item2(2) - c(2)}
            Dim dd = d(0) * d(0) + d(1) * d(1) + d(2) * d(2)
            For i = 0 To 2
                For k = 0 To 2
                    tensor(i, k) += p.Item3(i, k) + p.Item1 * (If(i = k, dd, 0) - d(i) * d(k))
                Next
            Next
        Next
        Dim moments = Eigenvalues(tensor)
        I1 = moments(0) : I2 = moments(1) : I3 = moments(2)
    End Sub

    ''' <summary>The eigenvalues of a symmetric 3×3 matrix, ascending (the trigonometric solution).</summary>
    Private Shared Function Eigenvalues(a As Double(,)) As Double()
        Dim off = a(0, 1) ^ 2 + a(0, 2) ^ 2 + a(1, 2) ^ 2
        If off < 0.000000000001 Then
            Dim d = {a(0, 0), a(1, 1), a(2, 2)}
            Array.Sort(d)
            Return d
        End If
        Dim q = (a(0, 0) + a(1, 1) + a(2, 2)) / 3
        Dim p = Sqrt(((a(0, 0) - q) ^ 2 + (a(1, 1) - q) ^ 2 + (a(2, 2) - q) ^ 2 + 2 * off) / 6)
        Dim b(2, 2) As Double
        For i = 0 To 2
            For k = 0 To 2
                b(i, k) = (a(i, k) - If(i = k, q, 0)) / p
            Next
        Next
        Dim det = b(0, 0) * (b(1, 1) * b(2, 2) - b(1, 2) * b(2, 1)) - b(0, 1) * (b(1, 0) * b(2, 2) - b(1, 2) * b(2, 0)) + b(0, 2) * (b(1, 0) * b(2, 1) - b(1, 1) * b(2, 0))
        Dim phi = Acos(Max(-1, Min(1, det / 2))) / 3
        Dim big = q + 2 * p * Cos(phi), small = q + 2 * p * Cos(phi + 2 * PI / 3)
        Return {small, 3 * q - big - small, big}
    End Function
End Class

' ---------------------------------------------------------------- sheet formats

Partial Public Class DrawingDocument
    Private _sheetFormats As SheetFormats

    Public ReadOnly Property SheetFormats As SheetFormats
        Get
            If _sheetFormats Is Nothing Then
                _sheetFormats = New SheetFormats
                If Json IsNot Nothing AndAlso Json("sheetFormats") IsNot Nothing Then
                    For Each o As JObject In Json("sheetFormats")
                        _sheetFormats.List.Add(New SheetFormat With {.Name = CStr(o("name")), .Json = o})
                    Next
                End If
            End If
            Return _sheetFormats
        End Get
    End Property

    Friend Sub WriteSheetFormats(j As JObject)
        j("sheetFormats") = New JArray(SheetFormats.List.Select(Function(f) f.Json))
    End Sub
End Class

Public Class SheetFormats
    Inherits InvList(Of SheetFormat)
End Class

Public Class SheetFormat
    Public Property Name As String
    Friend Json As JObject
End Class

Partial Public Class Sheets
    ''' <summary>A new sheet, the active one, with the format's views on the model (a document or its file name).</summary>
    Public Function AddUsingSheetFormat(SheetFormat As SheetFormat, Optional Model As Object = Nothing, Optional SheetName As String = "", Optional AdditionalOptions As Object = Nothing) As Sheet
        Dim n = List.Count + 1
        While List.Exists(Function(s) s.Name = "图纸:" & n) : n += 1 : End While
        Dim sheet As New Sheet(Owner, If(SheetName = "", "图纸:" & n, SheetName))
        Dim file = If(TypeOf Model Is Document, CType(Model, Document).FullFileName, CStr(Model))
        For Each v As JObject In If(SheetFormat.Json("views"), New JArray())
            Dim o = CType(v.DeepClone(), JObject)
            o("file") = file
            sheet.DrawingViews.List.Add(DrawingView.FromJson(sheet, o))
        Next
        List.Add(sheet)
        Owner.SetActiveSheet(sheet)
        Owner.Dirty = True
        Return sheet
    End Function
End Class

' ---------------------------------------------------------------- what a view shows

Partial Public Class DrawingView
    ''' <summary>Names of the occurrences the view does not show.</summary>
    Private ReadOnly hidden As New List(Of String)
    ''' <summary>"occurrence/sketch" of the sketches the view includes.</summary>
    Private ReadOnly sketches As New List(Of String)

    ''' <summary>An occurrence's bodies, or a sketch seen through an occurrence, shown or not.</summary>
    Public Sub SetVisibility(Entity As Object, Visible As Boolean)
        If TypeOf Entity Is PlanarSketch Then
            SetIncludeStatus(Entity, Visible)
            Return
        End If
        Dim name = CType(Entity, ComponentOccurrence).Name
        hidden.Remove(name)
        If Not Visible Then hidden.Add(name)
        Rebuild()
    End Sub

    Public Sub SetIncludeStatus(Entity As Object, Include As Boolean)
        Dim s = CType(Entity, PlanarSketch)
        Dim key = If(s.ContainingOccurrence Is Nothing, "", s.ContainingOccurrence.Name) & "/" & CType(s.Native(), PlanarSketch).Name
        sketches.Remove(key)
        If Include Then sketches.Add(key)
    End Sub

    ''' <summary>Whether the view shows a body (of an occurrence it does not hide).</summary>
    Private Function Shows(b As SurfaceBody) As Boolean
        Return b.ContainingOccurrence Is Nothing OrElse Not hidden.Contains(b.ContainingOccurrence.Name)
    End Function

    Friend Sub ReadShown(o As JObject)
        For Each n In If(o("hidden"), New JArray()) : hidden.Add(CStr(n)) : Next
        For Each n In If(o("sketches"), New JArray()) : sketches.Add(CStr(n)) : Next
    End Sub

    Friend Sub WriteShown(o As JObject)
        If hidden.Count > 0 Then o("hidden") = New JArray(hidden)
        If sketches.Count > 0 Then o("sketches") = New JArray(sketches)
    End Sub
End Class

' ---------------------------------------------------------------- parts lists

Partial Public Class Sheet
    Private _partsLists As PartsLists

    Public ReadOnly Property PartsLists As PartsLists
        Get
            If _partsLists Is Nothing Then _partsLists = New PartsLists With {.Sheet = Me}
            Return _partsLists
        End Get
    End Property

    Friend Sub ReadPartsLists(o As JObject)
        For Each p As JObject In If(o("partsLists"), New JArray())
            PartsLists.List.Add(New PartsList With {.View = DrawingViews.Item(CStr(p("view"))), .Position = New Point2d(CDbl(p("position")(0)), CDbl(p("position")(1)))})
        Next
    End Sub

    Friend Sub WritePartsLists(o As JObject)
        o("partsLists") = New JArray(PartsLists.List.Select(Function(p) New JObject From {{"view", p.View.Name}, {"position", New JArray(p.Position.X, p.Position.Y)}}))
    End Sub
End Class

Public Class PartsLists
    Inherits InvList(Of PartsList)
    Friend Sheet As Sheet

    ''' <summary>A parts list of the view's model, its corner at the point.</summary>
    Public Function Add(ViewOrModel As Object, PlacementPoint As Point2d, Optional Level As Object = Nothing, Optional NumberingScheme As Object = Nothing,
                        Optional NumberOfSections As Object = Nothing, Optional WrapLeft As Object = Nothing) As PartsList
        Dim p As New PartsList With {.View = CType(ViewOrModel, DrawingView), .Position = PlacementPoint.Copy()}
        List.Add(p)
        Sheet.Parent.Dirty = True
        Return p
    End Function
End Class

Public Class PartsList
    ''' <summary>The view whose model the list counts.</summary>
    Friend View As DrawingView
    Public Property Position As Point2d
End Class
