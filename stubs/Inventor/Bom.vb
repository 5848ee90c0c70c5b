' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): an assembly's bill of
' materials. Its rows are not stored: each time a view's rows are read they are computed from the
' assembly's occurrences. The views are Inventor's: 模型数据 always, then 结构化 and 仅零件 when
' enabled, in that order. Only the rows of 仅零件 (parts only) are computed so far: one row per part
' document (or purchased or inseparable sub-assembly) found through all levels, in the order they
' first occur; suppressed occurrences and those whose BOM structure is reference are left out,
' phantom ones are passed through.

Partial Public Class AssemblyComponentDefinition
    Private _bom As BOM

    Public ReadOnly Property BOM As BOM
        Get
            If _bom Is Nothing Then _bom = New BOM(Me)
            Return _bom
        End Get
    End Property
End Class

Public Class BOM
    Friend ReadOnly Owner As AssemblyComponentDefinition
    Private ReadOnly views As BOMView()

    Public Property PartsOnlyViewEnabled As Boolean

    Friend Sub New(owner As AssemblyComponentDefinition)
        Me.Owner = owner
        views = {New BOMView(Me, "模型数据"), New BOMView(Me, "仅零件")}
    End Sub

    ''' <summary>The enabled views, addressed by number or by name.</summary>
    Public ReadOnly Property BOMViews As BOMViews
        Get
            Dim v As New BOMViews
            v.List.Add(views(0))
            If PartsOnlyViewEnabled Then v.List.Add(views(1))
            Return v
        End Get
    End Property

    ''' <summary>The parts-only rows (see the top of this file).</summary>
    Friend Function PartsOnlyRows() As BOMRowsEnumerator
        Dim docs As New List(Of Document)
        Dim first As New List(Of ComponentOccurrence)
        CollectParts(Owner.Occurrences.List, docs, first)
        Dim rows As New BOMRowsEnumerator
        For i = 0 To docs.Count - 1
            rows.List.Add(New BOMRow(docs(i), first(i)))
        Next
        Return rows
    End Function

    Private Shared Sub CollectParts(occs As IEnumerable(Of ComponentOccurrence), docs As List(Of Document), first As List(Of ComponentOccurrence))
        For Each o In occs
            If o.Suppressed OrElse o.BOMStructure = BOMStructureEnum.kReferenceBOMStructure Then Continue For
            Dim d = o.ReferencedDocument
            If TypeOf d Is AssemblyDocument AndAlso o.BOMStructure <> BOMStructureEnum.kPurchasedBOMStructure AndAlso
               o.BOMStructure <> BOMStructureEnum.kInseparableBOMStructure Then
                CollectParts(CType(d, AssemblyDocument).ComponentDefinition.Occurrences.List, docs, first)
            ElseIf o.BOMStructure <> BOMStructureEnum.kPhantomBOMStructure AndAlso Not docs.Contains(d) Then
                docs.Add(d)
                first.Add(o)
            End If
        Next
    End Sub
End Class

Public Class BOMViews
    Inherits InvList(Of BOMView)
End Class

Partial Public Class BOMView
    Private ReadOnly owner As BOM
    Public ReadOnly Property Name As String

    Friend Sub New(owner As BOM, name As String)
        Me.owner = owner
        Me.Name = name
    End Sub

    Public ReadOnly Property BOMRows As BOMRowsEnumerator
        Get
            If Name = "仅零件" Then Return owner.PartsOnlyRows()
            Throw New NotImplementedException("BOMView.BOMRows of " & Name)
        End Get
    End Property
End Class

Partial Public Class BOMRow
    Public ReadOnly Property BOMStructure As BOMStructureEnum
    Public ReadOnly Property ComponentDefinitions As ObjectsEnumerator

    Friend Sub New(doc As Document, occ As ComponentOccurrence)
        BOMStructure = If(occ.BOMStructure = BOMStructureEnum.kDefaultBOMStructure, BOMStructureEnum.kNormalBOMStructure, occ.BOMStructure)
        ComponentDefinitions = New ObjectsEnumerator({CallByName(doc, "ComponentDefinition", CallType.Get)})
    End Sub
End Class
