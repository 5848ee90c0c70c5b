' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): declarations of the
' types and members the add-in names that the stand-in does not do yet. Each throws
' NotImplementedException until a command needs it and it is given real behaviour elsewhere.

Friend Module Missing
    Function Nope(name As String) As Object
        Throw New NotImplementedException(name)
    End Function
End Module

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
End Class

Partial Public Class Centerline
End Class

Partial Public Class Centermark
End Class

Partial Public Class ColorAssetValue
End Class

Partial Public Class CommandManager
End Class

Partial Public Class ComponentDefinition
End Class

Partial Public Class ComponentOccurrence
End Class

Partial Public Class DerivedPartComponent
End Class

Partial Public Class DerivedPartDefinition
End Class

Partial Public Class DerivedPartEntity
End Class

Partial Public Class Document
End Class

Partial Public Class DrawingCurve
End Class

Partial Public Class DrawingCurvesEnumerator
    Inherits InvList(Of DrawingCurve)
End Class

Partial Public Class DrawingDimension
End Class

Partial Public Class DrawingDocument
End Class

Partial Public Class DrawingViews
    ''' <summary>
    ''' Inventor's AddBaseView places a view of a model on the sheet and returns it. This one takes
    ''' any number and kind of arguments, checks none of them, and throws before using them.
    ''' </summary>
    Public Function [AddBaseView](ParamArray a() As Object) As Object
        Return Nope("DrawingViews.AddBaseView")
    End Function
End Class

Partial Public Class DrawingView
End Class

Partial Public Class ExtrudeDefinition
End Class

Partial Public Class ExtrudeFeature
End Class

Partial Public Class Face
    ''' <summary>
    ''' This property and the others declared like it below take any index arguments and have a
    ''' setter, so every read or write compiles. In this stub both directions throw instead of doing
    ''' what Inventor does.
    ''' </summary>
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
End Class

Partial Public Class PartDocument
End Class

Partial Public Class PartFeatures
End Class

Partial Public Class Path
End Class

Partial Public Class PlanarSketch
    Inherits Sketch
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
End Class

Partial Public Class Sheets
End Class

Partial Public Class Sketch
End Class

Partial Public Class SketchBlock
End Class

Partial Public Class SketchBlockDefinition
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
