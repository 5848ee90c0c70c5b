' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): an assembly's level of
' detail representations. "主要" (Inventor's master) always exists; the document's "levelsOfDetail"
' list (Documents.vb) adds the others, and the first one listed is active when the document opens
' (主要 when none is listed). Activating one makes it the active one; it suppresses nothing.

Partial Public Class AssemblyComponentDefinition
    Private _representations As RepresentationsManager

    Public ReadOnly Property RepresentationsManager As RepresentationsManager
        Get
            If _representations Is Nothing Then _representations = New RepresentationsManager(Document)
            Return _representations
        End Get
    End Property
End Class

Partial Public Class AssemblyDocument
    Public ReadOnly Property LevelOfDetailName As String
        Get
            Return ComponentDefinition.RepresentationsManager.ActiveLevelOfDetailRepresentation.Name
        End Get
    End Property
End Class

Partial Public Class RepresentationsManager
    Public ReadOnly Property LevelOfDetailRepresentations As New LevelOfDetailRepresentations
    Friend Active As LevelOfDetailRepresentation

    Public ReadOnly Property ActiveLevelOfDetailRepresentation As LevelOfDetailRepresentation
        Get
            Return Active
        End Get
    End Property

    Friend Sub New(doc As Document)
        LevelOfDetailRepresentations.List.Add(New LevelOfDetailRepresentation(Me, "主要"))
        For Each name In doc.LevelsOfDetail
            If name <> "主要" Then LevelOfDetailRepresentations.List.Add(New LevelOfDetailRepresentation(Me, name))
        Next
        Active = LevelOfDetailRepresentations(If(doc.LevelsOfDetail.Count > 0, doc.LevelsOfDetail(0), "主要"))
    End Sub
End Class

Public Class LevelOfDetailRepresentations
    Inherits InvList(Of LevelOfDetailRepresentation)
End Class

Partial Public Class LevelOfDetailRepresentation
    Private ReadOnly owner As RepresentationsManager
    Public ReadOnly Property Name As String

    Friend Sub New(owner As RepresentationsManager, name As String)
        Me.owner = owner
        Me.Name = name
    End Sub

    Public Sub Activate(Optional DeferUpdates As Boolean = False)
        owner.Active = Me
    End Sub
End Class
