' Holds shared state and geometry and data helpers used when cavities are inserted into a
' SolidWorks part, linked to one another, or gathered by footprint. The geometry helpers build a
' cylinder-plus-cone solid for a bottom port, test whether two axes are parallel, and split the
' planar distance between two points into depth and offset. UpdateConnectingCavities reads the
' module-level Cavity1/Cavity2 fields, which callers fill first, and writes deeper circle depths
' and port net names back into those two features. The PopulateFP routines read each candidate
' feature (or a group's faces) through CavityData.PrepareCavityForRead. A record is copied into a
' new CCavityStructure only when its FootPrintID matches the footprint being gathered.
' UnqualifyPath and ShowCoordinateSystemAtPoint are small standalone utilities.
#Region "Imports"
Imports VESTDRC980.CommonFunctions
Imports VESTDRC980.EnumAndConst
Imports VESTCavityStructure980
Imports VESTDrc980.modifiedFunctions
Imports VESTDrc980
Imports VESTCavityBrowser980
Imports VESTManifold980
Imports VESTCavityGraphics980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.classes
Imports System.Math
Imports VESTDrc980.ProcessFile
#End Region
Module mdlInsertCavity

#Region "Public Variables"
    Public oFaceToInsert As Face2
    Public oPointToInsert As MathPoint
    Public XDrillIndex As Integer
    Public FootPrintRotation As Double = 0
    ''' <summary>
    ''' Cavity1toUpdate through Cavity2PortNum are the inputs of UpdateConnectingCavities: a Nothing
    ''' feature skips that cavity, and an empty net name skips the port rename. The depth fields are
    ''' increased in place for sun cavities, so a second call without resetting them adds the offset
    ''' again.
    ''' </summary>
    Public Cavity1toUpdate As Feature
    Public Cavity2ToUpdate As Feature
    Public Cavity1Depth As Double
    Public Cavity2Depth As Double
    Public Cavity1NetName As String
    Public Cavity2NetName As String
    Public Cavity1PortNum As Short
    Public Cavity2PortNum As Short
    Public NewCavityDepth As Double = 0
    Public NewCavityDia As String = ""
    Public NewCavityNetname As String = ""
    Public objMDToolsBrowser As CavityBrowser
    Public IsMDToolsLite As Boolean = False
#End Region

#Region "Private Variables"
    Friend BottomPortFlowForChangeFace As Double
    Friend BottomPortTypeForChangeface As String
#End Region

    ''' <summary>
    ''' Builds a bottom-port solid: a cylinder of diameter dia and length depth1 from strpt along
    ''' oAxis, capped by a cone of height depth2 that narrows to a point. The two are united into
    ''' one body when possible; otherwise whichever piece was created is returned.
    ''' </summary>
    Public Function CreateBodyForBottomPort(ByRef oModeler As Modeler, ByRef strpt As MathPoint _
                                     , ByVal dia As Double, ByVal depth1 As Double, ByVal depth2 As Double _
                                     , ByRef oAxis As MathVector) As Body2

        ' Laid out as CreateBodyFromCyl expects: base centre x,y,z, axis x,y,z, radius, length.
        Dim Param_PortBody(7) As Double
        ' Laid out as CreateBodyFromCone expects: base centre x,y,z, axis x,y,z, base radius, top
        ' radius, height, which needs nine slots.
        Dim Param_BottomPort(8) As Double
        Dim portbody As Body2
        Dim bottomPortBody As Body2
        Dim portBodyArray As Object
        Dim intError As Integer
#Region "Cylinder Data"

        Param_PortBody(0) = strpt.ArrayData(0)
        Param_PortBody(1) = strpt.ArrayData(1)
        Param_PortBody(2) = strpt.ArrayData(2)

        Param_PortBody(3) = oAxis.ArrayData(0)
        Param_PortBody(4) = oAxis.ArrayData(1)
        Param_PortBody(5) = oAxis.ArrayData(2)

        Param_PortBody(6) = dia / 2
        Param_PortBody(7) = depth1

#End Region

        portbody = oModeler.CreateBodyFromCyl(Param_PortBody)

#Region "Cone Data"

        ' The cone base is placed at the cylinder's far end by stepping depth1 along the axis,
        ' which only lines up when oAxis has unit length. For example, strpt (0,0,0), axis (0,0,1)
        ' and depth1 0.02 put the base at (0,0,0.02).
        Param_BottomPort(0) = strpt.ArrayData(0) + (depth1 * oAxis.ArrayData(0))
        Param_BottomPort(1) = strpt.ArrayData(1) + (depth1 * oAxis.ArrayData(1))
        Param_BottomPort(2) = strpt.ArrayData(2) + (depth1 * oAxis.ArrayData(2))

        Param_BottomPort(3) = oAxis.ArrayData(0)
        Param_BottomPort(4) = oAxis.ArrayData(1)
        Param_BottomPort(5) = oAxis.ArrayData(2)

        Param_BottomPort(6) = dia / 2
        ' A top radius of 0 gives a pointed tip, depth2 beyond the cylinder end. With dia 0.01 the
        ' cone starts at radius 0.005, matching the cylinder wall.
        Param_BottomPort(7) = 0
        Param_BottomPort(8) = depth2

#End Region

        bottomPortBody = oModeler.CreateBodyFromCone(Param_BottomPort)

        ' The union is tried only when both bodies exist; VB's And evaluates both tests either
        ' way.
        If Not bottomPortBody Is Nothing And Not portbody Is Nothing Then
            portBodyArray = portbody.Operations2(swBodyOperationType_e.SWBODYADD, bottomPortBody, intError)

            ' Operations2 returns an array of result bodies and the last one is taken. When the
            ' add yields nothing, the cone alone is returned and the cylinder is dropped.
            If Not IsNothing(portBodyArray) Then
                CreateBodyForBottomPort = portBodyArray(UBound(portBodyArray))
            Else
                CreateBodyForBottomPort = bottomPortBody
            End If
        Else
            ' If either creation failed, the body that does exist is returned, or Nothing when
            ' both failed.
            If Not portbody Is Nothing Then
                CreateBodyForBottomPort = portbody
            Else
                CreateBodyForBottomPort = bottomPortBody
            End If
        End If
        portbody = Nothing
        bottomPortBody = Nothing

    End Function

    ''' <summary>
    ''' Axes count as parallel when their normalised components match or are exact negatives within
    ''' MOrificePlug.IsTendsToZero, so opposite directions also return True. Because the parameters
    ''' are ByRef, the caller's vectors are replaced by their normalised forms; either vector being
    ''' Nothing gives False.
    ''' </summary>
    Public Function AreCavitiesParallel(ByRef oCav1Axis As MathVector, ByRef oCav2Axis As MathVector) As Boolean
        AreCavitiesParallel = False
        If Not oCav1Axis Is Nothing And Not oCav2Axis Is Nothing Then
            oCav1Axis = oCav1Axis.Normalise
            oCav2Axis = oCav2Axis.Normalise

            ' Example: (0,0,2) and (0,0,-1) normalise to (0,0,1) and (0,0,-1). The difference test
            ' fails on z, but each component sum is zero, so the result is True.
            If (MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(0) - oCav2Axis.ArrayData(0)) And _
                MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(1) - oCav2Axis.ArrayData(1)) And _
                MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(2) - oCav2Axis.ArrayData(2))) Or _
                (MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(0) + oCav2Axis.ArrayData(0)) And _
                MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(1) + oCav2Axis.ArrayData(1)) And _
                MOrificePlug.IsTendsToZero(oCav1Axis.ArrayData(2) + oCav2Axis.ArrayData(2))) Then
                AreCavitiesParallel = True
            Else
                AreCavitiesParallel = False
            End If

        End If
    End Function

    ''' <summary>
    ''' Works only in the XY plane and ignores Z. Hyp is the planar distance P1→P2, Dep is that
    ''' vector projected onto AxisP1's X and Y components, and Of_Renamed is the remaining
    ''' perpendicular distance. Both results return through ByRef parameters.
    ''' </summary>
    Public Sub CalCulateOffSetAndDepth(ByRef P1 As MathPoint, ByRef P2 As MathPoint, _
                                       ByRef AxisP1 As MathVector, ByRef Dep As Double, ByRef Of_Renamed As Double)
        Dim Hyp, Xdiff, Ydiff As Double

        Xdiff = Abs(P2.ArrayData(0) - P1.ArrayData(0))
        Ydiff = Abs(P2.ArrayData(1) - P1.ArrayData(1))

        Hyp = Sqrt(Xdiff ^ 2 + Ydiff ^ 2)
        ' Dep uses the raw, signed differences rather than Xdiff/Ydiff, so it is negative when P2
        ' lies behind P1 along the axis.
        Dep = AxisP1.ArrayData(0) * (P2.ArrayData(0) - P1.ArrayData(0)) + AxisP1.ArrayData(1) * (P2.ArrayData(1) - P1.ArrayData(1))
        ' Abs keeps the root real when Dep slightly exceeds Hyp through rounding or a non-unit
        ' axis. Example: P1 (0,0), P2 (3,4), axis (1,0,0) give Hyp 5, Dep 3 and offset 4.
        Of_Renamed = Sqrt(Abs(Hyp ^ 2 - Dep ^ 2))
    End Sub

    ''' <summary>
    ''' Pushes the module-level required depths and net names into up to two connected cavity
    ''' features. Each cavity is read with CavityData, its required depth is adjusted for sun
    ''' cavities, shallow circle depths are extended by type, and a port net name is set if one was
    ''' supplied.
    ''' </summary>
    Public Sub UpdateConnectingCavities(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, ByVal LengthUnit As swLengthUnit_e)
        Dim CavData1 As CavityData
        Dim CavData2 As CavityData
        Dim PrevDepth As Double
        Dim Coord As Double
        Dim ix As Short
        Dim ConverionFactor As Double

        ' Only inch and millimetre units set a factor; any other unit leaves it at 0.
        If LengthUnit = swLengthUnit_e.swINCHES Then
            ConverionFactor = 2.54
        ElseIf LengthUnit = swLengthUnit_e.swMM Then
            ConverionFactor = 0.1
        End If

        ' From here any failing call, such as a bad CDbl on a depth string or a failed write, is
        ' skipped silently. The error is cleared at the end, so the caller never sees it.
        On Error Resume Next
        If Not Cavity1toUpdate Is Nothing Then
            CavData1 = New CavityData(swApp, Cavity1toUpdate, partDoc, LengthUnit)

            If CavData1.PrepareCavityForRead Then

                ' For a sun cavity, OffsetDistance is divided by the factor, rounded to four
                ' decimals and added to the required depth. With millimetres, an offset of 0.35
                ' adds 3.5.
                If (CavData1.IsSunCavity) Then
                    Coord = (CavData1.OffsetDistance / ConverionFactor) 'convert in  cm
                    Cavity1Depth = Cavity1Depth + Math.Round(Coord, 4)
                    Coord = 0
                End If

                If UCaseN(CavData1.CavityType) = "CV" Or UCaseN(CavData1.CavityType) = "PORT" Then

                    ' Scans circles 11 down to 1 for the last one with a depth, then adds circle
                    ' 0's depth. Example: circle 0 "2" and circle 5 "3" as the last filled one
                    ' give PrevDepth 5.
                    For ix = 11 To 1 Step -1
                        If Not CavData1.GetCircleDepth(ix) = "" Then
                            PrevDepth = CDbl(CavData1.GetCircleDepth(ix)) + CDbl(CavData1.GetCircleDepth(0))
                            Exit For
                        End If
                    Next

                    ' Circle 12 is extended only when the stack is shallower than required, circle
                    ' 12 is non-empty, and its value is below the target; depths are never
                    ' reduced. Continuing the example, Cavity1Depth 6 with circle 12 at "4" sets
                    ' circle 12 to 6.
                    If PrevDepth < Cavity1Depth Then
                        If (MOrificePlug.evaluateCircleDia(CavData1.Circle12Depth)) < Cavity1Depth And (CavData1.Circle12Depth <> "") Then
                            CavData1.Circle12Depth = Cavity1Depth

                        End If
                    End If
                ElseIf UCaseN(CavData1.CavityType) = "DH" Then
                    ' For DH cavities, circle 0 is deepened when it is short and circle 12
                    ' evaluates to 0. Otherwise circle 12 is deepened when it is short.
                    If MOrificePlug.evaluateCircleDia(CavData1.Circle0Depth) < Cavity1Depth And MOrificePlug.evaluateCircleDia(CavData1.Circle12Depth) = 0 Then
                        CavData1.Circle0Depth = Cavity1Depth
                    ElseIf MOrificePlug.evaluateCircleDia(CavData1.Circle12Depth) < Cavity1Depth Then
                        CavData1.Circle12Depth = Cavity1Depth
                    End If
                End If

                ' Cavity1PortNum selects which port receives the net name.
                If Cavity1NetName <> "" Then
                    CavData1.SetPortNetName(Cavity1PortNum, Cavity1NetName)
                End If
            End If
        End If


        ' The second cavity goes through the same steps using the Cavity2 fields.
        If Not Cavity2ToUpdate Is Nothing Then
            CavData2 = New CavityData(swApp, Cavity2ToUpdate, partDoc, LengthUnit)
            If CavData2.PrepareCavityForRead Then


                If (CavData2.IsSunCavity) Then
                    Coord = (CavData2.OffsetDistance / ConverionFactor) 'convert in cm 
                    Cavity2Depth = Cavity2Depth + Math.Round(Coord, 4)
                    Coord = 0
                End If


                If UCaseN(CavData2.CavityType) = "CV" Or UCaseN(CavData2.CavityType) = "PORT" Then

                    For ix = 11 To 1 Step -1
                        If CavData2.GetCircleDepth(ix) <> "" Then
                            PrevDepth = CDbl(CavData2.GetCircleDepth(ix)) + CDbl(CavData2.GetCircleDepth(0))
                            Exit For
                        End If
                    Next

                    If PrevDepth < Cavity2Depth Then
                        If (MOrificePlug.evaluateCircleDia(CavData2.Circle12Depth)) < Cavity2Depth And (CavData2.Circle12Depth <> "") Then
                            CavData2.Circle12Depth = Cavity2Depth

                        End If
                    End If
                ElseIf UCaseN(CavData2.CavityType) = "DH" Then
                    If MOrificePlug.evaluateCircleDia(CavData2.Circle0Depth) < Cavity2Depth And MOrificePlug.evaluateCircleDia(CavData2.Circle12Depth) = 0 Then
                        CavData2.Circle0Depth = Cavity2Depth
                    ElseIf MOrificePlug.evaluateCircleDia(CavData2.Circle12Depth) < Cavity2Depth Then
                        CavData2.Circle12Depth = Cavity2Depth
                    End If
                End If

                If Cavity2NetName <> "" Then
                    CavData2.SetPortNetName(Cavity2PortNum, Cavity2NetName)
                End If
            End If

        End If

        If Err.Number <> 0 Then Err.Clear()
        CavData1 = Nothing
        CavData2 = Nothing
    End Sub

    ''' <summary>
    ''' Copies a CavityData's values into a CCavityStructure. This covers diameter, depth and angle
    ''' for circles 0–12, net name, depth and diameter for ports 1–6, and the type and flag fields.
    ''' bFpData chooses footprint dimensions over the LS depth and circle number.
    ''' </summary>
    Public Sub CopyCircleDataInStructure(ByRef oCavData As CavityData, ByRef oCavityStruct As CCavityStructure, Optional ByRef bFpData As Boolean = False)
        Dim FPEnvAngSketch As Sketch

        Dim ix As Short

        For ix = 0 To 12
            oCavityStruct.SetCircleDia(ix, oCavData.GetCircleDia(ix))
            oCavityStruct.SetCircleDepth(ix, oCavData.GetCircleDepth(ix))
            oCavityStruct.SetCircleAngle(ix, oCavData.GetCircleAngle(ix))
        Next ix

        oCavityStruct.CavityType = oCavData.CavityType

        ix = 0
        For ix = 1 To 6
            oCavityStruct.SetPortNetName(ix, oCavData.GetPortNetName(ix))
            oCavityStruct.SetPortDepth(ix, oCavData.GetPortDepth(ix))
            oCavityStruct.SetPortDiameter(ix, oCavData.GetPortDiameter(ix))
        Next

        oCavityStruct.IsFootPrint = oCavData.IsFootPrint
        oCavityStruct.IsSunCavity = oCavData.IsSunCavity
        oCavityStruct.MaxCircle12Dia = oCavData.MaxCircle12Dia
        oCavityStruct.Free3 = oCavData.Free3
        oCavityStruct.NumberofPorts = oCavData.NumberOfPorts
        ' FPEnvelopeAngle holds a dimension name. When it is set and the offset sketch is found,
        ' that dimension's value in the active configuration becomes the structure's angle; if
        ' not, the structure's angle is left as it was.
        If oCavData.FPEnvelopeAngle <> "" Then
            If oCavData.GetCavityOffsetSketch(FPEnvAngSketch) Then
                Dim oUtil As New Utility
                ' The sketch is used through its Feature interface so that Parameter can look the
                ' dimension up by name.
                Dim feat As Feature = FPEnvAngSketch
                Dim dim3 As Dimension
                dim3 = feat.Parameter(oCavData.FPEnvelopeAngle)
                ' GetSystemValue3 returns one value per requested configuration; element 0 is the
                ' active configuration, passed to GetValueFromInternalUnitAngle with a radians
                ' unit.
                Dim varAngleValue As Object = dim3.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")
                oCavityStruct.FPEnvelopeAngle = oUtil.GetValueFromInternalUnitAngle(varAngleValue(0), swAngleUnit_e.swRADIANS)

                If Not feat Is Nothing Then
                    feat = Nothing
                End If

                dim3 = Nothing
                oUtil = Nothing
            End If
            FPEnvAngSketch = Nothing
        End If

        If bFpData Then
            oCavityStruct.CavityXDim = oCavData.CavityXDim
            oCavityStruct.CavityYDim = oCavData.CavityYDim
            oCavityStruct.EnvelopDimensions = oCavData.EnvelopDimensions
        Else
            oCavityStruct.LSDepth = oCavData.LSDepth
            ' LSCircleNumber is copied only when non-empty, so a value already in the structure
            ' survives.
            If Not oCavData.LSCircleNumber = "" Then
                oCavityStruct.LSCircleNumber = oCavData.LSCircleNumber
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects records for every cavity belonging to footprint StrID by walking the top-level
    ''' feature list twice, excluding the footprint's own record (CavityID equal to StrID). Matches
    ''' are appended to oCavityStructColl without clearing it first.
    ''' </summary>
    Public Sub PopulateFPData(ByRef swApp As SldWorks, ByRef partDoc As ModelDoc2, ByRef StrID As String, _
                           ByRef oCavityStructColl As CCavityStructs, ByVal LengthUnit As swLengthUnit_e, Optional ByVal RetainID As Boolean = False)
        Dim ofeature As Feature
        Dim firstsubfeat As Feature
        Dim CavData As CavityData
        Dim oCavStruct As CCavityStructure

        ofeature = partDoc.FirstFeature
        'Check feature revcut,embosstext,helix, variable pitch helix is under revcut feature.... 
        Do While (Not (ofeature Is Nothing))
            ' The first pass reads only RevCut features whose first subfeature is a ProfileFeature
            ' and whose second is an Attribute. Other features are skipped without building a
            ' CavityData.
            If ofeature.GetTypeName = "RevCut" Then
                firstsubfeat = ofeature.GetFirstSubFeature
                If Not firstsubfeat Is Nothing Then
                    If firstsubfeat.GetTypeName = "ProfileFeature" Then
                        firstsubfeat = firstsubfeat.GetNextSubFeature
                        If Not firstsubfeat Is Nothing Then
                            If firstsubfeat.GetTypeName = "Attribute" Then
                                CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)
                                If CavData.PrepareCavityForRead Then
                                    If CavData.FootPrintID = StrID And CavData.CavityID <> StrID Then
                                        oCavStruct = New CCavityStructure
                                        CopyDataInStructureFromCavity(CavData, oCavStruct, True, True)
                                        ' RetainID overwrites whatever ID
                                        ' CopyDataInStructureFromCavity set with the feature's own
                                        ' cavity ID; this applies only in the first pass.
                                        If RetainID Then
                                            oCavStruct.CavityID = CavData.CavityID
                                        End If
                                        oCavityStructColl.Add(oCavStruct, "")
                                        oCavStruct = Nothing
                                    End If
                                End If
                                CavData = Nothing
                            End If
                        End If
                    End If
                End If
            End If
            firstsubfeat = Nothing
            ofeature = ofeature.GetNextFeature
        Loop

        'Added for embossText.It is created as base body.
        firstsubfeat = partDoc.FirstFeature
        ' The second pass reads every top-level BaseBody feature with the same footprint filter,
        ' but without RetainID.
        Do While Not firstsubfeat Is Nothing
            If (firstsubfeat.GetTypeName = "BaseBody") Then
                CavData = New CavityData(swApp, firstsubfeat, partDoc, LengthUnit)

                If CavData.PrepareCavityForRead Then
                    If CavData.FootPrintID = StrID And CavData.CavityID <> StrID Then
                        oCavStruct = New CCavityStructure
                        CopyDataInStructureFromCavity(CavData, oCavStruct, True, True)
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                CavData = Nothing
            End If
            firstsubfeat = firstsubfeat.GetNextFeature
        Loop

        CavData = Nothing
        oCavStruct = Nothing
        ofeature = Nothing
        firstsubfeat = Nothing
    End Sub

    ''' <summary>
    ''' Replaces the caller's collection with a new one and fills it from
    ''' oCavity.GetAllCavitiesOfFootprint rather than from the feature tree. A BHGroup feature is
    ''' read either as one feature or, when its unique faces are returned, face by face through the
    ''' face-based CavityData constructor.
    ''' </summary>
    Public Sub PopulateFPDataNew(ByVal swApp As SldWorks, ByVal partDoc As ModelDoc2, ByVal oCavity As CavityData, _
                           ByRef oCavityStructColl As CCavityStructs, ByVal LengthUnit As swLengthUnit_e, Optional ByVal IncludeParent As Boolean = True, Optional ByVal IsChangeGuid As Boolean = False)
        Dim ofeature As Feature
        Dim CavData As CavityData
        Dim oCavStruct As CCavityStructure
        Dim StrID As String

        oCavityStructColl = Nothing
        oCavityStructColl = New CCavityStructs

        StrID = oCavity.FootPrintID

        Dim oCavColl As Collection
        Dim MotherCavColl As Collection
        Dim CavityFace As Face2

        oCavColl = New Collection
        oCavity.GetAllCavitiesOfFootprint(oCavColl)

        For Each ofeature In oCavColl
            ' Contains is case-sensitive, so only names holding exactly "BHGroup" take the group
            ' path. A Nothing result from GetUniqueCavitiesFaceFromGroupBHFeature falls back to
            ' reading the group feature itself.
            If ofeature.Name.Contains("BHGroup") Then
                MotherCavColl = New Collection
                MotherCavColl = GetUniqueCavitiesFaceFromGroupBHFeature(swApp, ofeature)
                If MotherCavColl Is Nothing Then
                    CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)

                    If CavData.PrepareCavityForRead Then
                        ' A record must share the footprint ID; the footprint's own record is
                        ' admitted only when IncludeParent is True (the default). With
                        ' IncludeParent False, a feature whose CavityID equals StrID is skipped.
                        If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                            oCavStruct = New CCavityStructure
                            CavData.CopyDataInStructure(oCavStruct, True)
                            ' IsChangeGuid gives each copy a fresh GUID. FootPrintID is then
                            ' forced to StrID, and Free7 holds IsActiveCavity as "True" or
                            ' "False".
                            If IsChangeGuid Then
                                oCavStruct.CavityID = EnumAndConst.GetGUID
                            End If

                            oCavStruct.FootPrintID = StrID
                            oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                            oCavityStructColl.Add(oCavStruct, "")
                            oCavStruct = Nothing
                        End If
                    End If
                Else
                    For Each CavityFace In MotherCavColl
                        CavData = New CavityData(CavityFace, swApp, LengthUnit, partDoc)

                        If CavData.PrepareCavityForRead Then
                            If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                                oCavStruct = New CCavityStructure
                                CavData.CopyDataInStructure(oCavStruct, True)
                                If IsChangeGuid Then
                                    oCavStruct.CavityID = EnumAndConst.GetGUID
                                End If

                                oCavStruct.FootPrintID = StrID
                                oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                                oCavityStructColl.Add(oCavStruct, "")
                                oCavStruct = Nothing
                            End If
                        End If

                        CavData = Nothing
                    Next
                End If
            Else
                CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)

                If CavData.PrepareCavityForRead Then
                    If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                        oCavStruct = New CCavityStructure
                        CavData.CopyDataInStructure(oCavStruct, True)
                        If IsChangeGuid Then
                            oCavStruct.CavityID = EnumAndConst.GetGUID
                        End If

                        oCavStruct.FootPrintID = StrID
                        oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                CavData = Nothing
            End If
        Next ofeature

        CavData = Nothing
        oCavStruct = Nothing
        ofeature = Nothing
    End Sub

    ''' <summary>
    ''' Gathers the same records as PopulateFPDataNew. It also adds every listed feature suppressed
    ''' in the active configuration to oSupprresedFeatColl, which must therefore be a collection and
    ''' not Nothing. Suppressed features are still read and copied.
    ''' </summary>
    Public Sub PopulateFPDataNewV2(ByVal swApp As SldWorks, ByVal partDoc As ModelDoc2, ByVal oCavity As CavityData, _
                           ByRef oCavityStructColl As CCavityStructs, ByVal LengthUnit As swLengthUnit_e, _
                                   ByRef oSupprresedFeatColl As Collection, Optional ByVal IncludeParent As Boolean = True, _
                                   Optional ByVal IsChangeGuid As Boolean = False)
        Dim ofeature As Feature
        Dim CavData As CavityData
        Dim oCavStruct As CCavityStructure
        Dim StrID As String
        Dim IsSuppressedArr As Object

        oCavityStructColl = Nothing
        oCavityStructColl = New CCavityStructs

        StrID = oCavity.FootPrintID

        Dim oCavColl As Collection
        Dim MotherCavColl As Collection
        Dim CavityFace As Face2

        oCavColl = New Collection
        oCavity.GetAllCavitiesOfFootprint(oCavColl)

        For Each ofeature In oCavColl
            If ofeature.Name.Contains("BHGroup") Then
                MotherCavColl = New Collection
                ' IsSuppressed2, given the active document's configuration names, returns one flag
                ' per configuration, and only the last flag is tested. The names come from
                ' swApp.ActiveDoc, not partDoc.
                IsSuppressedArr = ofeature.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames)
                If IsSuppressedArr(UBound(IsSuppressedArr)) = True Then
                    ' The Feature object itself is stored.
                    oSupprresedFeatColl.Add(ofeature)
                End If

                MotherCavColl = GetUniqueCavitiesFaceFromGroupBHFeature(swApp, ofeature)
                If MotherCavColl Is Nothing Then
                    CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)

                    If CavData.PrepareCavityForRead Then
                        If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                            oCavStruct = New CCavityStructure
                            CavData.CopyDataInStructure(oCavStruct, True)
                            If IsChangeGuid Then
                                oCavStruct.CavityID = EnumAndConst.GetGUID
                            End If

                            oCavStruct.FootPrintID = StrID
                            oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                            oCavityStructColl.Add(oCavStruct, "")
                            oCavStruct = Nothing
                        End If
                    End If
                Else
                    For Each CavityFace In MotherCavColl
                        CavData = New CavityData(CavityFace, swApp, LengthUnit, partDoc)

                        If CavData.PrepareCavityForRead Then
                            If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                                oCavStruct = New CCavityStructure
                                CavData.CopyDataInStructure(oCavStruct, True)
                                If IsChangeGuid Then
                                    oCavStruct.CavityID = EnumAndConst.GetGUID
                                End If

                                oCavStruct.FootPrintID = StrID
                                oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                                oCavityStructColl.Add(oCavStruct, "")
                                oCavStruct = Nothing
                            End If
                        End If

                        CavData = Nothing
                    Next
                End If
            Else
                IsSuppressedArr = ofeature.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames)
                If IsSuppressedArr(UBound(IsSuppressedArr)) = True Then
                    oSupprresedFeatColl.Add(ofeature)
                End If


                CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)

                If CavData.PrepareCavityForRead Then
                    If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                        oCavStruct = New CCavityStructure
                        CavData.CopyDataInStructure(oCavStruct, True)
                        If IsChangeGuid Then
                            oCavStruct.CavityID = EnumAndConst.GetGUID
                        End If

                        oCavStruct.FootPrintID = StrID
                        oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                CavData = Nothing
            End If
        Next ofeature

        CavData = Nothing
        oCavStruct = Nothing
        ofeature = Nothing
    End Sub

    ''' <summary>
    ''' Works like PopulateFPDataNewV2, except only BHGroup features are checked for suppression. A
    ''' suppressed group is unsuppressed through LayoutVariables before its faces are gathered, and
    ''' its name is recorded. The collection defaults to Nothing, so a caller that may meet a
    ''' suppressed group must pass one, or Add raises an error.
    ''' </summary>
    Public Sub PopulateFPDataNewV3(ByVal swApp As SldWorks, ByVal partDoc As ModelDoc2, ByVal oCavity As CavityData, _
                          ByRef oCavityStructColl As CCavityStructs, ByVal LengthUnit As swLengthUnit_e, _
                                   Optional ByVal IncludeParent As Boolean = True, Optional ByVal IsChangeGuid As Boolean = False, _
                                    Optional ByRef oSupprresedFeatColl As Collection = Nothing)
        Dim ofeature As Feature
        Dim CavData As CavityData
        Dim oCavStruct As CCavityStructure
        Dim StrID As String
        Dim IsSuppressed As Object

        oCavityStructColl = Nothing
        oCavityStructColl = New CCavityStructs

        StrID = oCavity.FootPrintID

        Dim oCavColl As Collection
        Dim MotherCavColl As Collection
        Dim CavityFace As Face2

        oCavColl = New Collection


        Dim oLayOutVariables As New LayoutVariables(swApp, partDoc)

        oCavity.GetAllCavitiesOfFootprint(oCavColl)

        For Each ofeature In oCavColl
            If ofeature.Name.Contains("BHGroup") Then
                MotherCavColl = New Collection
                IsSuppressed = ofeature.IsSuppressed2(swInConfigurationOpts_e.swThisConfiguration, swApp.ActiveDoc.GetConfigurationNames)
                If IsSuppressed(UBound(IsSuppressed)) = True Then
                    oLayOutVariables.SuppressUnSuppressCavityOrFP(swApp, ofeature, False)
                    ' The name is stored here, not the Feature as in V2.
                    oSupprresedFeatColl.Add(ofeature.Name)
                End If

                MotherCavColl = GetUniqueCavitiesFaceFromGroupBHFeature(swApp, ofeature)

                If MotherCavColl Is Nothing Then
                    CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)

                    If CavData.PrepareCavityForRead Then
                        If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                            oCavStruct = New CCavityStructure
                            CavData.CopyDataInStructure(oCavStruct, True)
                            If IsChangeGuid Then
                                oCavStruct.CavityID = EnumAndConst.GetGUID
                            End If

                            oCavStruct.FootPrintID = StrID
                            oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                            oCavityStructColl.Add(oCavStruct, "")
                            oCavStruct = Nothing
                        End If
                    End If
                Else
                    For Each CavityFace In MotherCavColl
                        CavData = New CavityData(CavityFace, swApp, LengthUnit, partDoc)

                        If CavData.PrepareCavityForRead Then
                            If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                                oCavStruct = New CCavityStructure
                                CavData.CopyDataInStructure(oCavStruct, True)
                                If IsChangeGuid Then
                                    oCavStruct.CavityID = EnumAndConst.GetGUID
                                End If

                                oCavStruct.FootPrintID = StrID
                                oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                                oCavityStructColl.Add(oCavStruct, "")
                                oCavStruct = Nothing
                            End If
                        End If

                        CavData = Nothing
                    Next
                End If
            Else
                CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)

                If CavData.PrepareCavityForRead Then
                    If CavData.FootPrintID = StrID And (CavData.CavityID <> StrID Or IncludeParent) Then
                        oCavStruct = New CCavityStructure
                        CavData.CopyDataInStructure(oCavStruct, True)
                        If IsChangeGuid Then
                            oCavStruct.CavityID = EnumAndConst.GetGUID
                        End If

                        oCavStruct.FootPrintID = StrID
                        oCavStruct.Free7 = CavData.IsActiveCavity.ToString
                        oCavityStructColl.Add(oCavStruct, "")
                        oCavStruct = Nothing
                    End If
                End If
                CavData = Nothing
            End If
        Next ofeature

        CavData = Nothing
        oCavStruct = Nothing
        ofeature = Nothing
    End Sub

    ''' <summary>
    ''' Walks every top-level RevCut, BaseBody or Cut feature (case-insensitive) and keeps those of
    ''' type SLOT whose trimmed Free1 equals oCavData.CavityID. Each match is appended to
    ''' oSlotCollection, and the last one is returned, or Nothing if none. An exception shows a
    ''' message and leaves what was gathered so far.
    ''' </summary>
    Public Function PopulateDataForSlotOfCavity(ByVal swApp As SldWorks, ByVal partDoc As ModelDoc2, _
                           ByVal oSlotCollection As CCavityStructs, ByVal oCavData As CavityData, _
                           ByVal LengthUnit As swLengthUnit_e, Optional ByVal CutAndPaste As Boolean = False) As CCavityStructure
        Dim ofeature As Feature
        Dim CavData As CavityData
        Dim oCavStruct As CCavityStructure
        Dim oLayOutVariables As New LayoutVariables(Nothing, Nothing)

        ' Falls back to the active document to reach the first feature.
        If partDoc Is Nothing Then
            partDoc = swApp.ActiveDoc
        End If

        ofeature = partDoc.FirstFeature()
        partDoc = Nothing

        Dim bProceed As Boolean = True

        Try
            Do While bProceed And Not (ofeature Is Nothing)
                If ofeature.GetTypeName().ToLowerInvariant() = "RevCut".ToLowerInvariant _
                Or ofeature.GetTypeName().ToLowerInvariant() = "BaseBody".ToLowerInvariant _
                Or ofeature.GetTypeName().ToLowerInvariant() = "Cut".ToLowerInvariant Then
                    'Cavity
                    CavData = New CavityData(swApp, ofeature, partDoc, LengthUnit)
                    If CavData.PrepareCavityForRead Then
                        ' UCase lets "slot" or "Slot" match, and Free1 is trimmed so surrounding
                        ' spaces do not break the ID comparison.
                        If Trim(CavData.Free1) = oCavData.CavityID And UCase(CavData.CavityType) = "SLOT" Then
                            oCavStruct = New CCavityStructure
                            CopyDataInStructureFromCavity(CavData, oCavStruct, False, True)
                            ' The built-in undercut flag is set separately after the general copy.
                            oCavStruct.IsBuiltInUC = CavData.IsBulitInUC
                            oSlotCollection.Add(oCavStruct, "")
                            PopulateDataForSlotOfCavity = oCavStruct
                            oCavStruct = Nothing
                        End If
                    End If
                    CavData = Nothing
                End If

                If bProceed Then
                    ofeature = ofeature.GetNextFeature
                End If
            Loop
        Catch ex As Exception
            MsgBox("Error in Populating O-Ring and Undercut information. " & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Removes a single trailing backslash: "C:\Data\" becomes "C:\Data" and "C:\Data\\" becomes
    ''' "C:\Data\". An empty string is returned unchanged.
    ''' </summary>
    Public Function UnqualifyPath(ByVal spath As String) As String

        If Len(spath) > 0 Then
            If Right(spath, 1) = "\" Then
                UnqualifyPath = Left(spath, Len(spath) - 1)
            Else
                UnqualifyPath = spath
            End If
        Else
            UnqualifyPath = spath
        End If

    End Function

    ''' <summary>
    ''' Cleans up the given coordinate system, then builds a new one on swFace at oCenteP, hides its
    ''' X axis and shows the triad. Because objCSystem is ByVal, the new object is not passed back
    ''' and the caller's reference still holds the cleaned-up one. Any exception is swallowed.
    ''' </summary>
    Public Sub ShowCoordinateSystemAtPoint(ByVal objSWApp As SldWorks, ByVal objSWModel As ModelDoc2, ByVal swFace As Face2, ByVal oCenteP As MathPoint, ByVal objCSystem As CoordinateSystem)
        Try
            If Not objCSystem Is Nothing Then
                objCSystem.CleanUP()
            End If
            objCSystem = Nothing

            objCSystem = New CoordinateSystem(objSWApp, objSWModel)
            objCSystem.GetCoordinateSystemFromFace(swFace, oCenteP, False)
            ' The origin is set to the given point after the system is derived from the face.
            objCSystem.Origin = oCenteP
            objCSystem.DoNotShow(swCoordinateSystemPart_e.swCoordinateSystemPartXaxis)
            objCSystem.showTriad()
        Catch ex As Exception

        End Try
    End Sub

End Module
