' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): what a document
' references and how a reference is pointed at another file, and an assembly's levels of detail.
' An assembly references the documents of its occurrences; replacing a reference points every
' occurrence of the old document at the new file (opened as a reference). The levels of detail are
' the document's "levelsOfDetail" names plus "主要" (Inventor's master level); the first listed is
' the active one, so activating one moves it to the front and a saved file opens in it.

Partial Public Class Document
    ''' <summary>The documents this one references, each once (none for a part).</summary>
    Public ReadOnly Property ReferencedDocuments As DocumentsEnumerator
        Get
            Return New DocumentsEnumerator(ReferencedDocumentList())
        End Get
    End Property

    Public ReadOnly Property ReferencedDocumentDescriptors As DocumentDescriptorsEnumerator
        Get
            Return New DocumentDescriptorsEnumerator(ReferencedDocumentList().Select(Function(d) New DocumentDescriptor(Me, d)))
        End Get
    End Property

    Friend Overridable Function ReferencedDocumentList() As List(Of Document)
        Return New List(Of Document)
    End Function

    ''' <summary>Points the references to old at the file newFile.</summary>
    Friend Overridable Sub ReplaceReference(old As Document, newFile As String)
        Throw New InvalidOperationException(DisplayName & " does not reference " & old.DisplayName)
    End Sub
End Class

Partial Public Class AssemblyDocument
    Friend Overrides Function ReferencedDocumentList() As List(Of Document)
        Dim l As New List(Of Document)
        For Each o As ComponentOccurrence In ComponentDefinition.Occurrences
            If Not l.Contains(o.ReferencedDocument) Then l.Add(o.ReferencedDocument)
        Next
        Return l
    End Function

    Friend Overrides Sub ReplaceReference(old As Document, newFile As String)
        For Each o As ComponentOccurrence In ComponentDefinition.Occurrences
            If o.ReferencedDocument Is old Then
                o.Replace(newFile, True)
                Return
            End If
        Next
        MyBase.ReplaceReference(old, newFile)
    End Sub

    Public ReadOnly Property LevelOfDetailName As String
        Get
            Return If(LevelsOfDetail.Count > 0, LevelsOfDetail(0), "主要")
        End Get
    End Property
End Class

Partial Public Class ComponentOccurrence
    Public ReadOnly Property ReferencedDocumentDescriptor As DocumentDescriptor
        Get
            Return New DocumentDescriptor(Owner.Document, ReferencedDocument)
        End Get
    End Property
End Class

Partial Public Class DrawingDocument
    ''' <summary>The drawing written under another name, as SaveAs does.</summary>
    Public Sub SaveAsInventorDWG(FileName As String, SaveCopyAs As Boolean)
        SaveAs(FileName, SaveCopyAs)
    End Sub
End Class

''' <summary>One reference of a document to another.</summary>
Public Class DocumentDescriptor
    Friend ReadOnly Parent As Document
    Public ReadOnly Property ReferencedDocument As Document
    Public ReadOnly Property ReferencedFileDescriptor As FileDescriptor

    Friend Sub New(parent As Document, referenced As Document)
        Me.Parent = parent
        ReferencedDocument = referenced
        ReferencedFileDescriptor = New FileDescriptor(Me)
    End Sub

    Public ReadOnly Property FullDocumentName As String
        Get
            Return ReferencedDocument.FullDocumentName
        End Get
    End Property
End Class

Public Class DocumentDescriptorsEnumerator
    Inherits InvList(Of DocumentDescriptor)
    Friend Sub New(l As IEnumerable(Of DocumentDescriptor))
        MyBase.New(l)
    End Sub
    Protected Overrides Function KeyOf(value As DocumentDescriptor) As String
        Return value.FullDocumentName
    End Function
End Class

''' <summary>The file behind a reference.</summary>
Public Class FileDescriptor
    Private ReadOnly descriptor As DocumentDescriptor

    Friend Sub New(descriptor As DocumentDescriptor)
        Me.descriptor = descriptor
    End Sub

    Public ReadOnly Property FullFileName As String
        Get
            Return descriptor.ReferencedDocument.FullFileName
        End Get
    End Property

    Public Sub ReplaceReference(FullFileName As String)
        descriptor.Parent.ReplaceReference(descriptor.ReferencedDocument, FullFileName)
    End Sub
End Class

' ---------------------------------------------------------------- levels of detail

Partial Public Class AssemblyComponentDefinition
    Private representations As RepresentationsManager

    Public ReadOnly Property RepresentationsManager As RepresentationsManager
        Get
            If representations Is Nothing Then representations = New RepresentationsManager(Document)
            Return representations
        End Get
    End Property
End Class

Partial Public Class RepresentationsManager
    Private ReadOnly doc As Document
    Public ReadOnly Property LevelOfDetailRepresentations As New LevelOfDetailRepresentations

    Friend Sub New(doc As Document)
        Me.doc = doc
        If Not doc.LevelsOfDetail.Contains("主要") Then doc.LevelsOfDetail.Add("主要")
        For Each name In doc.LevelsOfDetail
            LevelOfDetailRepresentations.List.Add(New LevelOfDetailRepresentation(doc, name))
        Next
    End Sub

    Public ReadOnly Property ActiveLevelOfDetailRepresentation As LevelOfDetailRepresentation
        Get
            Return LevelOfDetailRepresentations.Item(doc.LevelsOfDetail(0))
        End Get
    End Property
End Class

Public Class LevelOfDetailRepresentations
    Inherits InvList(Of LevelOfDetailRepresentation)
End Class

Partial Public Class LevelOfDetailRepresentation
    Private ReadOnly doc As Document
    Public ReadOnly Property Name As String

    Friend Sub New(doc As Document, name As String)
        Me.doc = doc
        Me.Name = name
    End Sub

    Public Sub Activate(Optional SkipDocumentSave As Boolean = False)
        doc.LevelsOfDetail.Remove(Name)
        doc.LevelsOfDetail.Insert(0, Name)
    End Sub
End Class
