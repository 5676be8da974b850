Imports SolidWorks.Interop.swconst

' Written for this build: constants the code uses bare or through EnumAndConst, whose
' declarations are missing from the code.
Partial Public Module EnumAndConst
    ' Selection types, compared with SelectionMgr.GetSelectedObjectType2 and passed to
    ' SetSelectionFilter (frmChangeOrigin).
    Public Const swSelEDGES As Integer = swSelectType_e.swSelEDGES
    Public Const swSelFACES As Integer = swSelectType_e.swSelFACES
    Public Const swSelVERTICES As Integer = swSelectType_e.swSelVERTICES

    ' Old-style host constants used bare (CavityByRevolution).
    Public Const SwThisConfiguration As Integer = swInConfigurationOpts_e.swThisConfiguration
    Public Const swIsClearSketchOrRefsVisible As Integer = 2
    Public Const swSketchModifyFlipX As Integer = 1
    Public Const swSketchModifyFlipY As Integer = 2
    Public Const swSketchFeatMaterialSheet As Integer = 1
    ' getBlockFaceByName compares the face normals' components with +-1 within this.
    Public Const swActFix As Integer = 1
End Module

' The VB6 system colour constants the code still names (frmInsertCavity).
Public Module ColorConstants
    Public Const vbButtonFace As Integer = &H8000000F
End Module
