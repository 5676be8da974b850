' Inserts an angular connection cavity at a point on a face, and builds the sketch relations and
' dimensions used when cavity geometry is drawn. The insert routine copies the cavity into a
' cavity structure, then either places a virtual footprint or creates real features. While it
' works, the feature tree, graphics updates and display of new entities are switched off, and they
' are switched back on along both exit paths. ExtractCavityData turns the structure's section and
' port expressions into numeric depth tables in internal units. Those tables are offset by the
' first section's depth, and ports are sorted by end depth. The relation and dimension helpers
' select their entities first and then call the API, which acts on the current selection; the
' dimension helpers then set the dimension text to 10 points.
Option Explicit On

Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Runtime.InteropServices

Imports VESTReadCavityData980.Extensions.classes.Utility
Imports VESTReadCavityData980.MOrificePlug

Imports CavitiesMigration

Imports VestLocalization
Imports System.Windows.Forms
Imports VESTDatabaseutility980.Windows.Connectors
Imports VESTDatabaseutility980.Windows
Imports VESTDatabaseutility980
Imports VESTEmbossText980
Imports VESTReadCavityData980.DrawingAnnotations
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions
Imports VESTVirtualFeature980
Imports VESTCavityBrowser980
Imports VESTCavityGraphics980
Imports VESTORingGroove980
Imports VESTCreateSlot980
Partial Public Class CavityByRevolution
#Region "Variables"
#End Region

    ''' <summary>
    ''' Errors are ignored line by line, so a failing API call does not stop the sequence that
    ''' restores tree and graphics state. Nothing is done when the face or the point is missing.
    ''' Both angles default to 0 and are written into the structure before any geometry is made.
    ''' </summary>
    Private Sub CreatePlaneAngularConnection(ByVal oCavity As VESTManifold980.Cavity, ByRef oface As Face2, ByRef oPoint As MathPoint, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0)
        On Error Resume Next
        If oface Is Nothing Then Exit Sub
        If oPoint Is Nothing Then Exit Sub
        Dim oCavityStruct As New CCavityStructure
        CopyDataInStructure(oCavity, oCavityStruct, False, True)
        oCavityStruct.AngleAlpha = dAngleAlpha
        oCavityStruct.AngleBeta = dAngleBeta
        ' Port 1 takes its net name from the class field strP1NetName rather than from oCavity.
        oCavityStruct.SetPortNetName(1, strP1NetName)
        partDoc.Lock()
        Dim OFeatureManager As FeatureManager = partDoc.FeatureManager
        Dim bIsVirtual As Boolean = False
        ' The undo recording is started only in virtual mode, but FinishRecordingUndoObject is
        ' called on every path that reaches the end.
        bIsVirtual = IsVirtualMode(swApp, partDoc, False)
        If bIsVirtual Then partDoc.Extension.StartRecordingUndoObject()
        oModelView.SuppressWaitCursorDuringRedraw = False
        partDoc.SetAddToDB(True)
        partDoc.SetDisplayWhenAdded(False)
        OFeatureManager.EnableFeatureTree = False
        OFeatureManager.EnableFeatureTreeWindow = False
        oModelView.EnableGraphicsUpdate = False
        ' In virtual mode a virtual footprint stands in for the cavity, and no features are built
        ' through CreateCavityFromStructureData.
        If bIsVirtual Then
            'Apply change for WB
            changePortInformation(oCavityStruct)
            oCavityStruct.ComponentID = strComponentFootprintID
            Dim oVirtualFootprint As New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, LengthUnit, oCavityStruct, Nothing)
            If oVirtualFootprint IsNot Nothing Then
                oVirtualFootprint.ComponetID = strComponentFootprintID
                oVirtualFootprint.InsertCavity(oface, oPoint, 0, True, True)
            End If
            oVirtualFootprint = Nothing
        Else
            CreateAxisPlanes()
            ' The attribute name joins "Att", the footprint ID, "-" and the port application name.
            ' For example, ID F12 and name P1 give AttF12-P1.
            Attname = "Att" + strComponentFootprintID + "-" + oCavityStruct.PortApplicationName
            ' On failure, the same settings as the normal end are restored before leaving.
            ' StoreChangeIdentifier and the graphics redraw are skipped, so no cavity change is
            ' recorded.
            If Not CreateCavityFromStructureData(oface, oPoint, oCavityStruct, strComponentFootprintID, Attname, Nothing, False, Nothing, "", False) Then
                OFeatureManager.EnableFeatureTree = True
                OFeatureManager.EnableFeatureTreeWindow = True
                oModelView.EnableGraphicsUpdate = True
                partDoc.SetDisplayWhenAdded(True)
                partDoc.SetAddToDB(False)
                oModelView.SuppressWaitCursorDuringRedraw = True
                partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AngularConnection"))
                partDoc.UnLock()
                Exit Sub
            End If
            StoreChangeIdentifier(swApp, partDoc, eChangeInPart.cavity, False, False, False, False, False, False, False, False)
        End If
        ' These restores undo the settings made before the branch; if any were left off, the
        ' feature tree or the graphics would stay frozen after the call.
        partDoc.SetDisplayWhenAdded(True)
        partDoc.SetAddToDB(False)
        OFeatureManager.EnableFeatureTree = True
        OFeatureManager.EnableFeatureTreeWindow = True
        oModelView.EnableGraphicsUpdate = True
        oModelView.SuppressWaitCursorDuringRedraw = True
        partDoc.Extension.FinishRecordingUndoObject(resManager.GetString("AngularConnection"))
        partDoc.UnLock()
        UpdatedSolidworksGraphicRedraw(partDoc)
        oCavityStruct = Nothing : OFeatureManager = Nothing
        ' Clears any error that On Error Resume Next let through, so the caller does not see a
        ' leftover Err value.
        If Err.Number <> 0 Then Err.Clear()
    End Sub

    Private Sub ExtractCavityData(ByRef oCavityStruct As CCavityStructure, ByRef dCavityData As Object, ByRef dPortData As Object, ByRef NumberOfPorts As Short, _
                                    ByRef BottomPortIndex As Short)
        '------------------------------------------------------------------
        ' Copies the evaluated cavity sections and ports of the structure
        '   into dCavityData and dPortData.
        '
        ' Output: dCavityData
        '    dCavityData(iCavityIndex, 0) = diameter of the cavity section
        '    dCavityData(iCavityIndex, 1) = depth of the bottom of the cavity section
        '    dCavityData(iCavityIndex, 2) = angle of the cavity section
        '
        ' Output: dPortData
        '    dPortData(iPortIndex, 0) = start depth of the port
        '    dPortData(iPortIndex, 1) = end depth of the port
        '    dPortData(iPortIndex, 2) = port index
        '------------------------------------------------------------------
        Dim dPortDia As Double
        ' dCavityData needs rows 0 to 12 and columns 0 to 2. dPortData is filled from row 1 up to
        ' NumberOfPorts; row 0 is not used.
        Dim rRmin As Double, rDepth As Double
        Dim sType As String = oCavityStruct.CavityType
        Dim iCavityIndex As Short
        ' Each diameter, depth and angle expression goes through evaluateCircleDia and is
        ' converted to internal units. Angles are given in degrees, so column 2 ends up in the
        ' internal angle unit used by the Tan call below.
        For iCavityIndex = 0 To 12 ' this loop is for evaluating all expression in readCavityData.vb
            dCavityData(iCavityIndex, 0) = utility.ChangeValueInInternalUnit(mOrificePlug.evaluateCircleDia(oCavityStruct.GetCircleDia(iCavityIndex)), _
                                                                             LengthUnit)
            dCavityData(iCavityIndex, 1) = utility.ChangeValueInInternalUnit(mOrificePlug.evaluateCircleDia( _
                                                                             oCavityStruct.GetCircleDepth( _
                                                                                                          iCavityIndex)), LengthUnit)
            dCavityData(iCavityIndex, 2) = utility.ChangeValueInInternalUnitAngle(mOrificePlug.evaluateCircleDia( _
                                                                                  oCavityStruct.GetCircleAngle( _
                                                                                                               iCavityIndex)), _
                                                                                                               swAngleUnit_e.swDEGREES)
        Next

        ' Row 0's depth is the initial offset. It is added to the depth of rows 1 through 11 that
        ' have a nonzero diameter, and to every port start; empty sections keep a depth of 0.
        Dim dInitialOffsetLength As Double = dCavityData(0, 1)

        For iCavityIndex = 1 To 11
            If (dCavityData(iCavityIndex, 0) <> 0) Then
                dCavityData(iCavityIndex, 1) = dCavityData(iCavityIndex, 1) + dInitialOffsetLength
            End If
        Next

        Dim iMax As Short = 12
        ' Finds the last section with a nonzero diameter, or row 0 when there is none. Its depth,
        ' diameter and angle give the cavity length rLen.
        While iMax > 0 AndAlso dCavityData(iMax, 0) = 0
            iMax = iMax - 1
        End While

        Dim rLen As Double

        ' The angle is compared exactly with pi/2. Otherwise the cone tip length, radius divided
        ' by tan(angle), is added. For example, diameter 0.01, depth 0.02 and a 45 degree angle
        ' give rLen = 0.02 + 0.005 / 1 = 0.025.
        If dCavityData(iMax, 2) = 1.570796326794895 Then 'if the last cavity bottom angle = 90 degree (PI / 2) then rom = depth
            rLen = dCavityData(iMax, 1)
        Else
            rLen = dCavityData(iMax, 1) + (dCavityData(iMax, 0) / (2 * System.Math.Tan(dCavityData(iMax, 2)))) ' compute cone's length ' if cavity is using Locating point
        End If

        Dim iPortIndex As Short
        ' Next line will get the largest and the shortest port parameters

        If (UCaseN(sType)) = "CV" Then 'if the cavityType is (mm or inch) ie common stds (cone,cylinder,straightLine)
            NumberOfPorts = oCavityStruct.NumberofPorts '
            For iPortIndex = 1 To NumberOfPorts
                ' An empty or zero diameter sends the port to the Else branch, where it is treated
                ' as a bottom port.
                If oCavityStruct.GetPortDiameter(iPortIndex) <> "" Then dPortDia = mOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDiameter(iPortIndex)) / 2 Else dPortDia = 0 'getting port diameter to finally calculate port depth
                If Not (dPortDia = 0) Then
                    dPortData(iPortIndex, 0) = dInitialOffsetLength + _
                                                utility.ChangeValueInInternalUnit(CDbl(oCavityStruct.GetPortDepth(iPortIndex)) - dPortDia, LengthUnit)
                    dPortData(iPortIndex, 1) = dInitialOffsetLength + _
                                                utility.ChangeValueInInternalUnit(CDbl(oCavityStruct.GetPortDepth(iPortIndex)) + dPortDia, LengthUnit)
                Else
                    dPortData(iPortIndex, 0) = dInitialOffsetLength + _
                                                utility.ChangeValueInInternalUnit(mOrificePlug.evaluateCircleDia(oCavityStruct.GetPortDepth(iPortIndex)), LengthUnit)
                    ' A bottom port runs from its evaluated depth to the cavity length rLen. If
                    ' several ports lack a diameter, BottomPortIndex keeps the last one. If none
                    ' does, BottomPortIndex keeps the caller's value.
                    dPortData(iPortIndex, 1) = rLen
                    BottomPortIndex = iPortIndex
                End If
                ' Column 2 keeps the original port number so that the port can still be identified
                ' after the rows are reordered.
                dPortData(iPortIndex, 2) = iPortIndex
            Next
            ' Exchange sort that orders rows ascending by end depth (column 1) and moves all three
            ' columns together. iCavityIndex is reused as the inner index, and rRmin and rDepth
            ' serve as swap temporaries. For example, end depths 12 and 8 are swapped into the
            ' order 8, 12.
            For iPortIndex = 1 To NumberOfPorts
                For iCavityIndex = iPortIndex + 1 To NumberOfPorts
                    ' BottomPortIndex is not updated during swaps, so it names an original port
                    ' number held in column 2, not necessarily a row.
                    If (dPortData(iPortIndex, 1) > dPortData(iCavityIndex, 1)) Then
                        rRmin = dPortData(iPortIndex, 1)
                        dPortData(iPortIndex, 1) = dPortData(iCavityIndex, 1)
                        dPortData(iCavityIndex, 1) = rRmin
                        rDepth = dPortData(iPortIndex, 2)
                        dPortData(iPortIndex, 2) = dPortData(iCavityIndex, 2)
                        dPortData(iCavityIndex, 2) = rDepth
                        rRmin = dPortData(iPortIndex, 0)
                        dPortData(iPortIndex, 0) = dPortData(iCavityIndex, 0)
                        dPortData(iCavityIndex, 0) = rRmin
                    End If
                Next
            Next
        ElseIf (UCaseN(sType)) = "PORT" Then 'if cavityType is only port
            ' A PORT cavity always has one port, starting at the insertion depth (0 when empty)
            ' plus the offset and ending at rLen.
            NumberOfPorts = 1
            dPortData(1, 0) = dInitialOffsetLength + _
                                utility.ChangeValueInInternalUnit(CDbl(IIf(oCavityStruct.InsertionDepth <> "", oCavityStruct.InsertionDepth, 0)), _
                                                                  LengthUnit)
            ' A start of exactly 0 is moved to 0.0001, so the port start is never zero. For any
            ' other cavity type, NumberOfPorts and dPortData are left unchanged.
            If dPortData(1, 0) = 0 Then dPortData(1, 0) = 0.0001
            dPortData(1, 1) = rLen
            dPortData(1, 2) = 1
            BottomPortIndex = 1
        End If
    End Sub

    ''' <summary>
    ''' Each array overload packs the two entities into a two-element array and passes it to
    ''' swSketchRelMan.AddRelation. The result is the relation created, as returned by that call.
    ''' </summary>
    Public Function AddRelationOfType(ByVal oObject1 As SketchPoint, ByVal oObject2 As SketchPoint, _
                                      ByVal swrelationtype As swConstraintType_e) _
        As SketchRelation
        Dim oobj(1) As SketchPoint : oobj(0) = oObject1 : oobj(1) = oObject2
        Return swSketchRelMan.AddRelation(oobj, swrelationtype)
    End Function

    Public Function AddRelationOfType(ByVal oObject1 As SketchSegment, ByVal oObject2 As SketchSegment, _
                                      ByVal swrelationtype As swConstraintType_e) _
        As SketchRelation
        Dim oobj(1) As SketchSegment : oobj(0) = oObject1 : oobj(1) = oObject2
        Return swSketchRelMan.AddRelation(oobj, swrelationtype)
    End Function

    ''' <summary>
    ''' Works through the selection instead of the relation manager. The axis feature replaces the
    ''' current selection, and the segment is added to it. Only PARALLEL adds a constraint; for
    ''' other types the two entities are left selected and nothing else happens.
    ''' </summary>
    Public Sub AddRelationOfType(ByVal oObject1 As RefAxis, ByVal oObject2 As SketchSegment, _
                                  ByVal swrelationtype As swConstraintType_e)
        Dim f As Feature = oObject1
        f.Select2(False, 0)
        oObject2.Select(True)
        Select Case swrelationtype
            Case swConstraintType_e.swConstraintType_PARALLEL
                partDoc.SketchAddConstraints("sgPARALLEL")
        End Select
    End Sub

    Public Function AddRelationOfType(ByVal oObject1 As Object, ByVal oObject2 As Object, ByVal swrelationtype As swConstraintType_e) _
        As SketchRelation
        Dim oobj(1) As Object : oobj(0) = oObject1 : oobj(1) = oObject2
        Return swSketchRelMan.AddRelation(oobj, swrelationtype)
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object. The result is the new display dimension,
    ''' or Nothing when the dimension was not created or any exception was swallowed by the empty
    ''' Catch.
    ''' </summary>
    Private Function CreateRadialDimension(ByVal oModelDoc As ModelDoc2, ByVal oArc As SketchSegment, _
                                           ByVal DimX As Double, ByVal DimY As Double, _
                                           ByVal DimZ As Double, ByVal sketchToModeltransform As MathTransform)
        Try
            Dim boolstatus As Boolean
            'create new point to place dimension
            Dim dArray(2) As Double
            dArray(0) = DimX : dArray(1) = DimY : dArray(2) = DimZ
            Dim oCornerPoint As MathPoint
            oCornerPoint = swMathUtil.CreatePoint(dArray)
            ' The placement point is given in sketch coordinates and is moved to model space,
            ' since AddRadialDimension2 takes model coordinates.
            oCornerPoint = oCornerPoint.MultiplyTransform(sketchToModeltransform)
            boolstatus = oArc.Select4(False, swSelData)
            Dim oDisplayDimension As DisplayDimension
            Dim oAnnotation As Annotation
            Dim oTextFormat As TextFormat
            oDisplayDimension = oModelDoc.AddRadialDimension2(oCornerPoint.ArrayData(0), oCornerPoint.ArrayData(1), oCornerPoint.ArrayData(2))
            ' Lets pending UI messages run before the new dimension's annotation is read.
            Application.DoEvents()
            If Not oDisplayDimension Is Nothing Then
                oAnnotation = oDisplayDimension.GetAnnotation()
                ' The last text format of the annotation is changed to a character height of 10
                ' points and written back at the same index.
                oTextFormat = oAnnotation.GetTextFormat(oAnnotation.GetTextFormatCount - 1)
                oTextFormat.CharHeightInPts = 10
                boolstatus = oAnnotation.SetTextFormat(oAnnotation.GetTextFormatCount - 1, False, oTextFormat)
                CreateRadialDimension = oDisplayDimension
            End If
            boolstatus = oArc.DeSelect()
            oDisplayDimension = Nothing : oAnnotation = Nothing : oTextFormat = Nothing
            oCornerPoint = Nothing
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Selects the two points (the second appended to the first), transforms the placement point
    ''' from sketch to model space, and adds a dimension there. The text is set to 10 points.
    ''' Nothing is returned on failure, because exceptions are swallowed.
    ''' </summary>
    Public Function CreateDimensionNew(ByVal oObj1 As SketchPoint, ByVal oObj2 As SketchPoint, _
                                       ByVal X As Double, ByVal Y As Double, _
                                       ByVal Z As Double, ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) _
        As DisplayDimension
        Try
            Dim boolstatus As Boolean
            Dim dArray(2) As Double
            boolstatus = oObj1.Select4(False, swSelData)
            boolstatus = oObj2.Select4(True, swSelData)
            dArray(0) = X : dArray(1) = Y : dArray(2) = Z
            Dim oCornerPoint As MathPoint
            oCornerPoint = swMathUtil.CreatePoint(dArray)
            oCornerPoint = oCornerPoint.MultiplyTransform(sketchToModeltransform)
            Dim oDisplayDimension As DisplayDimension
            Dim oAnnotation As Annotation
            Dim oTextFormat As TextFormat
            If IsHorizontal = False Then
                ' Acts on swApp.ActiveDoc rather than partDoc, so the dimension goes to whichever
                ' document is active. IsHorizontal chooses a horizontal dimension instead of the
                ' one the selection would give.
                oDisplayDimension = swApp.ActiveDoc.AddDimension2(oCornerPoint.ArrayData(0), oCornerPoint.ArrayData(1), oCornerPoint.ArrayData(2))
            Else
                oDisplayDimension = swApp.ActiveDoc.AddHorizontalDimension2(oCornerPoint.ArrayData(0), oCornerPoint.ArrayData(1), oCornerPoint.ArrayData(2))
            End If

            Application.DoEvents() : Application.DoEvents()
            If Not oDisplayDimension Is Nothing Then
                oAnnotation = oDisplayDimension.GetAnnotation()
                oTextFormat = oAnnotation.GetTextFormat(oAnnotation.GetTextFormatCount - 1)
                oTextFormat.CharHeightInPts = 10
                boolstatus = oAnnotation.SetTextFormat(oAnnotation.GetTextFormatCount() - 1, False, oTextFormat)
                CreateDimensionNew = oDisplayDimension
            End If
            ' Both entities are deselected even when no dimension was created, so the next
            ' selection starts empty.
            oObj1.DeSelect()
            oObj2.DeSelect()
            oDisplayDimension = Nothing : oAnnotation = Nothing : oTextFormat = Nothing
            oCornerPoint = Nothing
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same steps as the point-to-point overload, with a segment as the first selected entity and a
    ''' point appended as the second.
    ''' </summary>
    Public Function CreateDimensionNew(ByVal oObj1 As SketchSegment, ByVal oObj2 As SketchPoint, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, _
                                       ByVal sketchToModeltransform As MathTransform, Optional ByRef IsHorizontal As Boolean = False) As DisplayDimension
        Try

            Dim boolstatus As Boolean
            Dim dArray(2) As Double
            boolstatus = oObj1.Select4(False, swSelData)
            boolstatus = oObj2.Select4(True, swSelData)
            dArray(0) = X : dArray(1) = Y : dArray(2) = Z
            Dim oCornerPoint As MathPoint
            oCornerPoint = swMathUtil.CreatePoint(dArray)
            oCornerPoint = oCornerPoint.MultiplyTransform(sketchToModeltransform)
            Dim oDisplayDimension As DisplayDimension
            Dim oAnnotation As Annotation
            Dim oTextFormat As TextFormat
            If IsHorizontal = False Then
                ' As in the other overload, the dimension is added to the active document, and
                ' IsHorizontal switches to a horizontal dimension.
                oDisplayDimension = swApp.ActiveDoc.AddDimension2(oCornerPoint.ArrayData(0), oCornerPoint.ArrayData(1), oCornerPoint.ArrayData(2))
            Else
                oDisplayDimension = swApp.ActiveDoc.AddHorizontalDimension2(oCornerPoint.ArrayData(0), oCornerPoint.ArrayData(1), oCornerPoint.ArrayData(2))
            End If

            Application.DoEvents() : Application.DoEvents()

            If Not oDisplayDimension Is Nothing Then
                oAnnotation = oDisplayDimension.GetAnnotation()
                oTextFormat = oAnnotation.GetTextFormat(oAnnotation.GetTextFormatCount - 1)
                oTextFormat.CharHeightInPts = 10
                boolstatus = oAnnotation.SetTextFormat(oAnnotation.GetTextFormatCount() - 1, False, oTextFormat)
                CreateDimensionNew = oDisplayDimension
            End If

            ' Deselection runs whether or not the dimension was created, so the next selection
            ' starts empty.
            oObj1.DeSelect()
            oObj2.DeSelect()


            oDisplayDimension = Nothing : oAnnotation = Nothing : oTextFormat = Nothing
            oCornerPoint = Nothing
        Catch ex As Exception

        End Try
    End Function

End Class
