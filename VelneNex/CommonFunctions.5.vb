' Creates, repairs and writes SolidWorks attributes that hold virtual-part data for the model and
' virtual-cavity data per feature, and expands slot dimension templates into formatted text. The
' part-level routines find their attribute through a feature named
' ATTB_SET_VESTMDTOOLSVIRTUALPART. When that feature is absent, they define the attribute, add
' string parameters, register the definition and create the instance on the model itself.
' StoreVirtualCavityAttribute keys a separate attribute to each feature's ID.
' SetVirtualCavAttribute writes a value by searching a feature's Attribute sub-features.
' GetSlotDimValues replaces $DEPTH, $DIA, $WIDTH and $STEP0 tokens with rounded values from a
' CavityData object, and passes multi-token text to GetSlotDimValuesFromMultipleParameter when
' that is enabled.
Option Strict Off
Option Explicit On
Imports VESTColorCavity980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports VestLocalization
Imports VESTDRC980
Imports VESTLockCheck980
Imports VESTReadCavityData980.Extensions
Imports System.Runtime.InteropServices
Imports VESTCavityStructure980.Extensions
Imports VESTCreateSlot980

Partial Public Module CommonFunctions

    ''' <summary>
    ''' Makes sure the model carries the virtual-part attribute with its six string parameters. When
    ''' no feature of that name exists, the five list parameters are set to empty and "Virtual" is
    ''' set to "Virtual". When the feature already exists, only parameters missing from its instance
    ''' are added to the definition, and no values are written.
    ''' </summary>
    Public Sub StoreVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2)
        Dim bRC As Boolean
        Dim oFeat As Feature
        Dim oAttDef As AttributeDef
        Dim oAttribute As Attribute
        Dim mainParam As Parameter

        ' The attribute instance appears as a feature under the same name, which is why
        ' GetSpecificFeature2 on it yields the Attribute below.
        oFeat = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
        If oFeat Is Nothing Then
            oAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            ' The model is passed as both the owning document and the owning object, so the
            ' attribute belongs to the part rather than to a geometric entity. A Nothing result is
            ' treated as an unregistered definition.
            oAttribute = oAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
            If oAttribute Is Nothing Then
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALORING, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter("Virtual", CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.Register()


                ' Second attempt, made after Register; the result is used without a Nothing check,
                ' so the lines below rely on registration having succeeded.
                oAttribute = oAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALSLOTS)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALORING)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter("Virtual")
                bRC = mainParam.SetStringValue2("Virtual", 1, "")

            Else
                ' An instance exists but may lack the parameters. The cavities parameter serves as
                ' the marker: when it is missing, the instance is deleted and rebuilt from the
                ' full definition.
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                If mainParam Is Nothing Then
                    bRC = oAttribute.Delete(True)

                    bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALORING, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter("Virtual", CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.Register()

                    oAttribute = oAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
                    mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
                End If
                ' Both paths arrive with mainParam holding the cavities parameter, so all six
                ' values are reset and any lists stored before are cleared.
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALENVELOPES)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALSLOTS)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALORING)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter("Virtual")
                bRC = mainParam.SetStringValue2("Virtual", 1, "")
            End If
        Else
            ' The definition is fetched only so that missing parameters can be added to it; the
            ' existing instance keeps its values.
            oAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            oAttribute = oFeat.GetSpecificFeature2
            mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALCAVITIES)
            If mainParam Is Nothing Then
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, CInt(swParamType_e.swParamTypeString), 0, 0)
            End If
            mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALENVELOPES)
            If mainParam Is Nothing Then
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALENVELOPES, CInt(swParamType_e.swParamTypeString), 0, 0)
            End If
            mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALSLOTS)
            If mainParam Is Nothing Then
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALSLOTS, CInt(swParamType_e.swParamTypeString), 0, 0)
            End If
            mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALUNDERCUTS)
            If mainParam Is Nothing Then
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALUNDERCUTS, CInt(swParamType_e.swParamTypeString), 0, 0)
            End If
            mainParam = oAttribute.GetParameter(ATTB_VESTVIRTUALORING)
            If mainParam Is Nothing Then
                bRC = oAttDef.AddParameter(ATTB_VESTVIRTUALORING, CInt(swParamType_e.swParamTypeString), 0, 0)
            End If
            mainParam = oAttribute.GetParameter("Virtual")
            If mainParam Is Nothing Then
                bRC = oAttDef.AddParameter("Virtual", CInt(swParamType_e.swParamTypeString), 0, 0)
            End If
        End If

        oFeat = Nothing
        oAttribute = Nothing
        mainParam = Nothing
        oAttDef = Nothing
    End Sub

    ''' <summary>
    ''' Attaches a virtual-cavity attribute to oFeature and resets its seven string parameters to
    ''' empty. Returns False only when the feature cannot be selected, and True otherwise. In lite
    ''' mode the structure parameter is named "VirtualCavityStructureL" instead of
    ''' ATTB_VIRTUALCAVITYSTRUCTURE, so the two modes keep their structure text under different
    ''' keys.
    ''' </summary>
    Public Function StoreVirtualCavityAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByRef oFeature As Object) As Boolean

        Dim bIsSelect As Boolean
        Dim bRC As Boolean
        Dim oEntity As Entity
        Dim oAttribute As Attribute
        Dim oAttDef As AttributeDef
        Dim sAttributeName As String
        Dim lImportOpt As Integer
        Dim mainParam As Parameter
        Dim oCavitystructObj As classes.CavityStructure = Nothing
        Dim custPropMgr As CustomPropertyManager


        Dim sFeatName As String
        ' oFeature is late-bound under Option Strict Off, and the same object serves as the entity
        ' that owns the attribute instance.
        oEntity = oFeature

        ' Example: a feature whose GetID returns 42 gets an attribute named the prefix followed by
        ' "42". Feature IDs differ within a model, so each feature gets its own definition and
        ' instance.
        sAttributeName = ATTB_SET_VESTMDTOOLSVIRTUAL & oFeature.GetID
        ' Append is True, so the feature is added to any existing selection and stays selected
        ' after this function returns.
        bIsSelect = oFeature.Select2(True, 0)
        If bIsSelect Then
            oAttDef = SwApp.DefineAttribute(sAttributeName)
            oAttribute = oAttDef.CreateInstance5(oModel, oEntity, sAttributeName, 1, 1)
            ' Nothing here means the definition has no registered parameters yet, so the full
            ' layout is built and registered, and then the instance is created again.
            If oAttribute Is Nothing Then
                If classes.CavityData.IsMDToolsLite = True Then
                    bRC = oAttDef.AddParameter("VirtualCavityStructureL", CInt(swParamType_e.swParamTypeString), 0, 0)
                Else
                    bRC = oAttDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, CInt(swParamType_e.swParamTypeString), 0, 0)
                End If
                bRC = oAttDef.AddParameter(ATTB_CAVITYNORMAL, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_CENTERPOINT, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_ROTATION, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_CHILDFEATUREID, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_PARENTFEATUREID, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.AddParameter(ATTB_ENTITYTYPE, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.Register()

                ' The instance is created again under the same name, now from the registered
                ' definition; the result is used without a Nothing check.
                oAttribute = oAttDef.CreateInstance5(oModel, oEntity, sAttributeName, 1, 1)
                If classes.CavityData.IsMDToolsLite = True Then
                    mainParam = oAttribute.GetParameter("VirtualCavityStructureL")
                Else
                    mainParam = oAttribute.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If

                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_CAVITYNORMAL)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_CENTERPOINT)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_ROTATION)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_CHILDFEATUREID)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_PARENTFEATUREID)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_ENTITYTYPE)
                bRC = mainParam.SetStringValue2("", 1, "")
            Else

                If classes.CavityData.IsMDToolsLite = True Then
                    mainParam = oAttribute.GetParameter("VirtualCavityStructureL")
                Else
                    mainParam = oAttribute.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                End If

                ' A stored instance without the mode-specific structure parameter, for example one
                ' written in the other mode, is deleted and rebuilt with the current layout.
                If mainParam Is Nothing Then
                    bRC = oAttribute.Delete(True)
                    If classes.CavityData.IsMDToolsLite = True Then
                        bRC = oAttDef.AddParameter("VirtualCavityStructureL", CInt(swParamType_e.swParamTypeString), 0, 0)
                    Else
                        bRC = oAttDef.AddParameter(ATTB_VIRTUALCAVITYSTRUCTURE, CInt(swParamType_e.swParamTypeString), 0, 0)
                    End If

                    bRC = oAttDef.AddParameter(ATTB_CAVITYNORMAL, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_CENTERPOINT, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_ROTATION, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_CHILDFEATUREID, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_PARENTFEATUREID, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.AddParameter(ATTB_ENTITYTYPE, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.Register()

                    oAttribute = oAttDef.CreateInstance5(oModel, oEntity, sAttributeName, 1, 1)
                    If classes.CavityData.IsMDToolsLite = True Then
                        mainParam = oAttribute.GetParameter("VirtualCavityStructureL")
                    Else
                        mainParam = oAttribute.GetParameter(ATTB_VIRTUALCAVITYSTRUCTURE)
                    End If
                End If
                ' Every path reaches here with mainParam set to the structure parameter, so
                ' existing cavity data is reset to empty whenever the feature is selectable.
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_CAVITYNORMAL)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_CENTERPOINT)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_ROTATION)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_CHILDFEATUREID)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_PARENTFEATUREID)
                bRC = mainParam.SetStringValue2("", 1, "")
                mainParam = oAttribute.GetParameter(ATTB_ENTITYTYPE)
                bRC = mainParam.SetStringValue2("", 1, "")
            End If


        Else
            Return False
        End If
        oAttribute = Nothing
        mainParam = Nothing
        oAttDef = Nothing

        Return True
    End Function


    ''' <summary>
    ''' Writes ATTBVaule into parameter ATTBName of the model's virtual-part attribute. Depending on
    ''' what already exists, it creates the definition with just that parameter, or rebuilds the
    ''' instance when the parameter is missing. Deleting the instance during a rebuild drops the
    ''' values held in its other parameters.
    ''' </summary>
    Public Sub SetVirtualPartAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2, ByVal ATTBName As String, ByVal ATTBVaule As String)

        Dim bRC As Boolean

        Dim oFeat As Feature
        Dim oAttDef As AttributeDef
        Dim oAttribute As Attribute
        Dim mainParam As Parameter
        oFeat = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
        If oFeat Is Nothing Then

            oAttDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
            oAttribute = oAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)

            If oAttribute Is Nothing Then
                ' Entity does not contain specified attribute
                ' instance, so add it.

                bRC = oAttDef.AddParameter(ATTBName, CInt(swParamType_e.swParamTypeString), 0, 0)
                bRC = oAttDef.Register()


                oAttribute = oAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)

                mainParam = oAttribute.GetParameter(ATTBName)
                bRC = mainParam.SetStringValue2(ATTBVaule, 1, "")

            Else
                ' A Nothing parameter means the instance was created without it, so the instance
                ' is deleted and recreated after the definition gains the parameter.
                mainParam = oAttribute.GetParameter(ATTBName)
                If mainParam Is Nothing Then
                    bRC = oAttribute.Delete(True)
                    bRC = oAttDef.AddParameter(ATTBName, CInt(swParamType_e.swParamTypeString), 0, 0)
                    bRC = oAttDef.Register()
                    oAttribute = oAttDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
                    mainParam = oAttribute.GetParameter(ATTBName)
                End If
                bRC = mainParam.SetStringValue2(ATTBVaule, 1, "")

            End If
        Else

            ' When the attribute feature already exists, the parameter is read directly with no
            ' rebuild path, so ATTBName must already be one of the instance's parameters.
            oAttribute = oFeat.GetSpecificFeature2
            mainParam = oAttribute.GetParameter(ATTBName)
            bRC = mainParam.SetStringValue2(ATTBVaule, 1, "")
        End If

        oFeat = Nothing
        oAttribute = Nothing
        mainParam = Nothing
        oAttDef = Nothing

    End Sub

    ''' <summary>
    ''' Sets ATTBName to ATTBVaule on the first Attribute-type sub-feature of oFeature that has such
    ''' a parameter, then stops. Sub-features of other types are skipped. A GetParameter failure
    ''' moves on to the next sub-feature, and any other exception ends the search silently. The call
    ''' has no effect when no attribute carries the parameter.
    ''' </summary>
    Public Sub SetVirtualCavAttribute(ByVal SwApp As SldWorks, ByVal oModel As ModelDoc2,
                                      ByVal oFeature As Object, ByVal ATTBName As String, ByVal ATTBVaule As String)

        Dim bRC As Boolean
        Dim oFeat As Feature
        Dim oAttribute As Attribute
        Dim mainParam As Parameter

        Try
            oFeat = oFeature.GetFirstSubFeature

            Do While Not oFeat Is Nothing
                ' Type names are compared case-insensitively.
                If LCase(oFeat.GetTypeName) = LCase("Attribute") Then
                    If oFeat Is Nothing Then
                    Else

                        oAttribute = oFeat.GetSpecificFeature2
                        ' Reset before each probe, so a throwing GetParameter leaves it Nothing
                        ' and that attribute is skipped.
                        mainParam = Nothing
                        Try
                            mainParam = oAttribute.GetParameter(ATTBName)
                        Catch ex As Exception
                        End Try
                        If Not mainParam Is Nothing Then
                            bRC = mainParam.SetStringValue2(ATTBVaule, 1, "")
                            Exit Do
                        End If
                    End If
                End If
                oFeat = oFeat.GetNextSubFeature
            Loop
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Expands a slot dimension template into display text. The template is trimmed and
    ''' upper-cased, and because InValue is ByRef, the caller's string changes too. Text split off
    ''' by "&amp;" becomes a prefix or suffix that is put back around the expanded middle, without
    ''' the "&amp;" itself. Example: "2x &amp;$dia&amp; thru" with a diameter of 12.5, Decimalvalue
    ''' 3 and ShowTrailingZero 1 gives prefix "2X ", middle "$DIA", suffix " THRU", and the result
    ''' "2X 12.500 THRU".
    ''' </summary>
    Public Function GetSlotDimValues(ByVal PartDocumentObj As ModelDoc2, ByRef InValue As String,
                                     ByRef oCavityData As classes.CavityData,
                                     ByVal IsDiaColumn As Boolean, ByVal IsDepthColumn As Boolean, ByVal IsMultiParameterSupported As Boolean,
                                     ByRef ShowTrailingZero As Short, ByVal Decimalvalue As Short,
                                     Optional ByVal FormattedString As String = "####0.000") As String
        Dim StrArray() As String
        Dim i As Short
        Dim NoOfParam As Short

        Dim WidthParam As Double
        Dim DepthParam As Double
        Dim DiaParam As Double
        Dim bIsEndSFeatSuppressed As Boolean
        Dim OutvalWidth As Double
        Dim Outval As String
        Dim dis As Double
        Dim strPlus As String
        Dim strNeg As String

        InValue = Trim(UCase(InValue))
        strPlus = ""
        strNeg = ""
        ' Only these four tokens start expansion. $STEP0 must appear exactly here, while the $STEP
        ' check further down matches any text beginning with $STEP.
        If InValue <> "" And (InStr(InValue, "$DEPTH") > 0 Or InStr(InValue, "$DIA") > 0 Or InStr(InValue, "$WIDTH") > 0 Or InStr(InValue, "$STEP0") > 0) Then
            '********* FOR MULTIPLE PARAMETR SUPPORT ***************
            NoOfParam = 0

            ' NoOfParam counts distinct token kinds, not occurrences: "$DIA X $DIA" counts as 1,
            ' and "$DIA X $DEPTH" counts as 2.
            If InStr(InValue, "$DEPTH") > 0 Then
                NoOfParam = NoOfParam + 1
            End If

            If InStr(InValue, "$DIA") > 0 Then
                NoOfParam = NoOfParam + 1
            End If

            If InStr(InValue, "$WIDTH") > 0 Then
                NoOfParam = NoOfParam + 1
            End If

            If InStr(InValue, "$STEP0") > 0 Then
                NoOfParam = NoOfParam + 1
            End If

            ' Two or more token kinds need the multi-parameter path. Without it, the upper-cased
            ' template is returned unexpanded, with its "&" separators still in place.
            If NoOfParam >= 2 And IsMultiParameterSupported = False Then
                GetSlotDimValues = InValue
                Exit Function
            Else

                ' With one "&", the part holding a token becomes the middle and the other part
                ' becomes the suffix or prefix. With two, the parts are prefix, middle and suffix
                ' by position. With none or more than two, InValue keeps the whole string and no
                ' prefix or suffix is taken.
                StrArray = Split(InValue, "&")
                If UBound(StrArray) = 1 Then
                    If InStr(StrArray(0), "$DEPTH") > 0 Or InStr(StrArray(0), "$DIA") > 0 Or InStr(StrArray(0), "$WIDTH") > 0 Or InStr(StrArray(0), "$STEP0") > 0 Then
                        InValue = StrArray(0)
                        strNeg = StrArray(1)
                    Else
                        InValue = StrArray(1)
                        strPlus = StrArray(0)
                    End If
                ElseIf UBound(StrArray) = 2 Then
                    InValue = StrArray(1)
                    strPlus = StrArray(0)
                    strNeg = StrArray(2)
                End If

                ' $STEP0 takes GetCircleDia(0) in a diameter column or GetCircleDepth(0) in a
                ' depth column. In other columns, or with multi-parameter support on, the middle
                ' text passes through unchanged here.
                If InStr(InValue, "$STEP") > 0 Then
                    If (IsDiaColumn Or IsDepthColumn) And IsMultiParameterSupported = False Then
                        If IsDiaColumn Then
                            ' ShowTrailingZero = 1 pads with FormattedString, so 12.5 rounded to 3
                            ' places prints as "12.500" instead of "12.5".
                            If ShowTrailingZero = 1 Then
                                Outval = CStr(Format(System.Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString))
                            Else
                                Outval = CStr(System.Math.Round(oCavityData.GetCircleDia(0), Decimalvalue))
                            End If

                            GetSlotDimValues = InValue.Replace("$STEP0", Outval)
                        Else
                            If ShowTrailingZero = 1 Then
                                Outval = CStr(Format(System.Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue), FormattedString))
                            Else
                                Outval = CStr(System.Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue))
                            End If

                            GetSlotDimValues = InValue.Replace("$STEP0", Outval)
                        End If
                    Else
                        Outval = ""
                        GetSlotDimValues = InValue
                    End If
                Else
                    Outval = ""
                    GetSlotDimValues = InValue
                End If


                ' The multi-parameter result replaces anything computed above. Only the middle
                ' text is passed, and the prefix and suffix are added afterwards.
                If IsMultiParameterSupported = True Then
                    GetSlotDimValues = GetSlotDimValuesFromMultipleParameter(PartDocumentObj, InValue, oCavityData,
                                                                             IsDiaColumn, IsDepthColumn, Decimalvalue, ShowTrailingZero, FormattedString)

                Else
                    ' Only one token kind can reach this branch, because two or more kinds
                    ' returned earlier. Each occurrence of that token is replaced, starting again
                    ' from InValue.
                    If InStr(InValue, "$DEPTH") > 0 Then
                        If ShowTrailingZero = 1 Then
                            Outval = CStr(Format(System.Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue), FormattedString))
                        Else
                            Outval = CStr(System.Math.Round(oCavityData.GetCircleDepth(0), Decimalvalue))
                        End If

                        GetSlotDimValues = InValue.Replace("$DEPTH", Outval)
                    ElseIf InStr(InValue, "$DIA") > 0 Then
                        If ShowTrailingZero = 1 Then
                            Outval = CStr(Format(System.Math.Round(oCavityData.GetCircleDia(0), Decimalvalue), FormattedString))
                        Else
                            Outval = CStr(System.Math.Round(oCavityData.GetCircleDia(0), Decimalvalue))
                        End If

                        GetSlotDimValues = InValue.Replace("$DIA", Outval)
                    ElseIf InStr(InValue, "$WIDTH") > 0 Then
                        If ShowTrailingZero = 1 Then
                            ' The value from GetSlotWidth is converted with CDbl before rounding,
                            ' and then formatted the same way as the circle values.
                            Outval = CStr(Format(System.Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue), FormattedString))
                        Else
                            Outval = CStr(System.Math.Round(CDbl(GetSlotWidth(PartDocumentObj, oCavityData)), Decimalvalue))
                        End If

                        GetSlotDimValues = InValue.Replace("$WIDTH", Outval)
                    End If
                End If

                ' An empty result is returned without a prefix or suffix.
                If GetSlotDimValues <> "" Then
                    GetSlotDimValues = strPlus & GetSlotDimValues & strNeg
                End If
            End If
        Else
            ' A template with no token comes back only trimmed and upper-cased.
            GetSlotDimValues = InValue
        End If

    End Function

End Module
