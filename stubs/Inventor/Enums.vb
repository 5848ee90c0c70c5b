' Stand-in for Autodesk Inventor (a CAD host program that cannot run here): the enumerations the
' add-in names, with the members it uses.

Public Enum AssetTypeEnum
    kAssetTypeAppearance = 1
End Enum

Public Enum BOMStructureEnum
    kBulkBOMStructure = 1
    kDefaultBOMStructure = 2
    kInseparableBOMStructure = 3
    kNormalBOMStructure = 4
    kPhantomBOMStructure = 5
    kPurchasedBOMStructure = 6
    kReferenceBOMStructure = 7
End Enum

Public Enum ButtonDisplayEnum
    kDisplayTextInLearningMode = 1
End Enum

Public Enum CommandTypesEnum
    kQueryOnlyCmdType = 1
    kShapeEditCmdType = 2
    kUpdateWithReferencesCmdType = 3
End Enum

Public Enum CurveTypeEnum
    kCircleCurve = 1
    kLineCurve = 2
    kLineSegmentCurve = 3
End Enum

Public Enum DerivedComponentOptionEnum
    kDerivedIndividualDefined = 1
End Enum

Public Enum DerivedComponentStyleEnum
    kDeriveAsMultipleBodies = 1
End Enum

Public Enum DimensionOrientationEnum
    kAlignedDim = 1
    kHorizontalDim = 2
    kVerticalDim = 3
End Enum

Public Enum DimensionTypeEnum
    kAlignedDimensionType = 1
    kHorizontalDimensionType = 2
    kVerticalDimensionType = 3
End Enum

Public Enum DocumentTypeEnum
    kAssemblyDocumentObject = 12291
    kDrawingDocumentObject = 12292
    kPartDocumentObject = 12290
    kUnknownDocumentObject = 12289
End Enum

Public Enum DraftingStandardEnum
    kDefault_DraftingStandard = 1
End Enum

Public Enum DrawingViewStyleEnum
    kHiddenLineRemovedDrawingViewStyle = 1
End Enum

Public Enum EventTimingEnum
    kBefore = 1
End Enum

Public Enum GeneralDimensionTypeEnum
    kTrueGeneralDimension = 1
    kProjectedGeneralDimension = 2
End Enum

Public Enum HealthStatusEnum
    kUpToDateHealth = 100
    kInconsistentHealth = 1
End Enum

Public Enum HorizontalTextAlignmentEnum
    kAlignTextRight = 1
End Enum

Public Enum InferredTypeEnum
    kNoInference = 1
    kPointInferredType = 2
End Enum

Public Enum ObjectTypeEnum
    kAssemblyComponentDefinitionObject = 1
    kComponentOccurrenceObject = 2
    kComponentOccurrenceProxyObject = 3
    kDiameterGeneralDimensionObject = 23
    kEdgeObject = 4
    kEdgeProxyObject = 5
    kFaceObject = 6
    kFaceProxyObject = 7
    kLineGraphicsObject = 8
    kLinearGeneralDimensionObject = 9
    kOrdinateDimensionObject = 10
    kPartComponentDefinitionObject = 11
    kSheetMetalComponentDefinitionObject = 12
    kSurfaceBodyObject = 13
    kSurfaceBodyProxyObject = 14
    kVertexObject = 15
    kVertexProxyObject = 16
    kWorkAxisObject = 17
    kWorkAxisProxyObject = 18
    kWorkPlaneObject = 19
    kWorkPlaneProxyObject = 20
    kWorkPointObject = 21
    kWorkPointProxyObject = 22
End Enum

Public Enum ParameterTypeEnum
    kModelParameter = 1
    kReferenceParameter = 2
    kUserParameter = 3
End Enum

Public Enum PartFeatureExtentDirectionEnum
    kNegativeExtentDirection = 1
    kSymmetricExtentDirection = 2
End Enum

Public Enum PartFeatureOperationEnum
    kCutOperation = 1
    kJoinOperation = 2
End Enum

Public Enum PatternSpacingTypeEnum
    kDefault = 1
End Enum

Public Enum SelectionDeviceEnum
    kGraphicsWindowSelection = 1
End Enum

Public Enum SelectionFilterEnum
    kAllEntitiesFilter = 1
    kPartEdgeLinearFilter = 2
    kPartFacePlanarFilter = 3
    kSketchCurveLinearFilter = 4
End Enum

Public Enum SurfaceTypeEnum
    kCylinderSurface = 1
    kPlaneSurface = 2
End Enum

Public Enum SystemOfMeasureEnum
    kDefaultSystemOfMeasure = 1
End Enum

''' <summary>
''' Numbered from 1 in this stub, as are most enums here; Inventor gives its members larger codes
''' (its kCentimeterLengthUnits is not 2), so a raw number saved by one side names another member,
''' or none, on the other.
''' </summary>
Public Enum UnitsTypeEnum
    kBooleanUnits = 1
    kCentimeterLengthUnits = 2
    kDegreeAngleUnits = 3
    kMillimeterLengthUnits = 4
    kTextUnits = 5
    kUnitlessUnits = 6
End Enum

Public Enum ValueTypeEnum
    kStringType = 1
End Enum

Public Enum VerticalTextAlignmentEnum
    kAlignTextLower = 1
End Enum

Public Enum ViewOrientationTypeEnum
    kFrontViewOrientation = 1
End Enum

Public Enum HandlingCodeEnum
    kEventNotHandled = 1
    kEventHandled = 2
    kEventCanceled = 3
End Enum
