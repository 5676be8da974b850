' Stand-in for the CAD host: the enumerations (sw*_e) the add-in uses, with the members it uses.
' Where the add-in compares with a literal number, the member has that number.
Namespace SolidWorks.Interop.swconst

    ''' <summary>
    ''' Each enum here declares only some members, while the SolidWorks interop enums define many
    ''' more, so a member's absence here says nothing about the host.
    ''' </summary>
    Public Enum swSelectType_e
        swSelNOTHING = 0
        swSelEDGES = 1
        swSelFACES = 2
        swSelVERTICES = 3
        swSelSKETCHES = 9
        swSelSKETCHSEGS = 10
        swSelSKETCHPOINTS = 11
        swSelFEATURES = 20
        swSelBODYFEATURES = 22
        swSelDATUMPLANES = 4
        swSelARROWS = 79
    End Enum

    Public Enum swConstraintType_e
        swConstraintType_VERTICAL = 3
        swConstraintType_HORIZONTAL = 4
        swConstraintType_PERPENDICULAR = 5
        swConstraintType_COINCIDENT = 9
        swConstraintType_COLINEAR = 10
        swConstraintType_SAMELENGTH = 11
        swConstraintType_PARALLEL = 12
    End Enum

    Public Enum swLengthUnit_e
        swMM = 0
        swCM = 1
        swMETER = 2
        swINCHES = 3
        swFEET = 4
    End Enum

    Public Enum swParamType_e
        swParamTypeInteger = 0
        swParamTypeDouble = 1
        swParamTypeString = 2
    End Enum

    Public Enum swAdvancedHoleElementTypes_e
        swAdvancedHoleElement_Straight = 0
        swAdvancedHoleElement_Countersink = 1
    End Enum

    Public Enum swAdvancedHoleOrientation_e
        swAdvancedHoleOrientation_Normal = 0
        swAdvancedHoleOrientation_Reverse = 1
    End Enum

    Public Enum swAngleUnit_e
        swDEGREES = 0
        swRADIANS = 1
    End Enum

    Public Enum swConstrainedStatus_e
        swUnderConstrained = 2
        swFullyConstrained = 3
        swOverConstrained = 4
    End Enum

    Public Enum swDeleteSelectionOptions_e
        swDelete_Absorbed = 1
        swDelete_Children = 2
    End Enum

    Public Enum swInConfigurationOpts_e
        swThisConfiguration = 1
        swAllConfiguration = 2
    End Enum

    Public Enum swRefPlaneReferenceConstraints_e
        swRefPlaneReferenceConstraint_Coincident = 4
        swRefPlaneReferenceConstraint_Perpendicular = 2
    End Enum

    Public Enum swTriadDisplay_e
        swHideAxis = 1
        swHideComponent = 2
    End Enum

    Public Enum swUserPreferenceIntegerValue_e
        swDisplayReferenceTriad = 1
        swSystemColorsSelectedItem1 = 2
    End Enum

    Public Enum swUserPreferenceToggle_e
        swInputDimValOnCreate = 1
        swSelEnableFacePointSelectionThruTransparency = 2
    End Enum

    Public Enum swAnnotationType_e
        swNote = 6
    End Enum

    Public Enum swBlockingStates_e
        swNoBlock = 0
    End Enum

    Public Enum swBodyOperationType_e
        SWBODYADD = 15903
    End Enum

    Public Enum swBodyType_e
        swSolidBody = 0
    End Enum

    Public Enum swCoordinateSystemPart_e
        swCoordinateSystemPartXaxis = 1
    End Enum

    ''' <summary>
    ''' swDocASSEMBLY, which SolidWorks numbers 2, is not declared here, so the stub can name no
    ''' assembly document.
    ''' </summary>
    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocDRAWING = 3
    End Enum

    Public Enum swEndConditions_e
        swEndCondBlind = 0
    End Enum

    Public Enum swFeatMgr_e
        swFmFeature = 1
    End Enum

    Public Enum swFeatureError_e
        swFeatureErrorNone = 0
    End Enum

    Public Enum swManipulatorType_e
        swTriadManipulator = 1
    End Enum

    Public Enum swNameType_e
        swAttributeName = 1
    End Enum

    Public Enum swSetValue_e
        swSetValue_InThisConfiguration = 1
    End Enum

    Public Enum swSetValueInConfiguration_e
        swSetValue_InThisConfiguration = 1
    End Enum

    Public Enum swSketchSegments_e
        swSketchLINE = 0
        swSketchARC = 1
        swSketchTEXT = 4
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

    Public Enum swTriadPart_e
        swTriadPart_XY = 1
    End Enum

    Public Enum swUIStates_e
        swIsHiddenInFeatureMgr = 1
    End Enum

    Public Enum swDocSpecificHelpTopicID_e
        swNone = 0
    End Enum

End Namespace
