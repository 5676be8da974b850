' Recomputes the placement coordinate system from up to two references, a cavity or an edge each,
' then shows the cavity centre in that system. Each reference is turned into a start and end
' point, both taken into the local frame of oCoordinateSystem. The local axis on which they agree
' decides which origin component follows the reference; the other components come from utrans or
' from the earlier origin. Reference 1 is applied first and rewrites oCoordinateSystem, so
' Reference 2 is measured in the updated frame. The method then fills the X and Y boxes from
' oNewCavityCenterPt and rebuilds the manipulator.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports System.Math
Imports VESTCreateSlot980
Imports TeltaTo980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980.Extensions.classes

Partial Public Class frmSpecifyLocation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each reference slot the cavity is used if set, otherwise the edge. A slot with neither
    ''' leaves oCoordinateSystem unchanged.
    ''' </summary>
    Public Sub UpdateReference()

        Dim myCavity As VESTReadCavityData980.Extensions.classes.CavityData
        Dim PlaneStartPt As MathPoint
        ' Starts as Nothing and is used right after CavityCenterModelCord, so that call must fill
        ' it with the centre point. RefPt is likewise filled by CavityAxis.
        Dim GroovePtTransformed As MathPoint = Nothing
        Dim PlaneStartPtTransformed As MathPoint
        Dim PlaneEndPtTransformed As MathPoint
        Dim PlaneEndPt As MathPoint
        Dim PlaneNormalVector As MathVector
        Dim GroovePtVector As MathVector
        Dim RefPt As MathVector = Nothing

        Dim oConstEnt As MathPoint
        Dim vstuff As Object
        Dim oCurve As Curve
        Dim utrans As MathPoint

        Try

            ' Origin expressed in the coordinate system's own local frame; it supplies the
            ' components a reference does not move. It is computed once, before Reference 1
            ' changes the system, so the Reference 2 cavity branch also uses components from the
            ' starting frame.
            utrans = oCoordinateSystem.Origin.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

            If Not Reference1Cavity Is Nothing Then
                ' A cavity whose name contains "BHGroup" is read from its face
                ' (Reference1CavityFace); any other is read from the feature itself.
                If Reference1Cavity.Name.Contains("BHGroup") Then
                    myCavity = New VESTReadCavityData980.Extensions.classes.CavityData(Reference1CavityFace, swApp, LengthUnit, partDoc)
                Else
                    myCavity = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, Reference1Cavity, partDoc, LengthUnit)
                End If

                ' If preparation returns False the rest of this block is skipped, and
                ' oSelectedFaceOrigin2d keeps whatever value the form field already held.
                If myCavity.PrepareCavityForRead = True Then

                    ' Virtual cavities are exempt from the version check. Exit Sub inside the Try
                    ' leaves before the triad, text boxes and CreateManipulator, and before the
                    ' references below are released.
                    If myCavity.CavityVersion < 2 And myCavity.IsVirtual = False Then
                        MsgBox(resManager.GetString("OldVersionCavity") + vbCrLf + resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), vbInformation, "MDTools")
                        Exit Sub
                    End If


                    ' The type is trimmed and passed through UCaseN before being compared with the
                    ' upper-case names, so padding around the stored type does not matter.
                    If UCaseN(Trim(myCavity.CavityType)) = "SLOT" Or UCaseN(Trim(myCavity.CavityType)) = "ORING" Or UCaseN(Trim(myCavity.CavityType)) = "UNDERCUT" Then
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingGroovesAndUndercuts"), vbInformation, "MDTools")
                        Exit Sub
                    End If

                    ' Centre of the cavity in model coordinates; it becomes the start of the
                    ' direction segment.
                    myCavity.CavityCenterModelCord(GroovePtTransformed)
                    PlaneStartPtTransformed = GroovePtTransformed.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    myCavity.CavityAxis(RefPt)
                    GroovePtVector = GroovePtTransformed.ConvertToVector

                    ' With AngleBeta above zero the face normal gives the direction instead of the
                    ' cavity axis. Either way the end point is the centre plus the direction
                    ' vector, so the segment from start to end runs along that direction.
                    If myCavity.AngleBeta > 0 Then
                        Dim groovefaceNormal As MathVector
                        Dim cavityFace As Face2 = Nothing
                        myCavity.GetCavityFace2(cavityFace)
                        groovefaceNormal = swMathUtil.CreateVector(cavityFace.Normal)
                        PlaneNormalVector = GroovePtVector.Add(groovefaceNormal)
                    Else
                        PlaneNormalVector = GroovePtVector.Add(RefPt)
                    End If
                    PlaneEndPt = PlaneNormalVector.ConvertToPoint

                    ' Transform the PlaneEndPt based on the current rotation angle, z values and displacement
                    PlaneStartPtTransformed = GroovePtTransformed.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    ' Both ends are now in local coordinates, so comparing their components shows
                    ' which local axes the direction runs across.
                    PlaneEndPtTransformed = PlaneEndPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    ' Check which coordinate system axis is used for translation
                    If (Math.Abs(PlaneStartPtTransformed.ArrayData(0) - PlaneEndPtTransformed.ArrayData(0)) < 0.001) And (Math.Abs(PlaneStartPtTransformed.ArrayData(1) - PlaneEndPtTransformed.ArrayData(1)) < 0.001) Then
                        ' X and Y both agree within 0.001, so the direction runs along local Z.
                        ' The origin takes the centre's X and Y and keeps the Z of utrans.
                        ' Example: start (0.01, 0.02, 0) and end (0.01, 0.02, 1) give origin
                        ' (0.01, 0.02, utrans Z).
                        chkRef1Direction.Tag = "X"
                        oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, PlaneStartPtTransformed.ArrayData(0), PlaneStartPtTransformed.ArrayData(1), utrans.ArrayData(2))
                    ElseIf Math.Abs(PlaneStartPtTransformed.ArrayData(0) - PlaneEndPtTransformed.ArrayData(0)) < 0.001 Then
                        ' Only X agrees, so the direction lies in a plane of constant local X:
                        ' only the origin's X moves. If neither X nor Y agrees, no branch runs and
                        ' the earlier oSelectedFaceOrigin2d is used below.
                        oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, PlaneStartPtTransformed.ArrayData(0), utrans.ArrayData(1), utrans.ArrayData(2))
                        chkRef1Direction.Tag = "X"
                    ElseIf Math.Abs(PlaneStartPtTransformed.ArrayData(1) - PlaneEndPtTransformed.ArrayData(1)) < 0.001 Then
                        ' Only Y agrees, so only the origin's Y moves, and the tag records "Y" for
                        ' this reference.
                        oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, utrans.ArrayData(0), PlaneStartPtTransformed.ArrayData(1), utrans.ArrayData(2))
                        chkRef1Direction.Tag = "Y"
                    End If

                End If

            ElseIf Not Reference1 Is Nothing Then

                oCurve = Reference1.GetCurve


                ' In the SolidWorks API the first six entries of GetCurveParams2 are the edge's
                ' start and end points, read here as two MathPoints.
                vstuff = Reference1.GetCurveParams2()

                oCurve = Nothing

                PlaneStartPt = mdlUCS.CreatePoint(swMathUtil, vstuff(0), vstuff(1), vstuff(2))
                PlaneEndPt = mdlUCS.CreatePoint(swMathUtil, vstuff(3), vstuff(4), vstuff(5))

                PlaneStartPtTransformed = PlaneStartPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                PlaneEndPtTransformed = PlaneEndPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)


                ' The edge branch tests Y before X, so an edge that agrees on both moves only the
                ' origin's Y. Unlike the cavity branch it does not set chkRef1Direction.Tag.
                If Math.Abs(PlaneStartPtTransformed.ArrayData(1) - PlaneEndPtTransformed.ArrayData(1)) < 0.001 Then
                    oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, utrans.ArrayData(0), PlaneStartPtTransformed.ArrayData(1), utrans.ArrayData(2))
                ElseIf Math.Abs(PlaneStartPtTransformed.ArrayData(0) - PlaneEndPtTransformed.ArrayData(0)) < 0.001 Then
                    oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, PlaneStartPtTransformed.ArrayData(0), utrans.ArrayData(1), utrans.ArrayData(2))
                End If

            End If



            ' oSelectedFaceOrigin2d is a form field, so this block can also run with a point left
            ' from an earlier call when no branch above assigned one.
            If Not oSelectedFaceOrigin2d Is Nothing Then

                ' The local origin is mapped back to model coordinates with the current, not yet
                ' changed, transformation.
                oSelectedFaceOrigin = CType(oSelectedFaceOrigin2d.MultiplyTransform(oCoordinateSystem.GetTransformation), MathPoint)

                'Compute the X and Y axes vectors for the coordinate system
                oConstEnt = CType(oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse), MathPoint)
                ' The X end lies on the origin's Y and Z, at the cavity centre's local X plus
                ' 0.0001. The X axis therefore points from the new origin towards the centre's
                ' side and never has zero length when they coincide. Example: origin X 0.02 and
                ' centre X 0.01 give a local X component of -0.0099, which flips the axis.
                oXEndPoint = mdlUCS.CreatePoint(swMathUtil, oConstEnt.ArrayData(0) + 0.0001, oSelectedFaceOrigin2d.ArrayData(1), oSelectedFaceOrigin2d.ArrayData(2))
                oXEndPoint = oXEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
                oYEndPoint = mdlUCS.CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oConstEnt.ArrayData(1) + 0.0001, oSelectedFaceOrigin2d.ArrayData(2))
                oYEndPoint = oYEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
                'Set the origin and the X and Y axes vectors for the coordinate system
                oCoordinateSystem.Origin = oSelectedFaceOrigin
                ' Subtracting two transformed points cancels the translation, leaving only the
                ' rotated local offset as the axis direction.
                oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, oXEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oXEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oXEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, oYEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oYEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oYEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
            End If

            ' Reference 2
            If Not Reference2Cavity Is Nothing Then
                ' Same reading as Reference 1, but the local frame is now the one Reference 1 may
                ' have just set.
                If Reference2Cavity.Name.Contains("BHGroup") Then
                    myCavity = New VESTReadCavityData980.Extensions.classes.CavityData(Reference2CavityFace, swApp, LengthUnit, partDoc)
                Else
                    myCavity = New VESTReadCavityData980.Extensions.classes.CavityData(swApp, Reference2Cavity, partDoc, LengthUnit)
                End If


                If myCavity.PrepareCavityForRead = True Then

                    ' Uses a different resource key for the version message than Reference 1.
                    If myCavity.CavityVersion < 2 And myCavity.IsVirtual = False Then
                        MsgBox(resManager.GetString("ThisCavityHasBeenCreatedUsingAnOlderVersionOfMdtools") + vbCrLf + resManager.GetString("UpdateTheCavitiesBeforeRunningThisCommand"), vbInformation, "MDTools")
                        Exit Sub
                    End If

                    If UCaseN(Trim(myCavity.CavityType)) = "SLOT" Or UCaseN(Trim(myCavity.CavityType)) = "ORING" Or UCaseN(Trim(myCavity.CavityType)) = "UNDERCUT" Then
                        MsgBox(resManager.GetString("ThisCommandDoesNotSupportSlotsORingsAndUndercuts"), vbInformation, "MDTools")
                        Exit Sub
                    End If

                    myCavity.CavityCenterModelCord(GroovePtTransformed)
                    PlaneStartPtTransformed = GroovePtTransformed.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    myCavity.CavityAxis(RefPt)
                    GroovePtVector = GroovePtTransformed.ConvertToVector

                    If myCavity.AngleBeta > 0 Then
                        Dim groovefaceNormal As MathVector
                        Dim cavityFace As Face2 = Nothing
                        myCavity.GetCavityFace2(cavityFace)
                        groovefaceNormal = swMathUtil.CreateVector(cavityFace.Normal)
                        PlaneNormalVector = GroovePtVector.Add(groovefaceNormal)
                    Else
                        PlaneNormalVector = GroovePtVector.Add(RefPt)
                    End If
                    PlaneEndPt = PlaneNormalVector.ConvertToPoint

                    ' Transform the PlaneEndPt based on the current rotation angle, z values and displacement
                    PlaneStartPtTransformed = GroovePtTransformed.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    PlaneEndPtTransformed = PlaneEndPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                    ' Check which coordinate system axis is used for translation
                    If (Math.Abs(PlaneStartPtTransformed.ArrayData(1) - PlaneEndPtTransformed.ArrayData(1)) < 0.001) Then
                        ' Reference 2 tests Y before X and has no case for a direction along Z, so
                        ' a cavity agreeing on both moves only the origin's Y.
                        oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, utrans.ArrayData(0), PlaneStartPtTransformed.ArrayData(1), utrans.ArrayData(2))
                        chkRef2Direction.Tag = "Y"
                    ElseIf (Math.Abs(PlaneStartPtTransformed.ArrayData(0) - PlaneEndPtTransformed.ArrayData(0)) < 0.001) Then
                        oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, PlaneStartPtTransformed.ArrayData(0), utrans.ArrayData(1), utrans.ArrayData(2))
                        chkRef2Direction.Tag = "X"
                    End If
                End If

                ' This block is inside the cavity branch, so an unread cavity can still reapply
                ' the origin held from Reference 1 in the new frame.
                If Not oSelectedFaceOrigin2d Is Nothing Then
                    oSelectedFaceOrigin = CType(oSelectedFaceOrigin2d.MultiplyTransform(oCoordinateSystem.GetTransformation), MathPoint)

                    oConstEnt = CType(oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse), MathPoint)
                    ' Z comes from the origin here, as in the Reference 1 and edge
                    ' branches.
                    oXEndPoint = mdlUCS.CreatePoint(swMathUtil, oConstEnt.ArrayData(0) + 0.0001, oSelectedFaceOrigin2d.ArrayData(1), oSelectedFaceOrigin2d.ArrayData(2))
                    ' Axis end points follow the same recipe as Reference 1: centre X or Y plus
                    ' 0.0001, other components from the origin.
                    oXEndPoint = oXEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
                    oYEndPoint = mdlUCS.CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oConstEnt.ArrayData(1) + 0.0001, oSelectedFaceOrigin2d.ArrayData(2))
                    oYEndPoint = oYEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
                    'Set the origin and the X and Y axes vectors for the coordinate system
                    oCoordinateSystem.Origin = oSelectedFaceOrigin
                    oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, oXEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oXEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oXEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                    oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, oYEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oYEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oYEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                End If

            ElseIf Not Reference2 Is Nothing Then

                oCurve = Reference2.GetCurve

                vstuff = Reference2.GetCurveParams2()


                oCurve = Nothing

                PlaneStartPt = mdlUCS.CreatePoint(swMathUtil, vstuff(0), vstuff(1), vstuff(2))
                PlaneEndPt = mdlUCS.CreatePoint(swMathUtil, vstuff(3), vstuff(4), vstuff(5))

                PlaneStartPtTransformed = PlaneStartPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
                PlaneEndPtTransformed = PlaneEndPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)

                ' This branch reads oSelectedFaceOrigin2d for the component it keeps, so it needs
                ' a point already stored there. If the field is Nothing, the exception goes to the
                ' empty Catch and the rest of the Try is skipped.
                If Math.Abs(PlaneStartPtTransformed.ArrayData(0) - PlaneEndPtTransformed.ArrayData(0)) < 0.001 Then
                    ' Constant X: the edge's X and Z are taken and the earlier origin's Y is kept.
                    ' Unlike the cavity branches, Z comes from the edge here, not from utrans.
                    oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, PlaneStartPtTransformed.ArrayData(0), oSelectedFaceOrigin2d.ArrayData(1), PlaneStartPtTransformed.ArrayData(2))
                ElseIf Math.Abs(PlaneStartPtTransformed.ArrayData(1) - PlaneEndPtTransformed.ArrayData(1)) < 0.001 Then
                    ' Constant Y: the edge's Y and Z are taken and the earlier origin's X is kept.
                    oSelectedFaceOrigin2d = mdlUCS.CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), PlaneStartPtTransformed.ArrayData(1), PlaneStartPtTransformed.ArrayData(2))
                End If
                If Not oSelectedFaceOrigin2d Is Nothing Then
                    oSelectedFaceOrigin = CType(oSelectedFaceOrigin2d.MultiplyTransform(oCoordinateSystem.GetTransformation), MathPoint)

                    oConstEnt = CType(oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse), MathPoint)
                    oXEndPoint = mdlUCS.CreatePoint(swMathUtil, oConstEnt.ArrayData(0) + 0.0001, oSelectedFaceOrigin2d.ArrayData(1), oSelectedFaceOrigin2d.ArrayData(2))
                    oXEndPoint = oXEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
                    oYEndPoint = mdlUCS.CreatePoint(swMathUtil, oSelectedFaceOrigin2d.ArrayData(0), oConstEnt.ArrayData(1) + 0.0001, oSelectedFaceOrigin2d.ArrayData(2))
                    oYEndPoint = oYEndPoint.MultiplyTransform(oCoordinateSystem.GetTransformation)
                    'Set the origin and the X and Y axes vectors for the coordinate system
                    oCoordinateSystem.Origin = oSelectedFaceOrigin
                    oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, oXEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oXEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oXEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                    oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, oYEndPoint.ArrayData(0) - oSelectedFaceOrigin.ArrayData(0), oYEndPoint.ArrayData(1) - oSelectedFaceOrigin.ArrayData(1), oYEndPoint.ArrayData(2) - oSelectedFaceOrigin.ArrayData(2))
                End If
            End If

            ' Shows the triad for the coordinate system as it stands after both references.
            oCoordinateSystem.showTriad()

            ' The centre is expressed in the final local frame so the text boxes show coordinates
            ' relative to the new origin and axes.
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation.Inverse)
            ' The flag is False only while the boxes are written, so any code that reads
            ' IsUserModified sees these writes as not made by the user.
            IsUserModified = False
            ' Local values are divided by UnitConverter and rounded to nDecimalLocation places.
            ' Example: local X 0.012346 with UnitConverter 0.001 and 2 places shows 12.35.
            txtXVal.Text = Round(oNewCavityCenterPt.ArrayData(0) / UnitConverter, nDecimalLocation)
            txtYVal.Text = Round(oNewCavityCenterPt.ArrayData(1) / UnitConverter, nDecimalLocation)
            IsUserModified = True
            ' The local Z of the centre is kept separately, since no text box shows it.
            offsetZfromFace = oNewCavityCenterPt.ArrayData(2)

            'Transform the center point relative to the current coordinate system orientation and use the z value for displacement
            oNewCavityCenterPt = oNewCavityCenterPt.MultiplyTransform(oCoordinateSystem.GetTransformation)
            ' Clears the references the user picked in the document.
            partDoc.ClearSelection2(True)

            oConstEnt = Nothing
        Catch ex As Exception
        End Try

        ' Runs after the Try whether or not an exception was swallowed, but the Exit Sub paths
        ' above never reach it.
        CreateManipulator()

        ' Releases the local COM references once the manipulator has been rebuilt.
        oCurve = Nothing
        myCavity = Nothing
        GroovePtTransformed = Nothing
        PlaneStartPtTransformed = Nothing
        PlaneEndPtTransformed = Nothing
        PlaneEndPt = Nothing
        PlaneNormalVector = Nothing
        GroovePtVector = Nothing
        RefPt = Nothing
        utrans = Nothing

    End Sub

End Class
