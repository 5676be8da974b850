' Helpers for a SolidWorks add-in that work with cavity features, their attributes and drawing
' documents. GetUnderOffset reads a stored "dimension;value" pair from a cavity's attribute. It
' uses GetSelectionSketch to find the defining sketch through the feature parent tree and
' EvaluateToDoubleT to parse fractional text. GetOrificeParentCavBottomPortInfo resolves a parent
' cavity by GUID and passes it to GetBottomPortInfo. The attribute lookups catch exceptions and
' report a missing set or parameter as False. GetUniqueCavitiesFaceFromGroupBHFeature combines a
' stored XML footprint with per-face attributes to keep one face per cavity ID.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Xml
Imports VESTDatabaseUtility980

Partial Public Module CommonFunctions
    ''' <summary>
    ''' Attribute name passed to GetStoredVirtualCavAttribute; its XML value supplies the
    ''' FootPrintID that faces must match in GetUniqueCavitiesFaceFromGroupBHFeature.
    ''' </summary>
    Public Const ATTB_FEATURECAVITYSTRUCTURE As String = "FeatureCavityStructure"
    ''' <summary>
    ''' Face attribute definition tried first when reading group faces; it declares eight string
    ''' parameters.
    ''' </summary>
    Public Const ATTSET_GROUPBH As String = "MDToolsGroupBH"
    ''' <summary>
    ''' Fallback face attribute definition, tried when a face has no ATTSET_GROUPBH attribute; it
    ''' declares the same parameters plus IsDimensionFromThisCavity and Free.
    ''' </summary>
    Public Const ATTSET_GROUPBHNew As String = "MDToolsGroupBH1"
    ''' <summary>
    ''' Its length plus 2 (7 + 2 = 9 characters) is cut from the end of feature names so that a
    ''' face's feature and the cavity feature can be compared by base name.
    ''' </summary>
    Public Const GROUPBHNAME As String = "BHGroup"

    ''' <summary>
    ''' Method to get Under Offset for Orifice.
    ''' </summary>
    Public Function GetUnderOffset(ByVal UCData As VESTReadCavityData980.Extensions.classes.CavityData, ByVal LengthUnit As swLengthUnit_e) As Double
        ' The result comes from the cavity's attribute sub-feature, which must directly follow the
        ' first sub-feature (the sketch feature); any other layout returns 0 before the
        ' virtual-cavity check is reached.
        Const SKETCH_INDEX As Short = 0
        Const ATTRIBUTE_INDEX As Short = 1
        Dim CenterOffsetStr As String, CenterOffset As Double
        Dim oSketch As Sketch
        Dim oSklFeat As Feature
        Dim oAttrF As Feature
        Dim oAttr As Attribute
        Dim oParam As Parameter
        Dim oDimension As Dimension
        Dim oCavFeature As Feature
        Dim RemValue As String
        Dim statusDoubleStr As Short
        Dim dimValue As Object
        Dim sval As String
        Dim oUtility As New VESTReadCavityData980.Extensions.classes.Utility

        ' The cavity's first sub-feature is taken as its defining sketch; that sketch is replaced
        ' later by the one GetSelectionSketch finds.
        oCavFeature = UCData.swFeature

        oSklFeat = oCavFeature.GetFirstSubFeature()
        oSketch = oSklFeat.GetSpecificFeature2()

        oAttrF = oSklFeat.GetNextSubFeature
        ' A missing sub-feature, or one that is not an Attribute, gives 0.
        If Not (oAttrF Is Nothing) Then
            If oAttrF.GetTypeName() = "Attribute" Then
                oAttr = oAttrF.GetSpecificFeature2()
            Else
                GetUnderOffset = 0
                Exit Function
            End If
        Else
            GetUnderOffset = 0
            Exit Function
        End If

        ' Virtual cavities have no sketch dimension to measure, so the offset stored in Free5 is
        ' returned as is.
        If UCData.IsVirtual Then
            CenterOffset = UCData.Free5
            GetUnderOffset = CenterOffset
            Exit Function
        End If

        oParam = oAttr.GetParameter("Centeroffset")
        sval = Trim(oParam.GetStringValue())

        ' An empty or one-character parameter leaves CenterOffset at its default of 0.
        If sval = "" Then
            Exit Function
        End If

        If Len(sval) <= 1 Then Exit Function

        ' The parameter holds "dimensionName;storedValue"; for example, "D1@Sketch1;1/2" gives ';'
        ' at position 11, so RemValue becomes "1/2" and sval becomes "D1@Sketch1".
        statusDoubleStr = InStr(1, sval, ";")
        RemValue = Right(sval, Len(sval) - statusDoubleStr)
        sval = Left(sval, statusDoubleStr - 1)
        If sval = "" Then Exit Function

        ' If no matching sketch is found, CenterOffset stays 0 and 0 is returned.
        If GetSelectionSketch(UCData, oSketch) Then
            oCavFeature = oSketch
            ' The named dimension is looked up on the found sketch through a late-bound Parameter
            ' call.
            oDimension = oCavFeature.Parameter(sval)
            ' GetSystemValue3 returns an array of values in system units for the active
            ' configuration; only the first element is used.
            dimValue = oDimension.GetSystemValue3(swInConfigurationOpts_e.swThisConfiguration, "")

            ' The stored value is used when it is twice the measured dimension within 0.0001. For
            ' example, a dimension of 0.25 with a stored "1/2" gives |0.5 - 0.5| < 0.0001, so the
            ' result is 0.5. With a stored "3/8" the difference is 0.125, so the result is the
            ' measured 0.25.
            If Math.Abs(2 * oUtility.GetValueFromInternalUnit(dimValue(0), LengthUnit) - EvaluateToDoubleT(RemValue)) < 0.0001 Then
                CenterOffset = EvaluateToDoubleT(RemValue)
            Else
                CenterOffset = CStr(oUtility.GetValueFromInternalUnit(dimValue(0), LengthUnit))
            End If

            oDimension = Nothing
            oCavFeature = Nothing
        End If

        GetUnderOffset = CenterOffset
    End Function

    ''' <summary>
    ''' Method used to retrieve the sketch used in cavity definition for the selected cavity.
    ''' </summary>
    ''' <param name="oCavity">Cavity Data</param>
    ''' <param name="oSketch">Reference to the sketch used in cavity definition</param>
    Public Function GetSelectionSketch(ByVal oCavity As VESTReadCavityData980.Extensions.classes.CavityData, ByRef oSketch As Sketch) As Boolean
        ' Searches the cavity feature's grandparents for a ProfileFeature whose first sub-feature
        ' is named "Cavity-ID..." and whose REFFEATUREID parameter equals the cavity's ID. The
        ' first match is returned through oSketch with True. Otherwise oSketch is left as passed
        ' in and the result is False.
        Dim CavityID As String
        Dim oParentsF As Object
        Dim oParams As Parameter
        Dim oFeature, oProfileFeat As Feature
        Dim oAttr As Attribute
        Dim oParent As Object
        Dim oStr As String
        Dim lCnt1 As Boolean
        Dim l1 As Object
        Dim k As Short
        Dim Str As String
        Dim strFirstNineWords As String

        CavityID = oCavity.CavityID

        ' "Cavity-ID" is exactly 9 characters, matching the Left(name, 9) prefix test below.
        Str = "Cavity-ID"

        oFeature = oCavity.swFeature

        oParentsF = oFeature.GetParents
        ' True while still searching; both loop conditions test it, so the first match ends the
        ' outer and inner scans.
        lCnt1 = True
        If Not IsNothing(oParentsF) Then
            l1 = LBound(oParentsF)
            Do While l1 <= UBound(oParentsF) And lCnt1
                oFeature = oParentsF(l1)
                oParent = oFeature.GetParents
                If Not IsNothing(oParent) Then
                    k = LBound(oParent)
                    Do While k <= UBound(oParent) And lCnt1
                        oProfileFeat = oParent(k)
                        If oProfileFeat.GetTypeName = "ProfileFeature" Then
                            oFeature = oProfileFeat.GetFirstSubFeature()
                            If Not (oFeature Is Nothing) Then
                                ' The sub-feature is taken as an Attribute so that its
                                ' REFFEATUREID parameter can be read.
                                oAttr = oFeature.GetSpecificFeature2()
                                If Not (oAttr Is Nothing) Then
                                    oParams = oAttr.GetParameter("REFFEATUREID")
                                    If Not (oParams Is Nothing) Then
                                        strFirstNineWords = Left(oFeature.Name, 9)
                                        ' A match needs both the ID value and the sub-feature name
                                        ' prefix; either alone is not enough.
                                        If oParams.GetStringValue() = CavityID And strFirstNineWords = Str Then
                                            lCnt1 = False
                                            oSketch = oProfileFeat.GetSpecificFeature2()
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        k = k + 1
                    Loop
                End If
                l1 = l1 + 1
            Loop
        End If

        If lCnt1 Then
            GetSelectionSketch = False
        Else
            GetSelectionSketch = True
        End If
        oFeature = Nothing
        oAttr = Nothing
        oParams = Nothing
        oProfileFeat = Nothing
    End Function

    ''' <summary>
    ''' Parses plain numbers, fractions "a/b" and mixed numbers "w-a/b". For example, "1-3/4" gives
    ''' 1 + 3/4 = 1.75, "3/8" gives 0.375 and "" gives 0. IsNumeric and CDbl follow the current
    ''' culture.
    ''' </summary>
    Public Function EvaluateToDoubleT(ByVal CDia As String) As Double
        Dim SNum, SDen, SIdia As String
        Dim sCDia As String

        sCDia = CDia

        Select Case sCDia
            Case ""
                EvaluateToDoubleT = 0

            Case Else

                If IsNumeric(CDia) Then

                    EvaluateToDoubleT = CDbl(CDia)

                ElseIf Not (IsNumeric(CDia)) Then
                    Dim sinchStr() As String
                    sinchStr = Split(CDia, "-")
                    ' Exactly one hyphen means a mixed number: the whole part comes before the
                    ' hyphen and the fraction after it.
                    If UBound(sinchStr) = 1 Then
                        SIdia = sinchStr(0)

                        sinchStr = Split(sinchStr(1), "/")
                        SNum = sinchStr(0)
                        SDen = sinchStr(1)
                        EvaluateToDoubleT = CDbl(SIdia) + (CDbl(SNum) / CDbl(SDen))
                    Else
                        ' Any other non-numeric text is treated as a plain fraction; text without
                        ' '/' has no second element and raises an exception to the caller.
                        sinchStr = Split(CDia, "/")
                        SNum = sinchStr(0)
                        SDen = sinchStr(1)
                        EvaluateToDoubleT = CDbl(SNum) / CDbl(SDen)
                    End If
                End If
        End Select
    End Function

    ''' <summary>
    ''' Method used to retrieve the orifice applied cavity bottom port information in flow driven module.
    ''' </summary>
    ''' <param name="swApp">Solidworks Application</param>
    ''' <param name="swModel">Solidworks Model Document</param>
    ''' <param name="OrificeCavData">Orifice Cavity data</param>
    ''' <param name="NetFlow">Net Flow value</param>
    ''' <param name="NetType">Net Type</param>
    ''' <param name="NetName">Net Name</param>
    Public Sub GetOrificeParentCavBottomPortInfo(ByVal swApp As SldWorks, ByVal swModel As ModelDoc2, ByVal OrificeCavData As VESTReadCavityData980.Extensions.classes.CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        ' Free1 of the orifice cavity holds its parent cavity's GUID. The ByRef outputs stay
        ' unchanged when the orifice is Nothing, the GUID is blank or no cavity matches it.
        Dim ParentCavityUID As String
        Dim oCavityData As VESTReadCavityData980.Extensions.classes.CavityData

        If OrificeCavData Is Nothing Then Exit Sub

        ParentCavityUID = OrificeCavData.Free1

        If ParentCavityUID.Trim = "" Then Exit Sub

        ' LayoutVariables is built with no arguments and used here only to resolve the GUID to
        ' cavity data.
        Dim oLayoutVar As VESTReadCavityData980.Extensions.classes.LayoutVariables = New VESTReadCavityData980.Extensions.classes.LayoutVariables(Nothing, Nothing)
        oCavityData = oLayoutVar.GetCavityDataWithGUID(swApp, swModel, ParentCavityUID)
        If oCavityData Is Nothing Then Exit Sub

        GetBottomPortInfo(oCavityData, NetFlow, NetType, NetName)
    End Sub
    ''' <summary>
    ''' For cavities whose type is not "CV", port 1 is reported as the bottom port. For "CV"
    ''' cavities the first port (1-based) whose diameter evaluates to 0 is used; if none does, the
    ''' outputs stay unchanged.
    ''' </summary>
    Private Sub GetBottomPortInfo(ByVal Cavity As VESTReadCavityData980.Extensions.classes.CavityData, ByRef NetFlow As String, ByRef NetType As String, ByRef NetName As String)
        Dim i As Integer
        Dim oCavity As VESTReadCavityData980.Extensions.classes.CavityData
        oCavity = Cavity

        If UCaseN(Cavity.CavityType) <> "CV" Then
            NetFlow = oCavity.GetPortFlow(1)
            NetType = oCavity.GetPortType(1)
            NetName = oCavity.GetPortNetName(1)
            Exit Sub
        End If

        For i = 1 To oCavity.NumberOfPorts

            If EvaluateToDoubleT(oCavity.GetPortDiameter(i)) = 0 Then
                NetFlow = oCavity.GetPortFlow(i)
                NetType = oCavity.GetPortType(i)
                NetName = oCavity.GetPortNetName(i)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Compares ProductName with each FeatureManager tab name, ignoring case, and returns True on
    ''' the first match. Nothing inputs, no match or any exception give False.
    ''' </summary>
    Public Function IsMDToolsBrowserTabExists(ByVal ProductName As String, ByVal swModel As ModelDoc2) As Boolean
        Dim oModelViewMgr As ModelViewManager
        Dim arrTabName() As Object
        Dim i As Integer, Count As Integer

        If swModel Is Nothing Or ProductName Is Nothing Then Exit Function

        Count = 0

        Try

            oModelViewMgr = swModel.ModelViewManager
            arrTabName = oModelViewMgr.GetFeatureManagerTabs()
            Count = UBound(arrTabName) + 1

            For i = 0 To UBound(arrTabName)
                If (ProductName.ToUpperInvariant = arrTabName(i).ToString.ToUpperInvariant) Then
                    Return (True)
                End If
            Next

        Catch ex As Exception
        End Try

        Return (False)

    End Function
    ''' <summary>
    ''' Converts the decimal separator only when the text holds exactly one of '.' and ','. In a
    ''' culture using ',', "2.5" becomes "2,5" and "1.2.3" becomes "1,2,3". Text with both (e.g.
    ''' "1,234.5") or neither is returned unchanged, and Nothing gives an empty string.
    ''' </summary>
    Friend Function ConvertToCurrentDecimalSeperator(ByVal InputStr As String) As String
        If InputStr Is Nothing Then
            Return String.Empty
        ElseIf (InputStr.Contains(".") Xor InputStr.Contains(",")) Then
            If InputStr.Contains(".") And (CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator <> ".") Then
                InputStr = InputStr.Replace(".", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If

            If InputStr.Contains(",") And (CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator <> ",") Then
                InputStr = InputStr.Replace(",", CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            End If

            Return InputStr
        Else
            Return InputStr
        End If
    End Function

    ''' <summary>
    ''' An attribute set is found as a feature named after the set; FeatureByName is called
    ''' late-bound, and any exception counts as not found.
    ''' </summary>
    Public Function isPartComponentDefAttributeSetExist(ByVal oModel As ModelDoc2, ByVal AttributeSetName As String) As Boolean
        Dim ofeat As Feature

        Try

            ofeat = CObj(oModel).FeatureByName(AttributeSetName)
            If Not ofeat Is Nothing Then
                isPartComponentDefAttributeSetExist = True
            Else
                isPartComponentDefAttributeSetExist = False
            End If
            ofeat = Nothing

        Catch ex As Exception
            isPartComponentDefAttributeSetExist = False
            ofeat = Nothing
        End Try

    End Function

    ''' <summary>
    ''' AttributeValue is written only when the call returns True; a missing set feature leaves
    ''' oparam Nothing, so the result is False.
    ''' </summary>
    Public Function isPartComponentDefAttributeExist(ByVal oModel As ModelDoc2, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim ofeat As Feature
        Dim oAttribute As Attribute
        Dim oparam As Parameter

        Try
            ofeat = CObj(oModel).FeatureByName(AttributeSetName)
            If Not ofeat Is Nothing Then
                oAttribute = ofeat.GetSpecificFeature2
                oparam = oAttribute.GetParameter(ATTBName)
            End If

            ofeat = Nothing
            oAttribute = Nothing
            If Not oparam Is Nothing Then
                AttributeValue = oparam.GetStringValue
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            Return (False)
        End Try
    End Function

    ''' <summary>
    ''' The drawing is reached through its ModelDoc2 interface so that FeatureByName can be called
    ''' late-bound, as in the part variant.
    ''' </summary>
    Public Function isDrawingAttributeSetExist(ByVal oDrawingDoc As DrawingDoc, ByVal AttributeSetName As String) As Boolean
        Dim oFeat As Feature
        Dim oModel As ModelDoc2

        oModel = oDrawingDoc
        Try
            oFeat = CObj(oModel).FeatureByName(AttributeSetName)
            If (oFeat IsNot Nothing) Then
                isDrawingAttributeSetExist = True
                oFeat = Nothing
            Else
                isDrawingAttributeSetExist = False
                oFeat = Nothing
            End If

        Catch ex As Exception
            isDrawingAttributeSetExist = False
            oFeat = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Same lookup as isPartComponentDefAttributeExist, made directly on the drawing document.
    ''' </summary>
    Public Function isDrawingAttributeExist(ByVal oDrawingDoc As DrawingDoc, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim ofeat As Feature
        Dim oAttribute As Attribute
        Dim oparam As Parameter

        Try
            ofeat = oDrawingDoc.FeatureByName(AttributeSetName)
            If Not ofeat Is Nothing Then
                oAttribute = ofeat.GetSpecificFeature2
                oparam = oAttribute.GetParameter(ATTBName)
            End If

            ofeat = Nothing
            oAttribute = Nothing
            If Not oparam Is Nothing Then
                AttributeValue = oparam.GetStringValue
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            Return (False)
        End Try

    End Function
    ''' <summary>
    ''' Scans every sub-feature of ofeat; each Attribute sub-feature replaces oparam with its lookup
    ''' of ATTBName, so the last Attribute scanned decides the result. AttributeSetName and
    ''' oDrawingDoc do not take part in the lookup.
    ''' </summary>
    Public Function isDrawingAttributeExistForSWTable(ByVal oDrawingDoc As DrawingDoc, ByVal ofeat As Feature, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oAttribute As Attribute
        Dim oparam As Parameter
        Dim oSubFeat As Feature
        Try

            ' An exception inside the scan stops it but keeps any parameter already found, which
            ' is then reported below.
            Try

                oSubFeat = ofeat.GetFirstSubFeature
                Do While IsNothing(oSubFeat) = False
                    If LCase(oSubFeat.GetTypeName) = LCase("Attribute") Then
                        oAttribute = oSubFeat.GetSpecificFeature2
                        If IsNothing(oSubFeat) = False Then
                            oparam = oAttribute.GetParameter(ATTBName)
                        End If
                    End If
                    oSubFeat = oSubFeat.GetNextSubFeature
                Loop

            Catch ex As Exception

            End Try

            ofeat = Nothing
            oAttribute = Nothing
            If Not oparam Is Nothing Then
                AttributeValue = oparam.GetStringValue
                Return (True)
            Else
                Return (False)
            End If
        Catch ex As Exception
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Same scan as isDrawingAttributeExistForSWTable: the last Attribute sub-feature's lookup of
    ''' ATTBName decides the result.
    ''' </summary>
    Public Function isDrawingAttributeExistForSWDimension(ByVal oDrawingDoc As DrawingDoc, ByVal ofeat As Feature, ByVal AttributeSetName As String, ByVal ATTBName As String, ByRef AttributeValue As String) As Boolean
        Dim oAttribute As Attribute
        Dim oparam As Parameter
        Dim oSubFeat As Feature
        Try

            Try


                oSubFeat = ofeat.GetFirstSubFeature
                Do While IsNothing(oSubFeat) = False
                    If LCase(oSubFeat.GetTypeName) = LCase("Attribute") Then
                        oAttribute = oSubFeat.GetSpecificFeature2

                        If IsNothing(oSubFeat) = False Then
                            oparam = oAttribute.GetParameter(ATTBName)
                        End If
                    End If
                    oSubFeat = oSubFeat.GetNextSubFeature
                Loop

            Catch ex As Exception

            End Try

            ofeat = Nothing
            oAttribute = Nothing
            If Not oparam Is Nothing Then
                AttributeValue = oparam.GetStringValue
                Return (True)
            Else
                Return (False)
            End If

        Catch ex As Exception
            Return (False)
        End Try
    End Function
    ''' <summary>
    ''' Returns CInt of user preference toggle 0: True becomes -1 and False becomes 0; a Nothing
    ''' application also gives 0.
    ''' </summary>
    Public Function GetDocumentDimensionsSettings(ByVal SwAppObj As SldWorks) As Integer

        Dim bret As Boolean

        If Not SwAppObj Is Nothing Then
            bret = SwAppObj.GetUserPreferenceToggle(0)
            Return CInt(bret)
        End If

    End Function
    ''' <summary>
    ''' Set Document Dimension Settings.
    ''' </summary>
    ''' <param name="SwAppObj">SolidWorks Application Object.</param>
    ''' <param name="ArrowSlidevalue">Integer word.</param>
    Public Sub SetDocumentDimensionsSettings(ByVal SwAppObj As SldWorks, ByVal ArrowSlidevalue As Integer)
        ' Values 0, 1 and 2 set the toggle with the same number, and any other value sets toggle
        ' 3. The shown code only ever sets a toggle to True and never clears the others.
        Const SWDocDimensionAllInside As Integer = 0
        Const SWDOCDimensionAllOutside As Integer = 1
        Const SWDocDimensionSmartDimensioningPlacement As Integer = 2
        Const SWDocDimensionArrowsAutoMagnetInside As Integer = 3

        If ArrowSlidevalue = SWDocDimensionAllInside Then
            SwAppObj.SetUserPreferenceToggle(SWDocDimensionAllInside, True)
        ElseIf ArrowSlidevalue = SWDOCDimensionAllOutside Then
            SwAppObj.SetUserPreferenceToggle(SWDOCDimensionAllOutside, True)
        ElseIf ArrowSlidevalue = SWDocDimensionSmartDimensioningPlacement Then
            SwAppObj.SetUserPreferenceToggle(SWDocDimensionSmartDimensioningPlacement, True)
        Else
            SwAppObj.SetUserPreferenceToggle(SWDocDimensionArrowsAutoMagnetInside, True)
        End If
    End Sub
    ''' <summary>
    ''' Returns True when the character falls outside the allowed set: letters, digits, space,
    ''' backspace (\b inside a character class) and the listed punctuation. For example, '5' gives
    ''' False and '@' gives True; textBoxFeild is not read.
    ''' </summary>
    Public Function IntFeild_onkeyPress(ByRef KeyAscii As Char, ByVal textBoxFeild As TextBox) As Boolean

        Dim objNotNumberPattern As Regex = _
         New Regex("^[a-zA-Z0-9#*()_+=[\]{}|\\\/""\b, . -]*$")
        Dim objNotNumberMatcher As Match = _
        objNotNumberPattern.Match(KeyAscii)

        If Not objNotNumberMatcher.Success Then


            Return (True)

        Else

            Return False

        End If
    End Function
    ''' <summary>
    ''' To get the unique faces from Group feature of a particular cavity feature
    ''' </summary>
    ''' <param name="oApplication">current solidworks session</param>
    ''' <param name="oCavityFeature">feature to find the faces</param>
    ''' <returns>Unique set of cavities faces</returns>
    ''' <remarks>By changing this method, we are providing one feature for each cavity which is an approach
    ''' to handle the faces in better way</remarks>
    Public Function GetUniqueCavitiesFaceFromGroupBHFeature(ByRef oApplication As SldWorks, ByRef oCavityFeature As Feature) As Collection
        ' Reads the cavity's stored footprint ID and then walks the cavity feature's faces. A face
        ' is kept if its feature shares the cavity's base name, its group attribute matches the
        ' footprint, and its HoleCavityID is not already in the collection. The result is keyed by
        ' HoleCavityID, so each cavity contributes at most one face.
        Dim FacesArr As Object
        Dim oFace As Face2
        Dim oPort As Face2
        Dim oRet As Boolean
        Dim FacesColl As New Collection
        Dim oEntity As Entity
        Dim oAttributeWasp As Attribute = Nothing
        Dim oAttributeWaspParam As Parameter = Nothing
        Dim oAttributeDef As AttributeDef = Nothing
        Dim oAttributeDefGroupBH As AttributeDef = Nothing
        Dim strFootPrint As String = ""
        Dim strXml As String

        ' The XML value of the FeatureCavityStructure attribute supplies the FootPrintID; if it is
        ' absent or fails to parse, strFootPrint stays "".
        strXml = GetStoredVirtualCavAttribute(oApplication, CType(oApplication.ActiveDoc, ModelDoc2), oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)


        If strXml IsNot Nothing Then
            Try
                Dim oxmlDoc As XmlDocument = New XmlDocument
                oxmlDoc.LoadXml(strXml)
                Dim oxmlNodeList As XmlNodeList
                oxmlNodeList = oxmlDoc.GetElementsByTagName("FootPrintID")
                If oxmlNodeList.Count > 0 Then
                    ' Only the first FootPrintID element is read, using the text of its first
                    ' child node.
                    strFootPrint = oxmlNodeList(0).ChildNodes.Item(0).InnerText.Trim()
                End If
            Catch ex As Exception

            End Try
        End If

        FacesArr = oCavityFeature.GetFaces
        If Not FacesArr Is Nothing Then
            ' The definition is rebuilt on every call and serves only as a key for FindAttribute
            ' on each face.
            oAttributeDef = oApplication.DefineAttribute(ATTSET_GROUPBH)
            oRet = oAttributeDef.AddParameter("HoleCavityID", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("PortApplicationName", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("HoleFootprintID", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("CavityVersion", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("PersistentID", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("HoleMachiningID", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("CavityXDim", CInt(swParamType_e.swParamTypeString), 0, 0)
            oRet = oAttributeDef.AddParameter("CavityYDim", CInt(swParamType_e.swParamTypeString), 0, 0)
            oAttributeDefGroupBH = oAttributeDef

            For Each FaceObj As Object In FacesArr
                oFace = CType(FaceObj, Face2)
                Try
                    ' Both names lose their last 9 characters before an upper-case, trimmed
                    ' comparison; for example, "HOLE1_BHGroup_1" (15 characters) becomes "HOLE1_".
                    ' Names shorter than 9 characters make Left throw, and the face is skipped.
                    If Left(oFace.GetFeature.Name, Len(oFace.GetFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper Then
                        Continue For
                    End If
                Catch ex As Exception
                    Continue For
                End Try
                oEntity = oFace

                'here we can get the attribute which is created in MDTools
                oAttributeWasp = oEntity.FindAttribute(oAttributeDefGroupBH, 0)

                'If no attribute,define a attribute
                If oAttributeWasp Is Nothing Then

                    ' Faces lacking the first attribute type are checked for the fallback
                    ' definition with ten parameters.
                    oAttributeDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)

                    oRet = oAttributeDef.AddParameter("HoleCavityID", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("PortApplicationName", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("HoleFootprintID", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("CavityVersion", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("PersistentID", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("HoleMachiningID", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("CavityXDim", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("CavityYDim", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("IsDimensionFromThisCavity", CInt(swParamType_e.swParamTypeString), 0, 0)
                    oRet = oAttributeDef.AddParameter("Free", CInt(swParamType_e.swParamTypeString), 0, 0)

                    'here we can get the attribute which is created in MDTools
                    oAttributeWasp = oEntity.FindAttribute(oAttributeDef, 0)

                End If

                ' Faces with neither attribute type are skipped.
                If Not oAttributeWasp Is Nothing Then
                    oAttributeWaspParam = oAttributeWasp.GetParameter("HoleFootprintID")
                    If oAttributeWaspParam Is Nothing = False Then
                        ' When the face's HoleFootprintID is present, it must equal the stored
                        ' footprint, ignoring case and surrounding spaces.
                        If strFootPrint.Trim.ToUpperInvariant <> oAttributeWaspParam.GetStringValue.ToUpperInvariant.Trim Then Continue For
                    End If

                    oAttributeWaspParam = oAttributeWasp.GetParameter("HoleCavityID")
                    If Not oAttributeWaspParam Is Nothing Then
                        ' The Collection key is the HoleCavityID, so only the first qualifying
                        ' face for each cavity ID is kept.
                        If Not FacesColl.Contains(oAttributeWaspParam.GetStringValue) Then
                            FacesColl.Add(oFace, oAttributeWaspParam.GetStringValue)
                        End If
                    End If
                End If

            Next
        End If
        ' An empty collection is returned when the feature has no faces or no face qualifies.
        GetUniqueCavitiesFaceFromGroupBHFeature = FacesColl
    End Function

End Module
