' Reads the embossed text labels of a SolidWorks part and, for each label attached to the given
' cavity, collects its text, font, color, height, rotation, cut depth and offset from the cavity
' center into EmbossTextColl. Both methods find an attribute feature by name and move to the
' sketch that owns it. They pair the attribute with a sketch text segment by comparing the
' attribute's stored ID string with the segment's ID, then keep the label only when the
' attribute's cavity ID matches CavityData.CavityID. ReadEmbossText walks the names
' VESTATTRIBUTEEMBOSS1 to VESTATTRIBUTEEMBOSSn, with n from GetNumberOfEmbossings, while
' ReadEmbossTextAttachedToCavity handles the single attribute the caller names. The cavity center
' and face side are worked out once before any label is read and are shared by every label the
' call handles.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swpublished
Imports Microsoft.VisualBasic
Imports VESTReadCavityData980.Extensions.classes

Imports VESTDatabaseUtility980
Imports VESTManifold980
Imports VESTNetColor980
Imports VESTCavityBrowser980
Imports VESTORingGroove980
Imports VESTVirtualFeature980
Imports VESTCavityGraphics980
Imports CavityXSectionControl980
Imports VESTCavitystructure980
Imports VESTReadCavityData980
Imports VESTMDToolsSettings980
Imports VESTDRC980
Imports VESTAssyEnvelope980
Imports VESTColorCavity980
Imports VESTEmbossText980
Imports VESTCreateSlot980
Imports System.Math
Imports VESTLockCheck980
Imports System.Windows.Forms
Imports TELTATO980
Imports VESTLocalization980

Partial Public Class CavityByRevolution

    '#Region "Read CProduct.ReadEmbossText for Geometry"
    Public Sub ReadEmbossText(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByRef EmbossTextColl As Collection, ByVal CavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        ' Adds one stampinfo to EmbossTextColl for each numbered emboss attribute whose label
        ' belongs to CavityData's cavity. Items are appended to whatever the collection already
        ' holds, and an attribute that fails at any step is skipped without stopping the others.
        Dim swStampFeature As SolidWorks.Interop.sldworks.Feature
        Dim swFeat, NextFeat As SolidWorks.Interop.sldworks.Feature
        Dim swSketch As SolidWorks.Interop.sldworks.Sketch
        Dim swSketchSegment As SolidWorks.Interop.sldworks.SketchSegment
        Dim swUtil As New VESTReadCavityData980.Extensions.classes.Utility
        Dim NumSegments As Short
        Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim StringParameter As SolidWorks.Interop.sldworks.Parameter
        Dim RandomNumberString As String
        Dim SketchEntries, SketchID As Object
        Dim SegmentIndex As Object
        Dim NumIndex As Integer

        Dim firstchild As SolidWorks.Interop.sldworks.Feature
        Dim EmbosscavityVars As stampinfo
        Dim CavityCenterPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim CavityFace2 As SolidWorks.Interop.sldworks.Face2
        ' Stays empty when the cavity face cannot be found; no Case then matches in the axis
        ' mapping below, so both offsets stay 0.
        Dim ActualFaceSide As String = ""
        Dim LayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(oApp, oPartDoc)

        'Get the number of embossing features in the cavity
        Dim NumberOfEmbossings = GetNumberOfEmbossings(oPartDoc)
        ' Center and face side are needed only for the offset step, so they are looked up once,
        ' and only when at least one emboss exists.
        If NumberOfEmbossings > 0 Then
            ' Get center of the cavity 
            If Not CavityData.IsSunCavity Then
                ' The center comes back through the ByRef argument; the Boolean result is not
                ' acted on.
                If CavityData.CavityCenterModelCord(CavityCenterPoint) Then

                End If
            Else
                ' Sun cavities take their center from a point on the cavity face, built with the
                ' application's math utility.
                With CavityData
                    Dim swMathUtility As SolidWorks.Interop.sldworks.MathUtility = swApp.GetMathUtility
                    CavityCenterPoint = .getCavityCenterPointOnFace(swMathUtility)
                End With
            End If

            ' Get Cavity face and ActualFaceSide
            If CavityData.GetCavityFace2(CavityFace2) Then
                ' The face side letter chosen here selects how model X, Y and Z are mapped to
                ' cavity X and Y for every label in this call.
                ActualFaceSide = CommonFunctions.DecideActualFaceSide(CavityFace2)
            End If

        End If
        ' Declared outside the loop and set again from each sketch's first child feature; True
        ' means no child was found and the depth stays 0.
        Dim InfiniteAxis As Boolean = True

        ' Attribute names are built from the counter, so index1 = 3 looks up
        ' "VESTATTRIBUTEEMBOSS3"; when the count is 0 the body never runs and the collection is
        ' left unchanged.
        For index1 As Short = 1 To NumberOfEmbossings
            Try
                Dim swStampFeatureName As String = String.Concat("VESTATTRIBUTEEMBOSS", index1)
                ' FeatureByName gives Nothing when no feature has this name, and that index is
                ' then skipped.
                swStampFeature = oPartDoc.FeatureByName(swStampFeatureName)
                If swStampFeature IsNot Nothing Then
                    ' The attribute object is kept before the variable is reused, because its
                    ' VESTPARAM_1, VESTPARAM_2 and VESTPARAM_3 parameters are read later for this
                    ' label.
                    swAttribute = swStampFeature.GetSpecificFeature2
                    ' The owner of the attribute feature is the feature the attribute is attached
                    ' to; work continues only if that owner is a sketch (ProfileFeature).
                    swStampFeature = swStampFeature.GetOwnerFeature
                    ' The parents array is only tested for Nothing here; the same variable is then
                    ' reused for the sketch segments.
                    SketchEntries = swStampFeature.GetParents
                    If Not IsNothing(SketchEntries) Then
                        NextFeat = swStampFeature
                        If NextFeat.GetTypeName = "ProfileFeature" Then
                            swSketch = NextFeat.GetSpecificFeature2()
                            Try
                                Dim sketchname As String = String.Empty
                                ' The sketch object also exposes the Feature interface, which
                                ' gives access to its children and name.
                                Dim extfeat As SolidWorks.Interop.sldworks.Feature = DirectCast(swSketch, SolidWorks.Interop.sldworks.Feature)
                                firstchild = Nothing
                                Try
                                    ' When the sketch has no children, indexing the result throws;
                                    ' the empty Catch leaves firstchild as Nothing.
                                    firstchild = extfeat.GetChildren()(0)
                                Catch ex As Exception
                                End Try

                                ' The first child, such as the feature built from this sketch,
                                ' decides InfiniteAxis, and later DepthOfCut is read from that
                                ' child's definition.
                                If firstchild Is Nothing Then
                                    sketchname = extfeat.Name()
                                    InfiniteAxis = True
                                Else
                                    sketchname = firstchild.Name()
                                    InfiniteAxis = False
                                End If

                                extfeat = Nothing
                            Catch ex As Exception
                            End Try

                            'get the entries in the sketch
                            SketchEntries = Nothing
                            ' GetSketchSegments gives Nothing for a sketch without segments;
                            ' Continue For then moves on to the next attribute number.
                            SketchEntries = swSketch.GetSketchSegments
                            If SketchEntries Is Nothing Then Continue For
                            NumSegments = 0
                            For SegmentIndex = LBound(SketchEntries) To UBound(SketchEntries)
                                swSketchSegment = SketchEntries(SegmentIndex)
                                If swSketchSegment.GetType = 4 Then '4 = SketchText
                                    NumSegments = NumSegments + 1
                                End If
                            Next
                            ' A second pass over the same segments looks for the one text segment
                            ' that the attribute refers to.
                            For Each swSketchSegmentd In SketchEntries

                                'if sketch text
                                swSketchSegment = swSketchSegmentd
                                If swSketchSegment.GetType = 4 Then  '4 = SketchText
                                    ' GetID returns two numbers that are joined as text for the
                                    ' comparison, so an ID of {12, 5} becomes "125".
                                    SketchID = swSketchSegment.GetID
                                    ' VESTPARAM_1 is read again for each text segment; a missing
                                    ' parameter skips the segment rather than the attribute.
                                    StringParameter = swAttribute.GetParameter("VESTPARAM_1")
                                    If StringParameter Is Nothing Then Continue For
                                    RandomNumberString = StringParameter.GetStringValue
                                    StringParameter = Nothing
                                    '' Then get the index to compare with the Swattribute
                                    If RandomNumberString = SketchID(0) & "" & SketchID(1) Then
                                        ' VESTPARAM_2 names the cavity the label is attached to
                                        ' and replaces the ID string held in RandomNumberString.
                                        StringParameter = swAttribute.GetParameter("VESTPARAM_2")
                                        If StringParameter Is Nothing Then Continue For
                                        'store the attached cavity
                                        RandomNumberString = StringParameter.GetStringValue
                                        StringParameter = Nothing

                                        Dim SKText As String = CStr(swSketchSegment.Text)

                                        NumIndex = NumIndex + 1

                                        Try

                                            ' The comparison ignores case and trims the stored ID,
                                            ' but not CavityData.CavityID; labels attached to
                                            ' other cavities are passed over and the search keeps
                                            ' going through the remaining segments.
                                            If CavityData.CavityID.ToUpperInvariant = RandomNumberString.Trim.ToUpperInvariant Then

                                                'Find diffinxy
                                                Dim swHorzReference As SolidWorks.Interop.sldworks.Entity
                                                Dim swDisplayStringPoint As SolidWorks.Interop.sldworks.MathPoint
                                                Dim FinalPointVector As SolidWorks.Interop.sldworks.MathVector

                                                'find the diff in the x and y direction
                                                swHorzReference = swSketch.GetReferenceEntity(2)


                                                '' Create transform to convert model x,y,z location to sketch x,y coordinates
                                                EmbosscavityVars.DiffInXCor = 0
                                                ' Both offsets are reset first so that a value from
                                                ' an earlier label cannot carry over into this one.
                                                EmbosscavityVars.DiffInYcor = 0
                                                If swHorzReference.GetType = 2 Or swHorzReference.GetType = 4 Then
                                                    ' Offsets are computed only when the sketch's
                                                    ' horizontal reference entity is of type 2 or 4.
                                                    ' Otherwise DiffInXCor and DiffInYcor stay 0
                                                    ' for this label.
                                                    Dim THISSketchText As SolidWorks.Interop.sldworks.SketchText
                                                    Dim swHKeypointLoc As Object
                                                    THISSketchText = CType(swSketchSegment, SolidWorks.Interop.sldworks.SketchText)
                                                    ' The text's anchor coordinates are in sketch space.
                                                    swHKeypointLoc = THISSketchText.GetCoordinates
                                                    Dim swSketchMathTransform As SolidWorks.Interop.sldworks.MathTransform
                                                    swSketchMathTransform = swSketch.ModelToSketchTransform
                                                    ' The point is multiplied by the inverse of the
                                                    ' model-to-sketch transform, which moves it from
                                                    ' sketch space into model space so it can be
                                                    ' compared with the cavity center.
                                                    swDisplayStringPoint = swMathUtil.CreatePoint(swHKeypointLoc)
                                                    swDisplayStringPoint = swDisplayStringPoint.MultiplyTransform _
                                         (swSketchMathTransform.Inverse)
                                                    swSketchMathTransform = Nothing
                                                    THISSketchText = Nothing
                                                    swHKeypointLoc = Nothing
                                                    Dim PointInSketchVector As SolidWorks.Interop.sldworks.MathVector
                                                    PointInSketchVector = swDisplayStringPoint.ConvertToVector
                                                    ' Subtracting the center gives the vector from the
                                                    ' cavity center to the text anchor, still along the
                                                    ' model axes.
                                                    FinalPointVector = PointInSketchVector.Subtract(CavityCenterPoint.ConvertToVector())
                                                    Dim DiffX_vector As Double = FinalPointVector.ArrayData(0)
                                                    Dim DiffY_vector As Double = FinalPointVector.ArrayData(1)
                                                    Dim DiffZ_vector As Double = FinalPointVector.ArrayData(2)

                                                    Dim DiffX As Double = 0
                                                    Dim DiffY As Double = 0


                                                    'Convert from the model x,y, z to the cavity x, y, z
                                                    Select Case ActualFaceSide

                                                        ' Example of the mapping: on face C a vector of
                                                        ' (0.01, 0.002, -0.005) gives DiffX 0.01 and DiffY
                                                        ' 0.005; on face D a vector of (0.002, 0.01, 0.004)
                                                        ' gives DiffX -0.004 and DiffY 0.01; on faces B and
                                                        ' F, X and Y pass through unchanged.
                                                        Case "B", "F"
                                                            DiffX = DiffX_vector
                                                            DiffY = DiffY_vector

                                                        Case "C", "A"
                                                            DiffY = -DiffZ_vector
                                                            DiffX = DiffX_vector


                                                        Case "D", "E"
                                                            DiffY = DiffY_vector
                                                            DiffX = -DiffZ_vector

                                                    End Select

                                                    EmbosscavityVars.DiffInXCor = DiffX
                                                    EmbosscavityVars.DiffInYcor = DiffY

                                                End If

                                                ' The attached cavity ID is stored as read, without
                                                ' the trimming used for the match.
                                                EmbosscavityVars.AttachedCavityID = RandomNumberString


                                                Dim SketchText As String
                                                SketchText = CStr(swSketchSegment.Text)
                                                'if the first or last symbol is a quote then remove it
                                                If Right(swSketchSegment.Text, 1) = """" Then
                                                    SketchText = Left(SketchText, Len(SketchText) - 1) ' Take out the last "" from right
                                                End If
                                                If Left(swSketchSegment.Text, 1) = """" Then
                                                    SketchText = Right(SketchText, Len(SketchText) - 1) ' Take out the first "" from left
                                                End If
                                                EmbosscavityVars.StampName = SketchText
                                                EmbosscavityVars.DepthOfCut = 0

                                                ' DepthOfCut stays 0 when the sketch has no child
                                                ' feature; otherwise the child's Thickness is read
                                                ' through late binding on its definition.
                                                If InfiniteAxis = False Then
                                                    If Not firstchild Is Nothing Then
                                                        Dim strThickness As String = firstchild.GetDefinition.Thickness
                                                        EmbosscavityVars.DepthOfCut = (strThickness)
                                                    End If

                                                End If

                                                Dim swTextFormat As SolidWorks.Interop.sldworks.TextFormat
                                                Dim strTextHeight As String

                                                ' The text format supplies the font face, style
                                                ' flags and character height stored below.
                                                swTextFormat = swSketchSegment.GetTextFormat()

                                                '(1) get font name for instance "times new roman"
                                                EmbosscavityVars.TextFont = swTextFormat.TypeFaceName

                                                'Font properties
                                                EmbosscavityVars.IsBold = swTextFormat.Bold
                                                EmbosscavityVars.IsItalic = swTextFormat.Italic
                                                EmbosscavityVars.IsUnderline = swTextFormat.Underline
                                                EmbosscavityVars.IsFontStrikeThru = swTextFormat.Strikeout

                                                'Font color
                                                EmbosscavityVars.FontColor = swSketchSegment.Color

                                                'Font height
                                                strTextHeight = CStr(swTextFormat.CharHeight)
                                                ' CharHeight is in the part's internal units and is
                                                ' converted to the unit held in LengthUnit before
                                                ' being stored as a Double.
                                                strTextHeight = swUtil.GetValueFromInternalUnit(strTextHeight, LengthUnit)
                                                EmbosscavityVars.TextHeight = CDbl(strTextHeight)

                                                StringParameter = swAttribute.GetParameter("VESTPARAM_3")
                                                ' Val reads only the leading number, so "90deg"
                                                ' gives "90" and non-numeric text gives "0"; if
                                                ' VESTPARAM_3 is missing, the call on Nothing throws
                                                ' and the label is dropped by the Catch.
                                                EmbosscavityVars.TextRotation = CStr(Val(StringParameter.GetStringValue))

                                                ' Exit For stops after the first matching text
                                                ' segment, so each attribute adds at most one entry.
                                                EmbossTextColl.Add(EmbosscavityVars)
                                                Exit For

                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                End If
                            Next

                        End If
                        ' References to SolidWorks objects are cleared so the COM objects are not
                        ' held past their use.
                        NextFeat = Nothing
                    End If
                End If


            Catch ex As Exception
            End Try
        Next

        ' All local SolidWorks references are cleared before returning.
        LayoutVariables = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swStampFeature = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swAttribute = Nothing
        NextFeat = Nothing
        StringParameter = Nothing
        swFeat = Nothing

    End Sub

    ''' <summary>
    ''' Does the same pairing and extraction as ReadEmbossText, but for the single attribute feature
    ''' named by oAttributeName. It still depends on GetNumberOfEmbossings: when that count is 0,
    ''' nothing is read even if the named feature exists.
    ''' </summary>
    Public Sub ReadEmbossTextAttachedToCavity(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByRef EmbossTextColl As Collection, ByVal CavityData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2, ByVal oAttributeName As String)
        Dim swStampFeature As SolidWorks.Interop.sldworks.Feature
        Dim NextFeat As SolidWorks.Interop.sldworks.Feature
        Dim swSketch As SolidWorks.Interop.sldworks.Sketch
        Dim swSketchSegment As SolidWorks.Interop.sldworks.SketchSegment
        Dim swUtil As New VESTReadCavityData980.Extensions.classes.Utility
        Dim NumSegments As Short
        Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
        Dim StringParameter As SolidWorks.Interop.sldworks.Parameter
        Dim RandomNumberString As String
        Dim SketchEntries, SketchID As Object
        Dim SegmentIndex As Object
        Dim NumIndex As Integer

        Dim firstchild As SolidWorks.Interop.sldworks.Feature
        Dim EmbosscavityVars As stampinfo
        Dim CavityCenterPoint As SolidWorks.Interop.sldworks.MathPoint
        Dim CavityFace2 As SolidWorks.Interop.sldworks.Face2
        Dim ActualFaceSide As String = ""
        Dim LayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(oApp, oPartDoc)

        'Get the number of embossing features in the cavity
        Dim NumberOfEmbossings = GetNumberOfEmbossings(oPartDoc)
        If NumberOfEmbossings > 0 Then
            ' Get center of the cavity 
            If Not CavityData.IsSunCavity Then
                If CavityData.CavityCenterModelCord(CavityCenterPoint) Then

                End If
            Else
                With CavityData
                    Dim swMathUtility As SolidWorks.Interop.sldworks.MathUtility = swApp.GetMathUtility
                    CavityCenterPoint = .getCavityCenterPointOnFace(swMathUtility)
                End With
            End If

            ' Get Cavity face and ActualFaceSide
            If CavityData.GetCavityFace2(CavityFace2) Then
                ActualFaceSide = CommonFunctions.DecideActualFaceSide(CavityFace2)
            End If

        End If
        Dim InfiniteAxis As Boolean = True

        ' The same count that gates the center lookup also gates reading the named attribute, so
        ' the center and face side are always set up before they are used.
        If NumberOfEmbossings > 0 Then
            Try

                ' The caller supplies the full feature name instead of a numbered
                ' VESTATTRIBUTEEMBOSS name; if no feature has that name, nothing is added.
                swStampFeature = oPartDoc.FeatureByName(oAttributeName)
                If swStampFeature IsNot Nothing Then
                    swAttribute = swStampFeature.GetSpecificFeature2
                    swStampFeature = swStampFeature.GetOwnerFeature
                    ' The parents array is only checked for Nothing before the variable is reused
                    ' for the sketch segments.
                    SketchEntries = swStampFeature.GetParents
                    If Not IsNothing(SketchEntries) Then
                        NextFeat = swStampFeature
                        If NextFeat.GetTypeName = "ProfileFeature" Then
                            swSketch = NextFeat.GetSpecificFeature2()
                            Try
                                Dim sketchname As String = String.Empty
                                Dim extfeat As SolidWorks.Interop.sldworks.Feature = DirectCast(swSketch, SolidWorks.Interop.sldworks.Feature)
                                firstchild = Nothing
                                Try
                                    ' No children makes the indexing throw, which is caught, so
                                    ' InfiniteAxis becomes True and the depth stays 0.
                                    firstchild = extfeat.GetChildren()(0)
                                Catch ex As Exception
                                End Try

                                If firstchild Is Nothing Then
                                    sketchname = extfeat.Name()
                                    InfiniteAxis = True
                                Else
                                    sketchname = firstchild.Name()
                                    InfiniteAxis = False
                                End If

                                extfeat = Nothing
                            Catch ex As Exception
                            End Try

                            'get the entries in the sketch
                            SketchEntries = Nothing
                            SketchEntries = swSketch.GetSketchSegments
                            ' With only one attribute to handle, a sketch with no segments ends
                            ' the whole call rather than moving to another attribute.
                            If SketchEntries Is Nothing Then Exit Sub
                            NumSegments = 0
                            For SegmentIndex = LBound(SketchEntries) To UBound(SketchEntries)
                                swSketchSegment = SketchEntries(SegmentIndex)
                                If swSketchSegment.GetType = 4 Then '4 = SketchText
                                    NumSegments = NumSegments + 1
                                End If
                            Next

                            ' The loop searches for the text segment whose joined ID equals
                            ' VESTPARAM_1 and whose VESTPARAM_2 names this cavity.
                            For Each swSketchSegmentd In SketchEntries

                                'if sketch text
                                swSketchSegment = swSketchSegmentd
                                If swSketchSegment.GetType = 4 Then  '4 = SketchText
                                    SketchID = swSketchSegment.GetID
                                    StringParameter = swAttribute.GetParameter("VESTPARAM_1")
                                    If StringParameter Is Nothing Then Continue For
                                    RandomNumberString = StringParameter.GetStringValue
                                    StringParameter = Nothing
                                    '' Then get the index to compare with the Swattribute
                                    If RandomNumberString = SketchID(0) & "" & SketchID(1) Then
                                        StringParameter = swAttribute.GetParameter("VESTPARAM_2")
                                        If StringParameter Is Nothing Then Continue For
                                        'store the attached cavity
                                        RandomNumberString = StringParameter.GetStringValue
                                        StringParameter = Nothing

                                        Dim SKText As String = CStr(swSketchSegment.Text)

                                        NumIndex = NumIndex + 1

                                        Try

                                            ' The trimmed attribute ID is compared to the cavity
                                            ' ID without regard to case; any exception from this
                                            ' point on discards only this segment's label.
                                            If CavityData.CavityID.ToUpperInvariant = RandomNumberString.Trim.ToUpperInvariant Then

                                                'Find diffinxy
                                                Dim swHorzReference As SolidWorks.Interop.sldworks.Entity
                                                Dim swDisplayStringPoint As SolidWorks.Interop.sldworks.MathPoint
                                                Dim FinalPointVector As SolidWorks.Interop.sldworks.MathVector

                                                'find the diff in the x and y direction
                                                swHorzReference = swSketch.GetReferenceEntity(2)


                                                '' Create transform to convert model x,y,z location to sketch x,y coordinates
                                                EmbosscavityVars.DiffInXCor = 0
                                                ' Offsets start at 0 and keep that value unless the
                                                ' reference entity's type allows the transform
                                                ' below.
                                                EmbosscavityVars.DiffInYcor = 0
                                                If swHorzReference.GetType = 2 Or swHorzReference.GetType = 4 Then
                                                    Dim THISSketchText As SolidWorks.Interop.sldworks.SketchText
                                                    Dim swHKeypointLoc As Object
                                                    THISSketchText = CType(swSketchSegment, SolidWorks.Interop.sldworks.SketchText)
                                                    swHKeypointLoc = THISSketchText.GetCoordinates
                                                    Dim swSketchMathTransform As SolidWorks.Interop.sldworks.MathTransform
                                                    swSketchMathTransform = swSketch.ModelToSketchTransform
                                                    ' The inverse transform carries the text anchor from
                                                    ' sketch space into model space before the cavity
                                                    ' center is subtracted.
                                                    swDisplayStringPoint = swMathUtil.CreatePoint(swHKeypointLoc)
                                                    swDisplayStringPoint = swDisplayStringPoint.MultiplyTransform _
                                         (swSketchMathTransform.Inverse)
                                                    swSketchMathTransform = Nothing
                                                    THISSketchText = Nothing
                                                    swHKeypointLoc = Nothing
                                                    Dim PointInSketchVector As SolidWorks.Interop.sldworks.MathVector
                                                    PointInSketchVector = swDisplayStringPoint.ConvertToVector
                                                    FinalPointVector = PointInSketchVector.Subtract(CavityCenterPoint.ConvertToVector())
                                                    Dim DiffX_vector As Double = FinalPointVector.ArrayData(0)
                                                    Dim DiffY_vector As Double = FinalPointVector.ArrayData(1)
                                                    Dim DiffZ_vector As Double = FinalPointVector.ArrayData(2)

                                                    Dim DiffX As Double = 0
                                                    Dim DiffY As Double = 0


                                                    'Convert from the model x,y, z to the cavity x, y, z
                                                    Select Case ActualFaceSide

                                                        ' Faces B and F keep model X and Y; C and A use X
                                                        ' and the negated Z as Y; D and E use the negated Z
                                                        ' as X and keep Y.
                                                        Case "B", "F"
                                                            DiffX = DiffX_vector
                                                            DiffY = DiffY_vector

                                                        Case "C", "A"
                                                            DiffY = -DiffZ_vector
                                                            DiffX = DiffX_vector


                                                        Case "D", "E"
                                                            DiffY = DiffY_vector
                                                            DiffX = -DiffZ_vector

                                                    End Select

                                                    EmbosscavityVars.DiffInXCor = DiffX
                                                    EmbosscavityVars.DiffInYcor = DiffY

                                                End If

                                                EmbosscavityVars.AttachedCavityID = RandomNumberString


                                                Dim SketchText As String
                                                SketchText = CStr(swSketchSegment.Text)
                                                'if the first or last symbol is a quote then remove it
                                                If Right(swSketchSegment.Text, 1) = """" Then
                                                    ' The closing and opening quotes are removed
                                                    ' independently, each based on the segment's
                                                    ' original text.
                                                    SketchText = Left(SketchText, Len(SketchText) - 1) ' Take out the last "" from right
                                                End If
                                                If Left(swSketchSegment.Text, 1) = """" Then
                                                    SketchText = Right(SketchText, Len(SketchText) - 1) ' Take out the first "" from left
                                                End If
                                                EmbosscavityVars.StampName = SketchText
                                                EmbosscavityVars.DepthOfCut = 0

                                                If InfiniteAxis = False Then
                                                    If Not firstchild Is Nothing Then
                                                        ' Thickness is read through late binding from the
                                                        ' first child's definition and becomes the depth of
                                                        ' cut.
                                                        Dim strThickness As String = firstchild.GetDefinition.Thickness
                                                        EmbosscavityVars.DepthOfCut = (strThickness)
                                                    End If

                                                End If

                                                Dim swTextFormat As SolidWorks.Interop.sldworks.TextFormat
                                                Dim strTextHeight As String

                                                swTextFormat = swSketchSegment.GetTextFormat()

                                                '(1) get font name for instance "times new roman"
                                                EmbosscavityVars.TextFont = swTextFormat.TypeFaceName

                                                'Font properties
                                                EmbosscavityVars.IsBold = swTextFormat.Bold
                                                EmbosscavityVars.IsItalic = swTextFormat.Italic
                                                EmbosscavityVars.IsUnderline = swTextFormat.Underline
                                                EmbosscavityVars.IsFontStrikeThru = swTextFormat.Strikeout

                                                'Font color
                                                EmbosscavityVars.FontColor = swSketchSegment.Color

                                                'Font height
                                                strTextHeight = CStr(swTextFormat.CharHeight)
                                                ' The character height is converted out of internal
                                                ' units into the unit held in LengthUnit.
                                                strTextHeight = swUtil.GetValueFromInternalUnit(strTextHeight, LengthUnit)
                                                EmbosscavityVars.TextHeight = CDbl(strTextHeight)

                                                StringParameter = swAttribute.GetParameter("VESTPARAM_3")
                                                ' Val turns the stored rotation text into a number
                                                ' before it is written back as a string, so text
                                                ' without a leading number becomes "0".
                                                EmbosscavityVars.TextRotation = CStr(Val(StringParameter.GetStringValue))

                                                ' The single matching label is added and the search
                                                ' ends, so this call adds at most one entry.
                                                EmbossTextColl.Add(EmbosscavityVars)
                                                Exit For

                                            End If
                                        Catch ex As Exception
                                        End Try
                                    End If

                                End If
                            Next

                        End If
                        NextFeat = Nothing
                    End If
                End If

            Catch ex As Exception
            End Try
        End If

        ' Local SolidWorks references are released before returning.
        LayoutVariables = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swStampFeature = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swAttribute = Nothing
        NextFeat = Nothing
        StringParameter = Nothing
    End Sub

End Class
