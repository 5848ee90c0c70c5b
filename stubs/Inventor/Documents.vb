' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): documents.
'
' A document is one JSON file (any extension: .ipt part, .iam assembly, .idw drawing), read by
' Documents.Open and written by Save/SaveAs. Paths are used verbatim. Lengths inside the file are in
' centimetres, Inventor's internal unit. The format, every key optional but "type":
' {
'   "type": "part" | "assembly" | "drawing",
'   "sheetMetal": true,                         a part whose ComponentDefinition is sheet metal
'   "properties": { "<set name>": { "<property>": "text", ... }, ... }
'        the four standard sets (Inventor Summary Information, Inventor Document Summary Information,
'        Design Tracking Properties, Inventor User Defined Properties) always exist; other names are
'        custom sets
'   "parameters": [ { "name": "Length", "expression": "1000 mm", "units": "mm", "key": false,
'                     "user": false, "list": ["600 mm", "800 mm"] } ]
'        units: mm, cm, m, deg, ul, Text ("expression": "\"A\""), Boolean ("True"/"False");
'        an expression may name other parameters ("Length - 10 mm")
'   "attributes": { "<set name>": { "<attribute>": value, ... } }
'   "levelsOfDetail": ["主要", ...]         the first listed is the active one (Parametric.vb)
'   then the model (Model.vb): "workPlanes", "workAxes", "workPoints", "bodies", "occurrences",
'   "constraints", "sketches", "features"; and for drawings (Drawing.vb) "sheets".
' }
Imports System.IO
Imports Newtonsoft.Json.Linq

''' <summary>
''' Keeps the open documents in memory, each read from a JSON file through Document.Load and written
''' back through WriteJson, which subclasses extend with their own keys. Each document carries its
''' property sets, attribute sets, selection and highlight sets. Open and Add put a document in the
''' list and make it active through the application when asked to be visible. Close takes it out of
''' the list again unless an open assembly lists it among its referenced documents.
''' </summary>
Public Class Documents
    Inherits InvList(Of Document)
    Private ReadOnly app As Application

    Friend Sub New(app As Application)
        Me.app = app
    End Sub

    Protected Overrides Function KeyOf(value As Document) As String
        Return value.FullFileName
    End Function

    ''' <summary>Opens the document file (or returns it when already open) and activates it when visible.</summary>
    Public Function Open(FullDocumentName As String, Optional OpenVisible As Boolean = True) As Document
        Dim doc = Find(FullDocumentName)
        If doc Is Nothing Then
            doc = Document.Load(app, FullDocumentName)
            List.Add(doc)
        End If
        If OpenVisible Then app.SetActive(doc)
        Return doc
    End Function

    ''' <summary>Opens a document for another one's reference, without activating it.</summary>
    Friend Function Reference(path As String) As Document
        Return Open(path, False)
    End Function

    Friend Function Find(path As String) As Document
        For Each d In List
            If String.Equals(d.FullFileName, path, StringComparison.OrdinalIgnoreCase) Then Return d
        Next
        Return Nothing
    End Function

    Public Function ItemByName(FullDocumentName As String) As Document
        Dim d = Find(FullDocumentName)
        If d Is Nothing Then Throw New ArgumentException("The document is not open: " & FullDocumentName)
        Return d
    End Function

    ''' <summary>A new, unsaved document of the given type (the template file is read when it exists).</summary>
    Public Function Add(DocumentType As DocumentTypeEnum, Optional TemplateFileName As String = "", Optional CreateVisible As Boolean = True) As Document
        Dim doc As Document
        If TemplateFileName <> "" AndAlso File.Exists(TemplateFileName) Then
            doc = Document.Load(app, TemplateFileName)
            doc.FullFileName = ""
        Else
            doc = Document.Create(app, DocumentType)
        End If
        List.Add(doc)
        If CreateVisible Then app.SetActive(doc)
        Return doc
    End Function

    Friend Sub Remove(doc As Document)
        List.Remove(doc)
    End Sub

    Public ReadOnly Property VisibleDocuments As Documents
        Get
            ' This returns every open document, including those opened with OpenVisible set to
            ' False, unlike Inventor, whose VisibleDocuments lists only the visible ones.
            Return Me
        End Get
    End Property
End Class

''' <summary>The document type Inventor's events name.</summary>
Public Class _Document
End Class

Public Class Document
    Inherits _Document

    Friend App As Application
    Public Property FullFileName As String = ""
    Public Overridable ReadOnly Property DocumentType As DocumentTypeEnum
    Public ReadOnly Property PropertySets As New PropertySets
    Public ReadOnly Property AttributeSets As New AttributeSets
    Public Property Dirty As Boolean
    Public ReadOnly Property SelectSet As New SelectSet
    ''' <summary>The highlight sets the add-in created and has not deleted.</summary>
    Public ReadOnly Property HighlightSets As New List(Of HighlightSet)
    Friend ReadOnly LevelsOfDetail As New List(Of String)
    ''' <summary>The raw JSON the document was read from, for parts of the format other files read.</summary>
    Friend Json As JObject

    Friend Sub New(app As Application, type As DocumentTypeEnum)
        Me.App = app
        DocumentType = type
    End Sub

    Friend Shared Function Create(app As Application, type As DocumentTypeEnum) As Document
        Select Case type
            Case DocumentTypeEnum.kPartDocumentObject : Return New PartDocument(app, False)
            Case DocumentTypeEnum.kAssemblyDocumentObject : Return New AssemblyDocument(app)
            Case DocumentTypeEnum.kDrawingDocumentObject : Return New DrawingDocument(app)
        End Select
        Throw New ArgumentException("Unknown document type")
    End Function

    Friend Shared Function Load(app As Application, path As String) As Document
        If Not File.Exists(path) Then Throw New FileNotFoundException("The document does not exist: " & path, path)
        Dim j = JObject.Parse(File.ReadAllText(path))
        Dim doc As Document
        Select Case CStr(j("type"))
            Case "part" : doc = New PartDocument(app, CBool(If(j("sheetMetal"), False)))
            Case "assembly" : doc = New AssemblyDocument(app)
            Case "drawing" : doc = New DrawingDocument(app)
            Case Else : Throw New InvalidDataException("Not a document: " & path)
        End Select
        doc.FullFileName = path
        doc.Json = j
        doc.ReadJson(j)
        Return doc
    End Function

    ''' <summary>Reads the parts of the format every document has; subclasses read the rest.</summary>
    Protected Friend Overridable Sub ReadJson(j As JObject)
        PropertySets.ReadJson(TryCast(j("properties"), JObject))
        AttributeSets.ReadJson(TryCast(j("attributes"), JObject))
        If j("levelsOfDetail") IsNot Nothing Then
            For Each l In j("levelsOfDetail") : LevelsOfDetail.Add(CStr(l)) : Next
        End If
    End Sub

    Protected Friend Overridable Function WriteJson() As JObject
        Dim j As New JObject
        j("type") = TypeWord
        j("properties") = PropertySets.WriteJson()
        j("attributes") = AttributeSets.WriteJson()
        If LevelsOfDetail.Count > 0 Then j("levelsOfDetail") = New JArray(LevelsOfDetail)
        Return j
    End Function

    Protected Overridable ReadOnly Property TypeWord As String
        Get
            Return "document"
        End Get
    End Property

    Public ReadOnly Property FullDocumentName As String
        Get
            Return FullFileName
        End Get
    End Property

    Public ReadOnly Property DisplayName As String
        Get
            Dim name = FullFileName.Substring(FullFileName.LastIndexOf("\"c) + 1)
            Return If(name = "", "未命名", name)
        End Get
    End Property

    Public Sub Save()
        If FullFileName = "" Then Throw New InvalidOperationException("The document has no file name.")
        File.WriteAllText(FullFileName, WriteJson().ToString())
        Dirty = False
    End Sub

    Public Sub Save2(Optional SaveDependents As Boolean = True, Optional DocumentsToSave As Object = Nothing)
        ' Both arguments are ignored and only this document is written, unlike Inventor's Save2,
        ' which can also save the documents this one depends on.
        Save()
    End Sub

    ''' <summary>Writes the document under a new name; a copy leaves this document on its old name.</summary>
    Public Sub SaveAs(FileName As String, SaveCopyAs As Boolean)
        File.WriteAllText(FileName, WriteJson().ToString())
        If Not SaveCopyAs Then
            FullFileName = FileName
            Dirty = False
        End If
    End Sub

    ''' <summary>Closes the document; one that an open assembly references stays loaded, as in Inventor.</summary>
    Public Sub Close(Optional SkipSave As Boolean = False)
        If Not App.Documents.List.OfType(Of AssemblyDocument)().Any(Function(a) a.AllReferencedDocuments.List.Contains(Me)) Then App.Documents.Remove(Me)
        App.Activated.Remove(Me)
        ' As Inventor does, the document that was active before this one becomes active again.
        If App.ActiveDocument Is Me Then App.SetActive(If(App.Activated.LastOrDefault(), If(App.Documents.Count > 0, App.Documents.List.Last(), Nothing)))
    End Sub

    Public Sub Activate()
        App.SetActive(Me)
    End Sub

    Public Function CreateHighlightSet() As HighlightSet
        Dim h As New HighlightSet With {.Owner = Me}
        HighlightSets.Add(h)
        Return h
    End Function

    ''' <summary>
    ''' This does nothing here, and Update2 and Rebuild only call it, while Inventor recomputes the
    ''' document; DrawingDocument overrides it to rebuild its views.
    ''' </summary>
    Public Overridable Sub Update()
    End Sub

    Public Sub Update2(Optional AcceptErrorsAndContinue As Boolean = False)
        Update()
    End Sub

    Public Sub Rebuild()
        Update()
    End Sub

    Public ReadOnly Property View As View
        Get
            If _view Is Nothing Then _view = New View(Me)
            Return _view
        End Get
    End Property
    Private _view As View
End Class

Public Class SelectSet
    Inherits ObjectCollection

    Public Sub [Select](entity As Object)
        Add(entity)
    End Sub

    Public Sub SelectMultiple(entities As Object)
        For Each e In entities
            Add(e)
        Next
    End Sub
End Class

''' <summary>A graphics window on a document; Fit and Update do nothing visible here.</summary>
Public Class View
    Public ReadOnly Property Document As Document
    Friend Sub New(doc As Document)
        Document = doc
    End Sub
    Public Sub Fit(Optional Transition As Boolean = True)
    End Sub
    Public Sub Update()
    End Sub
End Class

' ---------------------------------------------------------------- properties

Public Class PropertySets
    Inherits InvList(Of PropertySet)

    Private Shared ReadOnly Standard As String(,) = {
        {"Inventor Summary Information", "{F29F85E0-4FF9-1068-AB91-08002B27B3D9}"},
        {"Inventor Document Summary Information", "{D5CDD502-2E9C-101B-9397-08002B2CF9AE}"},
        {"Design Tracking Properties", "{32853F0F-3444-11D1-9E93-0060B03C1CA6}"},
        {"Inventor User Defined Properties", "{D5CDD505-2E9C-101B-9397-08002B2CF9AE}"}}

    Public Sub New()
        For i = 0 To 3
            List.Add(New PropertySet(Standard(i, 0), Standard(i, 1)))
        Next
    End Sub

    Default Public Overrides ReadOnly Property Item(index As Object) As PropertySet
        Get
            If TypeOf index Is String Then
                For Each s In List
                    If s.Name = CStr(index) OrElse String.Equals(s.InternalName, CStr(index), StringComparison.OrdinalIgnoreCase) Then Return s
                Next
            End If
            Return MyBase.Item(index)
        End Get
    End Property

    Public Function Add(Name As String, Optional InternalName As String = "") As PropertySet
        If List.Exists(Function(x) x.Name = Name) Then Throw New ArgumentException("A property set named " & Name & " exists already.")
        Dim s As New PropertySet(Name, If(InternalName = "", "{" & Guid.NewGuid().ToString().ToUpper() & "}", InternalName))
        List.Add(s)
        Return s
    End Function

    Friend Sub ReadJson(j As JObject)
        If j Is Nothing Then Return
        For Each p In j.Properties()
            Dim s = List.Find(Function(x) x.Name = p.Name)
            If s Is Nothing Then s = Add(p.Name)
            For Each v In CType(p.Value, JObject).Properties()
                s.Add(JsonValue(v.Value), v.Name)
            Next
        Next
    End Sub

    Friend Function WriteJson() As JObject
        Dim j As New JObject
        For Each s In List
            Dim o As New JObject
            For Each p As [Property] In s
                o(p.Name) = If(p.Value Is Nothing, Nothing, JToken.FromObject(p.Value))
            Next
            j(s.Name) = o
        Next
        Return j
    End Function

    Friend Shared Function JsonValue(t As JToken) As Object
        Return If(TypeOf t Is JValue, CType(t, JValue).Value, t.ToString())
    End Function
End Class

Public Class PropertySet
    Inherits InvList(Of [Property])

    Public ReadOnly Property Name As String
    Public ReadOnly Property InternalName As String

    Friend Sub New(name As String, internalName As String)
        Me.Name = name
        Me.InternalName = internalName
    End Sub

    Public ReadOnly Property DisplayName As String
        Get
            Return Name
        End Get
    End Property

    Public Function Add(PropValue As Object, Optional Name As String = "", Optional PropId As Object = Nothing) As [Property]
        If List.Exists(Function(x) x.Name = Name) Then Throw New ArgumentException("A property named " & Name & " exists already.")
        Dim p As New [Property](Me, Name) With {.Value = PropValue}
        List.Add(p)
        Return p
    End Function

    ''' <summary>Item(name) of a standard set answers for its well-known properties even when unset.</summary>
    Default Public Overrides ReadOnly Property Item(index As Object) As [Property]
        Get
            If TypeOf index Is String AndAlso Not List.Exists(Function(p) p.Name = CStr(index)) AndAlso IsStandardName(CStr(index)) Then
                Return Add(If(CStr(index) = "Parameterized Template", CObj(False), ""), CStr(index))
            End If
            Return MyBase.Item(index)
        End Get
    End Property

    Public Function ItemByPropId(id As Integer) As [Property]
        ' This stub keeps no property ids, since Add ignores PropId, so the id is passed to Item
        ' as an ordinary index. Inventor instead finds the property that carries that id.
        Return Item(id)
    End Function

    Private Function IsStandardName(n As String) As Boolean
        Select Case InternalName
            Case "{32853F0F-3444-11D1-9E93-0060B03C1CA6}"
                Return Array.IndexOf({"Part Number", "Description", "Stock Number", "Project", "Designer", "Material", "Vendor",
                                      "Cost Center", "Authority", "Engineer", "Creation Time", "Parameterized Template", "Catalog Web Link",
                                      "Mass", "Cost", "Revision Number", "Checked By", "Date Checked", "Engr Approved By", "Mfg Approved By",
                                      "Design Status", "User Status", "Categories", "Manufacturer", "Web Link"}, n) >= 0
            Case "{F29F85E0-4FF9-1068-AB91-08002B27B3D9}"
                Return Array.IndexOf({"Title", "Subject", "Author", "Keywords", "Comments", "Last Saved By", "Revision Number"}, n) >= 0
            Case "{D5CDD502-2E9C-101B-9397-08002B2CF9AE}"
                Return Array.IndexOf({"Category", "Manager", "Company"}, n) >= 0
        End Select
        Return False
    End Function
End Class

Public Class [Property]
    Private ReadOnly owner As PropertySet
    Public ReadOnly Property Name As String
    Public Property Value As Object

    Friend Sub New(owner As PropertySet, name As String)
        Me.owner = owner
        Me.Name = name
    End Sub

    Public ReadOnly Property DisplayName As String
        Get
            Return Name
        End Get
    End Property

    Public Property Expression As String
        Get
            Return CStr(Value)
        End Get
        Set(v As String)
            Value = v
        End Set
    End Property

    Public Sub Delete()
        owner.List.Remove(Me)
    End Sub
End Class

' ---------------------------------------------------------------- attributes

Public Class AttributeSets
    Inherits InvList(Of AttributeSet)

    Public Function Add(AttributeSetName As String, Optional CopyWithOwner As Boolean = False) As AttributeSet
        If List.Exists(Function(x) x.Name = AttributeSetName) Then Throw New ArgumentException("An attribute set named " & AttributeSetName & " exists already.")
        Dim s As New AttributeSet(Me, AttributeSetName)
        List.Add(s)
        Return s
    End Function

    Public Function NameIsUsed(AttributeSetName As String) As Boolean
        Return List.Exists(Function(s) s.Name = AttributeSetName)
    End Function

    Friend Sub ReadJson(j As JObject)
        If j Is Nothing Then Return
        For Each p In j.Properties()
            Dim s = Add(p.Name)
            For Each v In CType(p.Value, JObject).Properties()
                s.Add(v.Name, ValueTypeEnum.kStringType, PropertySets.JsonValue(v.Value))
            Next
        Next
    End Sub

    Friend Function WriteJson() As JObject
        Dim j As New JObject
        For Each s In List
            Dim o As New JObject
            For Each a As Attribute In s
                o(a.Name) = If(a.Value Is Nothing, Nothing, JToken.FromObject(a.Value))
            Next
            j(s.Name) = o
        Next
        Return j
    End Function
End Class

Public Class AttributeSet
    Inherits InvList(Of Attribute)
    Private ReadOnly owner As AttributeSets
    Public ReadOnly Property Name As String

    Friend Sub New(owner As AttributeSets, name As String)
        Me.owner = owner
        Me.Name = name
    End Sub

    Public Function Add(AttributeName As String, ValueType As ValueTypeEnum, Value As Object) As Attribute
        If List.Exists(Function(x) x.Name = AttributeName) Then Throw New ArgumentException("An attribute named " & AttributeName & " exists already.")
        Dim a As New Attribute(Me, AttributeName) With {.Value = Value, .ValueType = ValueType}
        List.Add(a)
        Return a
    End Function

    Public Function NameIsUsed(AttributeName As String) As Boolean
        Return List.Exists(Function(a) a.Name = AttributeName)
    End Function

    Public Sub Delete()
        owner.List.Remove(Me)
    End Sub
End Class

Public Class Attribute
    Private ReadOnly owner As AttributeSet
    Public ReadOnly Property Name As String
    Public Property Value As Object
    Public Property ValueType As ValueTypeEnum

    Friend Sub New(owner As AttributeSet, name As String)
        Me.owner = owner
        Me.Name = name
    End Sub

    Public Sub Delete()
        owner.List.Remove(Me)
    End Sub
End Class

''' <summary>Entities shown highlighted in a colour; recorded, not drawn.</summary>
Public Class HighlightSet
    Inherits ObjectCollection
    Friend Owner As Document
    Public Property Color As Color

    Public Sub AddItem(Item As Object)
        If Item Is Nothing Then Throw New ArgumentException("The parameter is incorrect: no item")
        Add(Item)
    End Sub

    Public Sub Delete()
        Owner.HighlightSets.Remove(Me)
    End Sub
End Class
