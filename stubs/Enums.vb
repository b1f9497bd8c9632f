' Stand-in for the CAD program's API constants (the host stand-in). Where src/ compares with a
' literal, that literal is the value; the other values are the stand-in's own.
Namespace SolidWorks.Interop.swconst

    Public Enum swDocumentTypes_e
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
    End Enum

    Public Enum swSelectType_e
        swSelEDGES = 1
        swSelFACES = 2
        swSelVERTICES = 3
        swSelSHEETS = 4
        swSelDIMENSIONS = 14
        swSelDRAWINGVIEWS = 21
        swSelCOMPONENTS = 22
        swSelBOMFEATURES = 23
        swSelANNOTATIONTABLES = 24
    End Enum

    Public Enum swConfigurationOptions2_e
        swConfigOption_DontActivate = 1
    End Enum

    Public Enum swEndConditions_e
        swEndCondThroughAll = 1
        swEndCondBlind = 0
    End Enum

    Public Enum swFeatureNameID_e
        swFmBoundingBox = 1
    End Enum

    Public Enum swFeatureSuppressionAction_e
        swSuppressFeature = 0
        swUnSuppressFeature = 1
    End Enum

    Public Enum swInConfigurationOpts_e
        swThisConfiguration = 1
    End Enum

    Public Enum swMoveFreezeBarTo_e
        swMoveFreezeBarToFeature = 3
    End Enum

    Public Enum swMoveRollbackBarTo_e
        swMoveRollbackBarToEnd = 1
    End Enum

    Public Enum swOpenDocOptions_e
        swOpenDocOptions_Silent = 1
    End Enum

    Public Enum swSaveAsOptions_e
        swSaveAsOptions_Silent = 1
    End Enum

    Public Enum swSelectOption_e
        swSelectOptionDefault = 0
    End Enum

    Public Enum swTableAnnotationType_e
        swTableAnnotation_BillOfMaterials = 2
    End Enum

    Public Enum swUserPreferenceOption_e
        swDetailingNoOptionSpecified = 0
    End Enum

    Public Enum swViewDisplayMode_e
        swViewDisplayMode_HiddenLinesRemoved = 3
    End Enum

End Namespace
