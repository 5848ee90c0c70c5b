' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): what placing, colouring
' and breaking bars needs. Document assets (appearances and materials), a part's material, the
' sheet-metal thickness, work planes on faces, entity types and face names.
'
' A document's assets are the appearances and the material it uses: in a part the appearances of
' its bodies and boxes and its material (the Design Tracking property "Material"); in an assembly
' the appearances of its occurrences. Assets.Add adds an appearance while the document is open.
' The material is kept in the "Material" property, so a part saved with it keeps it.

Partial Public Class Document
    Private _assets As Assets

    Public ReadOnly Property Assets As Assets
        Get
            If _assets Is Nothing Then
                _assets = New Assets
                Dim names As New List(Of String)
                If TypeOf Me Is PartDocument Then
                    For Each b In CType(Me, PartDocument).ComponentDefinition.SurfaceBodies.List
                        names.Add(b.AppearanceName)
                        For Each x In b.Boxes : names.Add(x.AppearanceName) : Next
                    Next
                ElseIf TypeOf Me Is AssemblyDocument Then
                    For Each o In CType(Me, AssemblyDocument).ComponentDefinition.Occurrences.List
                        If o._appearance IsNot Nothing Then names.Add(o._appearance.DisplayName)
                    Next
                End If
                For Each n In names.Distinct()
                    If n IsNot Nothing Then _assets.List.Add(New Asset(n))
                Next
                Dim material = MaterialName
                If material <> "" Then _assets.List.Add(New MaterialAsset(material))
            End If
            Return _assets
        End Get
    End Property

    Public ReadOnly Property AppearanceAssets As Assets
        Get
            Return New Assets(Assets.List.Where(Function(a) Not TypeOf a Is MaterialAsset))
        End Get
    End Property

    Private Property MaterialName As String
        Get
            Return CStr(PropertySets.Item("Design Tracking Properties").Item("Material").Value)
        End Get
        Set(v As String)
            PropertySets.Item("Design Tracking Properties").Item("Material").Value = v
        End Set
    End Property

    ''' <summary>The part's material, by the name its "Material" property holds.</summary>
    Public Property ActiveMaterial As MaterialAsset
        Get
            Dim name = MaterialName
            If name = "" Then Return Nothing
            Dim m = Assets.List.OfType(Of MaterialAsset)().FirstOrDefault(Function(a) a.DisplayName = name)
            If m Is Nothing Then
                m = New MaterialAsset(name)
                Assets.List.Add(m)
            End If
            Return m
        End Get
        Set(v As MaterialAsset)
            If Not Assets.List.Contains(v) Then Assets.List.Add(v)
            MaterialName = v.DisplayName
        End Set
    End Property
End Class

Public Class Assets
    Inherits InvList(Of Asset)

    Friend Sub New()
    End Sub

    Friend Sub New(items As IEnumerable(Of Asset))
        MyBase.New(items)
    End Sub

    ''' <summary>A new appearance asset (the only kind the add-in adds).</summary>
    Public Function Add(AssetType As AssetTypeEnum, CategoryName As String, AssetName As String, Optional DisplayName As String = "") As Asset
        If List.Exists(Function(x) x.Name = AssetName) Then Throw New ArgumentException("An asset named " & AssetName & " exists already.")
        Dim a As New Asset(AssetName) With {.DisplayName = If(DisplayName = "", AssetName, DisplayName)}
        List.Add(a)
        Return a
    End Function
End Class

Partial Public Class Asset
    Private ReadOnly values As New Dictionary(Of String, ColorAssetValue)

    ''' <summary>A value of the asset by name (a colour such as "generic_diffuse").</summary>
    Public ReadOnly Property Item(Name As String) As ColorAssetValue
        Get
            If Not values.ContainsKey(Name) Then values(Name) = New ColorAssetValue
            Return values(Name)
        End Get
    End Property
End Class

Partial Public Class MaterialAsset
    Inherits Asset
    Public Sub New(name As String)
        MyBase.New(name)
    End Sub
End Class

Partial Public Class ColorAssetValue
    Public Property Value As Object
End Class

Partial Public Class AssemblyComponentDefinition
    Public ReadOnly Property Parent As AssemblyDocument
        Get
            Return CType(Document, AssemblyDocument)
        End Get
    End Property
End Class

' ---------------------------------------------------------------- sheet metal

Partial Public Class SheetMetalComponentDefinition
    Public ReadOnly Property ActiveSheetMetalStyle As SheetMetalStyle
        Get
            Return New SheetMetalStyle(Me)
        End Get
    End Property
End Class

''' <summary>The sheet-metal rule; its Thickness is the part's 厚度 parameter, in the part's units.</summary>
Public Class SheetMetalStyle
    Private ReadOnly def As SheetMetalComponentDefinition

    Friend Sub New(def As SheetMetalComponentDefinition)
        Me.def = def
    End Sub

    Public Property Thickness As Object
        Get
            Return def.Parameters.Item("厚度").Expression
        End Get
        Set(v As Object)
            def.Parameters.Item("厚度").Expression = CStr(v)
        End Set
    End Property
End Class

' ---------------------------------------------------------------- work planes, faces, types

Partial Public Class WorkPlanes
    ''' <summary>A work plane parallel to a planar face (or work plane) of the same part, at an offset along its normal.</summary>
    Public Function AddByPlaneAndOffset(Plane As Object, Offset As Object, Optional Construction As Boolean = False) As WorkPlane
        Dim def As ComponentDefinition
        Dim g As Plane
        If TypeOf Plane Is Face Then
            Dim f = CType(Plane, Face)
            def = f.Box.Body.Def
            g = f.Geometry
        Else
            def = CType(Plane, WorkPlane).Def
            g = CType(Plane, WorkPlane).Plane
        End If
        Dim d = CDbl(Offset)
        Dim n = g.Normal
        Dim w As New WorkPlane(def, "工作平面" & (def.WorkPlanes.Count + 1), {g.RootPoint.X + n.X * d, g.RootPoint.Y + n.Y * d, g.RootPoint.Z + n.Z * d}, {n.X, n.Y, n.Z})
        w.Definition = New PlaneAndOffsetDef With {.Plane = Plane, .Offset = d}
        def.WorkPlanes.List.Add(w)
        Return w
    End Function
End Class

''' <summary>How a work plane is defined: on a plane (a face or work plane) at an offset.</summary>
Public Class PlaneAndOffsetDef
    Public Property Plane As Object
    Public Property Offset As Double
End Class

Partial Public Class WorkPlane
    Private _definition As PlaneAndOffsetDef

    ''' <summary>For a plane read from a file: the first planar face of the part that lies in it.</summary>
    Public Property Definition As PlaneAndOffsetDef
        Get
            Dim w = CType(Native(), WorkPlane)
            If w._definition Is Nothing AndAlso TypeOf w.Def Is PartComponentDefinition Then
                Dim g = w.Plane
                For Each b As SurfaceBody In CType(w.Def, PartComponentDefinition).SurfaceBodies
                    For Each f As Face In b.Faces
                        If f.SurfaceType = SurfaceTypeEnum.kPlaneSurface AndAlso f.Geometry.Normal.IsParallelTo(g.Normal) AndAlso g.DistanceTo(f.Geometry.RootPoint) < 0.000001 Then
                            w._definition = New PlaneAndOffsetDef With {.Plane = f}
                            Exit For
                        End If
                    Next
                    If w._definition IsNot Nothing Then Exit For
                Next
            End If
            Return w._definition
        End Get
        Friend Set(v As PlaneAndOffsetDef)
            _definition = v
        End Set
    End Property
End Class

Partial Public Class Face
    ''' <summary>A name that stays with the face of the part: body, box and side (or hole).</summary>
    Public ReadOnly Property InternalName As String
        Get
            Dim f = CType(Native(), Face)
            If f.HoleOf IsNot Nothing Then
                Dim hb = f.HoleOf.Body
                Return "H" & (hb.Def.SurfaceBodies.List.IndexOf(hb) + 1) & "." & (hb.Holes.IndexOf(f.HoleOf) + 1)
            End If
            Dim b = f.Box.Body
            Return "F" & (b.Def.SurfaceBodies.List.IndexOf(b) + 1) & "." & (b.Boxes.IndexOf(f.Box) + 1) & "." & f.Side
        End Get
    End Property

    ''' <summary>Box faces carry their outward normal, so none is reversed.</summary>
    Public ReadOnly Property IsParamReversed As Boolean
        Get
            Return False
        End Get
    End Property
End Class

Partial Public Class ModelEntity
    Public ReadOnly Property Type As ObjectTypeEnum
        Get
            Dim proxy = Occ IsNot Nothing
            Select Case True
                Case TypeOf Me Is Face : Return If(proxy, ObjectTypeEnum.kFaceProxyObject, ObjectTypeEnum.kFaceObject)
                Case TypeOf Me Is Edge : Return If(proxy, ObjectTypeEnum.kEdgeProxyObject, ObjectTypeEnum.kEdgeObject)
                Case TypeOf Me Is Vertex : Return If(proxy, ObjectTypeEnum.kVertexProxyObject, ObjectTypeEnum.kVertexObject)
                Case TypeOf Me Is SurfaceBody : Return If(proxy, ObjectTypeEnum.kSurfaceBodyProxyObject, ObjectTypeEnum.kSurfaceBodyObject)
                Case TypeOf Me Is WorkPlane : Return If(proxy, ObjectTypeEnum.kWorkPlaneProxyObject, ObjectTypeEnum.kWorkPlaneObject)
                Case TypeOf Me Is WorkAxis : Return If(proxy, ObjectTypeEnum.kWorkAxisProxyObject, ObjectTypeEnum.kWorkAxisObject)
            End Select
            Return If(proxy, ObjectTypeEnum.kWorkPointProxyObject, ObjectTypeEnum.kWorkPointObject)
        End Get
    End Property
End Class
