Namespace GarririxSM
    ''' <summary>
    ''' The open tool forms, one of each kind; the button handlers close the previous one before
    ''' they show a new one.
    ''' </summary>
    Public Module FormVariables
        Public frmEditTpParam As frmEditTP
        Public frmPlaceMX As PlaceMX
        Public frmPlaceTP As PlaceTP
        Public frmPlaceHole As PlaceHole
        Public frmPlaceHoleGD As frmPlaceHoleGD
        Public frmPlaceBreakTP As PlaceBreak
        Public frmPlaceSupport As PlaceSupport
        Public frmRenameFile As RenameTpFile
        Public frmALLPara As AutoDesign
    End Module
End Namespace
