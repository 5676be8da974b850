Imports SolidWorks.Interop

Partial Public Class CavityByRevolution
    Inherits object

    Private Function PopulateBHs(ByRef BHs() As BoltHole, ByVal IndexofBH As Short, ByVal BHCavityStructure As VESTCavityStructure980.CCavityStructure) As Object
        If IndexofBH > UBound(BHs, 1) Then ReDim Preserve BHs(IndexofBH)
        BHs(IndexofBH).Step0Dia = BHCavityStructure.Circle0Dia
        BHs(IndexofBH).Step0Depth = BHCavityStructure.Circle0Depth
        BHs(IndexofBH).Step0Angle = BHCavityStructure.Circle0Angle
        BHs(IndexofBH).Step1Dia = BHCavityStructure.Circle1Dia
        BHs(IndexofBH).Step1Depth = BHCavityStructure.Circle1Depth
        BHs(IndexofBH).Step1Angle = BHCavityStructure.Circle1Angle
        BHs(IndexofBH).Step12Dia = BHCavityStructure.Circle12Dia
        BHs(IndexofBH).Step12Depth = BHCavityStructure.Circle12Depth
        BHs(IndexofBH).Step12Angle = BHCavityStructure.Circle12Angle
        BHs(IndexofBH).ThreadStep0 = BHCavityStructure.ThreadCircle
        BHs(IndexofBH).ThreadSize0 = BHCavityStructure.ThreadSize
        BHs(IndexofBH).ThreadClass0 = BHCavityStructure.ThreadClass
        BHs(IndexofBH).ThreadPitch0 = BHCavityStructure.ThreadPitch
        BHs(IndexofBH).ThreadStep1 = BHCavityStructure.ThreadCircle1
        BHs(IndexofBH).ThreadSize1 = BHCavityStructure.ThreadSize1
        BHs(IndexofBH).ThreadClass1 = BHCavityStructure.ThreadClass1
        BHs(IndexofBH).ThreadPitch1 = BHCavityStructure.ThreadPitch1
        BHs(IndexofBH).MSOperation0 = BHCavityStructure.MachineOperation1
        BHs(IndexofBH).MSDia0 = BHCavityStructure.MachineDia1
        BHs(IndexofBH).MSDepth0 = BHCavityStructure.MachineDepth1
        BHs(IndexofBH).MSRemarks0 = BHCavityStructure.MachineTool1
        BHs(IndexofBH).MSOperation1 = BHCavityStructure.MachineOperation2
        BHs(IndexofBH).MSDia1 = BHCavityStructure.MachineDia2
        BHs(IndexofBH).MSDepth1 = BHCavityStructure.MachineDepth2
        BHs(IndexofBH).MSRemarks1 = BHCavityStructure.MachineTool2
        BHs(IndexofBH).Comments = BHCavityStructure.Free8
        BHs(IndexofBH).MaxPilotDia = BHCavityStructure.MaxCircle12Dia
        BHs(IndexofBH).CavityID = BHCavityStructure.CavityID
        BHs(IndexofBH).PortAppName = BHCavityStructure.PortApplicationName
        If BHCavityStructure.Free8 Is Nothing Then
            BHs(IndexofBH).Free7 = ""
        ElseIf BHCavityStructure.Free8 = "" Then
            BHs(IndexofBH).Free7 = ""
        Else
            BHs(IndexofBH).Free7 = BHCavityStructure.Free8
        End If
        BHs(IndexofBH).CavityStructures = New VESTCavityStructure980.CCavityStructs()
        BHs(IndexofBH).CavityStructures.Add(BHCavityStructure, BHCavityStructure.CavityID)
    End Function

    Private Sub PopulateABH(ByRef BHs As BoltHole, ByVal BHCavityStructure As VESTCavityStructure980.CCavityStructure)
        BHs.Step0Dia = BHCavityStructure.Circle0Dia
        BHs.Step0Depth = BHCavityStructure.Circle0Depth
        BHs.Step0Angle = BHCavityStructure.Circle0Angle
        BHs.Step1Dia = BHCavityStructure.Circle1Dia
        BHs.Step1Depth = BHCavityStructure.Circle1Depth
        BHs.Step1Angle = BHCavityStructure.Circle1Angle
        BHs.Step12Dia = BHCavityStructure.Circle12Dia
        BHs.Step12Depth = BHCavityStructure.Circle12Depth
        BHs.Step12Angle = BHCavityStructure.Circle12Angle
        BHs.ThreadStep0 = BHCavityStructure.ThreadCircle
        BHs.ThreadSize0 = BHCavityStructure.ThreadSize
        BHs.ThreadClass0 = BHCavityStructure.ThreadClass
        BHs.ThreadPitch0 = BHCavityStructure.ThreadPitch
        BHs.ThreadStep1 = BHCavityStructure.ThreadCircle1
        BHs.ThreadSize1 = BHCavityStructure.ThreadSize1
        BHs.ThreadClass1 = BHCavityStructure.ThreadClass1
        BHs.ThreadPitch1 = BHCavityStructure.ThreadPitch1
        BHs.MSOperation0 = BHCavityStructure.MachineOperation1
        BHs.MSDia0 = BHCavityStructure.MachineDia1
        BHs.MSDepth0 = BHCavityStructure.MachineDepth1
        BHs.MSRemarks0 = BHCavityStructure.MachineTool1
        BHs.MSOperation1 = BHCavityStructure.MachineOperation2
        BHs.MSDia1 = BHCavityStructure.MachineDia2
        BHs.MSDepth1 = BHCavityStructure.MachineDepth2
        BHs.MSRemarks1 = BHCavityStructure.MachineTool2
        BHs.Comments = BHCavityStructure.Free7
        BHs.MaxPilotDia = BHCavityStructure.MaxCircle12Dia
        BHs.CavityID = BHCavityStructure.CavityID
        BHs.PortAppName = BHCavityStructure.PortApplicationName
        BHs.CavityStructures = New VESTCavityStructure980.CCavityStructs()
        BHs.CavityStructures.Add(BHCavityStructure, BHCavityStructure.CavityID)
        If BHCavityStructure.Free8 Is Nothing Then
            BHs.Free7 = ""
        ElseIf BHCavityStructure.Free8 = "" Then
            BHs.Free7 = ""
        Else
            BHs.Free7 = BHCavityStructure.Free8
        End If
    End Sub

    Public Function IsBHSame(ByVal BH1 As BoltHole, ByVal BH2 As BoltHole) As Boolean
        If BH1.Step0Dia <> BH2.Step0Dia Then
            Return False
        ElseIf BH1.Step0Depth <> BH2.Step0Depth Then
            Return False
        ElseIf Math.Round(CommonFunctions.EvaluateToDoubleT(BH1.Step0Angle), 3) <> Math.Round(CommonFunctions.EvaluateToDoubleT(BH2.Step0Angle), 3) Then
            Return False
        ElseIf BH1.Step1Dia <> BH2.Step1Dia Then
            Return False
        ElseIf BH1.Step1Depth <> BH2.Step1Depth Then
            Return False
        ElseIf Math.Round(CommonFunctions.EvaluateToDoubleT(BH1.Step1Angle), 3) <> Math.Round(CommonFunctions.EvaluateToDoubleT(BH2.Step1Angle), 3) Then
            Return False
        ElseIf BH1.Step12Dia <> BH2.Step12Dia Then
            Return False
        ElseIf BH1.Step12Depth <> BH2.Step12Depth Then
            Return False
        ElseIf Math.Round(CommonFunctions.EvaluateToDoubleT(BH1.Step12Angle), 3) <> Math.Round(CommonFunctions.EvaluateToDoubleT(BH2.Step12Angle), 3) Then
            Return False
        Else
            Try
                If BH1.Free7 Is Nothing And BH2.Free7 IsNot Nothing Then
                    If BH2.Free7.ToUpperInvariant() = "False".ToUpperInvariant() Then Return False
                ElseIf BH2.Free7 Is Nothing And BH1.Free7 IsNot Nothing Then
                    If BH1.Free7.ToUpperInvariant() = "False".ToUpperInvariant() Then Return False
                ElseIf BH2.Free7 IsNot Nothing And BH1.Free7 IsNot Nothing Then
                    If BH2.Free7.ToUpperInvariant() = "False".ToUpperInvariant() Then Return False
                    If BH1.Free7.ToUpperInvariant() <> BH2.Free7.ToUpperInvariant() Then Return False
                End If
            Catch ex As Exception
            End Try
            Return True
        End If
    End Function

    Public Sub AddAttributesForFPBHs(ByRef otempFeat As sldworks.Feature, ByRef Sketch As sldworks.Sketch, ByRef PersistantIDColl As Dictionary(Of String, Object), ByRef FPID As String, ByRef CavityVersion As String, ByRef Face As String)
        Dim bRet As Boolean
        Dim sName As String
        Dim vFaces As Object
        Dim vFace As Object
        Dim dCenter(2) As Double
        Dim iCount As Integer = 0
        vFaces = otempFeat.GetFaces()
        Dim oFace As sldworks.Face2
        Dim oEdge As sldworks.Edge
        Dim oCurve As sldworks.Curve
        Dim vCircleParams As Object
        Dim oFeat As sldworks.Feature
        Dim sAttName As String
        Dim vEdges As Object
        Dim bFound As Boolean
        Dim oPoint As sldworks.MathPoint
        Dim oSkPoint As sldworks.MathPoint
        Dim vObj As Object
        Dim lErr As Long
        Dim oSketchPoint As sldworks.SketchPoint

        For Each vFace In vFaces
            oFace = vFace
            If Left(oFace.GetFeature().Name, Len(oFace.GetFeature().Name) - (Len("BHGroup") + 2)).Trim().ToUpper() = Left(otempFeat.Name, Len(otempFeat.Name) - (Len("BHGroup") + 2)).Trim().ToUpper() Then
                Try
                    vEdges = oFace.GetEdges()
                    bFound = False
                    For Each oEdge In vEdges
                        oCurve = oEdge.GetCurve()
                        vCircleParams = oCurve.CircleParams
                        dCenter(0) = vCircleParams(0)
                        dCenter(1) = vCircleParams(1)
                        dCenter(2) = vCircleParams(2)
                        oPoint = swMathUtil.CreatePoint(dCenter)
                        Transform = swSketch.ModelToSketchTransform
                        oSkPoint = oPoint.MultiplyTransform(Transform)
                        For Each kvp As KeyValuePair(Of String, Object) In PersistantIDColl
                            vObj = partDoc.Extension.GetObjectByPersistReference3(kvp.Value, lErr)
                            oSketchPoint = vObj
                            If MOrificePlug.IsTendsToZero(oSkPoint.ArrayData(0) - oSketchPoint.X) And MOrificePlug.IsTendsToZero(oSkPoint.ArrayData(1) - oSketchPoint.Y) Then
                                Dim oEntity As sldworks.Entity = oFace
                                Dim sKeys() As String = kvp.Key.Split(":"c)
                                If oEntity.Select2(False, 0) Then
                                    sAttName = "MDToolsGroupBH1-" & sKeys(0)
                                    If iCount = 0 Then
                                        iCount = 1
                                        sAttName = sAttName & "-" & iCount
                                        iCount = iCount + 1
                                        sName = sAttName
                                    End If
                                    Do While partDoc.FeatureManager.IsNameUsed(1, sName)
                                        sName = sAttName & "-" & iCount
                                        iCount = iCount + 1
                                    Loop
                                    sAttName = sName
                                    If oFeat Is Nothing Then
                                        oSkAttSets = swApp.DefineAttribute("MDToolsGroupBH1")
                                        oSkAtt = oSkAttSets.CreateInstance5(partDoc, oEntity, sAttName, 1, 1)
                                        If oSkAtt Is Nothing Then
                                            bRet = oSkAttSets.AddParameter("HoleCavityID", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("PortApplicationName", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("HoleFootprintID", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("CavityVersion", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("PersistentID", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("HoleMachiningID", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("CavityXDim", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("CavityYDim", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                                            bRet = oSkAttSets.AddParameter("Free", 1, 0, 0)
                                            bRet = oSkAttSets.Register()
                                        Else
                                            oSkParam = oSkAtt.GetParameter("HoleCavityID")
                                            If oSkParam Is Nothing Then
                                                bRet = oSkAtt.Delete(True)
                                                bRet = oSkAttSets.AddParameter("HoleCavityID", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("PortApplicationName", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("HoleFootprintID", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("CavityVersion", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("PersistentID", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("HoleMachiningID", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("CavityXDim", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("CavityYDim", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                                                bRet = oSkAttSets.AddParameter("Free", 1, 0, 0)
                                                bRet = oSkAttSets.Register()
                                            End If
                                        End If
                                    End If
                                    oSkAtt = oSkAttSets.CreateInstance5(partDoc, oEntity, sAttName, 1, 1)
                                    oSkParam = oSkAtt.GetParameter("HoleCavityID")
                                    bRet = oSkParam.SetStringValue2(sKeys(0), 2, "")
                                    oSkParam = oSkAtt.GetParameter("PortApplicationName")
                                    bRet = oSkParam.SetStringValue2(sKeys(1), 2, "")
                                    oSkParam = oSkAtt.GetParameter("HoleFootprintID")
                                    bRet = oSkParam.SetStringValue2(FPID, 2, "")
                                    oSkParam = oSkAtt.GetParameter("CavityVersion")
                                    bRet = oSkParam.SetStringValue2(CavityVersion, 2, "")
                                    oSkParam = oSkAtt.GetParameter("PersistentID")
                                    bRet = oSkParam.SetStringValue2(StorePersistantIDObjectValuesToString(kvp.Value), 2, "")
                                    oSkParam = oSkAtt.GetParameter("HoleMachiningID")
                                    bRet = oSkParam.SetStringValue2(sKeys(2), 2, "")
                                    oSkParam = oSkAtt.GetParameter("CavityXDim")
                                    bRet = oSkParam.SetStringValue2(sKeys(3), 2, "")
                                    oSkParam = oSkAtt.GetParameter("CavityYDim")
                                    bRet = oSkParam.SetStringValue2(sKeys(4), 2, "")
                                    oSkParam = oSkAtt.GetParameter("IsDimensionFromThisCavity")
                                    bRet = oSkParam.SetStringValue2(sKeys(5), 2, "")
                                    oSkParam = oSkAtt.GetParameter("Free")
                                    bRet = oSkParam.SetStringValue2("", 2, "")
                                End If
                                partDoc.ClearSelection2(True)
                                bFound = True
                                Exit For
                            End If
                        Next
                        If bFound Then
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            End If
        Next
        vFace = Nothing
        vFaces = Nothing
        dCenter = Nothing
        oFace = Nothing
        oEdge = Nothing
        oCurve = Nothing
        oCurve = Nothing
        oSkAttSets = Nothing
        oSkAtt = Nothing
        oSkParam = Nothing
        oFeat = Nothing
    End Sub

    Public Function StorePersistantIDObjectValuesToString(ByRef Val As Object) As String
        Dim sResult As String = ""
        For i As Integer = 0 To UBound(Val, 1)
            If sResult = "" Then
                sResult = sResult & Val(i)
            Else
                sResult = sResult & ":" & Val(i)
            End If
        Next
        Return sResult
    End Function

    Public Function GetCavityAxisForAdvHole(ByRef oApp As sldworks.SldWorks, ByVal oParentFeat As sldworks.Feature, ByRef oCylinderAxis As Object) As Boolean
        Dim bRet As Boolean
        Dim oSubFeat As sldworks.Feature = oParentFeat.GetFirstSubFeature().GetNextSubFeature()
        Dim oSketch As sldworks.Sketch = oSubFeat.GetSpecificFeature()
        Try
            For Each oSeg As sldworks.SketchSegment In oSketch.GetSketchSegments()
                Try
                    If oSeg.ConstructionGeometry Then
                        oCylinderAxis = oSeg
                        Exit For
                    End If
                Catch ex As Exception
                End Try
            Next
        Catch ex2 As Exception
        End Try
        If oCylinderAxis IsNot Nothing Then bRet = True
        Return bRet
    End Function

    Public Function FlipPlaneNormal(ByVal swApp As sldworks.SldWorks, ByVal RefPlane As sldworks.Feature) As Boolean
        Dim bRet As Boolean = RefPlane.Select2(False, 0)
        bRet = swApp.RunCommand(3113, "")
        Return bRet
    End Function

    Public Sub ReCreateCavityForInclination(ByVal swapp As sldworks.SldWorks, ByVal partDoc As sldworks.ModelDoc2, ByVal oCav As Object, ByVal oPointToInsert As sldworks.MathPoint, ByVal oFaceToInsert As sldworks.Face2, ByVal LengthUnit As swconst.swLengthUnit_e, ByVal oCavityStruct As VESTCavityStructure980.CCavityStructure, ByVal oCavityStructureColl As VESTCavityStructure980.CCavityStructs)
        mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy = IsFeatureFailedCCR
        mdlCutOrCopyAndPasteCavity.CopyCavity(swapp, partDoc, oCav, oPointToInsert, oFaceToInsert, LengthUnit, "", True, oCavityStruct, oCavityStructureColl, True)
        mdlCutOrCopyAndPasteCavity.IsFeatureFailedCutOrCopy = False
    End Sub

    Public Sub PopulateFPDataNewForInclination(ByVal swApp As sldworks.SldWorks, ByVal partDoc As sldworks.ModelDoc2, ByVal oCavity As Object, ByRef oCavityStructColl As VESTCavityStructure980.CCavityStructs, ByVal LengthUnit As swconst.swLengthUnit_e, Optional ByVal IncludeParent As Boolean = True, Optional ByVal IsChangeGuid As Boolean = False)
        mdlInsertCavity.PopulateFPDataNew(swApp, partDoc, oCavity, oCavityStructColl, LengthUnit, False, False)
    End Sub

    Public Function GetCavityCenterPoint(ByRef oApp As sldworks.SldWorks, ByVal oParentFeat As sldworks.Feature, ByRef oCenterLine As Object) As Boolean
        Dim bRet As Boolean
        Dim oSubFeat As sldworks.Feature = oParentFeat.GetFirstSubFeature().GetNextSubFeature()
        Dim oSketch As sldworks.Sketch = oSubFeat.GetSpecificFeature()
        Dim bFound As Boolean = False
        Dim oCenterSeg As sldworks.SketchSegment = Nothing
        Dim oSkPoint As sldworks.SketchPoint = Nothing
        Dim oSkLine As sldworks.SketchLine = Nothing
        Dim oSeg As sldworks.SketchSegment
        Try
            For Each oSeg In oSketch.GetSketchSegments()
                For Each oRel As sldworks.SketchRelation In oSeg.GetRelations()
                    If oRel.GetRelationType() = 5 Then
                        oCenterSeg = oSeg
                        bFound = True
                        Exit For
                    End If
                Next
                If oCenterSeg IsNot Nothing Then
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        oCenterLine = oCenterSeg
        If oCenterLine IsNot Nothing Then bRet = True
        Return bRet
    End Function

    Public Function EditCreateCavityWithParamHole(ByRef FeatureCavityStructure As VESTCavityStructure980.CCavityStructure, Optional ByVal foredit As Boolean = False, Optional ByRef newNearArr() As sldworks.AdvancedHoleElementData = Nothing) As Boolean
        Dim bRet As Boolean
        CreateCavityWithParamHole(FeatureCavityStructure, Nothing, Nothing, Nothing, Nothing, Nothing, True, newNearArr, 0, Nothing)
        Return bRet
    End Function

    Public Function GetRotationTransformMatrix(ByVal oPoint As sldworks.MathPoint, ByVal RotationAngle As Double, ByVal MathUtil As sldworks.MathUtility, ByVal FaceNormal As sldworks.MathVector) As sldworks.MathTransform
        Dim oTransform As sldworks.MathTransform = MathUtil.CreateTransformRotateAxis(oPoint, FaceNormal, RotationAngle)
        Return oTransform
    End Function
End Class
