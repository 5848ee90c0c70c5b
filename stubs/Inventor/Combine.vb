' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): combine features of a
' part. A join moves the tool bodies' boxes and holes into the base body (each moved box keeps the
' appearance its faces showed) and the tools leave the part's bodies; the base body keeps its
' name and appearance.
Partial Public Class PartFeatures
    Private _combineFeatures As CombineFeatures

    Public ReadOnly Property CombineFeatures As CombineFeatures
        Get
            If _combineFeatures Is Nothing Then _combineFeatures = New CombineFeatures With {.Def = Def}
            Return _combineFeatures
        End Get
    End Property
End Class

Public Class CombineFeatures
    Inherits InvList(Of CombineFeature)
    Friend Def As PartComponentDefinition

    Public Function Add(BaseBody As SurfaceBody, ToolBodies As ObjectCollection, Operation As PartFeatureOperationEnum) As CombineFeature
        If Operation <> PartFeatureOperationEnum.kJoinOperation Then Throw New NotSupportedException("Only a join combines box bodies.")
        Dim base = CType(BaseBody.Native(), SurfaceBody)
        For Each t As SurfaceBody In ToolBodies
            Dim tool = CType(t.Native(), SurfaceBody)
            For Each b In tool.Boxes
                base.Boxes.Add(New BodyBox(base, CType(b.MinSpec.Clone(), Object()), CType(b.MaxSpec.Clone(), Object()), If(b.AppearanceName, tool.AppearanceName)))
            Next
            For Each h In tool.Holes
                base.Holes.Add(New Hole(base, h.Center, h.Axis, h.Radius, h.Depth))
            Next
            Def.SurfaceBodies.List.Remove(tool)
        Next
        Dim f As New CombineFeature With {.Name = "合并" & (List.Count + 1)}
        List.Add(f)
        Def.Document.Dirty = True
        Return f
    End Function
End Class

Public Class CombineFeature
    Public Property Name As String
End Class
