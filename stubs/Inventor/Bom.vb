' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): an assembly's bill of
' materials. Its rows are not stored: each time a view's rows are read they are computed from the
' assembly's occurrences, one row per referenced document (per Part Number while part-number
' merging is on), in the order the documents first occur; suppressed occurrences and those whose
' BOM structure is reference are left out. Rows are numbered 1, 2, 3... (a child row "2.1" with the
' delimiter "."), which is what Renumber gives. The views are Inventor's: 模型数据 always, then 结构化
' and 仅零件 when enabled, in that order. 仅零件 (parts only) has one row per part document (or
' purchased or inseparable sub-assembly) found through all levels, in the order they first occur;
' phantom sub-assemblies are passed through.
'
' The BOM's part of the document format (see Documents.vb), every key optional:
'   "bomUnits": "m"          BOMQuantity.BaseUnits of the document's component definition ("": each)
'   "iPartMember": true      a part made from an iPart factory
'   "iAssemblyMember": true  an assembly made from an iAssembly factory

Partial Public Class AssemblyComponentDefinition
    Private _bom As BOM

    Public ReadOnly Property BOM As BOM
        Get
            If _bom Is Nothing Then _bom = New BOM(Me)
            Return _bom
        End Get
    End Property

    Public ReadOnly Property IsiAssemblyMember As Boolean
        Get
            Return Document.Json IsNot Nothing AndAlso CBool(If(Document.Json("iAssemblyMember"), False))
        End Get
    End Property
End Class

Partial Public Class PartComponentDefinition
    Public ReadOnly Property IsiPartMember As Boolean
        Get
            Return Document.Json IsNot Nothing AndAlso CBool(If(Document.Json("iPartMember"), False))
        End Get
    End Property
End Class

Partial Public Class ComponentDefinition
    Private _bomQuantity As BOMQuantity

    Public ReadOnly Property BOMQuantity As BOMQuantity
        Get
            If _bomQuantity Is Nothing Then
                _bomQuantity = New BOMQuantity With {.BaseUnits = If(Document.Json Is Nothing, "", CStr(If(Document.Json("bomUnits"), "")))}
            End If
            Return _bomQuantity
        End Get
    End Property
End Class

''' <summary>How a component is counted: each (BaseUnits "") or by a unit of length, mass...</summary>
Public Class BOMQuantity
    Public Property BaseUnits As String
End Class

Public Class BOM
    Friend ReadOnly Owner As AssemblyComponentDefinition
    Private ReadOnly views As BOMView()
    Friend PartNumberMerge As Boolean

    Public Property StructuredViewEnabled As Boolean
    Public Property StructuredViewFirstLevelOnly As Boolean = True
    Public Property StructuredViewDelimiter As String = "."
    Public Property PartsOnlyViewEnabled As Boolean

    Friend Sub New(owner As AssemblyComponentDefinition)
        Me.Owner = owner
        views = {New BOMView(Me, "模型数据"), New BOMView(Me, "结构化"), New BOMView(Me, "仅零件")}
    End Sub

    ''' <summary>The enabled views, addressed by number or by name.</summary>
    Public ReadOnly Property BOMViews As BOMViews
        Get
            Dim v As New BOMViews
            v.List.Add(views(0))
            If StructuredViewEnabled Then v.List.Add(views(1))
            If PartsOnlyViewEnabled Then v.List.Add(views(2))
            Return v
        End Get
    End Property

    ''' <summary>While merging is on, components of the same Part Number share one row.</summary>
    Public Sub SetPartNumberMergeSettings(MergeEnabled As Boolean, Optional ExcludeList As Object = Nothing)
        PartNumberMerge = MergeEnabled
    End Sub

    ''' <summary>The rows of one assembly's occurrences; their children too when allLevels.</summary>
    Friend Function Rows(def As AssemblyComponentDefinition, prefix As String, parentQuantity As Integer, allLevels As Boolean) As BOMRowsEnumerator
        Dim keys As New List(Of Object)
        Dim groups As New List(Of List(Of ComponentOccurrence))
        For Each o In def.Occurrences.List
            If o.Suppressed OrElse o.BOMStructure = BOMStructureEnum.kReferenceBOMStructure Then Continue For
            Dim key As Object = o.ReferencedDocument
            If PartNumberMerge Then key = CStr(o.ReferencedDocument.PropertySets("Design Tracking Properties").Item("Part Number").Value)
            If Not keys.Contains(key) Then
                keys.Add(key)
                groups.Add(New List(Of ComponentOccurrence))
            End If
            groups(keys.IndexOf(key)).Add(o)
        Next
        Dim result As New BOMRowsEnumerator
        For i = 0 To groups.Count - 1
            result.List.Add(New BOMRow(Me, groups(i), prefix & (i + 1), parentQuantity, allLevels))
        Next
        Return result
    End Function

    ''' <summary>The parts-only rows (see the top of this file).</summary>
    Friend Function PartsOnlyRows() As BOMRowsEnumerator
        Dim docs As New List(Of Document)
        Dim groups As New List(Of List(Of ComponentOccurrence))
        CollectParts(Owner.Occurrences.List, docs, groups)
        Dim rows As New BOMRowsEnumerator
        For i = 0 To docs.Count - 1
            rows.List.Add(New BOMRow(Me, groups(i), CStr(i + 1), 1, False))
        Next
        Return rows
    End Function

    Private Shared Sub CollectParts(occs As IEnumerable(Of ComponentOccurrence), docs As List(Of Document), groups As List(Of List(Of ComponentOccurrence)))
        For Each o In occs
            If o.Suppressed OrElse o.BOMStructure = BOMStructureEnum.kReferenceBOMStructure Then Continue For
            Dim d = o.ReferencedDocument
            If TypeOf d Is AssemblyDocument AndAlso o.BOMStructure <> BOMStructureEnum.kPurchasedBOMStructure AndAlso
               o.BOMStructure <> BOMStructureEnum.kInseparableBOMStructure Then
                CollectParts(CType(d, AssemblyDocument).ComponentDefinition.Occurrences.List, docs, groups)
            ElseIf o.BOMStructure <> BOMStructureEnum.kPhantomBOMStructure Then
                If Not docs.Contains(d) Then
                    docs.Add(d)
                    groups.Add(New List(Of ComponentOccurrence))
                End If
                groups(docs.IndexOf(d)).Add(o)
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
            Select Case Name
                Case "结构化" : Return owner.Rows(owner.Owner, "", 1, Not owner.StructuredViewFirstLevelOnly)
                Case "模型数据" : Return owner.Rows(owner.Owner, "", 1, True)
                Case "仅零件" : Return owner.PartsOnlyRows()
            End Select
            Throw New NotImplementedException("BOMView.BOMRows of " & Name)
        End Get
    End Property

    ''' <summary>The rows are always numbered in order from 1 (see the top of this file).</summary>
    Public Sub Renumber(Optional StartValue As Integer = 1, Optional Increment As Integer = 1, Optional RowsToRenumber As Object = Nothing)
    End Sub
End Class

Partial Public Class BOMRow
    Public ReadOnly Property ItemNumber As String
    Public ReadOnly Property TotalQuantity As String
    Public ReadOnly Property BOMStructure As BOMStructureEnum
    ''' <summary>The component definitions of the row (several when rows are merged by Part Number).</summary>
    Public ReadOnly Property ComponentDefinitions As ObjectsEnumerator
    ''' <summary>The rows of a sub-assembly's occurrences; Nothing for a row without children.</summary>
    Public ReadOnly Property ChildRows As BOMRowsEnumerator

    Friend Sub New(bom As BOM, occurrences As List(Of ComponentOccurrence), itemNumber As String, parentQuantity As Integer, allLevels As Boolean)
        Me.ItemNumber = itemNumber
        Dim total = occurrences.Count * parentQuantity
        TotalQuantity = CStr(total)
        BOMStructure = occurrences(0).BOMStructure
        If BOMStructure = BOMStructureEnum.kDefaultBOMStructure Then BOMStructure = BOMStructureEnum.kNormalBOMStructure
        Dim docs = occurrences.Select(Function(o) o.ReferencedDocument).Distinct().ToList()
        ComponentDefinitions = New ObjectsEnumerator(docs.Select(Function(d) CallByName(d, "ComponentDefinition", CallType.Get)))
        If allLevels AndAlso TypeOf docs(0) Is AssemblyDocument Then
            Dim children = bom.Rows(CType(docs(0), AssemblyDocument).ComponentDefinition, itemNumber & bom.StructuredViewDelimiter, total, True)
            If children.Count > 0 Then ChildRows = children
        End If
    End Sub
End Class
