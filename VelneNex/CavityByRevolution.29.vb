' Collects the embossed-text sketches in a SolidWorks part that are tied to a given cavity, and
' records each one's sketch name against that cavity's ID in a caller-supplied dictionary.
' GetNumberOfEmbossings reads how many emboss attributes the part holds, and the readers either
' walk the attribute features numbered 1 to that count or handle one attribute feature named by
' the caller. For each attribute, the reader opens its owning sketch and finds the text segment
' whose ID matches the attribute's first parameter. If the second parameter holds the target
' cavity's ID, an entry is added. Option Strict Off allows the late-bound calls used here, such as
' indexing the Object returned by GetID and assigning GetSpecificFeature2 results to typed
' variables.
Option Strict Off
Option Explicit On

Imports System
Imports Attribute = SolidWorks.Interop.sldworks.Attribute
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swcommands
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports VestLocalization

Imports VESTDatabaseutility980.CDBFunctions
Imports VESTReadCavityData980.Extensions
Imports VESTReadCavityData980.Extensions.models
Imports VESTReadCavityData980.Extensions.classes
Imports VESTCavityStructure980
Imports System.Runtime.InteropServices

Partial Public Class CavityByRevolution

    ''' <summary>
    ''' Returns the emboss count stored as text on a single attribute feature, or 0 when that
    ''' feature is absent. Both ReadEmbossText overloads use this as their loop bound.
    ''' ReadEmbossTextOrificePlug uses it only as a gate that must be above zero.
    ''' </summary>
    Public Function GetNumberOfEmbossings(ByRef oPartDoc As ModelDoc2) As Short
        ' Any COM or conversion error resumes at the next statement instead of reaching the
        ' caller. A missing attribute or parameter therefore ends in a return of 0 rather than an
        ' exception.
        On Error Resume Next

        Dim swCountAttribute As Attribute
        Dim swParameter As Parameter
        Dim oFeat As Feature

        ' The part is looked up by a fixed feature name, so the count exists only if this exact
        ' attribute feature is present in the model.
        oFeat = oPartDoc.FeatureByName("VESTEMBOSSATTRIBUTECOUNTNUMBER")
        If oFeat IsNot Nothing Then

            ' GetSpecificFeature2 on an attribute feature yields the Attribute, and the count is
            ' read from its named parameter.
            swCountAttribute = oFeat.GetSpecificFeature2
            swParameter = swCountAttribute.GetParameter("VESTEMPOSSVALUEPARAM_1")

            ' Val takes the leading numeric part of the stored text: "4" gives 4, and "4x" also
            ' gives 4. If the parameter is missing, or the number does not fit in a Short, the
            ' statement raises. Under Resume Next the variable then keeps its default of 0, so the
            ' method returns 0.
            Dim iCount As Short = Val(swParameter.GetStringValue)
            ' Clearing Err keeps an error raised here from being seen by later Err checks in the
            ' caller.
            If Err.Number Then
                Err.Clear()
            End If

            GetNumberOfEmbossings = iCount
        Else
            ' No count feature means no embossings, so the callers' loops run zero times.
            GetNumberOfEmbossings = 0
        End If

        ' Drops the local references to the COM objects before returning.
        oFeat = Nothing
        swCountAttribute = Nothing
        swParameter = Nothing

    End Function
    ''' <summary>
    ''' Reads the emboss texts for a cavity 
    ''' </summary>
    ''' <param name="AttachedEmbossTextColl">Dictionary containing the attach emboss text info.</param>
    ''' <param name="oPartDoc">Pointer to the currently open part</param>
    ''' <param name="OrificePlugCavity">Pointer to the Cavity object. Default null.</param>
    Private Sub ReadEmbossText(ByRef AttachedEmbossTextColl As Dictionary(Of String, String), _
                               ByVal oPartDoc As ModelDoc2, _
                               Optional ByVal OrificePlugCavity As VESTManifold980.Cavity = Nothing)

        Dim swAttribute As Attribute
        Dim swSketchFeat As Feature
        Dim swProfileFeat As Feature
        Dim swSketch As Sketch
        Dim swSketchSegment As SketchSegment
        Dim swEmbossFeature As Feature
        Dim swEmbossParameter As Parameter

        Dim tempfeat As Feature
        Dim feat As Feature = Nothing
        Dim f As Feature
        Dim TempCavityFeat As Feature

        Dim vSketchSegs As Object
        Dim vSegment As Object
        Dim vSegId As Object
        Dim Index As Integer
        Dim lOffset As Object
        Dim swEmbossCount As Short
        Dim swCountAttribute As Parameter
        Dim iCount As Short
        Dim tempstrVal As String
        Dim TempCavityData As CavityData

        Dim vDefaultInst3 As Object
        Dim i As Short
        Dim iCurrSeg As Short
        Dim sText As String
        Dim strCavityID As String
        Dim sProfileName As String
        Dim LayoutVar As LayoutVariables
        ' LayoutVariables is built from the shared swApp and this part. It supplies the GUID
        ' lookup used to confirm that the cavity exists.
        LayoutVar = New LayoutVariables(swApp, oPartDoc)
        ' The count sets how many numbered attribute features are tried. Names run from
        ' VESTATTRIBUTEEMBOSS1 to VESTATTRIBUTEEMBOSS plus the count, so a count of 3 tries
        ' suffixes 1, 2 and 3.
        swEmbossCount = GetNumberOfEmbossings(oPartDoc)

        ' With a count of 0 the loop body never runs and the dictionary is left unchanged.
        For i = 1 To swEmbossCount
            ' Each attribute sits in its own Try. A failure on one numbered attribute is
            ' swallowed, and the loop moves on to the next index.
            Try
                ' A gap in the numbering, such as a missing suffix 2, just skips that index.
                swEmbossFeature = oPartDoc.FeatureByName("VESTATTRIBUTEEMBOSS" & i)
                If Not swEmbossFeature Is Nothing Then
                    swAttribute = swEmbossFeature.GetSpecificFeature2
                    ' The attribute is owned by the sketch it annotates. The owner feature is
                    ' therefore where the text segments are read from.
                    swSketchFeat = swEmbossFeature.GetOwnerFeature
                    vDefaultInst3 = swSketchFeat.GetParents
                    ' Only an owner that reports parent features is processed. When GetParents
                    ' returns Nothing, this attribute is skipped silently.
                    If Not IsNothing(vDefaultInst3) Then
                        swProfileFeat = swSketchFeat

                        ' SolidWorks reports sketches with the type name ProfileFeature. Any other
                        ' owner type is ignored.
                        If (swProfileFeat.GetTypeName = "ProfileFeature") Then

                            swSketch = swProfileFeat.GetSpecificFeature2

                            Try

                                ' sProfileName is used only to label the error messages below. It
                                ' is reset for each attribute so an earlier sketch's name is never
                                ' reported.
                                sProfileName = String.Empty

                                ' The sketch object is treated as a Feature to read its first
                                ' child's name. Any failure in this block is swallowed, which
                                ' leaves the name empty but does not stop processing.
                                tempfeat = swSketch
                                Try
                                    ' When the sketch has a child, that child's name labels
                                    ' messages, for example the feature built from the sketch.
                                    ' Otherwise the sketch's own name is used.
                                    f = tempfeat.GetChildren(0)
                                Catch ex As System.Exception

                                End Try

                                If f Is Nothing Then
                                    sProfileName = tempfeat.Name
                                Else
                                    sProfileName = f.Name
                                End If

                                f = Nothing
                                tempfeat = Nothing

                            Catch ex As System.Exception

                            End Try

                            ' GetSketchSegments returns a late-bound array of all segment kinds.
                            ' Only the text segments are compared below.
                            vSketchSegs = swSketch.GetSketchSegments

                            ' A sketch without segments cannot hold the emboss text. The user is
                            ' told, and the next numbered attribute is tried.
                            If vSketchSegs Is Nothing Then
                                MsgBox(resManager.GetString("SketchSegmentsNotFound") & resManager.GetString("AS6") & sProfileName & resManager.GetString("AS7") & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                Continue For
                            End If

                            iCurrSeg = 0
                            ' This pass only counts the text segments in the sketch. The count
                            ' does not affect which entries are added.
                            For lOffset = LBound(vSketchSegs) To UBound(vSketchSegs)

                                swSketchSegment = vSketchSegs(lOffset)

                                If swSketchSegment.GetType = swSketchSegments_e.swSketchTEXT Then

                                    iCurrSeg = iCurrSeg + 1

                                End If

                            Next

                            ' Every text segment in the sketch is compared against the same
                            ' attribute. The first parameter is reread for each one.
                            For Each vSegment In vSketchSegs

                                swSketchSegment = vSegment

                                If swSketchSegment.GetType = swSketchSegments_e.swSketchTEXT Then

                                    ' GetID returns a two-element array identifying the segment
                                    ' within the sketch.
                                    vSegId = swSketchSegment.GetID

                                    'attached alignment and layer name
                                    swEmbossParameter = swAttribute.GetParameter("VESTPARAM_1")
                                    ' A missing first parameter is reported for every text segment
                                    ' in the sketch, because the check sits inside the segment
                                    ' loop.
                                    If swEmbossParameter Is Nothing Then
                                        MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_1" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & sProfileName & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        tempstrVal = swEmbossParameter.GetStringValue
                                        swEmbossParameter = Nothing


                                        ' The attribute stores the segment ID as both parts joined
                                        ' with no separator. An ID of {5, 12} must match the
                                        ' stored text "512" exactly.
                                        If tempstrVal = vSegId(0) & "" & vSegId(1) Then

                                            'attached emboss text
                                            swEmbossParameter = swAttribute.GetParameter("VESTPARAM_2")
                                            ' The second parameter holds the ID of the cavity this
                                            ' text is attached to.
                                            If swEmbossParameter Is Nothing Then
                                                MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_2" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & sProfileName & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                            Else
                                                ' tempstrVal now holds the cavity ID and no longer
                                                ' the segment ID.
                                                tempstrVal = swEmbossParameter.GetStringValue
                                                swEmbossParameter = Nothing


                                                sText = swSketchSegment.Text
                                                Index = Index + 1

                                                ' The feature is reset for each matched segment so a
                                                ' cavity found for an earlier text cannot cause an
                                                ' entry for this one.
                                                TempCavityFeat = Nothing
                                                Try
                                                    ' An empty or whitespace-only cavity ID means the
                                                    ' text is attached to nothing, so nothing is
                                                    ' recorded.
                                                    If tempstrVal.Trim <> String.Empty Then
                                                        ' Only text attached to the cavity the caller passed
                                                        ' in is considered. Any exception in this block is
                                                        ' swallowed, so that segment adds no entry.
                                                        If OrificePlugCavity.CavityID = tempstrVal Then
                                                            If Not OrificePlugCavity Is Nothing Then
                                                                ' The cavity must also exist in the layout as a
                                                                ' feature found by this GUID before the text counts
                                                                ' as attached.
                                                                TempCavityFeat = LayoutVar.GetCavityWithGUID(swApp, tempstrVal)
                                                            End If


                                                        End If
                                                        If Not TempCavityFeat Is Nothing Then
                                                            ' The key is the sketch name and the value is the
                                                            ' cavity ID. Dictionary.Add throws on a key already
                                                            ' present, and the Catch swallows it. The first
                                                            ' entry for a sketch, whether from the caller or an
                                                            ' earlier match, is therefore the one kept.
                                                            AttachedEmbossTextColl.Add(swSketch.Name, tempstrVal)
                                                        End If

                                                    End If


                                                Catch ex As Exception
                                                End Try

                                            End If

                                        End If

                                    End If

                                End If
                            Next


                        End If
                        ' Cleared so the next attribute starts without the previous profile
                        ' feature.
                        swProfileFeat = Nothing

                    End If

                End If
            Catch ex As System.Exception
            End Try

        Next

        Try

        Catch ex As Exception

        End Try
        ' Releases the local references to the SolidWorks objects once every attribute has been
        ' handled.
        LayoutVar = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swSketchFeat = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swAttribute = Nothing
        swProfileFeat = Nothing
        swEmbossParameter = Nothing
        TempCavityFeat = Nothing



    End Sub

    ''' <summary>
    ''' Same matching as ReadEmbossText, but for one attribute feature named by the caller rather
    ''' than the numbered series. A cavity feature the caller already holds replaces the GUID
    ''' lookup.
    ''' </summary>
    Private Sub ReadEmbossTextOrificePlug(ByRef AttachedEmbossTextColl As Dictionary(Of String, String), _
                           ByVal oPartDoc As ModelDoc2, _
                           ByVal oAttributeName As String, _
                           ByVal oCavFeat As Feature, _
                           Optional ByVal OrificePlugCavity As VESTManifold980.Cavity = Nothing)

        Dim swAttribute As Attribute
        Dim swSketchFeat As Feature
        Dim swProfileFeat As Feature
        Dim swSketch As Sketch
        Dim swSketchSegment As SketchSegment
        Dim swEmbossFeature As Feature
        Dim swEmbossParameter As Parameter

        Dim tempfeat As Feature
        Dim feat As Feature = Nothing
        Dim f As Feature

        Dim vSketchSegs As Object
        Dim vSegment As Object
        Dim vSegId As Object
        Dim Index As Integer
        Dim lOffset As Object
        Dim swEmbossCount As Short
        Dim swCountAttribute As Parameter
        Dim iCount As Short
        Dim tempstrVal As String
        Dim TempCavityData As CavityData

        Dim vDefaultInst3 As Object
        Dim i As Short
        Dim iCurrSeg As Short
        Dim sText As String
        Dim strCavityID As String
        Dim sProfileName As String
        Dim LayoutVar As LayoutVariables
        LayoutVar = New LayoutVariables(swApp, oPartDoc)
        ' The emboss count acts only as a gate here. If the part records no embossings, the named
        ' attribute is not read at all.
        swEmbossCount = GetNumberOfEmbossings(oPartDoc)

        If swEmbossCount > 0 Then

            Try

                ' The caller's attribute name selects the single emboss attribute to examine. If
                ' no feature has that name, nothing is added.
                swEmbossFeature = oPartDoc.FeatureByName(oAttributeName)
                If Not swEmbossFeature Is Nothing Then
                    swAttribute = swEmbossFeature.GetSpecificFeature2
                    swSketchFeat = swEmbossFeature.GetOwnerFeature
                    vDefaultInst3 = swSketchFeat.GetParents
                    If Not IsNothing(vDefaultInst3) Then
                        swProfileFeat = swSketchFeat

                        If (swProfileFeat.GetTypeName = "ProfileFeature") Then
                            swSketch = swProfileFeat.GetSpecificFeature2

                            Try

                                sProfileName = String.Empty

                                tempfeat = swSketch
                                Try
                                    f = tempfeat.GetChildren(0)  'gets the name of the profile feature ex. "Profile4"

                                Catch ex As System.Exception

                                End Try

                                If f Is Nothing Then
                                    sProfileName = tempfeat.Name
                                Else
                                    sProfileName = f.Name
                                End If

                                f = Nothing
                                tempfeat = Nothing
                            Catch ex As System.Exception
                            End Try

                            ' Same segment read as in ReadEmbossText, applied to the sketch that
                            ' owns the named attribute.
                            vSketchSegs = swSketch.GetSketchSegments

                            If vSketchSegs Is Nothing Then
                                MsgBox(resManager.GetString("SketchSegmentsNotFound") & resManager.GetString("AS6") & sProfileName & resManager.GetString("AS7") & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                ' With a single attribute there is nothing to continue to, so the
                                ' method returns at once. The reference cleanup at the end is
                                ' skipped.
                                Exit Sub
                            End If

                            iCurrSeg = 0
                            For lOffset = LBound(vSketchSegs) To UBound(vSketchSegs)

                                swSketchSegment = vSketchSegs(lOffset)

                                If swSketchSegment.GetType = swSketchSegments_e.swSketchTEXT Then

                                    iCurrSeg = iCurrSeg + 1
                                End If

                            Next

                            For Each vSegment In vSketchSegs
                                swSketchSegment = vSegment

                                If swSketchSegment.GetType = swSketchSegments_e.swSketchTEXT Then
                                    vSegId = swSketchSegment.GetID

                                    'attached alignment and layer name
                                    swEmbossParameter = swAttribute.GetParameter("VESTPARAM_1")
                                    If swEmbossParameter Is Nothing Then
                                        MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_1" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & sProfileName & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        tempstrVal = swEmbossParameter.GetStringValue
                                        swEmbossParameter = Nothing


                                        ' The stored segment ID must equal the two ID parts joined
                                        ' with no separator, as in ReadEmbossText.
                                        If tempstrVal = vSegId(0) & "" & vSegId(1) Then

                                            'attached emboss text
                                            swEmbossParameter = swAttribute.GetParameter("VESTPARAM_2")
                                            If swEmbossParameter Is Nothing Then
                                                MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_2" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & sProfileName & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                            Else
                                                tempstrVal = swEmbossParameter.GetStringValue
                                                swEmbossParameter = Nothing

                                                sText = swSketchSegment.Text
                                                Index = Index + 1
                                                Try
                                                    If tempstrVal.Trim <> String.Empty Then
                                                        ' The cavity ID on the attribute must equal the
                                                        ' target cavity's ID. Any exception in this block is
                                                        ' swallowed and no entry is added.
                                                        If OrificePlugCavity.CavityID = tempstrVal Then
                                                            If Not OrificePlugCavity Is Nothing Then
                                                                ' Instead of looking the cavity up by GUID, the
                                                                ' caller-supplied cavity feature stands as proof
                                                                ' that the cavity exists. A Nothing feature means no
                                                                ' entry.
                                                                If Not oCavFeat Is Nothing Then
                                                                    ' The sketch name is the key, so Add on an existing
                                                                    ' key throws. That exception is caught, and the
                                                                    ' earlier entry for the same sketch is kept.
                                                                    AttachedEmbossTextColl.Add(swSketch.Name, tempstrVal)
                                                                End If
                                                            End If
                                                        End If
                                                    End If


                                                Catch ex As Exception

                                                End Try


                                            End If

                                        End If

                                    End If

                                End If
                            Next

                        End If
                        swProfileFeat = Nothing

                    End If

                End If
            Catch ex As System.Exception
            End Try

        End If

        Try


        Catch ex As Exception
        End Try
        LayoutVar = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing

        swSketchFeat = Nothing


        swSketch = Nothing
        swSketchSegment = Nothing
        swAttribute = Nothing
        swProfileFeat = Nothing
        swEmbossParameter = Nothing
        ' oCavFeat is passed ByVal, so this clears only the local copy and leaves the caller's
        ' reference as it was.
        oCavFeat = Nothing

    End Sub

    ''' <summary>
    ''' Overload of ReadEmbossText for the CCavityStructure cavity type. The walk over numbered
    ''' attributes and the GUID-confirmed matching are the same as in the overload taking a Cavity.
    ''' </summary>
    Private Sub ReadEmbossText(ByRef AttachedEmbossTextColl As Dictionary(Of String, String), _
                            ByVal oPartDoc As ModelDoc2, _
                            Optional ByVal OrificePlugCavity As VESTCavityStructure980.CCavityStructure = Nothing)

        Dim swAttribute As Attribute
        Dim swSketchFeat As Feature
        Dim swProfileFeat As Feature
        Dim swSketch As Sketch
        Dim swSketchSegment As SketchSegment
        Dim swEmbossFeature As Feature
        Dim swEmbossParameter As Parameter

        Dim tempfeat As Feature
        Dim feat As Feature = Nothing
        Dim f As Feature
        Dim TempCavityFeat As Feature

        Dim vSketchSegs As Object
        Dim vSegment As Object
        Dim vSegId As Object
        Dim Index As Integer
        Dim lOffset As Object
        Dim swEmbossCount As Short
        Dim swCountAttribute As Parameter
        Dim iCount As Short
        Dim tempstrVal As String
        Dim TempCavityData As CavityData

        Dim vDefaultInst3 As Object
        Dim i As Short
        Dim iCurrSeg As Short
        Dim sText As String
        Dim strCavityID As String
        Dim sProfileName As String
        Dim LayoutVar As LayoutVariables
        ' Supplies GetCavityWithGUID for confirming that the matched cavity exists in the layout.
        LayoutVar = New LayoutVariables(swApp, oPartDoc)
        swEmbossCount = GetNumberOfEmbossings(oPartDoc)

        ' Tries each numbered attribute from 1 to the stored count. Errors inside one attribute
        ' are swallowed and the loop moves to the next index.
        For i = 1 To swEmbossCount
            Try
                swEmbossFeature = oPartDoc.FeatureByName("VESTATTRIBUTEEMBOSS" & i)
                If Not swEmbossFeature Is Nothing Then
                    swAttribute = swEmbossFeature.GetSpecificFeature2
                    swSketchFeat = swEmbossFeature.GetOwnerFeature
                    vDefaultInst3 = swSketchFeat.GetParents
                    If Not IsNothing(vDefaultInst3) Then
                        swProfileFeat = swSketchFeat

                        If (swProfileFeat.GetTypeName = "ProfileFeature") Then

                            swSketch = swProfileFeat.GetSpecificFeature2

                            Try

                                sProfileName = String.Empty

                                tempfeat = swSketch
                                Try
                                    f = tempfeat.GetChildren(0)
                                Catch ex As System.Exception

                                End Try

                                If f Is Nothing Then
                                    sProfileName = tempfeat.Name
                                Else
                                    sProfileName = f.Name
                                End If

                                f = Nothing
                                tempfeat = Nothing

                            Catch ex As System.Exception

                            End Try

                            vSketchSegs = swSketch.GetSketchSegments

                            If vSketchSegs Is Nothing Then
                                MsgBox(resManager.GetString("SketchSegmentsNotFound") & resManager.GetString("AS6") & sProfileName & resManager.GetString("AS7") & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                Continue For
                            End If

                            iCurrSeg = 0
                            For lOffset = LBound(vSketchSegs) To UBound(vSketchSegs)

                                swSketchSegment = vSketchSegs(lOffset)

                                If swSketchSegment.GetType = swSketchSegments_e.swSketchTEXT Then

                                    iCurrSeg = iCurrSeg + 1

                                End If

                            Next

                            For Each vSegment In vSketchSegs

                                swSketchSegment = vSegment

                                If swSketchSegment.GetType = swSketchSegments_e.swSketchTEXT Then

                                    vSegId = swSketchSegment.GetID

                                    'attached alignment and layer name
                                    swEmbossParameter = swAttribute.GetParameter("VESTPARAM_1")
                                    If swEmbossParameter Is Nothing Then
                                        MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_1" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & sProfileName & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                    Else
                                        tempstrVal = swEmbossParameter.GetStringValue
                                        swEmbossParameter = Nothing


                                        ' The attribute's first parameter must equal the segment's
                                        ' two ID parts joined with no separator. For example, {5,
                                        ' 12} must match "512".
                                        If tempstrVal = vSegId(0) & "" & vSegId(1) Then

                                            'attached emboss text
                                            swEmbossParameter = swAttribute.GetParameter("VESTPARAM_2")
                                            If swEmbossParameter Is Nothing Then
                                                MsgBox("MDTools" & resManager.GetString("AttributeParameter") & resManager.GetString("AS6") & "VESTPARAM_2" & resManager.GetString("AS7") & resManager.GetString("NotFoundIn") & sProfileName & resManager.GetString("AS4"), MsgBoxStyle.OkOnly, "MDTools")
                                            Else
                                                tempstrVal = swEmbossParameter.GetStringValue
                                                swEmbossParameter = Nothing


                                                sText = swSketchSegment.Text
                                                Index = Index + 1

                                                TempCavityFeat = Nothing
                                                Try
                                                    If tempstrVal.Trim <> String.Empty Then
                                                        ' Only text whose attached cavity ID equals this
                                                        ' structure's CavityID goes on to the GUID lookup.
                                                        ' Exceptions here are swallowed and no entry is
                                                        ' added.
                                                        If OrificePlugCavity.CavityID = tempstrVal Then
                                                            If Not OrificePlugCavity Is Nothing Then
                                                                ' The cavity must be found in the layout by this
                                                                ' GUID. A Nothing result means the text is not
                                                                ' recorded.
                                                                TempCavityFeat = LayoutVar.GetCavityWithGUID(swApp, tempstrVal)
                                                            End If


                                                        End If
                                                        If Not TempCavityFeat Is Nothing Then
                                                            ' Maps the sketch name to the cavity ID. A repeat of
                                                            ' the same sketch name throws on Add, is caught, and
                                                            ' the earlier entry stays.
                                                            AttachedEmbossTextColl.Add(swSketch.Name, tempstrVal)
                                                        End If

                                                    End If


                                                Catch ex As Exception
                                                End Try

                                            End If

                                        End If

                                    End If

                                End If
                            Next


                        End If
                        swProfileFeat = Nothing

                    End If

                End If
            Catch ex As System.Exception
            End Try

        Next

        Try

        Catch ex As Exception

        End Try
        ' Releases the local references to the SolidWorks objects after all numbered attributes
        ' have been processed.
        LayoutVar = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swSketchFeat = Nothing
        swSketch = Nothing
        swSketchSegment = Nothing
        swAttribute = Nothing
        swProfileFeat = Nothing
        swEmbossParameter = Nothing
        TempCavityFeat = Nothing

    End Sub

End Class
