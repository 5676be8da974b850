' Sets up the move-cavity dialog for one selected cavity and attaches a drag triad to it. On load,
' CopyActivate reads the cavity and rejects types it cannot move. It then builds a coordinate
' system on the cavity's face and shows the cavity center's local X and Y in the text boxes.
' Finally it draws preview graphics and creates the triad manipulator, whose handler gets this
' form, the face and the face transformation. CopyActivate fills shared form state that
' UpdateManipulatorPosition and CreateManipulator read later: oCavData, oface, oCoordSystem,
' oCavityCenter, oNewCavityCenter, faceNormal and offsetZfromFace.
Option Explicit On

Imports VestLocalization.ResManager

Imports VESTCavityGraphics980
Imports VESTEnumCavity980
Imports VESTConstants980
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes
Imports SolidWorks.Interop.swconst
Imports VESTLockCheck980
Imports VESTAngleLabel980
Imports VESTNetColor980
Imports VESTManifold980
Imports VESTUserSelection980
Imports System.Runtime.InteropServices

Partial Public Class frmMove
    Inherits System.Windows.Forms.Form

#Region "Private variables"

	'Create and add the handler.
	'Hold the feature handle

#End Region

    ''' <summary>
    ''' Returns False and closes or abandons the form on any rejected or unreadable cavity;
    ''' frmMove_Load only continues setup when this returns True.
    ''' </summary>
    Private Function CopyActivate() As Boolean
        CopyActivate = True

        Dim oParentCavityCenter As SolidWorks.Interop.sldworks.MathPoint
        Dim oSlotCenter As SolidWorks.Interop.sldworks.MathPoint

        Dim iCounter As Short
        Dim oCavStructure As New CCavityStructure
        Dim oCavStructs As New CCavityStructs
        Dim sTempBodyLocation As String

        Dim sUnit As String : Dim sx As String : Dim sy As String
        ' Scroll steps follow the database unit. Raising Maximum by the change in LargeChange
        ' keeps the highest value reachable by scrolling (Maximum - LargeChange + 1) the same. For
        ' example, Maximum 100 with LargeChange 10 becomes 140 with LargeChange 50, and 91 is
        ' still the top value.
        sUnit = oLayoutVariables.GetDatabaseUnit(swApp, Nothing, True)
        If CommonFunctions.UCaseN(Trim(sUnit)) = "MM" Then
            LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM
            iCounter = 50
            ScrX.Maximum = ScrX.Maximum + iCounter - ScrX.LargeChange
            ScrX.LargeChange = iCounter
            iCounter = 50
            ScrY.Maximum = ScrY.Maximum + iCounter - ScrY.LargeChange
            ScrY.LargeChange = iCounter

            ScrX.SmallChange = 10
            ScrY.SmallChange = 10
        Else
            ' For inches, nFactor scales the steps by the number of decimals shown. With
            ' nDecimalLocation 1 the factor is 2, giving LargeChange 50 and SmallChange 10. With 0
            ' it is 20, giving 500 and 100. Any other value keeps 25 and 5.
            Dim nFactor As Integer = 1
            If nDecimalLocation = 1 Then
                nFactor = 2
            ElseIf nDecimalLocation = 0 Then
                nFactor = 20
            End If

            LengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES
            iCounter = 25 * nFactor
            ScrX.Maximum = ScrX.Maximum + iCounter - ScrX.LargeChange
            ScrX.LargeChange = iCounter
            iCounter = 25 * nFactor
            ScrY.Maximum = ScrY.Maximum + iCounter - ScrY.LargeChange
            ScrY.LargeChange = iCounter

            ScrX.SmallChange = 5 * nFactor
            ScrY.SmallChange = 5 * nFactor
        End If

        ' A selected face takes priority; otherwise the cavity object oCav is read.
        If (oCavface IsNot Nothing) Then
            oCavData = New CavityData(oCavface, swApp, LengthUnit, partDoc)
        Else
            oCavData = New CavityData(swApp, oCav, partDoc, LengthUnit)
        End If
        If oCavData.PrepareCavityForRead Then
            'Make sure that user does not use this for old cavity
            If MOrificePlug.evaluateCircleDia(oCavData.CavityVersion) < 2 And Not oCavData.IsVirtual Then
                CopyActivate = False
                MsgBox(resManager.GetString("OldVersionCavity") & vbCrLf & resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), MsgBoxStyle.Information, "MDTools")
                bMoveformUnloaded = True
                Me.Close()
                Exit Function
            End If
            If CommonFunctions.UCaseN(oCavData.CavityType) = "UNDERCUT" Or CommonFunctions.UCaseN(oCavData.CavityType) = "ORING" Then
                CopyActivate = False
                MsgBox(resManager.GetString("ThisCommandDoesNotSupportOringsAndUndercuts"), MsgBoxStyle.Information, "MDTools")
                bMoveformUnloaded = True
                Me.Close()
                Exit Function
            Else
                'Get center points for parent cavity
                oCavData.GetParentCavityCenterPoint(swApp, oParentCavityCenter)

            End If
        Else
            CopyActivate = False
            bMoveformUnloaded = True
            Me.Close()
            Exit Function
        End If

        ' Sun cavities take their center on the face, while all others take it in model
        ' coordinates; the If with an empty body only fills oCavityCenter through its argument.
        If Not (oCavData.IsSunCavity) Then
            If oCavData.CavityCenterModelCord(oCavityCenter) Then
            End If
        Else
            oCavityCenter = oCavData.getCavityCenterPointOnFace(swApp.GetMathUtility)
        End If


        ' For a slot, Free1 holds the GUID of a second cavity, which is looked up to get the
        ' slot's own center. The form only switches to slot mode when that GUID is not empty.
        If oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
            IsSlotSelected = True
            Dim freeString As String = oCavData.Free1
            If (freeString <> String.Empty) Then
                Dim oLayoutVar As New LayoutVariables(swApp, partDoc)
                pCavityData = oLayoutVar.GetCavityDataWithGUID(swApp, swApp.ActiveDoc, freeString)
                oLayoutVar = Nothing

                If Not (pCavityData.IsSunCavity) Then
                    If pCavityData.CavityCenterModelCord(oSlotCenter) Then
                    End If
                Else
                    oSlotCenter = pCavityData.getCavityCenterPointOnFace(swApp.GetMathUtility)
                End If

                ChangeFormToMoveSlot()
            End If


        End If

        sTempBodyLocation = oCavData.FaceLocation

        oCoordSystem = New CoordinateSystem(swApp, partDoc)

        oCavData.GetCavityFace2(oface)

        strFaceName = sTempBodyLocation
        ' The local frame comes from the cavity face. For slots its origin is moved to the slot
        ' center, so the distances shown are measured from there.
        oCoordSystem.GetCoordinateSystemFromFace(oface, Nothing, True)

        oCoordSystem.DoNotShow(swTriadDisplay_e.swHideAxis)
        If (oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant()) Then
            oCoordSystem.Origin = oSlotCenter
        End If

        'The center points are based on the global model coordinate but the calculations are done in local cordinate 
        oCoordSystem.showTriad()
        oNewCavityCenter = oCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        ' sx and sy keep five decimals for the later text box values, while the boxes below show
        ' only nDecimalLocation decimals.
        sx = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(0), LengthUnit), 5)
        sy = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(1), LengthUnit), 5)

        txtDistX.Text = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(0), LengthUnit), nDecimalLocation)
        txtDistY.Text = Math.Round(oUtil.GetValueFromInternalUnit(oNewCavityCenter.ArrayData(1), LengthUnit), nDecimalLocation)

        ' For sun cavities oCavityCenter held the point on the face. It is now replaced by the
        ' model-coordinate center, so the local Z below and the manipulator handler use that
        ' point.
        oCavData.CavityCenterModelCord(oCavityCenter)
        oNewCavityCenter = oCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation.Inverse)

        faceNormal = swMathUtil.CreateVector(oface.Normal)
        If (oCavData.IsSunCavity) Then
            ' For a sun cavity, the face offset is the local Z reduced by the cavity's offset
            ' distance, converted into internal units.
            offsetZfromFace = oNewCavityCenter.ArrayData(2) - oUtil.ChangeValueInInternalUnit(MOrificePlug.evaluateCircleDia(oCavData.OffsetDistance), LengthUnit)
        Else
            offsetZfromFace = oNewCavityCenter.ArrayData(2)
        End If

        ' Tag keeps the starting display values alongside the editable text.
        txtDistX.Tag = txtDistX.Text
        txtDistY.Tag = txtDistY.Text
        ' oNewCavityCenter goes back to model coordinates, which is the form
        ' UpdateManipulatorPosition later copies into the triad origin.
        oNewCavityCenter = oNewCavityCenter.MultiplyTransform(oCoordSystem.GetTransformation)

        Try
            ' An ArgumentOutOfRangeException here closes the form only when the face is small and
            ' borders emboss features. Any other exception only shows its message and sets the
            ' result to False, and the rest of the setup still runs.
            InitilizeScrolBars()
        Catch ex As ArgumentOutOfRangeException
            Dim errors As String = resManager.GetString("Incorrectfacefound") & resManager.GetString("Thisproblemnormallyoccurswhenastampingtextcutsthemanifoldedges") & vbCrLf & resManager.GetString("Pleaseresolvetheissueandtryagain")
            Dim bCloseForm As Boolean = True

            Try
                ' GetBox returns min X, Y, Z followed by max X, Y, Z, so this keeps the largest of
                ' the three extents.
                Dim boundingBox = oface.GetBox()
                Dim farFromSurface As Double = Math.Abs(boundingBox(0) - boundingBox(3))
                If (Math.Abs(boundingBox(1) - boundingBox(4)) > farFromSurface) Then
                    farFromSurface = Math.Abs(boundingBox(1) - boundingBox(4))
                End If
                If (Math.Abs(boundingBox(2) - boundingBox(5)) > farFromSurface) Then
                    farFromSurface = Math.Abs(boundingBox(2) - boundingBox(5))
                End If

                ' When the largest extent is above 0.06, bCloseForm is cleared and the form stays
                ' open.
                If (farFromSurface <= 0.06) Then
                    'I am checking some other condition as well
                    'The face may extend in a plan way away from the manifold. Then we will find points away from a surface which are not on another surface and it can fail.
                    'I checked the cavities I found this issue and the face on one bounding point they share an edge with either a chad or an emboss text or something
                    Dim edges = oface.GetEdges()
                    Dim dextractedFacesNearEdge = 0

                    For Each objEdge As SolidWorks.Interop.sldworks.Edge In edges
                        Dim face As SolidWorks.Interop.sldworks.Face2
                        Dim otherFace As SolidWorks.Interop.sldworks.Face2
                        objEdge.IGetTwoAdjacentFaces2(face, otherFace)

                        ' Feature type names are compared case-insensitively. An edge counts once
                        ' if either adjacent face belongs to an Emboss feature.
                        If LCase(face.GetFeature().GetTypeName()) = LCase("Emboss") Or LCase(otherFace.GetFeature().GetTypeName()) = LCase("Emboss") Then
                            dextractedFacesNearEdge += 1
                        End If
                    Next

                    ' One emboss edge keeps the form open; two or more close it with the error
                    ' message. Any failure while inspecting the face leaves bCloseForm True.
                    If (dextractedFacesNearEdge < 2) Then
                        bCloseForm = False ' If only one edge is meeting the condition then it is manufactured surface
                    End If
                Else
                    bCloseForm = False
                End If
            Catch ex1 As Exception
            End Try

            If (bCloseForm = True) Then
                MsgBox(errors, MsgBoxStyle.Critical, "MDTools")
            End If
            If (bCloseForm = True) Then Me.Close()
            If (bCloseForm = True) Then
                CopyActivate = False
                Exit Function
            End If
        Catch ex As Exception
            CopyActivate = False
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try

        ' Footprint cavities are previewed as a whole footprint envelope, while all others get a
        ' single-cavity preview.
        bRequiredUpdate = False
        If oCavData.IsFootPrint Then
            Try
                Dim oHighlightLayout = New LayoutVariables(Nothing, Nothing)
                oHighlightLayout.HighLightCavity(swApp, oCavData.swFeature, True)
                oHighlightLayout = Nothing
            Catch ex As Exception

            End Try

            ' When the selected cavity is itself the footprint owner, its own data fills the
            ' structures; otherwise the footprint's parent cavity is read into oCav and used
            ' instead.
            If (oCavData.FootPrintID = oCavData.CavityID) Then
                PopulateFPDataNewV2(swApp, partDoc, oCavData, oCavStructs, LengthUnit, oSuppressedCavColl, False, False)
                CopyDataInStructureFromCavity(oCavData, oCavStructure, False, True)
                If (oCavData.IsVirtual Or oCavData.IsAdvanceHoleCavity) Then
                    oCavStructure.FPEnvelopeAngle = oCavData.GetFootprintRotationAngle()
                End If
            Else
                If oCavData.GetFootPrintParentCavity(oCav) Then
                Else
                    ' oCavData is cleared and bInvalidFootprint set, so the caller sees a failed
                    ' activation without the form being closed here.
                    oCavData = Nothing
                    CopyActivate = False
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    bInvalidFootprint = True
                    Exit Function
                End If

                Dim oCD As New CavityData(swApp, oCav, partDoc, LengthUnit)
                If oCD.PrepareCavityForRead Then
                Else
                    CopyActivate = False
                    MsgBox(resManager.GetString("InvalidFootprintCavity"), MsgBoxStyle.Critical, "MDTools")
                    bInvalidFootprint = True
                    Exit Function
                End If
                oCD.GetParentCavityCenterPoint(swApp, oParentCavityCenter)
                PopulateFPDataNewV2(swApp, partDoc, oCD, oCavStructs, LengthUnit, oSuppressedCavColl, False, False)
                CopyDataInStructureFromCavity(oCD, oCavStructure, False, True)
                ' Since And binds tighter than Or, the RevCut and version test applies only to its
                ' own term. The angle is copied for virtual or advanced-hole cavities, or for
                ' RevCut features of version 6 and above.
                If (oCavData.IsVirtual Or oCavData.IsAdvanceHoleCavity Or oCavData.swFeature.GetTypeName.ToUpperInvariant() = "RevCut".ToUpperInvariant() And oCavData.CavityVersion >= 6) Then
                    oCavStructure.FPEnvelopeAngle = oCD.GetFootprintRotationAngle()
                End If
                oCD = Nothing
            End If

            ' Any earlier preview is cleaned up before a new graphics object is built, so only one
            ' preview stays in the model.
            If IsNothing(oGraphics) = False Then
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing

            oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)
            oGraphics.CreateGraphicsFromData(Nothing, oCavStructure, oCavStructs, oParentCavityCenter, oface, False, False)
            oGraphics.showGraphics()

            oCavStructs = Nothing
            oCavStructure = Nothing

        Else
            If IsNothing(oGraphics) = False Then
                oGraphics.CleanUP()
            End If
            oGraphics = Nothing
            If (oGraphics Is Nothing) Then
                oGraphics = New CreateGraphics(swApp, partDoc, LengthUnit)
            End If

            If oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant() Then
                DrawSlotPreviewGraphics(oCavityCenter)
            Else
                If Not (oCavData.IsSunCavity) Then
                    oGraphics.CreateGraphicsFromData(oCavData, Nothing, Nothing, Nothing, Nothing, False, False)

                    oGraphics.showGraphics()
                Else
                    'If cavity is SUN then move the cavity along x and y and then set the values along x and y
                    partDoc.ActiveView.EnableGraphicsUpdate = False
                    Try
                        oGraphics.CreateGraphicsFromData(oCavData, Nothing, Nothing, Nothing, Nothing, False, False)
                        changeCavityLocation(False, False, False, True)

                        txtDistX.Text = sx
                        txtDistY.Text = sy
                    Catch ex As Exception
                    End Try
                    partDoc.ActiveView.EnableGraphicsUpdate = True
                    CommonFunctions.UpdatedSolidworksGraphicRedraw(partDoc)
                End If
            End If

        End If

        nOriginIndex = 0
        MOrificePlug.DoCPURelax()

        ' The center is copied into a fresh point for the triad origin, while point itself goes to
        ' the handler as the cavity center; slots get no manipulator.
        Dim oCenter(2) As Double
        Dim point As SolidWorks.Interop.sldworks.MathPoint
        If oCavData.IsSunCavity Then
            point = oCavData.getCavityCenterPointOnFace(swMathUtil)
        Else
            oCavData.CavityCenterModelCord(point)
        End If

        oCenter(0) = point.ArrayData(0)
        oCenter(1) = point.ArrayData(1)
        oCenter(2) = point.ArrayData(2)
        If (oCavData.CavityType.ToUpperInvariant() <> "SLOT".ToUpperInvariant()) Then
            CreateManipulator(swApp, partDoc, point, swMathUtil.CreatePoint(oCenter), LengthUnit)
        End If


        If (oCavData.CavityType.ToUpperInvariant() = "SLOT".ToUpperInvariant()) Then
            ' bFlag is held False while a slot's absolute boxes are zeroed and its incremental
            ' boxes get the local offset from the slot center.
            bFlag = False
            txtDistX.Text = 0.0 'x
            txtDistY.Text = 0.0 'y
            txtIncDistX.Text = Math.Round(CDbl(sx), 5) 'x
            txtIncDistY.Text = Math.Round(CDbl(sy), 5) 'y
            bFlag = True
        Else
            txtDistX.Text = sx 'x
            txtDistY.Text = sy 'y
        End If


    End Function

    ''' <summary>
    ''' Places the triad at oNewCavityCenter, which is in model coordinates. CreateNew rebuilds the
    ''' manipulator and its handler; otherwise only the existing origin is moved and refreshed.
    ''' </summary>
    Friend Sub UpdateManipulatorPosition(Optional CreateNew As Boolean = False)
        Dim vPoint(2) As Double
        vPoint(0) = oNewCavityCenter.ArrayData(0)
        vPoint(1) = oNewCavityCenter.ArrayData(1)
        vPoint(2) = oNewCavityCenter.ArrayData(2)

        If (CreateNew) Then
            CreateManipulator(swApp, partDoc, oCavityCenter, swMathUtil.CreatePoint(vPoint), LengthUnit)
        Else
            swManip.Origin = swMathUtil.CreatePoint(vPoint)
            Dim ListIsCreatedYes As Boolean = swManip.UpdatePosition
        End If
    End Sub


    Sub CreateManipulator(ByVal oApp As SolidWorks.Interop.sldworks.SldWorks, ByVal oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2,
                              ByRef oCavityCenterPoint As SolidWorks.Interop.sldworks.MathPoint,
                              ByVal oOrigin As SolidWorks.Interop.sldworks.MathPoint, ByVal LengthUnit As swLengthUnit_e)

        ' Every failing step below is skipped, so a missing manipulator or triad does not stop the
        ' rest; the error is cleared at the end.
        On Error Resume Next
        If (Not swDragHdlr Is Nothing) Then
            swDragHdlr = Nothing
        End If

        ' The old manipulator is removed from the view before a new one is created, so only one
        ' triad is attached.
        If (Not swManip Is Nothing) Then
            swManip.Remove()
            swManip = Nothing
        End If

        If (Not swTriad Is Nothing) Then
            swTriad = Nothing
        End If

        Dim swView As SolidWorks.Interop.sldworks.ModelViewManager = oPartDoc.ModelViewManager
        'Create and add the handler.
        swDragHdlr = New swTriadManipHdlrMoveCavity(oApp, oPartDoc, oCavityCenterPoint, LengthUnit)
        swDragHdlr.objFrm = Me
        swDragHdlr.ManifoldFace = oface
        ' The handler receives this form, the cavity face and the face transformation, which it
        ' needs to turn drags back into cavity positions.
        swDragHdlr.oTransformation = GetTransformation()

        swManip = swView.CreateManipulator(swManipulatorType_e.swTriadManipulator, swDragHdlr)
        If Not swManip Is Nothing Then
            swTriad = swManip.GetSpecificManipulator
            If Not swTriad Is Nothing Then
                swTriad.Origin = oOrigin
                ' The triad takes the X and Y axes of the face coordinate system and the face
                ' normal as its Z axis; the cursor is then limited to the XY plane.
                swTriad.XAxis = oCoordSystem.XAxis
                swTriad.YAxis = oCoordSystem.YAxis
                swTriad.ZAxis = faceNormal
            End If
            swManip.DoNotShow(swTriadDisplay_e.swHideComponent)
            swTriad.Cursor = swTriadPart_e.swTriadPart_XY
            swManip.Show(oPartDoc)
        Else
        End If

        swView = Nothing
        If Err.Number Then Err.Clear()

    End Sub

    Private Sub frmMove_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Cross-thread checks are turned off for the whole application, so other threads can touch
        ' the form's controls.
        System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
        'Set Selection filters
        SetVertexSelectionFilters(swApp)
        Try

            ' A failure to position the dialog is ignored.
            SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception
        End Try


        SkipUpdate = False
        ' The manifold bounding block is only read once the cavity setup has succeeded.
        If CopyActivate() Then
            GetManifoldBoundingBlock(partDoc)
        End If
    End Sub

End Class
