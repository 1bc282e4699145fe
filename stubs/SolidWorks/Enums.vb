' Stand-in for SolidWorks (not rebuilt): the constant enumerations (SolidWorks.Interop.swconst) that the add-ins name.
' Values are the numbers the code compares with or passes; the others are distinct.
Namespace SolidWorks.Interop.swconst

    Public Enum swAdvancedHoleElementTypes_e
        swAdvancedHoleElementType_Straight = 0
        swAdvancedHoleElementType_Countersink = 2
    End Enum

    Public Enum swAngleUnit_e
        swDEGREES = 0
        swRADIANS = 1
    End Enum

    Public Enum swAnnotationType_e
        swNote = 6
    End Enum

    Public Enum swAttributeBarType_e
        swAttributeBarNone = 0
    End Enum

    Public Enum swAttributeCreateOption_e
        swAttributeCreate_AllowUndo = 1
        swAttributeCreate_SkipInstanceValidation = 2
    End Enum

    Public Enum swBlockingStates_e
        swNoBlock = 0
        swFullBlock = 1
    End Enum

    Public Enum swBodyOperationError_e
        SWBODYOPERR_NoError = 0
    End Enum

    Public Enum swBodyOperationType_e
        SWBODYADD = 15903
    End Enum

    Public Enum swBodyType_e
        swSolidBody = 0
    End Enum

    Public Enum swConstrainedStatus_e
        swUnderConstrained = 2
        swFullyConstrained = 3
        swOverConstrained = 4
    End Enum

    Public Enum swConstraintType_e
        swConstraintType_HORIZONTAL = 4
        swConstraintType_PARALLEL = 7
        swConstraintType_PERPENDICULAR = 8
        swConstraintType_COINCIDENT = 9
    End Enum

    Public Enum swDeleteSelectionOptions_e
        swDelete_Absorbed = 1
        swDelete_Children = 2
    End Enum

    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocDRAWING = 3
    End Enum

    Public Enum swEndConditions_e
        swEndCondBlind = 0
    End Enum

    Public Enum swFeatMgrItemType_e
        swFeatMgrItemFeature = 1
    End Enum

    Public Enum swInConfigurationOpts_e
        swThisConfiguration = 1
        swAllConfiguration = 2
    End Enum

    Public Enum swLengthUnit_e
        swMM = 0
        swMETER = 2
        swINCHES = 3
    End Enum

    Public Enum swManipulatorType_e
        swTriadManipulator = 0
    End Enum

    Public Enum swNameType_e
        swFeatureName = 1
    End Enum

    Public Enum swObjectEquality
        swObjectNotSame = 0
        swObjectSame = 1
    End Enum

    Public Enum swParamType_e
        swParamTypeDouble = 0
        swParamTypeString = 1
    End Enum

    Public Enum swSelectOption_e
        swSelectOptionDefault = 0
    End Enum

    ''' <summary>
    ''' Only the selection types the add-ins name are defined here, while SolidWorks defines many
    ''' more, so a type number outside this set has no name in this stub.
    ''' </summary>
    Public Enum swSelectType_e
        swSelNOTHING = 0
        swSelEDGES = 1
        swSelFACES = 2
        swSelVERTICES = 3
        swSelDATUMPLANES = 4
        swSelDATUMAXIS = 5
        swSelSKETCHES = 9
        swSelSKETCHSEGS = 10
        swSelSKETCHPOINTS = 11
        swSelDIMENSIONS = 14
        swSelNOTES = 15
        swSelBODYFEATURES = 22
        swSelEXTSKETCHSEGS = 24
    End Enum

    Public Enum swSetValueInConfiguration_e
        swSetValue_InThisConfiguration = 1
        swSetValue_InThisConfigurationOnly = 4
    End Enum

    ' The code compares a relation's type with this constant as well as with swConstraintType_e,
    ' so COINCIDENT has the same number in both.
    Public Enum swSketchRelations_e
        swSketchRel_COINCIDENT = 9
    End Enum

    Public Enum swTempBodySelectOptions_e
        swTempBodySelectOptionNone = 0
    End Enum

    Public Enum swTextAlignmentVertical_e
        swTextAlignmentMiddle = 1
    End Enum

    Public Enum swTextJustification_e
        swTextJustificationLeft = 1
    End Enum

    Public Enum swTransparencyOption_e
        swUseBodyTransparency = 0
    End Enum

    ' Flags: 1016 (hide the plane parts) and 1017 (also the centre) are passed as numbers.
    Public Enum swTriadManipulatorElementType_e
        swManipElementTriadCenter = 1
        swManipElementTriadPlane = 8
        swManipElementTriadPlaneNormal = 16
        swManipElementTriadPlaneHouse = 32
        swManipElementTriadPlaneXArrow = 64
        swManipElementTriadPlaneYArrow = 128
    End Enum

    Public Enum swUIStates_e
        swIsHiddenInFeatureMgr = 1
        swIsHidden = 2
    End Enum

    Public Enum swUserPreferenceIntegerValue_e
        swFeatureTriadInFeatureDrg = 1017
    End Enum

    Public Enum swUserPreferenceToggle_e
        swAutoRecover = 501
        swInputDimValOnCreate = 502
        swSelectionThroughTransparent = 503
        swSelectPartLevelEntitiesThroughTransparent = 504
        swShowSketchOnReconstruct = 505
        swSketchAutomaticRelations = 506
        swSketchInference = 507
    End Enum

    Public Enum swWindowState_e
        swWindowNormal = 0
        swWindowMinimized = 1
        swWindowMaximized = 2
    End Enum

End Namespace
