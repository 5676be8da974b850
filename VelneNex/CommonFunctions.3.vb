' Shared helpers for a SolidWorks manifold-design add-in: decoding and naming preferred-face
' bitmasks, ranking cavities, converting between flow, diameter and velocity in imperial or metric
' units, and parsing decimal or fractional text into numbers. CDouble is the common parser that
' the rank, velocity and port-matching routines use on string-valued cavity data. GetCavityRank
' feeds GetNewCavityRank, and VelocityFromDiaFlow and GetXDrillDiaFromVelocity solve the same
' pipe-flow relation in opposite directions. The remaining helpers look up features and attributes
' in the part, such as the block attribute set, net colours and stored undercut lists.
' MovedAttachedUnderCut uses the attribute-name constants with GetFeature to move undercut
' features along their parent cavity's axis.
Option Strict Off
Option Explicit On
Imports System.Math
Imports VESTCavityStructure980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports System.Reflection
Imports VestDatabaseUtility980
Imports VESTCavityGraphics980
Imports VESTReadCavityData980


Partial Public Module CommonFunctions


    ''' <summary>
    ''' Second feature name tried by isManifoldBlockSketchExist, after the name without the "_1"
    ''' suffix.
    ''' </summary>
    Public Const VESTMDTOOLSBLOCKATTRIBUTESET_1 As String = "VESTSWMDTOOLSBLOCKATTRIBUTESET_1"
    ''' <summary>
    ''' Attribute key on an undercut feature holding its parent cavity's feature ID;
    ''' MovedAttachedUnderCut compares it with CavityData.swFeature.GetID.
    ''' </summary>
    Public Const ATTB_PARENTFEATUREID As String = "VirtualParentFeatureID"
    ''' <summary>
    ''' Attribute key holding an entity's type; MovedAttachedUnderCut only moves entities whose
    ''' value matches VirtualEntityType.UnderCut, compared case-insensitively.
    ''' </summary>
    Public Const ATTB_ENTITYTYPE As String = "VirtualEntityType"
    ''' <summary>
    ''' Part-level attribute key whose value is a semicolon-separated list of undercut feature IDs,
    ''' read by MovedAttachedUnderCut.
    ''' </summary>
    Public Const ATTB_VESTVIRTUALUNDERCUTS As String = "VESTVirtualUCs"

    ' Name: IsOnPreferredFace
    ' Desc: returns True when the face name is among preferred faces, False otherwise
    Public Function IsOnPreferredFace(ByVal faceName As String, ByVal intPreferredFaces As Integer) As Boolean

        ' The mask uses bit weights A=1, B=2, C=4, D=8, E=16, F=32; zero or negative means no
        ' preference, so every face passes.
        If intPreferredFaces <= 0 Then Return True
        ' 63 sets all six bits, so any face qualifies; larger values are treated the same way.
        If intPreferredFaces >= 63 Then Return True

        ' An unnamed face is never filtered out.
        If faceName.Trim() = String.Empty Then Return True
        ' Each step tests the highest remaining bit, then Mod strips it so the next test sees only
        ' lower bits; e.g. mask 10 (8+2) accepts "D" at the 8 test and "B" at the 2 test, but for
        ' "A" it reaches 0 and returns False.
        If intPreferredFaces >= 32 And faceName = "F" Then Return True
        intPreferredFaces = intPreferredFaces Mod 32
        If intPreferredFaces >= 16 And faceName = "E" Then Return True
        intPreferredFaces = intPreferredFaces Mod 16
        If intPreferredFaces >= 8 And faceName = "D" Then Return True
        intPreferredFaces = intPreferredFaces Mod 8
        If intPreferredFaces >= 4 And faceName = "C" Then Return True
        intPreferredFaces = intPreferredFaces Mod 4
        If intPreferredFaces >= 2 And faceName = "B" Then Return True
        intPreferredFaces = intPreferredFaces Mod 2
        If intPreferredFaces = 1 And faceName = "A" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Overload for a face object: DecideFaceSide supplies the face letter, then the string
    ''' overload applies the mask.
    ''' </summary>
    Public Function IsOnPreferredFace(ByVal oFace As Face2, ByVal intPreferredFaces As Integer) As Boolean
        Dim faceName As String = DecideFaceSide(oFace)
        Return IsOnPreferredFace(faceName, intPreferredFaces)
    End Function

    ''' <summary>
    ''' Builds a comma-separated list of localized side names from the same bit weights (Top=1,
    ''' Front=2, Bottom=4, Left=8, Right=16, Back=32). Higher bits are handled first and later names
    ''' are prepended, so the list runs from lowest bit to highest; e.g. 37 gives "Back", then
    ''' "Bottom, Back", then "Top, Bottom, Back". Zero or negative input returns an empty string.
    ''' </summary>
    Public Function PreferredFaces(ByVal intFaces As Integer) As String
        Dim strFaces As String = String.Empty
        Dim resManager As New ResManager

        ' Any value of 32 or more adds Back, and Mod 32 then discards every bit above it.
        If intFaces >= 32 Then
            strFaces = resManager.GetString("Back")
            intFaces = intFaces Mod 32
        End If
        If intFaces >= 16 Then
            If strFaces = String.Empty Then
                strFaces = resManager.GetString("Right")
            Else
                strFaces = resManager.GetString("Right") & ", " & strFaces
            End If
            intFaces = intFaces Mod 16
        End If
        If intFaces >= 8 Then
            If strFaces = String.Empty Then
                strFaces = resManager.GetString("Left")
            Else
                strFaces = resManager.GetString("Left") & ", " & strFaces
            End If
            intFaces = intFaces Mod 8
        End If
        If intFaces >= 4 Then
            If strFaces = String.Empty Then
                strFaces = resManager.GetString("Bottom")
            Else
                strFaces = resManager.GetString("Bottom") & ", " & strFaces
            End If
            intFaces = intFaces Mod 4
        End If
        If intFaces >= 2 Then
            If strFaces = String.Empty Then
                strFaces = resManager.GetString("Front")
            Else
                strFaces = resManager.GetString("Front") & ", " & strFaces
            End If
            intFaces = intFaces Mod 2
        End If
        If intFaces >= 1 Then
            If strFaces = String.Empty Then
                strFaces = resManager.GetString("Top")
            Else
                strFaces = resManager.GetString("Top") & ", " & strFaces
            End If
            intFaces = intFaces Mod 1
        End If
        resManager = Nothing
        Return strFaces
    End Function

    ''' <summary>
    ''' Rank 1 goes to qualifying Port/DH cavities and to CV cavities whose port has no diameter;
    ''' rank 0 goes to CV cavities with a port diameter. Any other cavity uses its port's stored
    ''' rank, or 3 when that rank is not positive.
    ''' </summary>
    Public Function GetCavityRank(ByVal oCavity As VESTReadCavityData980.Extensions.classes.CavityData, ByVal PortIndex As Integer) As Integer
        Dim ReturnValue As Integer
        ' And binds tighter than Or inside the parentheses, so the group is Port Or (DH And
        ' IsFootPrint); in both cases Free6 must not be "1".
        If (UCase(oCavity.CavityType) = UCase("Port") Or UCase(oCavity.CavityType) = UCase("DH") And oCavity.IsFootPrint) And Not oCavity.Free6 = "1" Then
            ReturnValue = 1
        ElseIf UCase(oCavity.CavityType) = UCase("CV") Then
            If CDouble(oCavity.GetPortDiameter(PortIndex)) = 0.0 Then  ' no diameter then it is not a vessel connection cavity, however CV needs to be considered cv for velocity calculation
                ReturnValue = 1
            Else
                ReturnValue = 0
            End If
        Else
            If oCavity.GetPortRank(PortIndex) > 0 Then
                ReturnValue = oCavity.GetPortRank(PortIndex)
            Else
                ReturnValue = 3
            End If
        End If
        Return ReturnValue

    End Function
    ''' <summary>
    ''' Returns a velocity only when the port has no diameter of its own, using the cavity's drill
    ''' diameter as the bore. Result is ft/s for imperial flow (GPM) and m/s for metric flow
    ''' (L/min), rounded to 3 decimals. Zero or negative flow gives 0.
    ''' </summary>
    Public Function Velocity(ByVal oCavity As VESTReadCavityData980.Extensions.classes.CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double ' cavity velocity
        ' Cavity velocity= B49 flow/(3.14159265359*C49^2/144)  From Patent doc velocity 

        If CDouble(oCavity.GetPortDiameter(PortIndex)) = 0.0 Then
            Dim varFlow As Double = oCavity.GetPortFlow(PortIndex)
            If varFlow <= 0.0 Then
                Velocity = 0.0
            Else
                Dim varDiameter As Double = CDouble(oCavity.GetDrillDia()) / 2.0    ' Radius of Cavity
                If UnitImp = True Then     ' flow is in GPM so convert it to cubic feet per second
                    ' In imperial mode the radius must be in inches, because dividing by 144 turns
                    ' square inches into square feet; e.g. a 1 in drill at 10 GPM gives 0.02228
                    ' ft³/s over 0.005454 ft², about 4.085 ft/s.
                    If PartUnit = swLengthUnit_e.swMM Then  ' Convert the Diameter into inch
                        varDiameter = varDiameter / 25.4
                    End If
                    varFlow = varFlow * 0.0022280092666666666
                    Velocity = varFlow / (Math.PI * varDiameter * varDiameter / 144.0)
                    Velocity = Math.Round(Velocity, 3)
                Else
                    ' In metric mode the radius must be in millimetres, because dividing by
                    ' 1,000,000 turns mm² into m²; e.g. a 20 mm drill at 60 L/min gives 0.001 m³/s
                    ' over 0.000314 m², about 3.183 m/s.
                    If PartUnit = swLengthUnit_e.swINCHES Then
                        varDiameter = varDiameter * 25.4
                    End If
                    varFlow = varFlow * 0.00001666667   ' convert Liter/min to Cubic meter/sec
                    Velocity = varFlow / (Math.PI * varDiameter * varDiameter / 1000000.0)
                    Velocity = Math.Round(Velocity, 3)
                End If
            End If
        Else
            ' A port with its own diameter is not given a velocity here.
            Velocity = 0.0
        End If
    End Function
    ''' <summary>
    ''' Same calculation as Velocity but with an explicit diameter, so it can be used without a
    ''' cavity object; diameter is in the part unit and flow in GPM (imperial) or L/min (metric).
    ''' </summary>
    Public Function VelocityFromDiaFlow(ByVal Diameter As Double, ByVal Flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean) As Double ' cavity velocity
        ' Cavity velocity= B49 flow/(3.14159265359*C49^2/144)  From Patent doc velocity

        If Flow <= 0.0 Then
            VelocityFromDiaFlow = 0.0
        Else
            Dim varDiameter As Double = Diameter / 2.0    ' Radius of Cavity
            If UnitImp = True Then     ' flow is in GPM so convert it to cubic feet per second
                If PartUnit = swLengthUnit_e.swMM Then  ' Convert the Diameter into inch
                    varDiameter = varDiameter / 25.4
                End If
                Flow = Flow * 0.0022280092666666666
                VelocityFromDiaFlow = Flow / (Math.PI * varDiameter * varDiameter / 144.0)
                VelocityFromDiaFlow = Math.Round(VelocityFromDiaFlow, 3)
            Else
                If PartUnit = swLengthUnit_e.swINCHES Then
                    varDiameter = varDiameter * 25.4
                End If
                Flow = Flow * 0.00001666667   ' convert Liter/min to Cubic meter/sec
                VelocityFromDiaFlow = Flow / (Math.PI * varDiameter * varDiameter / 1000000.0)
                VelocityFromDiaFlow = Math.Round(VelocityFromDiaFlow, 3)
            End If
        End If
    End Function
    ''' <summary>
    ''' Derives the rank for a cavity joining two connecting cavities: it takes the lower of their
    ''' ranks (default 3) and adds one, capped at 3; e.g. ranks 1 and 3 give 2, and a rank-0 CV
    ''' gives 1. Flow and strType are set to the first cavity's port values, then replaced by the
    ''' second's when its flow is lower and positive or when no flow was found yet.
    ''' </summary>
    Public Function GetNewCavityRank(ByVal oConnectingCavity1 As VESTReadCavityData980.Extensions.classes.CavityData, ByVal Port1Index As Integer, ByVal oConnectingCavity2 As VESTReadCavityData980.Extensions.classes.CavityData, ByVal Port2Index As Integer, ByRef Flow As Double, ByRef strType As String) As Integer
        Dim intNewRank As Integer = 3

        ' Get Rank of Cavity which is connected at Port1Index of Cavity
        ' Get Type of Cavity which is connected at Port1Index of Cavity
        ' Get Flow of Cavity which is connected at Port1Index of Cavity
        If oConnectingCavity1 IsNot Nothing Then
            ' Read failures on the first cavity are swallowed, so the rank stays 3 and
            ' Flow/strType keep the caller's values.
            Try
                intNewRank = GetCavityRank(oConnectingCavity1, Port1Index)
            Catch er As Exception

            End Try
            Try
                Flow = oConnectingCavity1.GetPortFlow(Port1Index)
            Catch ex1 As Exception

            End Try
            Try
                strType = oConnectingCavity1.GetPortType(Port1Index)
            Catch ex2 As Exception

            End Try

        End If

        ' Get Rank of Cavity which is connected at Port2Index of Cavity
        ' get the lowest rank 
        ' Get Type of Cavity which is connected at Port2Index of Cavity with Lowest Flow
        ' Get Flow of Cavity which is connected at Port2Index of Cavity with Lowest Flow
        If oConnectingCavity2 IsNot Nothing Then
            ' The second cavity's rank is read outside any Try, so an exception there reaches the
            ' caller.
            If intNewRank > GetCavityRank(oConnectingCavity2, Port2Index) Then
                intNewRank = GetCavityRank(oConnectingCavity2, Port2Index)
            End If
            Try
                ' Evaluated as (flow2 < Flow And flow2 > 0) Or Flow = 0, so a zero Flow is
                ' replaced even by a zero flow2.
                If oConnectingCavity2.GetPortFlow(Port2Index) < Flow And oConnectingCavity2.GetPortFlow(Port2Index) > 0.0 Or Flow = 0.0 Then
                    Flow = oConnectingCavity2.GetPortFlow(Port2Index)
                    strType = oConnectingCavity2.GetPortType(Port2Index)
                End If
            Catch ex1 As Exception
            End Try


        End If
        ' Ranks 2 and 3 both map to 3; only ranks 0 and 1 are raised by one.
        If intNewRank >= 2 Then
            Return 3
        End If
        Return intNewRank + 1


    End Function
    ''' <summary>
    ''' Returns 0 for a port without positive flow; otherwise it solves for the drill diameter that
    ''' gives NominalVelocity.
    ''' </summary>
    Public Function GetXDrillDiaFromNominalVelocity(ByVal oCavity As VESTReadCavityData980.Extensions.classes.CavityData, ByVal PortIndex As Integer, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal NominalVelocity As Double) As Double
        Dim varFlow As Double = oCavity.GetPortFlow(PortIndex)
        If varFlow <= 0.0 Then
            Return 0.0
        End If
        Return GetXDrillDiaFromVelocity(varFlow, PartUnit, UnitImp, NominalVelocity)
    End Function

    ''' <summary>
    ''' Inverse of VelocityFromDiaFlow: area = flow / velocity, radius = sqrt(area·k/π) with k = 144
    ''' (ft² to in²) or 1,000,000 (m² to mm²), then converted to the part unit and doubled; e.g. 10
    ''' GPM at 4.085 ft/s gives about 1.000 in.
    ''' </summary>
    Public Function GetXDrillDiaFromVelocity(flow As Double, ByVal PartUnit As swLengthUnit_e, ByVal UnitImp As Boolean, ByVal Velocity As Double) As Double
        If flow <= 0.0 Then
            Return 0.0
        End If
        Dim dDiameter As Double
        Dim dArea As Double

        If UnitImp = True Then     ' flow is in GPM so convert it to cubic feet per second
            flow = flow * 0.0022280092666666666
            dArea = flow / Velocity
            dDiameter = Math.Sqrt(dArea * 144.0 / Math.PI)
            If PartUnit = swLengthUnit_e.swMM Then
                dDiameter = dDiameter * 25.4
            End If
        Else
            flow = flow * 0.00001666667   ' convert Liter/min to Cubic meter/sec
            dArea = flow / Velocity
            dDiameter = Math.Sqrt(dArea * 1000000.0 / Math.PI)
            If PartUnit = swLengthUnit_e.swINCHES Then
                dDiameter = dDiameter / 25.4
            End If
        End If
        ' The doubling turns the radius into a diameter; the rounding to 3 decimals matches the
        ' velocity functions.
        Return (Math.Round(dDiameter * 2.0, 3))
    End Function

    ''' <summary>
    ''' Parses text as a plain number, a mixed fraction "whole-num/den", or a simple fraction
    ''' "num/den". Nothing, blank or unparseable text gives 0; e.g. "1-1/2" gives (1·2+1)/2 = 1.5
    ''' and "3/4" gives 0.75.
    ''' </summary>
    Public Function CDouble(ByVal Value As String) As Double
        Dim Double1 As Double
        If Value Is Nothing Then
            Value = String.Empty
        End If
        ' Only leading spaces are removed; IsNumeric and the later Trim calls deal with trailing
        ' ones.
        Dim Str As String = LTrim(Value)
        If Str = "" Then     ' empty string return zero
            CDouble = 0.0
            Exit Function
        End If
        ' Ordinary numbers, negatives included, are taken here before any split on "-" or "/".
        If IsNumeric(Str) Then
            Double1 = CDbl(Str)
            CDouble = Double1
            Exit Function
        End If

        Dim strSplitArr() As String = Split(Str, "-")  ' for mixed fractions
        ' Exactly one "-" means a mixed fraction; text with more dashes falls through to the
        ' simple-fraction split below.
        If UBound(strSplitArr) = 1 Then
            If Not (IsNumeric(strSplitArr(0))) And Not (IsNumeric(strSplitArr(1))) Then
                CDouble = 0.0
            ElseIf IsNumeric(strSplitArr(0)) And Not (IsNumeric(strSplitArr(1))) Then
                Dim Str1 As String
                Str1 = Trim(strSplitArr(0))
                strSplitArr = Split(strSplitArr(1), "/")
                If UBound(strSplitArr) <> 1 Then
                    'Invalid value
                    CDouble = 0.0
                    Exit Function
                End If
                If Not (IsNumeric(strSplitArr(0))) And Not (IsNumeric(strSplitArr(1))) Then
                    CDouble = 0.0
                ElseIf IsNumeric(strSplitArr(0)) And Not (IsNumeric(strSplitArr(1))) Then
                    CDouble = 0.0
                ElseIf Not (IsNumeric(strSplitArr(0))) And IsNumeric(strSplitArr(1)) Then
                    CDouble = 0.0
                ElseIf IsNumeric(strSplitArr(0)) And IsNumeric(strSplitArr(1)) Then
                    Dim Str2 As String
                    Dim Str3 As String
                    Str2 = Trim(strSplitArr(0))
                    Str3 = Trim(strSplitArr(1))
                    ' Whole part times denominator plus numerator, all divided by the denominator,
                    ' gives the mixed value.
                    Double1 = CDbl(Str1) * CDbl(Str3) + CDbl(Str2)
                    Double1 = Double1 / CDbl(Str3)
                    CDouble = Double1
                End If
            ElseIf Not (IsNumeric(strSplitArr(0))) And IsNumeric(strSplitArr(1)) Then
                CDouble = 0.0
            ElseIf IsNumeric(strSplitArr(0)) And IsNumeric(strSplitArr(1)) Then
                ' Two plain numbers joined by a dash, such as "3-4", are not a valid mixed
                ' fraction and give 0.
                CDouble = 0.0
            End If
            Exit Function
        End If
        ' Try for Single fraction
        strSplitArr = Split(Str, "/")
        If UBound(strSplitArr) <> 1 Then
            'Invalid value
            CDouble = 0.0
            Exit Function
        End If
        If Not (IsNumeric(strSplitArr(0))) And Not (IsNumeric(strSplitArr(1))) Then
            CDouble = 0.0
        ElseIf IsNumeric(strSplitArr(0)) And Not (IsNumeric(strSplitArr(1))) Then
            CDouble = 0.0
        ElseIf Not (IsNumeric(strSplitArr(0))) And IsNumeric(strSplitArr(1)) Then
            CDouble = 0.0
        ElseIf IsNumeric(strSplitArr(0)) And IsNumeric(strSplitArr(1)) Then
            Dim Str2 As String
            Dim Str3 As String
            Str2 = Trim(strSplitArr(0))
            Str3 = Trim(strSplitArr(1))
            Double1 = CDbl(Str2) / CDbl(Str3)
            CDouble = Double1
        End If
    End Function
    ''' <summary>
    ''' Null, empty or whitespace-only input returns ""; any other input is upper-cased with
    ''' invariant culture, surrounding spaces included.
    ''' </summary>
    Public Function UCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Input.Trim() <> "" Then
                Return (Input.ToUpperInvariant)
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Lower-case counterpart of UCaseN with the same empty-input rule.
    ''' </summary>
    Public Function LCaseN(ByVal Input As String) As String
        If Not Input Is Nothing Then
            If Input.Trim() <> "" Then
                Return (Input.ToLowerInvariant)
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reports whether the block attribute feature exists under either of its two names; a lookup
    ''' that throws counts as not found.
    ''' </summary>
    Public Function isManifoldBlockSketchExist(ByVal oModel As ModelDoc2) As Boolean
        Dim oFeat As Feature = Nothing
        Try
            oFeat = oModel.FeatureByName("VESTSWMDTOOLSBLOCKATTRIBUTESET")
            If oFeat Is Nothing Then
                oFeat = oModel.FeatureByName(VESTMDTOOLSBLOCKATTRIBUTESET_1)
            End If
        Catch ex As Exception
        End Try
        If oFeat Is Nothing Then
            isManifoldBlockSketchExist = False
        Else
            isManifoldBlockSketchExist = True
        End If
        oFeat = Nothing
    End Function


    ''' <summary>
    ''' Shifts every undercut linked to this cavity along the cavity axis by DeltaSpotfaceDepth.
    ''' Candidate IDs come from the part's stored undercut list; an ID counts only when it resolves
    ''' to a feature whose stored parent ID equals this cavity's feature ID and whose stored type is
    ''' UnderCut. Returns True if at least one undercut was moved, otherwise the default False.
    ''' </summary>
    Public Function MovedAttachedUnderCut(ByVal swApp As SldWorks, ByVal oPartDoc As ModelDoc2, ByVal CavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal DeltaSpotfaceDepth As Double) As Boolean  ' move Under-cut of Mezzanine type of cavity.
        Dim strAttributeValue As String = GetStoredVirtualPartAttribute(swApp, oPartDoc, ATTB_VESTVIRTUALUNDERCUTS)
        ' A blank attribute splits into one empty entry, which GetFeature turns into Nothing, so
        ' the loop does nothing.
        Dim arrSuppressUnderCut() As String = strAttributeValue.Split(New Char() {";"c}) ' get under cut ids which are suppressed attach to 
        Dim CavityAxis As MathVector
        Dim swMathUtility As MathUtility = swApp.GetMathUtility()
        Dim cavityAxisUnit As MathVector
        Dim sFeatureID As Feature
        Dim strParentidcast As String
        Dim strType As String
        Dim CavityCenterMathPoint As MathPoint
        Dim NewCenter As MathPoint
        Dim oCavityUC As VESTReadCavityData980.Extensions.classes.CavityData
        Dim i, j As Short
        j = LBound(arrSuppressUnderCut)
        i = UBound(arrSuppressUnderCut)
        For ideach As Short = j To i
            sFeatureID = GetFeature(arrSuppressUnderCut(ideach), oPartDoc)

            If sFeatureID IsNot Nothing Then
                strParentidcast = GetStoredVirtualCavAttribute(swApp, oPartDoc, sFeatureID, CommonFunctions.ATTB_PARENTFEATUREID)
                If strParentidcast.ToUpperInvariant() = CavityData.swFeature.GetID.ToString.ToUpperInvariant Then

                    strType = GetStoredVirtualCavAttribute(swApp, oPartDoc, sFeatureID, CommonFunctions.ATTB_ENTITYTYPE)
                    If strType.ToUpperInvariant() = CommonFunctions.VirtualEntityType.UnderCut.ToString.ToUpperInvariant Then
                        ' The axis is normalised so that Scale moves the center by exactly
                        ' DeltaSpotfaceDepth along it.
                        CavityData.CavityAxis(CavityAxis)
                        cavityAxisUnit = CavityAxis.Normalise()
                        ' The undercut's own cavity data is read in meters, and its model-space
                        ' center is offset before MoveCavity repositions it.
                        oCavityUC = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, sFeatureID, oPartDoc, swLengthUnit_e.swMETER)
                        oCavityUC.CavityCenterModelCord(CavityCenterMathPoint)
                        NewCenter = CavityCenterMathPoint.AddVector(cavityAxisUnit.Scale(DeltaSpotfaceDepth))
                        oCavityUC.MoveCavity(NewCenter, False)
                        MovedAttachedUnderCut = True
                        oCavityUC = Nothing
                    End If
                End If
            End If

        Next
    End Function
    ''' <summary>
    ''' Resolves a numeric feature ID on the part; blank or non-numeric IDs, or IDs with no matching
    ''' feature, return Nothing.
    ''' </summary>
    Private Function GetFeature(ByVal FeatureID As String, ByVal oPartDoc As ModelDoc2) As Feature
        If FeatureID.Trim() <> "" Then
            If IsNumeric(FeatureID) Then
                Dim swFeature As Feature = CType(oPartDoc, PartDoc).FeatureById(CInt(FeatureID))  ' get the feature if id exists
                If Not swFeature Is Nothing Then
                    Return swFeature
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the first parent port whose depth range an undercut starting at UCDepth with height
    ''' UCHeight touches, or -1 if none; flagged internal-unit values are first converted to inches
    ''' and rounded to 6 decimals. For a CV port with a diameter the range is depth ± radius; e.g.
    ''' depth 2 and diameter 0.5 give 1.75–2.25, and an undercut from 1.5 to 2.5 matches because it
    ''' spans it. A port without a diameter matches when its depth is at or above the undercut start
    ''' or below its end.
    ''' </summary>
    Public Function GetParentCavityPortIndexForUC(ByVal ParentCavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False) As Short
        Dim ParentPortIndex As Short = -1
        Dim InternalUnitsConvert As New VESTReadCavityData980.Extensions.classes.Utility
        If ValueIsInInternalUnits = True Then
            UCDepth = Math.Round(InternalUnitsConvert.GetValueFromInternalUnit(UCDepth, swLengthUnit_e.swINCHES), 6)
            UCHeight = Math.Round(InternalUnitsConvert.GetValueFromInternalUnit(UCHeight, swLengthUnit_e.swINCHES), 6)
        End If
        ' Only CV cavities are scanned port by port; PORT checks port 1 against the insertion
        ' depth, DH always returns 1, and any other type returns -1.
        If ParentCavityData.CavityType.ToUpperInvariant = "CV".ToUpperInvariant Then
            For i As Short = 1 To ParentCavityData.NumberOfPorts
                If EvaluateToDoubleT(ParentCavityData.GetPortDiameter(i)) <> 0 Then
                    'First face is top
                    Dim UCPointA As Double = CDouble(ParentCavityData.GetPortDepth(i)) - EvaluateToDoubleT(CDouble(ParentCavityData.GetPortDiameter(i)) / 2)
                    Dim UCPointB As Double = CDouble(ParentCavityData.GetPortDepth(i)) + EvaluateToDoubleT(CDouble(ParentCavityData.GetPortDiameter(i)) / 2)
                    If UCDepth >= UCPointA And UCDepth <= UCPointB Or _
                       UCDepth + UCHeight >= UCPointA And UCDepth + UCHeight <= UCPointB Then
                        ParentPortIndex = i
                        Exit For
                    ElseIf UCDepth <= UCPointA And UCDepth + UCHeight >= UCPointB Then
                        ParentPortIndex = i
                        Exit For
                    End If
                Else
                    Dim UCFact As Double = CDbl(ParentCavityData.GetPortDepth(i))
                    ' Either condition is enough, so a port at or above the undercut start matches
                    ' whatever the height.
                    If UCFact <= UCDepth Or UCDepth + UCHeight > UCFact Then
                        ParentPortIndex = i
                        Exit For
                    End If
                End If
            Next
        ElseIf ParentCavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
            'For First Port
            Dim UCFact As Double = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
            If UCFact <= UCDepth Or UCDepth + UCHeight > UCFact Then
                ParentPortIndex = 1
            End If
        ElseIf ParentCavityData.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then
            ParentPortIndex = 1
        End If
        Return ParentPortIndex
    End Function


    ''' <summary>
    ''' Same matching as GetParentCavityPortIndexForUC, except the internal-unit conversion targets
    ''' LengthUnit (inches by default) instead of always using inches.
    ''' </summary>
    Public Function GetParentCavityPortIndexForUCV1(ByVal ParentCavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal UCDepth As Double, ByVal UCHeight As Double, Optional ByVal ValueIsInInternalUnits As Boolean = False, Optional ByVal LengthUnit As swLengthUnit_e = swLengthUnit_e.swINCHES) As Short
        Dim ParentPortIndex As Short = -1
        Dim InternalUnitsConvert As New VESTReadCavityData980.Extensions.classes.Utility
        If ValueIsInInternalUnits = True Then
            UCDepth = Math.Round(InternalUnitsConvert.GetValueFromInternalUnit(UCDepth, LengthUnit), 6)
            UCHeight = Math.Round(InternalUnitsConvert.GetValueFromInternalUnit(UCHeight, LengthUnit), 6)
        End If
        If ParentCavityData.CavityType.ToUpperInvariant = "CV".ToUpperInvariant Then
            For i As Short = 1 To ParentCavityData.NumberOfPorts
                If EvaluateToDoubleT(ParentCavityData.GetPortDiameter(i)) <> 0 Then
                    'First face is top
                    Dim UCPointA As Double = CDouble(ParentCavityData.GetPortDepth(i)) - EvaluateToDoubleT(CDouble(ParentCavityData.GetPortDiameter(i)) / 2)
                    Dim UCPointB As Double = CDouble(ParentCavityData.GetPortDepth(i)) + EvaluateToDoubleT(CDouble(ParentCavityData.GetPortDiameter(i)) / 2)
                    If UCDepth >= UCPointA And UCDepth <= UCPointB Or _
                       UCDepth + UCHeight >= UCPointA And UCDepth + UCHeight <= UCPointB Then
                        ParentPortIndex = i
                        Exit For
                    ElseIf UCDepth <= UCPointA And UCDepth + UCHeight >= UCPointB Then
                        ParentPortIndex = i
                        Exit For
                    End If
                Else
                    Dim UCFact As Double = CDbl(ParentCavityData.GetPortDepth(i))
                    If UCFact <= UCDepth Or UCDepth + UCHeight > UCFact Then
                        ParentPortIndex = i
                        Exit For
                    End If
                End If
            Next
        ElseIf ParentCavityData.CavityType.ToUpperInvariant = "PORT".ToUpperInvariant Then
            'For First Port
            Dim UCFact As Double = EvaluateToDoubleT(ParentCavityData.InsertionDepth)
            If UCFact <= UCDepth Or UCDepth + UCHeight > UCFact Then
                ParentPortIndex = 1
            End If
        ElseIf ParentCavityData.CavityType.ToUpperInvariant = "DH".ToUpperInvariant Then
            ParentPortIndex = 1
        End If
        Return ParentPortIndex
    End Function

    ''' <summary>
    ''' Returns a 180° correction when both the parent's alpha and beta angles are positive,
    ''' otherwise 0.
    ''' </summary>
    Public Function GetAlphaAngleCorrectonValue(ByVal ParentCavity As VESTReadCavityData980.Extensions.classes.CavityData) As Double
        If ParentCavity.AngleBeta > 0 And ParentCavity.AngleAlpha > 0 Then
            Return 180.0
        End If
        Return 0.0
    End Function
    ''' <summary>
    ''' The document is accessed late-bound through Option Strict Off; any failure while reading its
    ''' extension is reported as not a future version.
    ''' </summary>
    Public Function IsFutureVersionBlock(ByVal oPartDoc As Object) As Boolean
        Try
            Dim oExt As ModelDocExtension = oPartDoc.Extension
            If oExt.IsFutureVersion Then
                Return True
            End If
        Catch e As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' A net counts as used when the attribute feature named "VESTNETCOLOR" plus the net name
    ''' exists and its "VESTNETCOLOR" parameter holds a non-empty string.
    ''' </summary>
    Public Function NetNameUsedInManifold(ByVal oPartDoc As ModelDoc2, ByVal NetName As String) As Boolean
        Dim oFeat As Feature = oPartDoc.FeatureByName("VESTNETCOLOR" & NetName)
        If oFeat Is Nothing Then
            Return False
        End If
        Dim oAttrib As Attribute = oFeat.GetSpecificFeature2()
        Dim oParameter As Parameter = oAttrib.GetParameter("VESTNETCOLOR")
        If oParameter.GetStringValue() <> String.Empty Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same test as NetNameUsedInManifold, but on success NetName is overwritten with the stored
    ''' value cut at its first "V"; e.g. a stored "P1V3" returns "P1". When it returns False,
    ''' NetName is unchanged.
    ''' </summary>
    Public Function NetNameUsedInManifoldforReplaceNet(ByVal oPartDoc As ModelDoc2, ByRef NetName As String) As Boolean
        Dim oFeat As Feature = oPartDoc.FeatureByName("VESTNETCOLOR" & NetName)
        If oFeat Is Nothing Then
            Return False
        End If
        Dim oAttrib As Attribute = oFeat.GetSpecificFeature2()
        Dim oParameter As Parameter = oAttrib.GetParameter("VESTNETCOLOR")
        If oParameter.GetStringValue() <> String.Empty Then
            NetName = oParameter.GetStringValue()
            Dim arrString = NetName.Split("V"c)
            NetName = arrString(0)

            Return True
        End If
        Return False
    End Function

End Module
