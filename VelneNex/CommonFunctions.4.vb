' Checks which port types may share a net, converts pressure strings between a stored unit and the
' active part's pressure unit, and reads or edits string parameters held in attribute features of
' a SolidWorks model. The pressure routines ask GetpartPressureUnit for the part unit and pass
' differing units to Utility.ConvertPressureValue. A stored value can be a bare number, "value
' unit" or "value;unit". The attribute readers find features by name or by walking a feature's
' sub-features, and return an empty string when the feature they look for is absent.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports VESTReadCavityData980.Extensions.classes

Partial Public Module CommonFunctions



	''' <summary>
	''' Returns True when a port of type CurPortType may not join a net of type NetType, and fills
	''' ErrorMsg with the net name and the net type in proper case. retVal starts False and is set
	''' only in the innermost cases, so matching types and any net type outside the five listed
	''' leave it False and ErrorMsg as passed in. Example: NetType "pressure", CurPortType "Drain",
	''' CurNetname "N1" gives True and "N1 contains Pressure type ports."
	''' </summary>
	Public Function ValidationForNetType(ByVal CurPortType As String, _
										 ByVal CurNetname As String, _
										 ByRef ErrorMsg As String, _
										 ByVal NetType As String) As Boolean

		Dim retVal As Boolean

		If CurNetname.Trim Is String.Empty Then
		Else

			If CurPortType.Trim Is String.Empty Then
			Else

				If NetType.Trim Is String.Empty Then
				Else

					' Equal types never conflict; both sides are lowered but not trimmed here, so
					' surrounding spaces make them differ.
					If NetType.ToLowerInvariant = CurPortType.ToLowerInvariant Then
					Else
						Select Case NetType.ToLowerInvariant

							' A suction net rejects every other port type, since any type reaching
							' this case already differs from it.
							Case "Suction".ToLowerInvariant
								ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
								retVal = True

							' A pilot net rejects only suction ports.
							Case "Pilot".ToLowerInvariant
								If CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then
									ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
									retVal = True
								Else
								End If

							' A pressure net rejects tank, drain and suction ports, while pilot
							' ports pass.
							Case "Pressure".ToLowerInvariant
								If CurPortType.ToLowerInvariant = "Tank".ToLowerInvariant Or _
								  CurPortType.ToLowerInvariant = "Drain".ToLowerInvariant Or _
								  CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then

									ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
									retVal = True
								Else
								End If

							' A drain net rejects pressure and suction ports but accepts tank and
							' pilot.
							Case "Drain".ToLowerInvariant
								If CurPortType.ToLowerInvariant = "Pressure".ToLowerInvariant Or _
								  CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant Then

									ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
									retVal = True
								Else
								End If

							' A tank net rejects the same pair as a drain net.
							Case "Tank".ToLowerInvariant
								If (CurPortType.ToLowerInvariant = "Pressure".ToLowerInvariant Or
								  CurPortType.ToLowerInvariant = "Suction".ToLowerInvariant) Then
									ErrorMsg = CurNetname + " contains " + StrConv(NetType, VbStrConv.ProperCase) + " type ports."
									retVal = True
								Else
								End If
						End Select
					End If
				End If
			End If
		End If

		Return retVal

	End Function

	''' <summary>
	''' Decides whether a cavity port joining a net should promote the net's recorded type, updating
	''' PortTypeOfNet in place and returning True when it does. A pilot net takes on a pressure,
	''' tank or drain cavity type in lower case, and a drain net becomes "Tank" when a tank port
	''' joins. Example: net "Pilot" plus cavity "Drain" sets PortTypeOfNet to "drain" and returns
	''' True.
	''' </summary>
	Public Function CheckMisMatchInNet(ByVal CurCavityPortType As String, _
									   ByRef PortTypeOfNet As String) As Boolean

		Dim retValue As Boolean
		Dim strPt As String

		strPt = PortTypeOfNet.ToLowerInvariant

		Select Case strPt
			' These empty cases keep suction, tank and pressure nets unchanged, leaving the result
			' False.
			Case "Suction".ToLowerInvariant
			Case "Tank".ToLowerInvariant

			Case "Pilot".ToLowerInvariant

				If CurCavityPortType.ToLowerInvariant = "Pressure".ToLowerInvariant Or _
				  CurCavityPortType.ToLowerInvariant = "Tank".ToLowerInvariant Or _
				  CurCavityPortType.ToLowerInvariant = "Drain".ToLowerInvariant Then

					PortTypeOfNet = CurCavityPortType.ToLowerInvariant
					retValue = True
				End If

			Case "pressure".ToLowerInvariant

			Case "Drain".ToLowerInvariant
				If CurCavityPortType.ToLowerInvariant = "Tank".ToLowerInvariant Then
					PortTypeOfNet = "Tank"
					retValue = True
				End If

		End Select

		Return retValue

	End Function

	''' <summary>
	''' Turns a stored pressure string into a Double in the active part's pressure unit and reports
	''' that unit through CurrentUnit. When SchematicUsed is set, a plain number is read as psi or
	''' bar according to the schematic unit; "value unit" and "value;unit" strings carry their own
	''' unit. Differing units go through Utility.ConvertPressureValue, and the result is rounded to
	''' two decimals.
	''' </summary>
	Public Function ConvertPressureToCurrentUnit(ByVal oApp As SldWorks,
												 ByVal PValue As String,
												 ByRef CurrentUnit As String,
												 ByVal SchematicUsed As Boolean,
												 ByVal SchematicUnit As String) As Double

		Dim retVal As Double
		Dim retUnit As String
		Dim swModel As ModelDoc2
		Dim PartUnit As String

		Dim arrValues() As String

		Dim strVals As String


		strVals = PValue.Trim
		swModel = oApp.ActiveDoc

		' The two-argument overload is used, so a part without the unit attribute still yields psi
		' or bar from the database unit.
		PartUnit = GetpartPressureUnit(oApp, swModel).Trim

		' Empty input gives 0 in the part unit.
		If strVals = "" Then
			retVal = 0.0
			CurrentUnit = PartUnit
		Else


			If IsNumeric(strVals) = True Then
				If SchematicUsed = True Then

					' An INCH schematic implies psi; any other schematic unit implies bar.
					If SchematicUnit.ToUpperInvariant.Trim = "INCH".ToUpperInvariant Then
						retUnit = "psi"
					Else
						retUnit = "bar"   ' vest database stores pressure in bar for metric users.
					End If

					' Units are compared as exact, case-sensitive strings, so "PSI" against "psi"
					' goes through the converter.
					If retUnit = PartUnit Then
						CurrentUnit = retUnit
						' The string is converted to Double implicitly here and in the other
						' direct assignments below.
						retVal = strVals


					Else
						'  unit conversion is required
						CurrentUnit = PartUnit
						Dim cls As New Utility
						retVal = cls.ConvertPressureValue(strVals, retUnit, PartUnit)
						cls = Nothing
					End If

				Else
					' Without a schematic, a plain number is taken to be in the part unit already.
					CurrentUnit = PartUnit
					retVal = strVals
				End If

			Else
				' value seems to be wrongly stored
				' check if CIP stores pressure value with space
				arrValues = Split(strVals, " ")
				' Exactly one space is required: "100 psi" splits into two pieces, while a value
				' with two spaces before its unit, or with no space at all, falls through to the
				' semicolon check.
				If UBound(arrValues) = 1 Then

					' it contains value and unit stored seperated by space. 
					strVals = arrValues(0)
					retUnit = arrValues(1)


					If IsNumeric(strVals) = True Then
						' pValue is pressure value as expected
						' check if unit is not a space
						If retUnit <> " " Then
							If retUnit = PartUnit Then
								CurrentUnit = retUnit
								retVal = strVals
							Else
								'  unit conversion is required
								CurrentUnit = PartUnit
								Dim cls As New Utility
								retVal = cls.ConvertPressureValue(strVals, retUnit, PartUnit)
								cls = Nothing
							End If
						Else
							' do unit conversion based on schematic unit since there is no unit stored with part.
							' pvalue is stored in bar in databse. convert to psi if schematic unit is in imperial unit.
							If SchematicUsed = True Then

								If SchematicUnit.ToUpperInvariant.Trim = "INCH".ToUpperInvariant Then
									retUnit = "psi"
								Else
									retUnit = "bar"   ' vest database stores pressure in bar for metric users.
								End If

								If retUnit = PartUnit Then
									CurrentUnit = retUnit
									retVal = strVals


								Else
									'  unit conversion is required
									CurrentUnit = PartUnit
									Dim cls As New Utility
									retVal = cls.ConvertPressureValue(strVals, retUnit, PartUnit)
									cls = Nothing
								End If

							Else
								retVal = strVals
							End If
						End If
					Else
						' A non-numeric first piece, as in "high psi", yields 0 in the part unit.
						retVal = 0.0
						CurrentUnit = GetpartPressureUnit(oApp, swModel).Trim
					End If
				Else
					' check if PValue has semi colon
					arrValues = Split(strVals, ";")
					' "value;unit" strings get the same handling, e.g. "3000;psi" in a bar part
					' returns the converted value with CurrentUnit "bar".
					If UBound(arrValues) = 1 Then

						strVals = arrValues(0)
						retUnit = arrValues(1)


						If IsNumeric(strVals) = True Then
							' pValue is pressure value as expected
							' check if unit is not a space
							If retUnit <> " " Then
								If retUnit = PartUnit Then
									CurrentUnit = retUnit
									retVal = strVals
								Else
									'  unit conversion is required
									CurrentUnit = PartUnit
									Dim cls As New Utility
									retVal = cls.ConvertPressureValue(strVals, retUnit, PartUnit)
									cls = Nothing
								End If
							Else
								retVal = strVals
							End If
						Else
							retVal = 0.0
							CurrentUnit = GetpartPressureUnit(oApp, swModel).Trim
						End If
					Else
						' Neither separator gave two pieces, so the first piece alone decides
						' between using the string directly and returning 0.
						retUnit = arrValues(0)
						If IsNumeric(retUnit) = True Then
							retVal = strVals
							CurrentUnit = GetpartPressureUnit(oApp, swModel).Trim
						Else
							retVal = 0.0
							CurrentUnit = GetpartPressureUnit(oApp, swModel).Trim
						End If
					End If

				End If

			End If
		End If

		swModel = Nothing

		' Rounding applies to every branch, e.g. 1.23456 becomes 1.23.
		retVal = Math.Round(retVal, 2)

		Return retVal

	End Function

	''' <summary>
	''' Builds the string to store for NewPressureValue, which is given in the part unit, following
	''' the format of the old stored value. Empty or plain-number old values are replaced by the new
	''' value unchanged. When the old value carried a unit, the result is "value;unit" in that
	''' stored unit. Example: old "3000 psi" in a bar part with new "200" stores
	''' ConvertPressureValue("200", "bar", "psi") followed by ";psi".
	''' </summary>
	Public Function ConvertCurrentUnitPressureToOtherUnits(ByVal oApp As SldWorks, _
														   ByVal oldPressueValue As String, _
														   ByVal NewPressureValue As String) As String

		Dim retVal As String
		Dim pvalue As String
		Dim retUnit As String
		Dim PartUnit As String
		Dim swModel As ModelDoc2

		Dim arrValues() As String

		Dim strVals As String

		strVals = oldPressueValue.Trim

		If strVals = "" Then
			retVal = NewPressureValue
		Else
			If IsNumeric(strVals) = True Then
				retVal = NewPressureValue
			Else
				swModel = oApp.ActiveDoc

				arrValues = Split(strVals, " ")
				If UBound(arrValues) = 1 Then

					' it contains value and unit stored seperated by space. 
					pvalue = arrValues(0)
					retUnit = arrValues(1)


					If IsNumeric(pvalue) = True Then
						' pValue is pressure value as expected
						' check if unit is not a space
						If retUnit <> " " Then
							PartUnit = GetpartPressureUnit(oApp, swModel).Trim
							If retUnit = PartUnit Then
								' A space-separated old value is rewritten with a semicolon
								' separator.
								retVal = NewPressureValue.ToString & ";" & PartUnit


							Else
								'  unit conversion is required
								Dim cls As New Utility
								' The conversion runs opposite to ConvertPressureToCurrentUnit,
								' from the part unit back to the stored unit, so reading and then
								' writing keeps the stored unit.
								retVal = cls.ConvertPressureValue(NewPressureValue, PartUnit, retUnit) & ";" & retUnit
								cls = Nothing
							End If
						Else
							retVal = NewPressureValue
						End If
					End If
				Else
					' check if PValue has semi colon
					arrValues = Split(strVals, ";")
					If UBound(arrValues) = 1 Then

						pvalue = arrValues(0)
						retUnit = arrValues(1)


						If IsNumeric(pvalue) = True Then
							' pValue is pressure value as expected
							' check if unit is not a space
							If retUnit <> " " Then
								PartUnit = GetpartPressureUnit(oApp, swModel).Trim
								If retUnit = PartUnit Then
									' Only this semicolon branch passes the new text through CDbl,
									' so "200.50" is stored as "200.5".
									retVal = CDbl(NewPressureValue).ToString & ";" & PartUnit


								Else
									'  unit conversion is required
									Dim cls As New Utility
									retVal = cls.ConvertPressureValue(NewPressureValue, PartUnit, retUnit) & ";" & retUnit
									cls = Nothing
								End If
							Else
								retVal = NewPressureValue
							End If
						End If
					Else
						' Old values that split into neither two space pieces nor two semicolon
						' pieces are replaced by the new value as given.
						pvalue = arrValues(0)
						If IsNumeric(pvalue) = True Then
							retVal = NewPressureValue
						Else
							retVal = NewPressureValue
						End If
					End If


				End If
				swModel = Nothing
			End If
		End If

		Return retVal

	End Function


	''' <summary>
	''' Reads the unit string from the PartPressureUnit parameter of the attribute feature
	''' VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT, returning an empty string when that feature is absent.
	''' </summary>
	Public Function GetpartPressureUnit(ByVal oModel As ModelDoc2) As String

		Dim subFeatureName As String = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
		Dim paramName As String = "PartPressureUnit"
		Dim swModel As ModelDoc2
		Dim swFeature As Feature
		Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
		Dim swAttribParam As Parameter

		swModel = oModel


		swFeature = swModel.FeatureByName(subFeatureName)
		If swFeature Is Nothing Then
			Return ""
		End If


		swAttribute = swFeature.GetSpecificFeature2()
		swFeature = Nothing

		swAttribParam = swAttribute.GetParameter(paramName)


		Return swAttribParam.GetStringValue

	End Function

	''' <summary>
	''' Performs the same lookup as the one-argument overload, but a model without the attribute
	''' feature gets "psi" when LayoutVariables.GetDatabaseUnit reports Inch, in any case, and "bar"
	''' otherwise, instead of an empty string.
	''' </summary>
	Public Function GetpartPressureUnit(ByVal swAppObj As SldWorks, ByVal oModel As ModelDoc2) As String

		Dim subFeatureName As String = "VESTSWMDTOOLSBLOCKATTRIBUTESETPUNIT"
		Dim paramName As String = "PartPressureUnit"

		Dim swModel As ModelDoc2
		Dim swFeature As Feature
		Dim swAttribute As SolidWorks.Interop.sldworks.Attribute
		Dim swAttribParam As Parameter

		swModel = oModel


		swFeature = swModel.FeatureByName(subFeatureName)
		If swFeature Is Nothing Then
			' patch for older model build in metric unit. many metric users stores pressure value in bar in database but metric model values stored as psi
			Dim cls As New LayoutVariables(Nothing, Nothing)

			If cls.GetDatabaseUnit(swAppObj, oModel, False).ToUpperInvariant = "Inch".ToUpperInvariant Then
				Return "psi"
			Else
				Return "bar"
			End If

		Else


			swAttribute = swFeature.GetSpecificFeature2()
			swFeature = Nothing

			swAttribParam = swAttribute.GetParameter(paramName)

			Return swAttribParam.GetStringValue

		End If


	End Function

	''' <summary>
	''' Returns the ManifoldData string parameter of the VESTSchematicData attribute feature. It
	''' returns an empty string when the feature is missing or when any lookup throws, such as when
	''' the parameter is absent.
	''' </summary>
	Public Function GetStoredManifoldDataHI(ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2) As String
		Dim retVal As String
		Dim iParam As SolidWorks.Interop.sldworks.Parameter
		Dim Attribute As SolidWorks.Interop.sldworks.Attribute

		Try
			If oPartDoc.FeatureByName("VESTSchematicData") Is Nothing Then
				retVal = String.Empty
				Return retVal
			End If

			'Get the attribute definition of this instance
			Attribute = oPartDoc.FeatureByName("VESTSchematicData").GetSpecificFeature2()
			iParam = Attribute.GetParameter("ManifoldData")
			retVal = iParam.GetStringValue()

		Catch ex As Exception
			retVal = String.Empty
		End Try


		Return retVal

	End Function

	''' <summary>
	''' Walks the sub-features of oFeature, a late-bound feature object, and reads ATTBName from the
	''' first sub-feature whose type name is Attribute, compared case-insensitively. An empty string
	''' comes back when no such sub-feature or parameter exists. An exception is swallowed, and
	''' retVal is returned as it then stands.
	''' </summary>
	Public Function GetStoredVirtualCavAttribute(ByVal SwApp As SldWorks,
												 ByVal oModel As ModelDoc2, _
												 ByRef oFeature As Object, _
												 ByVal ATTBName As String) As String

		Dim iParam As Parameter
		Dim vesAttrib As SolidWorks.Interop.sldworks.Attribute
		Dim fi As Feature
		Dim ATTBDef As AttributeDef

		Dim status As Boolean

		Dim retVal As String

		Try
			fi = oFeature.GetFirstSubFeature
			Do While Not fi Is Nothing
				If LCase(fi.GetTypeName) = LCase("Attribute") Then
					If fi Is Nothing Then

						ATTBDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)
						vesAttrib = ATTBDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)


						If vesAttrib Is Nothing Then
							status = ATTBDef.AddParameter(ATTBName, swParamType_e.swParamTypeDouble, 0, 0)
							status = ATTBDef.Register()
							vesAttrib = ATTBDef.CreateInstance5(oModel,
																oModel,
																ATTB_SET_VESTMDTOOLSVIRTUALPART,
																1, 1)
							iParam = vesAttrib.GetParameter(ATTBName)

							Exit Do
						Else
							iParam = vesAttrib.GetParameter(ATTBName)
							If iParam Is Nothing Then
								status = vesAttrib.Delete(True)
								status = ATTBDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
								status = ATTBDef.Register()

								vesAttrib = ATTBDef.CreateInstance5(oModel,
																	oModel,
																	ATTB_SET_VESTMDTOOLSVIRTUALPART,
																	1, 1)
								iParam = vesAttrib.GetParameter(ATTBName)
								Exit Do
							End If
						End If
					Else
						' The attribute is taken from the matching sub-feature itself, and the
						' walk stops there.
						vesAttrib = fi.GetSpecificFeature2
						iParam = vesAttrib.GetParameter(ATTBName)
						Exit Do
					End If

				End If
				' Sub-features that are not attributes are skipped.
				fi = fi.GetNextSubFeature()
			Loop

			fi = Nothing
			vesAttrib = Nothing
			ATTBDef = Nothing

			If iParam Is Nothing Then
				retVal = ""
			Else
				retVal = iParam.GetStringValue
			End If
		Catch ex As Exception

		End Try

		Return retVal

	End Function

	''' <summary>
	''' Reads ATTBName from the model-level feature named by ATTB_SET_VESTMDTOOLSVIRTUALPART. It
	''' returns an empty string when the feature or parameter is absent or a call throws, and it
	''' creates nothing.
	''' </summary>
	Public Function GetStoredVirtualPartAttribute(ByVal SwApp As SldWorks, _
												  ByVal oModel As ModelDoc2, _
												  ByVal ATTBName As String) As String

		Dim Featureobj As Feature
		Dim iParam As Parameter
		Dim vesAttrib As SolidWorks.Interop.sldworks.Attribute
		Dim ATTBDef As AttributeDef
		Dim status As Boolean

		Try
			Featureobj = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)
			If Featureobj Is Nothing Then
			Else
				vesAttrib = Featureobj.GetSpecificFeature2()
				iParam = vesAttrib.GetParameter(ATTBName)

			End If

			Featureobj = Nothing
			vesAttrib = Nothing
			ATTBDef = Nothing

			If iParam Is Nothing Then
				Return ""
			Else
				Return iParam.GetStringValue
			End If

		Catch ex As Exception
			Return String.Empty
		End Try

	End Function

	''' <summary>
	''' Removes one ID from the semicolon-separated list held in ATTBName on the virtual-part
	''' attribute feature, then writes the list back for all configurations. When the feature is
	''' missing, this call defines and instances the attribute instead and removes nothing.
	''' Exceptions are swallowed.
	''' </summary>
	Public Sub VirtualPartAttributeRemoveCavID(ByVal SwApp As SldWorks, _
											   ByVal oModel As ModelDoc2, _
											   ByVal ATTBName As String, _
											   ByVal IDtoRemove As String)

		Dim Featureobj As Feature
		Dim iParam As Parameter
		Dim vesAttrib As SolidWorks.Interop.sldworks.Attribute
		Dim ATTBDef As AttributeDef
		Dim status As Boolean
		Dim RetVal As String

		Try
			Featureobj = oModel.FeatureByName(ATTB_SET_VESTMDTOOLSVIRTUALPART)

			If Featureobj Is Nothing Then

				ATTBDef = SwApp.DefineAttribute(ATTB_SET_VESTMDTOOLSVIRTUALPART)

				vesAttrib = ATTBDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
				' If the first instance attempt returns Nothing, ATTBName is added as a double
				' parameter and the definition is registered before instancing again.
				If vesAttrib Is Nothing Then
					'Vest Virtual part feature was not present, add the client parameter extension if not already present

					status = ATTBDef.AddParameter(ATTBName, swParamType_e.swParamTypeDouble, 0, 0)
					status = ATTBDef.Register()
					'Instance the parameter
					vesAttrib = ATTBDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
					iParam = vesAttrib.GetParameter(ATTBName)
				Else
					iParam = vesAttrib.GetParameter(ATTBName)
					' An instance lacking ATTBName is deleted and recreated after the
					' ATTB_VESTVIRTUALCAVITIES parameter is added to the definition.
					If iParam Is Nothing Then
						status = vesAttrib.Delete(True)
						status = ATTBDef.AddParameter(ATTB_VESTVIRTUALCAVITIES, swParamType_e.swParamTypeDouble, 0, 0)
						status = ATTBDef.Register()
						'Instance the parameter
						vesAttrib = ATTBDef.CreateInstance5(oModel, oModel, ATTB_SET_VESTMDTOOLSVIRTUALPART, 1, 1)
					End If
				End If
			Else
				vesAttrib = Featureobj.GetSpecificFeature2()
				iParam = vesAttrib.GetParameter(ATTBName)
				RetVal = iParam.GetStringValue

				' Contains is a case-sensitive substring test that only gates the rebuild; entries
				' are then dropped only on a whole, case-insensitive match. Example: removing "C1"
				' from "C10;C1;C2" passes the gate and yields "C10;C2".
				If RetVal.Contains(IDtoRemove) Then
					Dim arri() As String
					Dim indx As Int16
					Dim strtemp As String
					arri = RetVal.Split(";")
					strtemp = ""
					For indx = LBound(arri) To UBound(arri)
						If arri(indx).ToUpperInvariant <> IDtoRemove.ToUpperInvariant Then
							' The first kept entry starts the list without a leading semicolon;
							' while the list is still blank, a blank kept entry is overwritten by
							' the next one.
							If strtemp.Trim = "" Then
								strtemp = arri(indx)
							Else
								strtemp = strtemp & ";" & arri(indx)
							End If
						End If
					Next
					RetVal = strtemp
				End If
				' The value is written back even when the ID was not found, leaving it unchanged.
				status = iParam.SetStringValue2(RetVal, swInConfigurationOpts_e.swAllConfiguration, "")
			End If

			Featureobj = Nothing
			vesAttrib = Nothing
			ATTBDef = Nothing
		Catch ex As Exception

		End Try

	End Sub


End Module
