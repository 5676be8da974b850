' Places stored text engravings on a face at the positions of cavity features. CopyEngravings
' reads the given cavity. If it is a footprint, it passes each of the footprint's cavities that
' reads successfully to InsertEngraving. Otherwise it passes the cavity itself. InsertEngraving
' matches stamps to the cavity by ID, offsets the cavity centre along axes chosen by the face
' side, and creates the stamped text there. Errors raised on this path are shown to the user in a
' message box.
Imports System.Windows.Forms
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Math
Imports System.Linq
Imports VESTReadCavityData980.Extensions
Imports VESTDatabaseutility980.Utility

Imports VESTCreateSlot980
Imports VESTORingGroove980
Imports VESTReadCavityData980
Imports VESTCavityBrowser980
Imports VESTCavityGraphics980
Imports VESTColorCavity980
Imports VESTLockCheck980

Imports CavityXSectionControl980
Imports VESTVirtualFeature980
Imports VESTMDToolsSettings980

Partial Public Class CavityByRevolution

#Region "Global Variables List"
#End Region


#Region "Engravings"
    ''' <summary>
    ''' Nothing happens when the collection is empty or the cavity cannot be prepared for reading.
    ''' An exception from reading or from InsertEngraving stops all remaining stamps and is reported
    ''' as a critical message box.
    ''' </summary>
    Public Sub CopyEngravings(ByVal oCavity As SolidWorks.Interop.sldworks.Feature, ByVal oface As SolidWorks.Interop.sldworks.Face2, ByVal EngravingColl As Collection)
        Try
            If EngravingColl.Count > 0 Then
                Dim holecoll As Collection = New Collection
                Dim oHoleData As classes.CavityData = New classes.CavityData(swApp, oCavity, partDoc, LengthUnit)
                If (oHoleData.PrepareCavityForRead) Then
                    If oHoleData.IsFootPrint = True Then
                        ' For a footprint, stamps are matched against the IDs of the cavities
                        ' collected from it, not against the footprint feature itself.
                        oHoleData.GetAllCavitiesOfFootprint(holecoll)
                        If holecoll.Count > 0 Then

                            For Each cavity As SolidWorks.Interop.sldworks.Feature In holecoll
                                Dim oCurrentCavity As classes.CavityData = New classes.CavityData(swApp, cavity, partDoc, LengthUnit)
                                ' A cavity in the footprint that fails to prepare is skipped
                                ' without any message.
                                If oCurrentCavity.PrepareCavityForRead = True Then
                                    InsertEngraving(EngravingColl, oface, oCurrentCavity)
                                End If
                            Next
                        End If
                    Else
                        InsertEngraving(EngravingColl, oface, oHoleData)
                    End If
                End If

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Has no error handling of its own, so an exception here propagates to the caller. Every stamp
    ''' in the collection whose ID matches this cavity produces one stamped text.
    ''' </summary>
    Public Sub InsertEngraving(ByVal EngravingColl As Collection, ByVal oface As SolidWorks.Interop.sldworks.Face2, ByVal oCavity As classes.CavityData)
        Dim oUtility As New classes.Utility
        For Each stamp As stampinfo In EngravingColl
            ' The comparison ignores case, but only the stamp's ID is trimmed, so surrounding
            ' spaces in the cavity ID prevent a match.
            If stamp.AttachedCavityID.Trim.ToUpperInvariant = oCavity.CavityID.ToUpperInvariant Then
                ' Feature tree and graphics updates are switched off before each insertion.
                oModelView.SuppressWaitCursorDuringRedraw = False
                partDoc.SetAddToDB(True)
                partDoc.SetDisplayWhenAdded(False)
                partDoc.FeatureManager.EnableFeatureTree = False
                partDoc.FeatureManager.EnableFeatureTreeWindow = False
                oModelView.EnableGraphicsUpdate = False
                Dim oInsertStamp As New VESTEmbossText980.Stamping(swApp, partDoc, partDoc, LengthUnit)
                Dim oPoint As SolidWorks.Interop.sldworks.MathPoint
                ' A non-sun cavity uses its centre in model coordinates, and its stamp is skipped
                ' if that centre is unavailable. A sun cavity uses its centre point on the face.
                If Not oCavity.IsSunCavity Then
                    If Not oCavity.CavityCenterModelCord(oPoint) Then
                        Continue For
                    End If
                Else
                    oPoint = oCavity.getCavityCenterPointOnFace(swApp.GetMathUtility())
                End If
                Dim tempXpos, tempYpos, tempZpos As Double
                tempXpos = 0
                tempYpos = 0.0F
                tempZpos = 0.0F
                ' The side letter decides which model axes receive the stamp's X and Y shifts. For
                ' example, on side E with DiffInXCor 0.01 and DiffInYcor 0.02, Y gains 0.02 and Z
                ' loses 0.01. Any other letter leaves the text at the centre.
                Dim sidevalue As String = DecideActualFaceSide(oface)
                Select Case sidevalue
                    Case "B"
                        tempXpos = stamp.DiffInXCor
                        tempYpos = stamp.DiffInYcor
                    Case "C"
                        tempZpos = stamp.DiffInYcor
                        tempXpos = stamp.DiffInXCor
                    Case "D"
                        tempYpos = stamp.DiffInYcor
                        tempZpos = stamp.DiffInXCor
                    Case "E"
                        tempYpos = stamp.DiffInYcor
                        tempZpos = -stamp.DiffInXCor
                    Case "F"
                        tempXpos = stamp.DiffInXCor
                        tempYpos = stamp.DiffInYcor
                    Case "A"
                        tempZpos = stamp.DiffInYcor
                        tempXpos = stamp.DiffInXCor
                End Select

                ' The text point is the cavity centre plus the shift. For example, centre (0.1, 0,
                ' 0.05) on side B with shifts 0.01 and 0.02 gives (0.11, 0.02, 0.05).
                Dim offset(2) As Double
                offset(0) = oPoint.ArrayData(0) + tempXpos
                offset(1) = oPoint.ArrayData(1) + tempYpos
                offset(2) = oPoint.ArrayData(2) + tempZpos

                Dim oTextPoint As SolidWorks.Interop.sldworks.MathPoint = swMathUtil.CreatePoint(offset)
                Dim addnewsketch As Boolean = True

                ' A positive depth of cut clears addnewsketch. Both values are passed to
                ' CreateStampingText.
                If stamp.DepthOfCut > 0.0 Then addnewsketch = False
                oInsertStamp.StampingTextSize = CStr(stamp.TextHeight)

                ' An empty font name falls back to Arial.
                oInsertStamp.StampingTextFontName = IIf(stamp.TextFont <> String.Empty, stamp.TextFont, "Arial")
                oInsertStamp.TxtRotation = CDouble(stamp.TextRotation).ToString

                oInsertStamp.StampingTextColor = stamp.FontColor
                oInsertStamp.TxtHAlignment = swTextJustification_e.swTextJustificationLeft
                oInsertStamp.TxtVAlignment = swTextAlignmentVertical_e.swTextAlignmentMiddle


                oInsertStamp.txtFontBold = stamp.IsBold
                oInsertStamp.txtFontItalic = stamp.IsItalic
                oInsertStamp.txtFontUnderLine = stamp.IsUnderline
                oInsertStamp.txtFontStrikeThru = stamp.IsFontStrikeThru

                ' AttachSWEvents is called with 1 before CreateStampingText and with 0 after it.
                oUtility.AttachSWEvents(partDoc, 1)
                oInsertStamp.CreateStampingText(oTextPoint, oface, stamp.StampName, oCavity.swFeature, CDouble(stamp.TextRotation), False, Nothing, addnewsketch, Nothing, stamp.DepthOfCut)
                oUtility.AttachSWEvents(partDoc, 0)

                oInsertStamp = Nothing
                stamp = Nothing
                oTextPoint = Nothing
            End If
        Next
    End Sub


#End Region

End Class
