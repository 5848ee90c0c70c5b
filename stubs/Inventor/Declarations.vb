' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): declarations of the
' types and members the add-in names that the stand-in does not do yet. Each throws
' NotImplementedException until a job needs it and it is given real behaviour elsewhere.

Friend Module Missing
    Function Nope(name As String) As Object
        Throw New NotImplementedException(name)
    End Function
End Module

Partial Public Class AssemblyComponentDefinition
End Class

Partial Public Class AssemblyConstraint
End Class

Partial Public Class AssemblyDocument
End Class

Partial Public Class Asset
End Class

Partial Public Class BOMRow
End Class

Partial Public Class BOMRowsEnumerator
    Inherits InvList(Of BOMRow)
End Class

Partial Public Class BOMView
End Class

Partial Public Class Balloon
    Public Property [Attached](ParamArray a() As Object) As Object
        Get
            Return Nope("Balloon.Attached")
        End Get
        Set(v As Object)
            Nope("Balloon.Attached")
        End Set
    End Property
    Public Function [Delete](ParamArray a() As Object) As Object
        Return Nope("Balloon.Delete")
    End Function
End Class

Partial Public Class Centerline
    Public Property [Attached](ParamArray a() As Object) As Object
        Get
            Return Nope("Centerline.Attached")
        End Get
        Set(v As Object)
            Nope("Centerline.Attached")
        End Set
    End Property
    Public Function [Delete](ParamArray a() As Object) As Object
        Return Nope("Centerline.Delete")
    End Function
End Class

Partial Public Class Centermark
    Public Property [Attached](ParamArray a() As Object) As Object
        Get
            Return Nope("Centermark.Attached")
        End Get
        Set(v As Object)
            Nope("Centermark.Attached")
        End Set
    End Property
    Public Property [AttachedEntity](ParamArray a() As Object) As Object
        Get
            Return Nope("Centermark.AttachedEntity")
        End Get
        Set(v As Object)
            Nope("Centermark.AttachedEntity")
        End Set
    End Property
    Public Function [Delete](ParamArray a() As Object) As Object
        Return Nope("Centermark.Delete")
    End Function
End Class

Partial Public Class ColorAssetValue
End Class

Partial Public Class CommandManager
    Public Function [DoSelect](ParamArray a() As Object) As Object
        Return Nope("CommandManager.DoSelect")
    End Function
End Class

Partial Public Class ComponentDefinition
End Class

Partial Public Class ComponentOccurrence
End Class

Partial Public Class DerivedPartComponent
End Class

Partial Public Class DerivedPartDefinition
    Public Property [DeriveStyle](ParamArray a() As Object) As Object
        Get
            Return Nope("DerivedPartDefinition.DeriveStyle")
        End Get
        Set(v As Object)
            Nope("DerivedPartDefinition.DeriveStyle")
        End Set
    End Property
    Public Function [ExcludeAll](ParamArray a() As Object) As Object
        Return Nope("DerivedPartDefinition.ExcludeAll")
    End Function
    Public Property [IncludeAllSolids](ParamArray a() As Object) As Object
        Get
            Return Nope("DerivedPartDefinition.IncludeAllSolids")
        End Get
        Set(v As Object)
            Nope("DerivedPartDefinition.IncludeAllSolids")
        End Set
    End Property
    Public Property [Solids](ParamArray a() As Object) As Object
        Get
            Return Nope("DerivedPartDefinition.Solids")
        End Get
        Set(v As Object)
            Nope("DerivedPartDefinition.Solids")
        End Set
    End Property
End Class

Partial Public Class DerivedPartEntity
    Public Property [IncludeEntity](ParamArray a() As Object) As Object
        Get
            Return Nope("DerivedPartEntity.IncludeEntity")
        End Get
        Set(v As Object)
            Nope("DerivedPartEntity.IncludeEntity")
        End Set
    End Property
    Public Property [ReferencedEntity](ParamArray a() As Object) As Object
        Get
            Return Nope("DerivedPartEntity.ReferencedEntity")
        End Get
        Set(v As Object)
            Nope("DerivedPartEntity.ReferencedEntity")
        End Set
    End Property
End Class

Partial Public Class Document
End Class

Partial Public Class DrawingCurve
    Public Property [CenterPoint](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingCurve.CenterPoint")
        End Get
        Set(v As Object)
            Nope("DrawingCurve.CenterPoint")
        End Set
    End Property
    Public Property [CurveType](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingCurve.CurveType")
        End Get
        Set(v As Object)
            Nope("DrawingCurve.CurveType")
        End Set
    End Property
    Public Property [EndPoint](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingCurve.EndPoint")
        End Get
        Set(v As Object)
            Nope("DrawingCurve.EndPoint")
        End Set
    End Property
    Public Property [ModelGeometry](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingCurve.ModelGeometry")
        End Get
        Set(v As Object)
            Nope("DrawingCurve.ModelGeometry")
        End Set
    End Property
    Public Property [Parent](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingCurve.Parent")
        End Get
        Set(v As Object)
            Nope("DrawingCurve.Parent")
        End Set
    End Property
    Public Property [StartPoint](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingCurve.StartPoint")
        End Get
        Set(v As Object)
            Nope("DrawingCurve.StartPoint")
        End Set
    End Property
End Class

Partial Public Class DrawingCurvesEnumerator
    Inherits InvList(Of DrawingCurve)
End Class

Partial Public Class DrawingDimension
    Public Property [Attached](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDimension.Attached")
        End Get
        Set(v As Object)
            Nope("DrawingDimension.Attached")
        End Set
    End Property
    Public Function [Delete](ParamArray a() As Object) As Object
        Return Nope("DrawingDimension.Delete")
    End Function
    Public Property [DimensionLine](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDimension.DimensionLine")
        End Get
        Set(v As Object)
            Nope("DrawingDimension.DimensionLine")
        End Set
    End Property
    Public Property [Text](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDimension.Text")
        End Get
        Set(v As Object)
            Nope("DrawingDimension.Text")
        End Set
    End Property
    Public Property [Type](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDimension.Type")
        End Get
        Set(v As Object)
            Nope("DrawingDimension.Type")
        End Set
    End Property
End Class

Partial Public Class DrawingDocument
    Public Property [ActiveSheet](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDocument.ActiveSheet")
        End Get
        Set(v As Object)
            Nope("DrawingDocument.ActiveSheet")
        End Set
    End Property
    Public Property [ReferencedDocumentDescriptors](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDocument.ReferencedDocumentDescriptors")
        End Get
        Set(v As Object)
            Nope("DrawingDocument.ReferencedDocumentDescriptors")
        End Set
    End Property
    Public Property [ReferencedDocuments](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDocument.ReferencedDocuments")
        End Get
        Set(v As Object)
            Nope("DrawingDocument.ReferencedDocuments")
        End Set
    End Property
    Public Property [SheetFormats](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDocument.SheetFormats")
        End Get
        Set(v As Object)
            Nope("DrawingDocument.SheetFormats")
        End Set
    End Property
    Public Property [Sheets](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingDocument.Sheets")
        End Get
        Set(v As Object)
            Nope("DrawingDocument.Sheets")
        End Set
    End Property
End Class

Partial Public Class DrawingView
    Public Property [Center](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.Center")
        End Get
        Set(v As Object)
            Nope("DrawingView.Center")
        End Set
    End Property
    Public Property [DrawingCurves](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.DrawingCurves")
        End Get
        Set(v As Object)
            Nope("DrawingView.DrawingCurves")
        End Set
    End Property
    Public Property [GeneralDimensionType](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.GeneralDimensionType")
        End Get
        Set(v As Object)
            Nope("DrawingView.GeneralDimensionType")
        End Set
    End Property
    Public Property [Height](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.Height")
        End Get
        Set(v As Object)
            Nope("DrawingView.Height")
        End Set
    End Property
    Public Property [Name](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.Name")
        End Get
        Set(v As Object)
            Nope("DrawingView.Name")
        End Set
    End Property
    Public Property [ParentView](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.ParentView")
        End Get
        Set(v As Object)
            Nope("DrawingView.ParentView")
        End Set
    End Property
    Public Property [Position](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.Position")
        End Get
        Set(v As Object)
            Nope("DrawingView.Position")
        End Set
    End Property
    Public Property [Scale](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.Scale")
        End Get
        Set(v As Object)
            Nope("DrawingView.Scale")
        End Set
    End Property
    Public Property [ScaleFromBase](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.ScaleFromBase")
        End Get
        Set(v As Object)
            Nope("DrawingView.ScaleFromBase")
        End Set
    End Property
    Public Property [ScaleString](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.ScaleString")
        End Get
        Set(v As Object)
            Nope("DrawingView.ScaleString")
        End Set
    End Property
    Public Function [SetIncludeStatus](ParamArray a() As Object) As Object
        Return Nope("DrawingView.SetIncludeStatus")
    End Function
    Public Function [SetVisibility](ParamArray a() As Object) As Object
        Return Nope("DrawingView.SetVisibility")
    End Function
    Public Property [Width](ParamArray a() As Object) As Object
        Get
            Return Nope("DrawingView.Width")
        End Get
        Set(v As Object)
            Nope("DrawingView.Width")
        End Set
    End Property
End Class

Partial Public Class ExtrudeDefinition
End Class

Partial Public Class ExtrudeFeature
End Class

Partial Public Class Face
    Public Property [ThreadInfos](ParamArray a() As Object) As Object
        Get
            Return Nope("Face.ThreadInfos")
        End Get
        Set(v As Object)
            Nope("Face.ThreadInfos")
        End Set
    End Property
End Class

Partial Public Class FilletDefinition
    Public Function [AddFaceSet](ParamArray a() As Object) As Object
        Return Nope("FilletDefinition.AddFaceSet")
    End Function
End Class

Partial Public Class FilletFeature
    Public Property [Faces](ParamArray a() As Object) As Object
        Get
            Return Nope("FilletFeature.Faces")
        End Get
        Set(v As Object)
            Nope("FilletFeature.Faces")
        End Set
    End Property
End Class

Partial Public Class FlushConstraint
    Inherits AssemblyConstraint
End Class

Partial Public Class GeometryIntent
    Public Property [PointOnSheet](ParamArray a() As Object) As Object
        Get
            Return Nope("GeometryIntent.PointOnSheet")
        End Get
        Set(v As Object)
            Nope("GeometryIntent.PointOnSheet")
        End Set
    End Property
End Class

Partial Public Class HighlightSet
End Class

Partial Public Class InterferenceResults
End Class

Partial Public Class LevelOfDetailRepresentation
End Class

Partial Public Class MaterialAsset
End Class

Partial Public Class PartComponentDefinition
    Public Property [MassProperties](ParamArray a() As Object) As Object
        Get
            Return Nope("PartComponentDefinition.MassProperties")
        End Get
        Set(v As Object)
            Nope("PartComponentDefinition.MassProperties")
        End Set
    End Property
    Public Property [RangeBox](ParamArray a() As Object) As Object
        Get
            Return Nope("PartComponentDefinition.RangeBox")
        End Get
        Set(v As Object)
            Nope("PartComponentDefinition.RangeBox")
        End Set
    End Property
    Public Property [ReferenceComponents](ParamArray a() As Object) As Object
        Get
            Return Nope("PartComponentDefinition.ReferenceComponents")
        End Get
        Set(v As Object)
            Nope("PartComponentDefinition.ReferenceComponents")
        End Set
    End Property
    Public Property [SketchBlockDefinitions](ParamArray a() As Object) As Object
        Get
            Return Nope("PartComponentDefinition.SketchBlockDefinitions")
        End Get
        Set(v As Object)
            Nope("PartComponentDefinition.SketchBlockDefinitions")
        End Set
    End Property
End Class

Partial Public Class PartDocument
End Class

Partial Public Class PartFeatures
End Class

Partial Public Class Path
    Public Property [GetFileNameWithoutExtension](ParamArray a() As Object) As Object
        Get
            Return Nope("Path.GetFileNameWithoutExtension")
        End Get
        Set(v As Object)
            Nope("Path.GetFileNameWithoutExtension")
        End Set
    End Property
End Class

Partial Public Class PlanarSketch
    Inherits Sketch
    Public Property [SketchBlocks](ParamArray a() As Object) As Object
        Get
            Return Nope("PlanarSketch.SketchBlocks")
        End Get
        Set(v As Object)
            Nope("PlanarSketch.SketchBlocks")
        End Set
    End Property
End Class

Partial Public Class PlanarSketchProxy
    Inherits PlanarSketch
End Class

Partial Public Class Profile
End Class

Partial Public Class RectangularPatternFeature
End Class

Partial Public Class RectangularPatternFeatureDefinition
End Class

Partial Public Class RepresentationsManager
End Class

Partial Public Class Sheet
    Public Property [Balloons](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.Balloons")
        End Get
        Set(v As Object)
            Nope("Sheet.Balloons")
        End Set
    End Property
    Public Property [Centerlines](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.Centerlines")
        End Get
        Set(v As Object)
            Nope("Sheet.Centerlines")
        End Set
    End Property
    Public Property [Centermarks](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.Centermarks")
        End Get
        Set(v As Object)
            Nope("Sheet.Centermarks")
        End Set
    End Property
    Public Property [CreateGeometryIntent](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.CreateGeometryIntent")
        End Get
        Set(v As Object)
            Nope("Sheet.CreateGeometryIntent")
        End Set
    End Property
    Public Property [DrawingDimensions](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.DrawingDimensions")
        End Get
        Set(v As Object)
            Nope("Sheet.DrawingDimensions")
        End Set
    End Property
    Public Property [DrawingViews](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.DrawingViews")
        End Get
        Set(v As Object)
            Nope("Sheet.DrawingViews")
        End Set
    End Property
    Public Property [PartsLists](ParamArray a() As Object) As Object
        Get
            Return Nope("Sheet.PartsLists")
        End Get
        Set(v As Object)
            Nope("Sheet.PartsLists")
        End Set
    End Property
End Class

Partial Public Class SheetMetalComponentDefinition
End Class

Partial Public Class Sketch
    Public Function [Delete](ParamArray a() As Object) As Object
        Return Nope("Sketch.Delete")
    End Function
End Class

Partial Public Class SketchBlock
    Public Property [Definition](ParamArray a() As Object) As Object
        Get
            Return Nope("SketchBlock.Definition")
        End Get
        Set(v As Object)
            Nope("SketchBlock.Definition")
        End Set
    End Property
    Public Property [Name](ParamArray a() As Object) As Object
        Get
            Return Nope("SketchBlock.Name")
        End Get
        Set(v As Object)
            Nope("SketchBlock.Name")
        End Set
    End Property
    Public Property [Position](ParamArray a() As Object) As Object
        Get
            Return Nope("SketchBlock.Position")
        End Get
        Set(v As Object)
            Nope("SketchBlock.Position")
        End Set
    End Property
End Class

Partial Public Class SketchBlockDefinition
    Public Property [CopyTo](ParamArray a() As Object) As Object
        Get
            Return Nope("SketchBlockDefinition.CopyTo")
        End Get
        Set(v As Object)
            Nope("SketchBlockDefinition.CopyTo")
        End Set
    End Property
    Public Property [DimensionConstraints](ParamArray a() As Object) As Object
        Get
            Return Nope("SketchBlockDefinition.DimensionConstraints")
        End Get
        Set(v As Object)
            Nope("SketchBlockDefinition.DimensionConstraints")
        End Set
    End Property
    Public Property [Name](ParamArray a() As Object) As Object
        Get
            Return Nope("SketchBlockDefinition.Name")
        End Get
        Set(v As Object)
            Nope("SketchBlockDefinition.Name")
        End Set
    End Property
End Class

Partial Public Class SketchCircle
    Inherits SketchEntity
End Class

Partial Public Class SketchEntitiesEnumerator
End Class

Partial Public Class SketchEntity
End Class

Partial Public Class SketchLine
    Inherits SketchEntity
End Class

Partial Public Class SketchPoint
    Inherits SketchEntity
End Class

Partial Public Class SplitFeature
    Public Property [RangeBox](ParamArray a() As Object) As Object
        Get
            Return Nope("SplitFeature.RangeBox")
        End Get
        Set(v As Object)
            Nope("SplitFeature.RangeBox")
        End Set
    End Property
End Class

Partial Public Class TwoPointDistanceDimConstraint
End Class

Partial Public Class VirtualComponentDefinition
End Class

Partial Public Class WorkAxes
End Class

Partial Public Class WorkAxis
    Public Property [Definition](ParamArray a() As Object) As Object
        Get
            Return Nope("WorkAxis.Definition")
        End Get
        Set(v As Object)
            Nope("WorkAxis.Definition")
        End Set
    End Property
End Class

Partial Public Class WorkPlanes
End Class

Partial Public Class iFeature
End Class

Partial Public Class iFeatureDefinition
End Class

Partial Public Class iFeatureEntityInput
    Inherits iFeatureInput
End Class

Partial Public Class iFeatureInput
End Class

Partial Public Class iFeatureParameterInput
    Inherits iFeatureInput
End Class

Partial Public Class iFeatureSketchPlaneInput
    Inherits iFeatureInput
End Class
