' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): parts, assemblies and
' their geometry. Not a CAD kernel: a solid body is one or more axis-aligned boxes; its faces, edges
' and vertices come from the boxes; a hole is a cylinder face. Occurrences carry a matrix, and
' proxies carry the occurrence and give transformed geometry.
'
' The model's part of the document format (see Documents.vb), lengths in cm:
'   "workPlanes": [ { "name": "XY 平面", "origin": [0,0,0], "normal": [0,0,1] } ]
'   "workAxes":   [ { "name": "X 轴", "origin": [0,0,0], "direction": [1,0,0] } ]
'   "workPoints": [ { "name": "原始坐标系中心点", "point": [0,0,0] } ]
'   "bodies": [ { "name": "实体1", "appearance": "221,221,13",
'                 "boxes": [ { "min": [0,0,0], "max": ["Length", "Width", "厚度"], "appearance": "..." } ],
'                 "holes": [ { "center": [x,y,z], "axis": [0,0,1], "radius": 0.6, "depth": 1 } ] } ]
'        a box extent is a number in cm or a parameter name or expression, evaluated when read
'   "occurrences": [ { "name": "A:1", "file": "A.ipt", "matrix": [16 numbers, row by row] or
'                      "at": [x,y,z], "suppressed": false, "grounded": false, "bom": "normal",
'                      "appearance": "..." , "attributes": { ... } } ]
'        "file" is the referenced document's path, used verbatim
'   "sketches": see Split.vb; their "blocks", "sketchBlockDefinitions", "splitFeatures": Sketches.vb
Imports System.IO
Imports System.Math
Imports Newtonsoft.Json.Linq

Public Class PartDocument
    Inherits Document

    Public ReadOnly Property ComponentDefinition As PartComponentDefinition

    Friend Sub New(app As Application, sheetMetal As Boolean)
        MyBase.New(app, DocumentTypeEnum.kPartDocumentObject)
        ComponentDefinition = If(sheetMetal, New SheetMetalComponentDefinition(Me), New PartComponentDefinition(Me))
    End Sub

    Public ReadOnly Property ComponentDefinitions As InvList(Of ComponentDefinition)
        Get
            Return New InvList(Of ComponentDefinition)({CType(ComponentDefinition, ComponentDefinition)})
        End Get
    End Property

    Protected Overrides ReadOnly Property TypeWord As String
        Get
            Return "part"
        End Get
    End Property

    Protected Friend Overrides Sub ReadJson(j As JObject)
        MyBase.ReadJson(j)
        ComponentDefinition.ReadJson(j)
    End Sub

    Protected Friend Overrides Function WriteJson() As JObject
        Dim j = MyBase.WriteJson()
        If TypeOf ComponentDefinition Is SheetMetalComponentDefinition Then j("sheetMetal") = True
        ComponentDefinition.WriteJson(j)
        Return j
    End Function
End Class

Public Class AssemblyDocument
    Inherits Document

    Public ReadOnly Property ComponentDefinition As AssemblyComponentDefinition

    Friend Sub New(app As Application)
        MyBase.New(app, DocumentTypeEnum.kAssemblyDocumentObject)
        ComponentDefinition = New AssemblyComponentDefinition(Me)
    End Sub

    Public ReadOnly Property ComponentDefinitions As InvList(Of ComponentDefinition)
        Get
            Return New InvList(Of ComponentDefinition)({CType(ComponentDefinition, ComponentDefinition)})
        End Get
    End Property

    Protected Overrides ReadOnly Property TypeWord As String
        Get
            Return "assembly"
        End Get
    End Property

    Protected Friend Overrides Sub ReadJson(j As JObject)
        MyBase.ReadJson(j)
        ComponentDefinition.ReadJson(j)
    End Sub

    Protected Friend Overrides Function WriteJson() As JObject
        Dim j = MyBase.WriteJson()
        ComponentDefinition.WriteJson(j)
        Return j
    End Function

    ''' <summary>Solves the constraints again (parts' parameters may have moved their faces).</summary>
    Public Overrides Sub Update()
        ComponentDefinition.Constraints.SolveAll()
    End Sub

    Public ReadOnly Property AllReferencedDocuments As DocumentsEnumerator
        Get
            Dim l As New List(Of Document)
            CollectReferences(Me, l)
            Return New DocumentsEnumerator(l)
        End Get
    End Property

    Private Shared Sub CollectReferences(a As AssemblyDocument, l As List(Of Document))
        For Each d As Document In a.ReferencedDocuments
            If Not l.Contains(d) Then
                l.Add(d)
                If TypeOf d Is AssemblyDocument Then CollectReferences(CType(d, AssemblyDocument), l)
            End If
        Next
    End Sub
End Class

Public Class DocumentsEnumerator
    Inherits InvList(Of Document)
    Friend Sub New(l As IEnumerable(Of Document))
        MyBase.New(l)
    End Sub
    Protected Overrides Function KeyOf(value As Document) As String
        Return value.FullFileName
    End Function
End Class

' ---------------------------------------------------------------- component definitions

Public Class ComponentDefinition
    Public ReadOnly Property Document As Document
    Public ReadOnly Property Parameters As New Parameters
    Public ReadOnly Property WorkPlanes As New WorkPlanes
    Public ReadOnly Property WorkAxes As New WorkAxes
    Public ReadOnly Property WorkPoints As New WorkPoints
    Public ReadOnly Property AttributeSets As AttributeSets

    Friend Sub New(doc As Document)
        Document = doc
        AttributeSets = doc.AttributeSets
    End Sub

    Public ReadOnly Property Type As ObjectTypeEnum
        Get
            If TypeOf Me Is SheetMetalComponentDefinition Then Return ObjectTypeEnum.kSheetMetalComponentDefinitionObject
            If TypeOf Me Is PartComponentDefinition Then Return ObjectTypeEnum.kPartComponentDefinitionObject
            Return ObjectTypeEnum.kAssemblyComponentDefinitionObject
        End Get
    End Property

    ''' <summary>A part's bodies, or an assembly's bodies through its occurrences.</summary>
    Public Overridable ReadOnly Property SurfaceBodies As SurfaceBodies
        Get
            Return New SurfaceBodies(Nothing)
        End Get
    End Property

    Friend Overridable Sub ReadJson(j As JObject)
        Parameters.ReadJson(TryCast(j("parameters"), JArray))
        If j("workPlanes") IsNot Nothing Then
            For Each o As JObject In j("workPlanes")
                WorkPlanes.List.Add(New WorkPlane(Me, CStr(o("name")), Vec(o("origin")), Vec(o("normal"))))
            Next
        End If
        If j("workAxes") IsNot Nothing Then
            For Each o As JObject In j("workAxes")
                WorkAxes.List.Add(New WorkAxis(Me, CStr(o("name")), Vec(o("origin")), Vec(o("direction"))))
            Next
        End If
        If j("workPoints") IsNot Nothing Then
            For Each o As JObject In j("workPoints")
                WorkPoints.List.Add(New WorkPoint(Me, CStr(o("name")), Vec(o("point"))))
            Next
        End If
    End Sub

    Friend Overridable Sub WriteJson(j As JObject)
        j("parameters") = Parameters.WriteJson()
        j("workPlanes") = New JArray(WorkPlanes.List.Select(Function(w) New JObject From {{"name", w.Name}, {"origin", Arr(w.Origin)}, {"normal", Arr(w.Normal)}}))
        j("workAxes") = New JArray(WorkAxes.List.Select(Function(w) New JObject From {{"name", w.Name}, {"origin", Arr(w.Origin)}, {"direction", Arr(w.Direction)}}))
        j("workPoints") = New JArray(WorkPoints.List.Select(Function(w) New JObject From {{"name", w.Name}, {"point", Arr(w.Position)}}))
    End Sub

    Friend Shared Function Vec(t As JToken) As Double()
        If t Is Nothing Then Return {0, 0, 0}
        Return t.Select(Function(x) CDbl(x)).ToArray()
    End Function

    Friend Shared Function Arr(v As Double()) As JArray
        Return New JArray(v.Cast(Of Object)().ToArray())
    End Function
End Class

Public Class PartComponentDefinition
    Inherits ComponentDefinition

    Private ReadOnly _surfaceBodies As SurfaceBodies

    Public Overrides ReadOnly Property SurfaceBodies As SurfaceBodies
        Get
            Return _surfaceBodies
        End Get
    End Property

    Friend Sub New(doc As Document)
        MyBase.New(doc)
        _surfaceBodies = New SurfaceBodies(Me)
    End Sub

    Friend Overrides Sub ReadJson(j As JObject)
        MyBase.ReadJson(j)
        If j("bodies") IsNot Nothing Then
            For Each o As JObject In j("bodies")
                SurfaceBodies.List.Add(SurfaceBody.FromJson(Me, o))
            Next
        End If
        ReadSketches(j)
        ReadSketchBlocks(j)
        ReadSplitFeatures(j)
    End Sub

    Friend Overrides Sub WriteJson(j As JObject)
        MyBase.WriteJson(j)
        j("bodies") = New JArray(SurfaceBodies.List.Select(Function(b) b.ToJson()))
        WriteSketches(j)
        WriteSketchBlocks(j)
        WriteSplitFeatures(j)
    End Sub
End Class

Public Class SheetMetalComponentDefinition
    Inherits PartComponentDefinition
    Friend Sub New(doc As Document)
        MyBase.New(doc)
    End Sub
End Class

Public Class AssemblyComponentDefinition
    Inherits ComponentDefinition

    Public ReadOnly Property Occurrences As ComponentOccurrences
    Public ReadOnly Property Constraints As AssemblyConstraints

    Friend Sub New(doc As Document)
        MyBase.New(doc)
        Occurrences = New ComponentOccurrences(Me)
        Constraints = New AssemblyConstraints(Me)
    End Sub

    Friend Overrides Sub ReadJson(j As JObject)
        MyBase.ReadJson(j)
        If j("occurrences") IsNot Nothing Then
            For Each o As JObject In j("occurrences")
                Occurrences.List.Add(ComponentOccurrence.FromJson(Me, o))
            Next
        End If
        Constraints.ReadJson(TryCast(j("constraints"), JArray))
    End Sub

    Friend Overrides Sub WriteJson(j As JObject)
        MyBase.WriteJson(j)
        j("occurrences") = New JArray(Occurrences.List.Select(Function(o) o.ToJson()))
        j("constraints") = Constraints.WriteJson()
    End Sub

    ''' <summary>The bodies of all its leaf occurrences, as proxies in this assembly's space.</summary>
    Public Overrides ReadOnly Property SurfaceBodies As SurfaceBodies
        Get
            Dim s As New SurfaceBodies(Nothing)
            For Each o As ComponentOccurrence In Occurrences
                If Not o.Suppressed Then s.List.AddRange(o.SurfaceBodies.List)
            Next
            Return s
        End Get
    End Property
End Class

' ---------------------------------------------------------------- occurrences

Public Class ComponentOccurrences
    Inherits InvList(Of ComponentOccurrence)
    Private ReadOnly owner As AssemblyComponentDefinition

    Friend Sub New(owner As AssemblyComponentDefinition)
        Me.owner = owner
    End Sub

    ''' <summary>Places the document file with the given matrix.</summary>
    Public Function Add(FullDocumentName As String, Position As Matrix) As ComponentOccurrence
        Dim doc = owner.Document.App.Documents.Reference(FullDocumentName)
        Return AddByComponentDefinition(CallByName(doc, "ComponentDefinition", CallType.Get), Position)
    End Function

    Public Function AddByComponentDefinition(CompDef As ComponentDefinition, Position As Matrix) As ComponentOccurrence
        Dim occ As New ComponentOccurrence(owner, CompDef.Document) With {.Transformation = Position.Copy()}
        occ.Name = NewName(CompDef.Document)
        List.Add(occ)
        owner.Document.Dirty = True
        Return occ
    End Function

    Friend Function NewName(doc As Document) As String
        Dim baseName = IO.Path.GetFileNameWithoutExtension(doc.DisplayName)
        Dim i = 1
        While List.Exists(Function(o) o.Name = baseName & ":" & i) : i += 1 : End While
        Return baseName & ":" & i
    End Function

    Public Function ItemByName(Name As String) As ComponentOccurrence
        Return Item(Name)
    End Function

    ''' <summary>Every occurrence, at any depth, whose document is the given one.</summary>
    Public Function AllReferencedOccurrences(Object1 As Object) As ComponentOccurrencesEnumerator
        Dim target As Document = If(TypeOf Object1 Is Document, Object1, CType(Object1, ComponentDefinition).Document)
        Dim l As New List(Of ComponentOccurrence)
        Collect(Me, target, l)
        Return New ComponentOccurrencesEnumerator(l)
    End Function

    ''' <summary>
    ''' Only this assembly's occurrences and their direct sub-occurrences are searched, so a match
    ''' two or more sub-assemblies deep is missed; Inventor's AllReferencedOccurrences searches the
    ''' whole tree.
    ''' </summary>
    Private Shared Sub Collect(occs As ComponentOccurrences, target As Document, l As List(Of ComponentOccurrence))
        For Each o In occs.List
            If o.ReferencedDocument Is target Then l.Add(o)
            If TypeOf o.ReferencedDocument Is AssemblyDocument Then
                For Each s As ComponentOccurrence In o.SubOccurrences
                    If s.ReferencedDocument Is target Then l.Add(s)
                Next
            End If
        Next
    End Sub

    Public ReadOnly Property AllLeafOccurrences As ComponentOccurrencesEnumerator
        Get
            ' Sub-assemblies are expanded by one level only: a sub-assembly inside a sub-assembly
            ' is dropped rather than expanded, while Inventor returns the leaf occurrences at
            ' every depth.
            Dim l As New List(Of ComponentOccurrence)
            For Each o In List
                If TypeOf o.ReferencedDocument Is AssemblyDocument Then
                    l.AddRange(o.SubOccurrences.List.Where(Function(s) Not TypeOf s.ReferencedDocument Is AssemblyDocument))
                Else
                    l.Add(o)
                End If
            Next
            Return New ComponentOccurrencesEnumerator(l)
        End Get
    End Property

    Friend Sub Remove(o As ComponentOccurrence)
        List.Remove(o)
    End Sub
End Class

''' <summary>A read-only list of occurrences (it can stand where the add-in takes ComponentOccurrences).</summary>
Public Class ComponentOccurrencesEnumerator
    Inherits ComponentOccurrences
    Friend Sub New(l As IEnumerable(Of ComponentOccurrence))
        MyBase.New(Nothing)
        List.AddRange(l)
    End Sub
End Class

Public Class ComponentOccurrence
    Friend ReadOnly Owner As AssemblyComponentDefinition
    ''' <summary>Set for an occurrence seen through a sub-assembly occurrence (a proxy).</summary>
    Friend ParentOcc As ComponentOccurrence
    Public Property Name As String
    Public Property Suppressed As Boolean
    Public Property Grounded As Boolean
    Public Property Visible As Boolean = True
    Public Property BOMStructure As BOMStructureEnum = BOMStructureEnum.kDefaultBOMStructure
    Public ReadOnly Property AttributeSets As New AttributeSets
    Private _doc As Document
    Private _transformation As New Matrix

    Friend Sub New(owner As AssemblyComponentDefinition, doc As Document)
        Me.Owner = owner
        _doc = doc
    End Sub

    Friend ReadOnly Property ReferencedDocument As Document
        Get
            Return _doc
        End Get
    End Property

    Public ReadOnly Property Definition As ComponentDefinition
        Get
            If Suppressed Then Throw New InvalidOperationException("The occurrence is suppressed.")
            Return CallByName(_doc, "ComponentDefinition", CallType.Get)
        End Get
    End Property

    ''' <summary>Its own appearance when it has one, else its part's (the first body's), else 默认.</summary>
    Public Property Appearance As Asset
        Get
            If _appearance IsNot Nothing Then Return _appearance
            Dim p = TryCast(_doc, PartDocument)
            If p IsNot Nothing AndAlso p.ComponentDefinition.SurfaceBodies.Count > 0 AndAlso p.ComponentDefinition.SurfaceBodies(1).AppearanceName IsNot Nothing Then
                Return New Asset(p.ComponentDefinition.SurfaceBodies(1).AppearanceName)
            End If
            Return New Asset("默认")
        End Get
        Set(v As Asset)
            _appearance = v
        End Set
    End Property
    Friend _appearance As Asset

    Public ReadOnly Property DefinitionDocumentType As DocumentTypeEnum
        Get
            Return _doc.DocumentType
        End Get
    End Property

    ''' <summary>Placement in the top assembly's space (a proxy's includes its parent's).</summary>
    Public Property Transformation As Matrix
        Get
            Dim m = _transformation.Copy()
            If ParentOcc IsNot Nothing Then m.TransformBy(ParentOcc.Transformation)
            Return m
        End Get
        Set(v As Matrix)
            _transformation = v.Copy()
        End Set
    End Property

    Friend Sub MoveBy(v As Vector)
        _transformation.M(0, 3) += v.X : _transformation.M(1, 3) += v.Y : _transformation.M(2, 3) += v.Z
    End Sub

    Public Sub SetTransformWithoutConstraints(m As Matrix)
        _transformation = m.Copy()
    End Sub

    Public ReadOnly Property ContainingOccurrence As ComponentOccurrence
        Get
            Return ParentOcc
        End Get
    End Property

    Public ReadOnly Property Parent As AssemblyComponentDefinition
        Get
            Return Owner
        End Get
    End Property

    ''' <summary>The assembly's constraints on this occurrence.</summary>
    Public ReadOnly Property Constraints As AssemblyConstraintsEnumerator
        Get
            Return New AssemblyConstraintsEnumerator(Owner.Constraints.List.Where(Function(c) Me.Equals(c.OccurrenceOne) OrElse Me.Equals(c.OccurrenceTwo)))
        End Get
    End Property

    Public ReadOnly Property ParentOccurrence As ComponentOccurrence
        Get
            Return ParentOcc
        End Get
    End Property

    ''' <summary>The occurrences of a sub-assembly, seen as proxies in this assembly.</summary>
    Public ReadOnly Property SubOccurrences As ComponentOccurrencesEnumerator
        Get
            Dim l As New List(Of ComponentOccurrence)
            If TypeOf _doc Is AssemblyDocument Then
                For Each s In CType(_doc, AssemblyDocument).ComponentDefinition.Occurrences.List
                    Dim p As New ComponentOccurrence(s.Owner, s.ReferencedDocument) With {.Name = s.Name, .ParentOcc = Me, .Suppressed = s.Suppressed, .Appearance = s._appearance}
                    p._transformation = s._transformation
                    p.native = s
                    l.Add(p)
                Next
            End If
            Return New ComponentOccurrencesEnumerator(l)
        End Get
    End Property
    Private native As ComponentOccurrence

    Public ReadOnly Property NativeObject As ComponentOccurrence
        Get
            Return native
        End Get
    End Property

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim o = TryCast(obj, ComponentOccurrence)
        If o Is Nothing Then Return False
        If o Is Me Then Return True
        Return native IsNot Nothing AndAlso o.native Is native AndAlso o.ParentOcc Is ParentOcc
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return If(native, CObj(Me)).GetHashCode()
    End Function

    ''' <summary>The proxies of the definition's bodies, in the assembly's space.</summary>
    Public ReadOnly Property SurfaceBodies As SurfaceBodies
        Get
            Dim s As New SurfaceBodies(Nothing)
            If TypeOf _doc Is AssemblyDocument Then
                For Each o In SubOccurrences.List
                    If Not o.Suppressed Then s.List.AddRange(o.SurfaceBodies.List)
                Next
            Else
                For Each b As SurfaceBody In CType(_doc, PartDocument).ComponentDefinition.SurfaceBodies
                    s.List.Add(Proxies.Create(b, Me))
                Next
            End If
            Return s
        End Get
    End Property

    ''' <summary>The proxy of an entity of the definition (or of a proxy in a sub-assembly).</summary>
    Public Sub CreateGeometryProxy(Geometry As Object, ByRef Result As Object)
        Result = Proxies.Create(Geometry, Me)
    End Sub

    Public Sub Suppress(Optional SkipDocumentSave As Boolean = False)
        Suppressed = True
    End Sub

    Public Sub Unsuppress()
        Suppressed = False
    End Sub

    Public Sub Delete()
        For Each c In Constraints.List : c.Delete() : Next
        Owner.Occurrences.Remove(Me)
        Owner.Document.Dirty = True
    End Sub

    ''' <summary>Points this occurrence (or, with ReplaceAll, every occurrence of its document) at another file.</summary>
    Public Sub Replace(FileName As String, ReplaceAll As Boolean)
        Dim newDoc = Owner.Document.App.Documents.Reference(FileName)
        Dim old = _doc
        For Each o In Owner.Occurrences.List
            If o Is Me OrElse (ReplaceAll AndAlso o._doc Is old) Then o._doc = newDoc
        Next
        Owner.Document.Dirty = True
    End Sub

    ''' <summary>Bounding box of the occurrence's bodies in the assembly's space.</summary>
    Public ReadOnly Property RangeBox As Box
        Get
            Return Box.Around(SurfaceBodies.List.Select(Function(b) b.RangeBox))
        End Get
    End Property

    Friend Shared Function FromJson(owner As AssemblyComponentDefinition, o As JObject) As ComponentOccurrence
        Dim doc = owner.Document.App.Documents.Reference(CStr(o("file")))
        Dim occ As New ComponentOccurrence(owner, doc)
        occ.Name = If(CStr(o("name")), owner.Occurrences.NewName(doc))
        Dim m As New Matrix
        If o("matrix") IsNot Nothing Then
            Dim v = o("matrix").Select(Function(x) CDbl(x)).ToArray()
            For i = 0 To 15 : m.M(i \ 4, i Mod 4) = v(i) : Next
        ElseIf o("at") IsNot Nothing Then
            Dim v = ComponentDefinition.Vec(o("at"))
            m.SetTranslation(New Vector(v(0), v(1), v(2)))
        End If
        occ._transformation = m
        occ.Suppressed = CBool(If(o("suppressed"), False))
        occ.Grounded = CBool(If(o("grounded"), False))
        Select Case CStr(o("bom"))
            Case "reference" : occ.BOMStructure = BOMStructureEnum.kReferenceBOMStructure
            Case "purchased" : occ.BOMStructure = BOMStructureEnum.kPurchasedBOMStructure
            Case "normal" : occ.BOMStructure = BOMStructureEnum.kNormalBOMStructure
            Case "phantom" : occ.BOMStructure = BOMStructureEnum.kPhantomBOMStructure
        End Select
        If o("appearance") IsNot Nothing Then occ.Appearance = New Asset(CStr(o("appearance")))
        occ.AttributeSets.ReadJson(TryCast(o("attributes"), JObject))
        Return occ
    End Function

    Friend Function ToJson() As JObject
        Dim m As New JArray
        For i = 0 To 15 : m.Add(_transformation.M(i \ 4, i Mod 4)) : Next
        Dim o As New JObject From {{"name", Name}, {"file", _doc.FullFileName}, {"matrix", m}}
        If Suppressed Then o("suppressed") = True
        If Grounded Then o("grounded") = True
        Select Case BOMStructure
            Case BOMStructureEnum.kReferenceBOMStructure : o("bom") = "reference"
            Case BOMStructureEnum.kPurchasedBOMStructure : o("bom") = "purchased"
            Case BOMStructureEnum.kNormalBOMStructure : o("bom") = "normal"
            Case BOMStructureEnum.kPhantomBOMStructure : o("bom") = "phantom"
        End Select
        If _appearance IsNot Nothing Then o("appearance") = _appearance.DisplayName
        o("attributes") = AttributeSets.WriteJson()
        Return o
    End Function
End Class

''' <summary>An appearance (or other asset), known by its display name.</summary>
Public Class Asset
    Public Property DisplayName As String
    Public Property Name As String
    Public Sub New(name As String)
        DisplayName = name
        Me.Name = name
    End Sub
End Class
