' Gathers SolidWorks part-document helpers for cavity work: copying a cavity structure's added
' operations into cavity data, matching features, placing an angular dimension, naming a cavity,
' comparing points, deriving a step radius, inserting an angled plain-drill hole, offsetting a
' point along a normal, and finding the model axis that maps onto sketch X. The methods share
' class-level state: swApp, partDoc, swMathUtil, swSelData, swDisplayDimension, parentFeature,
' AngleHoleFeature and the port and footprint name fields. swApp and partDoc must be set before
' InsertAngularConnectionHole. That method fills those name fields before it builds the hole.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports SelroLio
Imports EvteVex
Imports VESTReadCavityData980

Imports VESTCavityStructure980
Imports VESTDatabaseutility980
Imports CavityXSectionControl980
Imports IxnoTra
Imports CALVAVIA
Imports VESTColorCavity980
Imports EldeRa
Imports VESTVirtualFeature980
Imports VestLocalization

Imports CybeTo
Imports TelleNia

Imports VESTCreateSlot980


Partial Public Class CavityByRevolution
    ''' <summary>
    ''' Builds cavity data for the given feature in the active document and then does the same copy
    ''' as the overload that takes cavity data.
    ''' </summary>
    Private Sub UpdateAddedOperations(ByVal oFeature As SolidWorks.Interop.sldworks.Feature, ByVal oStructure As VESTCavityStructure980.CCavityStructure)
        Dim tmpCavitydata As VESTReadCavityData980.Extensions.classes.CavityData = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, oFeature, swApp.ActiveDoc, LengthUnit)
        If (tmpCavitydata.PrepareCavityForRead = True) Then
            ' write operations and data structure
            For indx As Integer = 1 To 12
                ' A StepIndex of -1 marks an empty slot, so only the filled slots among 1 to 12
                ' are written, each with False as the second argument.
                If oStructure.GetAddedOperation(indx).StepIndex <> -1 Then
                    tmpCavitydata.AddOperation(oStructure.GetAddedOperation(indx), False)
                End If
            Next indx
            ' The orifice data is copied only when PrepareCavityForRead succeeds; otherwise the
            ' cavity data is left unchanged.
            tmpCavitydata.AddedOrificeData = oStructure.AddedOrificeData
        End If
    End Sub
    ''' <summary>
    ''' Same copy as the overload above, but it writes into cavity data the caller already holds.
    ''' </summary>
    Private Sub UpdateAddedOperations(ByVal tmpCavitydata As VESTReadCavityData980.Extensions.classes.CavityData, ByVal oStructure As VESTCavityStructure980.CCavityStructure)
        If (tmpCavitydata.PrepareCavityForRead = True) Then
            ' write operations and data structure
            For indx As Integer = 1 To 12
                If oStructure.GetAddedOperation(indx).StepIndex <> -1 Then
                    tmpCavitydata.AddOperation(oStructure.GetAddedOperation(indx), False)
                End If
            Next indx
            tmpCavitydata.AddedOrificeData = oStructure.AddedOrificeData
        End If
    End Sub
    ''' <summary>
    ''' A match needs both the type name and the feature name to agree once UCaseN is applied to
    ''' each side. An empty, missing or faulty collection makes any exception fall to the empty
    ''' Catch, which leaves the result False.
    ''' </summary>
    Public Function FeatureExistinCollection(ByVal feat As SolidWorks.Interop.sldworks.Feature, ByVal featColl() As SolidWorks.Interop.sldworks.Feature) As Boolean
        Try
            FeatureExistinCollection = False
            For i As Integer = LBound(featColl) To UBound(featColl)
                If UCaseN(feat.GetTypeName) = UCaseN(featColl(i).GetTypeName) Then
                    If UCaseN(feat.Name) = UCaseN(featColl(i).Name) Then
                        FeatureExistinCollection = True
                        Exit Function
                    End If
                End If
            Next i
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Dimensions the angle between two sketch segments by selecting both and placing the text
    ''' midway between the end of ol1 and the start of ol2. That sketch point is carried into model
    ''' space by osketchToModelTransform. Returns Nothing after a message box if any call fails.
    ''' </summary>
    Private Function CreateAngularDimension(ByVal ol1 As SolidWorks.Interop.sldworks.SketchSegment, ByVal ol2 As SolidWorks.Interop.sldworks.SketchSegment, ByRef osketchToModelTransform As MathTransform) As Dimension
        Try
            Dim oStartPoint As SolidWorks.Interop.sldworks.SketchPoint
            Dim oEndPoint As SolidWorks.Interop.sldworks.SketchPoint
            Dim douStartPt(2) As Double
            Dim swTextPoint As MathPoint
            Dim boolstatus As Boolean
            oStartPoint = CObj(ol1).GetEndPoint2
            oEndPoint = CObj(ol2).GetStartPoint2
            boolstatus = ol1.Select4(False, swSelData)
            ' The True argument appends ol2 to ol1's selection, so AddDimension2 sees both
            ' segments.
            boolstatus = ol2.Select4(True, swSelData)
            douStartPt(0) = (oStartPoint.X + oEndPoint.X) / 2
            douStartPt(1) = (oStartPoint.Y + oEndPoint.Y) / 2
            douStartPt(2) = 0
            swTextPoint = swMathUtil.CreatePoint(douStartPt)
            swTextPoint = swTextPoint.MultiplyTransform(osketchToModelTransform)
            swDisplayDimension = swApp.ActiveDoc.AddDimension2(swTextPoint.ArrayData(0), swTextPoint.ArrayData(1), swTextPoint.ArrayData(2))
            Dim oAnnotation As Annotation
            Dim oTextFormat As TextFormat
            oAnnotation = swDisplayDimension.GetAnnotation
            ' Only the last text format of the annotation is set to a 10-point height.
            oTextFormat = oAnnotation.GetTextFormat(oAnnotation.GetTextFormatCount() - 1)
            oTextFormat.CharHeightInPts = 10
            boolstatus = oAnnotation.SetTextFormat(oAnnotation.GetTextFormatCount() - 1, False, oTextFormat)
            CreateAngularDimension = swDisplayDimension.GetDimension()
            oAnnotation = Nothing
            ol1.DeSelect()
            ol2.DeSelect()
            oTextFormat = Nothing
            oStartPoint = Nothing
            swTextPoint = Nothing
            oEndPoint = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "CreateAngularDimension")
        End Try
    End Function
    ''' <summary>
    ''' Renames the feature to the component id alone for XML data, or to id and port application
    ''' name joined by a hyphen, e.g. "C1" and "P" give "C1-P". Returns False if the rename raised
    ''' an error.
    ''' </summary>
    Public Function NameCavity(ByRef strCompId As String, ByRef strPortAppName As String, ByRef oCav As SolidWorks.Interop.sldworks.Feature, ByRef IsDataFromXML As Boolean) As Boolean
        On Error Resume Next
        If (IsDataFromXML) Then
            oCav.Name = strCompId
        Else
            oCav.Name = strCompId & "-" & strPortAppName
        End If
        Dim lenEr As Short = 0
        If Err.Number <> 0 Then
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Each coordinate must differ by less than 0.0001. Otherwise the result stays at its default
    ''' False, e.g. (0,0,0) and (0.00005,0,0) match but (0,0,0) and (0.0002,0,0) do not.
    ''' </summary>
    Public Function IsPointsEqual(ByRef oPoint1 As SolidWorks.Interop.sldworks.MathPoint, ByRef oPoint2 As SolidWorks.Interop.sldworks.MathPoint) As Boolean
        Const delta As Double = 0.0001
        If (Math.Abs(oPoint1.ArrayData(0) - oPoint2.ArrayData(0)) < delta) And (Math.Abs(oPoint1.ArrayData(1) - oPoint2.ArrayData(1)) < delta) And (Math.Abs(oPoint1.ArrayData(2) - oPoint2.ArrayData(2)) < delta) Then
            IsPointsEqual = True
        End If
    End Function
    ''' <summary>
    ''' Angles are in radians, since they go straight into Sin and Cos. The result is the step
    ''' radius minus height times tan(angle). For example, radius 5, height 2 and angle 0.7854 give
    ''' 5 - 2*1 = 3.
    ''' </summary>
    Private Function GetRadius(ByRef dStepRad As Double, ByRef dAngHeight As Double, ByRef dStepAngle As Double, ByRef dNextStepRad As Double) As Double

        ' When the cosine is near zero the tangent has no usable value, so the next step's radius
        ' is returned unchanged.
        If (Abs(Cos(dStepAngle))) < 0.000001 Then ' Handle divide by zero due to angles like 90 degrees.
            GetRadius = dNextStepRad
        Else
            Dim dH As Double
            dH = dAngHeight * Sin(dStepAngle) / Cos(dStepAngle)
            GetRadius = dStepRad - dH
        End If
    End Function

    ''' <summary>
    ''' Returns True only when the hole is built. Each early exit and the error handler leave the
    ''' Boolean default False, with AngleHoleFeature cleared.
    ''' </summary>
    Public Function InsertAngularConnectionHole(ByRef FaceObj As SolidWorks.Interop.sldworks.Face2, ByRef oPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal drillDia As Double, _
                            ByVal drillDepth As Double, ByVal drillAngle As Double, _
                           ByVal AlphaAngle As Double, ByVal BetaAngle As Double, _
                           ByVal strFootPrintName As String, ByVal Port1Name As String, ByVal Port1NetName As String) As Boolean
        On Error GoTo Err_Handler
        ' The hole made last is forgotten first, so a refused insertion reads back no hole.
        AngleHoleFeature = Nothing
        strP1Name = Port1Name
        strP1NetName = Port1NetName
        strComponentFootprintID = strFootPrintName
        If swApp Is Nothing Then
            MsgBox(resManager.GetString("FirstSetTheSolidworksApplicationObjectThenCallThisMethod"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If

        ' The type check comes before the null check, and AndAlso keeps it from running on a
        ' missing document.
        If (partDoc IsNot Nothing AndAlso partDoc.GetType <> swDocumentTypes_e.swDocPART) Then
            MsgBox(resManager.GetString("ThisCommandIsOnlyApplicableToPartDocument"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If

        If partDoc Is Nothing Then
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), MsgBoxStyle.Critical, "MDTools")
            Exit Function
        End If
        ' A footprint name that is already used as a component id stops the insertion before any
        ' geometry is made.
        If EnumAndConst.CheckDuplicateCompID(swApp, CType(strFootPrintName, String)) Then
            MsgBox(resManager.GetString("CavityIdAlreadyExists") & " " & resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "MDTools")
            Exit Function
        End If

        Dim tmpCavityData As VESTManifold980.Cavity
        tmpCavityData = New VESTManifold980.Cavity

        ' Diameter and angle are rounded to 6 places. Depth is rounded to the document's length
        ' precision, then adjusted by GetDrillDepthAccToPrecision using the diameter and angle.
        tmpCavityData.SetCircleDia(0, Math.Round(drillDia, 6))
        drillDepth = Math.Round(drillDepth, layoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.Length))
        '---- calculate excess length
        tmpCavityData.SetCircleDepth(0, layoutVariables.GetDrillDepthAccToPrecision(CommonFunctions.EvaluateToDoubleT(drillDepth), _
                                                                                   CommonFunctions.EvaluateToDoubleT(drillDia), _
                                                                                   CommonFunctions.EvaluateToDoubleT(drillAngle), layoutVariables.GetCurrentPrecision(swApp, partDoc, PrecisionType.Length)))

        tmpCavityData.SetCircleAngle(0, Math.Round(drillAngle, 6))

        ' These fixed values describe a single drill operation whose diameter and depth both refer
        ' to step 0.
        tmpCavityData.FootPrintOEMName = "PlainDrill"
        tmpCavityData.CavityType = "DH"
        tmpCavityData.MachineOperation1 = "DRILL"
        tmpCavityData.MachineTool1 = ""
        tmpCavityData.MachineDia1 = "$STEP0"
        tmpCavityData.MachineDepth1 = "$STEP0"
        tmpCavityData.PortApplicationName = "DH"
        tmpCavityData.IsDimensionedFromThisCav = True
        Me.CreatePlaneAngularConnection(tmpCavityData, FaceObj, oPoint, BetaAngle, AlphaAngle)
        ' Takes parentFeature as it stands after CreatePlaneAngularConnection returns.
        AngleHoleFeature = parentFeature

        Return True
Err_Handler:
        Err.Clear()
    End Function

    ''' <summary>
    ''' Moves the start point by dLength along the normalised vector, so a negative length moves
    ''' against the normal. For example, start (0,0,0), vector (0,0,2) and length 0.01 give
    ''' (0,0,0.01).
    ''' </summary>
    Public Function GetPointPerToFace(ByVal oStartPoint As SolidWorks.Interop.sldworks.MathPoint, ByVal oNormVect As SolidWorks.Interop.sldworks.MathVector, ByRef dLength As Double) As MathPoint
        Dim swNormVec As MathVector
        swNormVec = oNormVect.Normalise
        Dim oTmpVec As MathVector
        oTmpVec = swMathUtil.CreateVector(oStartPoint.ArrayData)
        oTmpVec = oTmpVec.Add(swNormVec.Scale(dLength))
        GetPointPerToFace = oTmpVec.ConvertToPoint
        swNormVec = Nothing
        oTmpVec = Nothing
    End Function
    ''' <summary>
    ''' Returns "X", "Y" or "Z" for the first model axis whose unit step lands on the sketch X axis,
    ''' and Nothing if no axis does.
    ''' </summary>
    Public Function AxisToProject(ByVal oPlSketch As SolidWorks.Interop.sldworks.Sketch) As String
        Dim PointOX, pointIX As MathPoint
        Dim oTmpTransform As MathTransform
        Dim douMatrix(2) As Double

        oTmpTransform = oPlSketch.ModelToSketchTransform

        douMatrix(0) = 0
        douMatrix(1) = 0
        douMatrix(2) = 0
        PointOX = swMathUtil.CreatePoint(douMatrix)
        ' The inverse of the model-to-sketch transform carries the sketch origin into model space,
        ' giving the base point for the unit steps.
        pointIX = PointOX.MultiplyTransform(oTmpTransform.Inverse)

        ' A unit step along model X from that base point is mapped back into the sketch. The step
        ' is then removed from douMatrix so the next axis starts from the base point.
        douMatrix(0) = pointIX.ArrayData(0) + 1
        douMatrix(1) = pointIX.ArrayData(1)
        douMatrix(2) = pointIX.ArrayData(2)
        pointIX.ArrayData = douMatrix
        douMatrix(0) = douMatrix(0) - 1
        Dim ptTemp As MathPoint
        ptTemp = pointIX.MultiplyTransform(oTmpTransform)
        ' A nonzero sketch X with a sketch Y of almost zero means this axis lies along sketch X.
        ' With an identity transform, the X step lands at (1,0,0) and "X" is returned.
        If Math.Abs(ptTemp.ArrayData(0)) > 0.0001 And Math.Abs(ptTemp.ArrayData(1)) < 0.0000001 Then
            AxisToProject = "X"
            PointOX = Nothing
            pointIX = Nothing
            oTmpTransform = Nothing
            ptTemp = Nothing
            Exit Function
        End If
        douMatrix(1) = douMatrix(1) + 1
        pointIX.ArrayData = douMatrix
        douMatrix(1) = douMatrix(1) - 1
        ptTemp = pointIX.MultiplyTransform(oTmpTransform)
        If Math.Abs(ptTemp.ArrayData(0)) > 0.0001 And Math.Abs(ptTemp.ArrayData(1)) < 0.0000001 Then
            AxisToProject = "Y"
            PointOX = Nothing
            pointIX = Nothing
            oTmpTransform = Nothing
            ptTemp = Nothing
            Exit Function
        End If
        douMatrix(2) = douMatrix(2) + 1
        pointIX.ArrayData = douMatrix
        douMatrix(2) = douMatrix(2) - 1
        ptTemp = pointIX.MultiplyTransform(oTmpTransform)
        If Math.Abs(ptTemp.ArrayData(0)) > 0.0001 And Math.Abs(ptTemp.ArrayData(1)) < 0.0000001 Then
            AxisToProject = "Z"
            PointOX = Nothing
            pointIX = Nothing
            oTmpTransform = Nothing
            ptTemp = Nothing
            Exit Function
        End If

        PointOX = Nothing
        pointIX = Nothing
        oTmpTransform = Nothing
        ptTemp = Nothing

    End Function

End Class
