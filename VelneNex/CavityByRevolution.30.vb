' Ties embossed-text sketches in a SolidWorks part to the cavity features they belong to.
' AttachedStampings pairs each stamping sketch name with a cavity GUID. In virtual mode the sketch
' ID is only recorded on the cavity as an attribute. Otherwise each cavity's selection sketch is
' found (redirected to its footprint cavity when needed) and given vertical and horizontal
' dimensions to two points of the sketch the text is attached to. The sketches are then reordered
' in the tree. Helpers find sketches by name and follow relations from a sketch's first point to
' the sketch it is tied to.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports CavityXSectionControl980.StringControl
Imports VESTCavityGraphics980.CavityGraphics
Imports VESTColorCavity980.ColorCavity
Imports VESTORingGroove980
Imports VESTVirtualFeature980
Imports VESTCavityBrowser980.CavityBrowserFunctions
Imports VESTReadCavityData980.Extensions.classes.searchFolder
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.Extensions
Imports VESTAssyEnvelope980.AssemblyEnvelope
Imports TeltaTo980.Select
Imports VESTDRC980.DrcOps
Imports VESTEmbossText980
Imports VESTManifold980

Partial Public Class CavityByRevolution


#Region "Variables..."

#End Region

#Region "Attach Text Code"

    ''' <summary>
    ''' Keys of AttachedStampings are stamping sketch names and values are cavity GUIDs; oSketch is
    ''' filled by CreateConstrain only when a cavity selection sketch was found and dimensioned.
    ''' </summary>
    Private Sub ConstrainStampingWithCavity(ByVal swApp As SldWorks, ByVal oPartdoc As ModelDoc2, ByRef AttachedEmbossTextColl As Dictionary(Of String, String))
        Dim i As Integer = 0
        Dim RefCavObj As CavityData = Nothing
        Dim oLayoutCavObjects As LayoutVariables = New LayoutVariables(swApp, oPartdoc)

        Dim oSketch As Sketch = Nothing

        Dim oCavityExtrudeFeat As Feature = Nothing

        Dim bVirtualMode As Boolean = False

        Dim sTmpRefCavGUIDs As String = Nothing

        Dim DatumSkt As Sketch = Nothing
        Dim oPartAttachedSketch As String = Nothing

        Dim oPartAttSketchFeat As Feature = Nothing
        Dim oPartSubAttSketchFeat As Feature = Nothing


        Try

            ' Decides per call, not per entry, whether stampings are only recorded on virtual
            ' cavities or actually dimensioned.
            bVirtualMode = LayoutVariables.IsVirtualMode(swApp, oPartdoc, True)
            oModelView.SuppressWaitCursorDuringRedraw = False 'Enabled wait cursor during rotate
            ' Sketch entities are added straight to the database without display, and the tree and
            ' graphics stop refreshing, so the many selections and dimensions below do not redraw
            ' each time; every setting changed here is restored in the Finally block.
            partDoc.SetAddToDB(True)
            partDoc.SetDisplayWhenAdded(False)
            partDoc.FeatureManager.EnableFeatureTree = False
            partDoc.FeatureManager.EnableFeatureTreeWindow = False
            oModelView.EnableGraphicsUpdate = False

            For i = 0 To AttachedStampings.Count - 1
                ' A failure on one entry clears the feature references and moves on, so one broken
                ' stamping does not stop the rest.
                Try
                oCavityExtrudeFeat = oLayoutCavObjects.GetCavityWithGUID(swApp, AttachedStampings.Values(i))
                DatumSkt = GetSketchByName(oPartdoc, AttachedStampings.Keys(i))
                ' Name of the sketch that the stamping sketch's first point is related to, or
                ' Nothing when no such relation exists.
                oPartAttachedSketch = GetAttachedSketch(DatumSkt)

                If oCavityExtrudeFeat Is Nothing Then
                    Continue For
                Else

                    If bVirtualMode = True Then

                        ' The attribute holds a semicolon-separated list of child IDs; with "12"
                        ' stored and a datum sketch ID of 34 it becomes "12;34".
                        sTmpRefCavGUIDs = CommonFunctions.GetStoredVirtualCavAttribute(swApp, oPartdoc, oCavityExtrudeFeat, "VirtualChildFeatureID")

                        If sTmpRefCavGUIDs.Trim = "" Then
                            sTmpRefCavGUIDs = DatumSkt.GetID
                        Else
                            sTmpRefCavGUIDs = sTmpRefCavGUIDs & ";" & DatumSkt.GetID
                        End If

                        CommonFunctions.SetVirtualCavAttribute(swApp, oPartdoc, oCavityExtrudeFeat, "VirtualChildFeatureID", sTmpRefCavGUIDs)

                    Else

                        RefCavObj = New CavityData(swApp, oCavityExtrudeFeat, oPartdoc, LengthUnit)

                        If RefCavObj.PrepareCavityForRead Then


                            oSketch = Nothing
                            ' A footprint cavity whose own ID differs from its footprint ID is
                            ' redirected to the cavity with that footprint GUID; if none is found
                            ' oSketch stays Nothing and the entry is skipped below.
                            If RefCavObj.IsFootPrint = True And (Not RefCavObj.CavityID = RefCavObj.FootPrintID) Then
                                RefCavObj = oLayoutCavObjects.GetCavityDataWithGUID(swApp, oPartdoc, RefCavObj.FootPrintID)
                                If RefCavObj IsNot Nothing Then CreateConstrain(swApp, oPartAttachedSketch, RefCavObj, oSketch)
                            Else
                                CreateConstrain(swApp, oPartAttachedSketch, RefCavObj, oSketch)
                            End If

                            If oSketch Is Nothing Then Continue For
                            Dim osketchNameMy As String = oSketch.Name
                            Dim bStatus As Boolean
                            ' Moves the stamping sketch, then the sketch it is attached to, after
                            ' the dimensioned cavity sketch so both come after the geometry their
                            ' new dimensions refer to.
                            bStatus = oPartdoc.Extension.SelectByID2(AttachedStampings.Keys(i), "SKETCH", 0.0#, 0.0#, 0.0#, False, 0, Nothing, 0)
                            bStatus = oPartdoc.ReorderFeature(AttachedStampings.Keys(i), osketchNameMy)
                            bStatus = oPartdoc.Extension.SelectByID2(oPartAttachedSketch, "SKETCH", 0.0#, 0.0#, 0.0#, False, 0, Nothing, 0)
                            bStatus = oPartdoc.ReorderFeature(oPartAttachedSketch, osketchNameMy)


                            ' The same COM object is used through its Feature interface so its
                            ' children can be asked for.
                            oPartAttSketchFeat = DatumSkt
                            Try
                                ' GetChildren fails when there are no children; the empty Catch
                                ' leaves oPartSubAttSketchFeat as Nothing so no reorder happens.
                                oPartSubAttSketchFeat = oPartAttSketchFeat.GetChildren(0)
                            Catch ex As Exception
                            End Try
                            ' The text sketch moves only when the datum sketch has a child
                            ' feature.
                            If oPartSubAttSketchFeat IsNot Nothing Then
                                'To bring the Text Feature on Top So that Give User a SingleClick Selection of Text .(User Don't Have to Expands Folder)
                                bStatus = oPartdoc.ReorderFeature(osketchNameMy, "Boss-Extrude1")
                            End If


                            Try
                                oPartdoc.ClearSelection2(True)
                            Catch ex As Exception
                            End Try

                            ' Cleared so a child found for one entry cannot trigger the reorder
                            ' for the next.
                            RefCavObj = Nothing
                            oPartAttSketchFeat = Nothing
                            oPartSubAttSketchFeat = Nothing

                        End If


                    End If
                End If

                Catch ex As Exception
                    oPartAttSketchFeat = Nothing
                    oPartSubAttSketchFeat = Nothing
                End Try
            Next
        Catch ex As Exception
        Finally
            ' Runs even after an exception, putting the tree, graphics and database settings back
            ' as they were before the loop.
            partDoc.FeatureManager.EnableFeatureTree = True
            partDoc.FeatureManager.EnableFeatureTreeWindow = True
            oModelView.EnableGraphicsUpdate = True
            partDoc.SetDisplayWhenAdded(True)
            partDoc.SetAddToDB(False)
            oModelView.SuppressWaitCursorDuringRedraw = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when no feature has this name.
    ''' </summary>
    Private Function GetSketchByName(oPartDoc As ModelDoc2, SketchName As String) As Sketch
        GetSketchByName = Nothing
        Dim oFeat As Feature = Nothing
        oFeat = oPartDoc.FeatureByName(SketchName)
        If oFeat IsNot Nothing Then

            GetSketchByName = oFeat.GetSpecificFeature2
        End If

    End Function


    ''' <summary>
    ''' Looks only at the sketch's first point; for each of its relations of type 9 it scans the
    ''' defining entities and takes the first one that lies in another sketch. The inner Exit For
    ''' leaves only the entity loop, so when several such relations exist the last one decides the
    ''' name.
    ''' </summary>
    Private Function GetAttachedSketch(oSketch As Sketch) As String


        GetAttachedSketch = Nothing

        Dim attrSketchPt As SketchPoint = Nothing
        Dim sketchPtHead As SketchPoint = Nothing
        Dim objArray As Object = Nothing
        Dim index As Integer = 0
        Dim ppRelation As SketchRelation = Nothing
        Dim relationsArray As Object = Nothing


        ' Nothing when the sketch has no points, in which case Nothing is returned.
        objArray = oSketch.GetSketchPoints2

        If Not objArray Is Nothing Then
            sketchPtHead = objArray(0)


            ''---------- Check whether Sketch point have relation or not ----------
            If sketchPtHead.GetRelationsCount > 0 Then


                For index = 1 To sketchPtHead.GetRelationsCount

                    ppRelation = sketchPtHead.GetRelations(index - 1)

                    If ppRelation.GetRelationType = 9 Then

                        ''---------- Get Defining Entity Array ---------- 
                        relationsArray = ppRelation.GetDefinitionEntities

                        If Not relationsArray Is Nothing Then

                            For Each attrSketchPt In relationsArray

                                ' Entities that are not sketch points fail on assignment or
                                ' GetSketch and are skipped.
                                Try

                                    If Not attrSketchPt.GetSketch.Name = sketchPtHead.GetSketch.Name Then

                                        GetAttachedSketch = attrSketchPt.GetSketch.Name
                                        Exit For
                                    End If

                                Catch ex As Exception

                                End Try

                            Next
                        End If

                    End If
                Next
            End If
        End If

    End Function

    ''' <summary>
    ''' Finds the two anchor points, picks the footprint or cavity selection sketch into DatumSkt
    ''' and dimensions its first point to both anchors; the caller treats a DatumSkt left as Nothing
    ''' as nothing done.
    ''' </summary>
    Private Sub CreateConstrain(swApp As SldWorks, oSketchName As String, oCavData As CavityData, ByRef DatumSkt As Sketch)

        Dim ConLnPt1 As SketchPoint = Nothing
        Dim ConLnPt2 As SketchPoint = Nothing
        Dim DispDim As DisplayDimension = Nothing


        ' Works on the active document, so the part being processed must be the active one.
        GetEmbossPointToConst(swApp.ActiveDoc, oSketchName, ConLnPt1, ConLnPt2)

        If oCavData.IsFootPrint Then

            If oCavData.GetFootPrintSelectionSketch(DatumSkt) Then
                attachTextToCavityCenterPoint(swApp.ActiveDoc, DatumSkt, ConLnPt1, ConLnPt2, DispDim)
            End If

        Else

            If oCavData.GetCavitySelectionSketch(DatumSkt) Then
                attachTextToCavityCenterPoint(swApp.ActiveDoc, DatumSkt, ConLnPt1, ConLnPt2, DispDim)
            End If


        End If


        oCavData = Nothing

    End Sub

    ''' <summary>
    ''' Goes from the stamping sketch to a related point, from that point to its sketch, and returns
    ''' that sketch's first two points; a sketch with one point makes the read at index 1 throw,
    ''' which the loop's Try in ConstrainStampingWithCavity absorbs.
    ''' </summary>
    Private Sub GetEmbossPointToConst(oPartDoc As ModelDoc2, oSketchName As String, ByRef ConLnPt1 As SketchPoint, ByRef ConLnPt2 As SketchPoint)

        Dim oSketch As Sketch = Nothing
        Dim attrSketchPt As SketchPoint = Nothing
        Dim oAttrachedSketch As Sketch = Nothing
        Dim objArray As Object() = Nothing

        oSketch = GetSketchByName(oPartDoc, oSketchName)

        If Not oSketch Is Nothing Then
            attrSketchPt = GetAttachedPoint(oSketch)

            If Not attrSketchPt Is Nothing Then

                oAttrachedSketch = GetSketchByName(oPartDoc, attrSketchPt.GetSketch.Name)

                If Not oAttrachedSketch Is Nothing Then
                    objArray = oAttrachedSketch.GetSketchPoints()

                    If Not objArray Is Nothing Then
                        ConLnPt1 = objArray(0)
                        ConLnPt2 = objArray(1)
                    End If

                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' The point returned is used only to name the sketch whose points GetEmbossPointToConst reads;
    ''' the relation search mirrors GetAttachedSketch but returns the point itself.
    ''' </summary>
    Private Function GetAttachedPoint(oSketch As Sketch) As SketchPoint


        GetAttachedPoint = Nothing

        Dim attrSketchPt As SketchPoint = Nothing
        Dim sketchPtHead As SketchPoint = Nothing
        Dim objArray As Object = Nothing
        Dim index As Integer = 0
        Dim ppRelation As SketchRelation = Nothing
        Dim relationsArray As Object = Nothing


        objArray = oSketch.GetSketchPoints2

        If Not objArray Is Nothing Then
            sketchPtHead = objArray(0)

            If sketchPtHead.GetSketch.Name = sketchPtHead.GetSketch.Name Then

                GetAttachedPoint = sketchPtHead
            Else
                ''---------- Check whether Sketch point have relation or not ----------
                If sketchPtHead.GetRelationsCount > 0 Then


                    For index = 1 To sketchPtHead.GetRelationsCount

                        ppRelation = sketchPtHead.GetRelations(index - 1)

                        If ppRelation.GetRelationType = 9 Then

                            ''---------- Get Defining Entity Array ---------- 
                            relationsArray = ppRelation.GetDefinitionEntities

                            If Not relationsArray Is Nothing Then

                                For Each attrSketchPt In relationsArray

                                    Try

                                        If Not attrSketchPt.GetSketch.Name = sketchPtHead.GetSketch.Name Then

                                            GetAttachedPoint = attrSketchPt

                                            Exit For
                                        End If

                                    Catch ex As Exception

                                    End Try

                                Next
                            End If

                        End If
                    Next
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' Opens the anchor-point sketch, removes its relations and adds a vertical and a horizontal
    ''' dimension from the datum sketch's first point to each anchor, so both anchors are fixed
    ''' relative to the cavity.
    ''' </summary>
    Private Sub attachTextToCavityCenterPoint(ByRef oPartDoc As ModelDoc2, ByRef DatumSkt As Sketch, ByRef ConLnPt1 As SketchPoint, ByRef ConLnPt2 As SketchPoint, ByRef DispDim As DisplayDimension)

        Dim bRes As Boolean = False
        Dim sObjArr As Object = Nothing
        Dim swSketchPnt As SketchPoint = Nothing

        ' Without both anchors nothing is changed, and the caller still receives the selection
        ' sketch.
        If ConLnPt1 Is Nothing OrElse ConLnPt2 Is Nothing Then Exit Sub
        oPartDoc.ClearSelection2(True)
        oPartDoc.SketchConstraintsDelAll()
        ' Selecting the sketch by name before EditSketch makes it the sketch being edited, so the
        ' dimensions land there.
        bRes = oPartDoc.Extension.SelectByID2(ConLnPt1.GetSketch.Name, "SKETCH", 0, 0, 0, False, 0, Nothing, 0)
        oPartDoc.EditSketch()

        '-------------- Process Start from Here ------------
        sObjArr = DatumSkt.GetSketchPoints
        swSketchPnt = sObjArr(0)
        oPartDoc.ClearSelection2(True)
        ' Select4 with False replaces the selection and with True appends, giving the two points
        ' each dimension needs.
        bRes = swSketchPnt.Select4(False, Nothing)
        bRes = ConLnPt1.Select4(True, Nothing)
        ' Text placement is in metres: 15/1000 puts vertical dimension text at 0.015 m, and 7/1000
        ' puts horizontal text at 0.007 m.
        DispDim = oPartDoc.AddVerticalDimension2(15 / 1000, 15 / 1000, 15 / 1000)

        oPartDoc.ClearSelection2(True)
        bRes = swSketchPnt.Select4(False, Nothing)
        bRes = ConLnPt1.Select4(True, Nothing)
        DispDim = oPartDoc.AddHorizontalDimension2(7 / 1000, 7 / 1000, 7 / 1000)

        oPartDoc.ClearSelection2(True)
        bRes = swSketchPnt.Select4(False, Nothing)
        bRes = ConLnPt2.Select4(True, Nothing)
        DispDim = oPartDoc.AddVerticalDimension2(15 / 1000, 15 / 1000, 15 / 1000)

        oPartDoc.ClearSelection2(True)
        bRes = swSketchPnt.Select4(False, Nothing)
        bRes = ConLnPt2.Select4(True, Nothing)
        DispDim = oPartDoc.AddHorizontalDimension2(7 / 1000, 7 / 1000, 7 / 1000)

        ' Closes the edited sketch so the new dimensions take effect before features are
        ' reordered.
        oPartDoc.SketchManager.InsertSketch(True)

    End Sub

#End Region


End Class
