' Shared helpers for a CAD add-in built on the SolidWorks API. They supply unit labels and number
' rounding, and they find cavity dimensions in drawing views whose letter name comes from their
' orientation. They also switch the application's selection filters and later restore them,
' highlight edges, place dialogs, and look up forms by window handle. The filter helpers share
' module-level saved state: a Set call that captures the current filters must run before
' ResetSelectionFilters so there is something to restore.
Option Strict Off
Option Explicit On 

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTDatabaseutility980

Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools
Imports System.Runtime.InteropServices
Imports SolidWorksTools.File
Imports System.Diagnostics
Imports VESTColorCavity980
Imports VESTNetColor980

Partial Public Module CommonFunctions


    ''' <summary>
    ''' Fixed name strings for attributes, attribute sets and parameters. Any code that matches
    ''' these names compares the exact text, so editing a value changes what matches.
    ''' </summary>
    Public Const ATTB_VIRTUALCAVITYSTRUCTURE = "VirtualCavityStructure"
    Public Const ATTB_CAVITYNORMAL = "VirtualCavityNormal"
    Public Const ATTB_CHILDFEATUREID = "VirtualChildFeatureID"
    Public Const ATTB_CENTERPOINT = "VirtualCenterPoint"
    Public Const ATTB_ROTATION = "VirtualCavityRotation"
    Public Const ATTB_VESTVIRTUALCAVITIES = "VESTVirtualCavities"
    Public Const ATTB_VESTVIRTUALENVELOPES = "VESTVirtualEnvelopes"
    Public Const ATTB_VESTVIRTUALSLOTS = "VESTVirtualSlots"
    Public Const ATTB_VESTVIRTUALORING = "VESTVirtualOrings"

    Public Const ATTB_VESTDESIGNMODE = "Virtual"

    Public Const strVirtualMode As String = "Virtual"
    Public Const strFeatureMode As String = "Feature"
    Public Const EMBOSSATTRIBUTENAME = "VESTATTRIBUTEEMBOSS"
    Public Const EMBOSSATTRIBUTEPARAMNAME1 = "VESTPARAM_1"
    Public Const EMBOSSATTRIBUTEPARAMNAME2 = "VESTPARAM_2"
    Public Const EMBOSSATTRIBUTEPARAMNAME3 = "VESTPARAM_3"
    Public Const EMBOSSATTRIBUTECOUNTDEF = "VESTEMBOSSATTRIBUTECOUNT1"
    Public Const EMBOSSPRTATTRIBUTENO = "VESTEMBOSSATTRIBUTECOUNTNUMBER"
    Public Const EMBOSSEMPOSSVALUEPARAM = "VESTEMPOSSVALUEPARAM_1"
    Public Const ATTB_VESTSUUPPRESSEDCIRCLE = "VESTSuppressCircle"
    Public Const CalloutBodyName = "MDToolsCalloutBody"
    Public Const AdvHoleFeatName = "AdvHoleWzd"
    Public Const ATTB_ADVCAVITYNORMAL = "AdvanceHoleCavityNormal"

    Public Const ATTSET_CREATECAVITY = "MDToolsS / WCCavityAttributes5_1"

    Public KeyPressKeyCode As System.Windows.Forms.Keys
    Public swAppFrameHwnd As IntPtr
    ''' <summary>
    ''' Saved selection state, written by the filter Set helpers before they change anything and
    ''' read back by ResetSelectionFilters. Only some Set helpers write the filter list and apply
    ''' status, so a Reset restores whatever the last saving call captured.
    ''' </summary>
    Public vCurrentSelectionFilter As Object
    Public bCurrentSelectionFilterStatus As Boolean
    Public bEnableSelectionThruTransparency As Boolean
    Public FaceLocation As String
    Public AprentFaceLocation As String
    Public WatchTimer As Stopwatch
    Public WatchTimer1 As Stopwatch

    Public notShift As Boolean = True
    Public IsEqualIncluded As Boolean = False


    Public Const ATTB_SET_VESTMDTOOLSVIRTUAL = "VESTVIRTUALFEATRUE"
    Public Const ATTB_SET_VESTMDTOOLSVIRTUALPART = "VESTVIRTUALPART"

    Public Sub Main()

    End Sub

   

    ''' <summary>
    ''' Returns the flow-rate unit label: "gpm" when ImperialUnit is True, otherwise "lpm".
    ''' </summary>
    Public Function EEUnitFlow(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit Then
            EEUnitFlow = "gpm"
        Else
            EEUnitFlow = "lpm"
        End If
    End Function

    ''' <summary>
    ''' Returns True as soon as one view named A to F holds an annotation on the "CavityDimension"
    ''' layer that can be selected; otherwise returns False. The part's selection is cleared first,
    ''' and a found match leaves the drawing with nothing selected.
    ''' </summary>
    Public Function IsDimensionExistsInDrawing(SWAppObj As SldWorks, oDDoc As DrawingDoc, PartDocumentObj As ModelDoc2) As Boolean
        PartDocumentObj.ClearSelection2(True)
        Dim boolRetVal As Boolean = False
        Dim oLayer As Layer
        Dim oView As View
        Dim bool3 As Boolean
        ' The first view returned by a drawing is the sheet itself, so the walk starts at the view
        ' after it.
        oView = oDDoc.GetFirstView().GetNextView()
        While Not oView Is Nothing

            ' Only views whose name is one of the six letters that GetMDToolsViewName1 assigns by
            ' orientation are searched; the comparison goes through UCaseN on both sides.
            If UCaseN(oView.Name) = UCaseN("A") Or _
                                UCaseN(oView.Name) = UCaseN("B") Or _
                                UCaseN(oView.Name) = UCaseN("C") Or _
                                UCaseN(oView.Name) = UCaseN("D") Or _
                                UCaseN(oView.Name) = UCaseN("E") Or _
                                UCaseN(oView.Name) = UCaseN("F") Then

                ' Only the emptiness of this result is checked; the name itself is not compared to
                ' the view's own name.
                Dim strViewName As String = GetMDToolsViewName1(SWAppObj, oView)
                If strViewName Is String.Empty Then Continue While
                Dim boolvar As Boolean = False
                Try
                    If oView.GetAnnotationCount > 0 Then
                    Dim myAnnotations As Object
                    Dim myAnnotation As Annotation
                    Dim boolstatus As Boolean = False
                    bool3 = False
                    ' The view is activated before its annotations are read and selected, so the
                    ' selection happens in that view.
                    bool3 = oDDoc.ActivateView(oView.GetName2)

                    myAnnotations = oView.GetAnnotations
                    CObj(oDDoc).ClearSelection2(True)

                    Dim intI As Integer
                    ' GetAnnotations returns an array, and its own bounds are used rather than
                    ' assuming it starts at zero.
                    For intI = LBound(myAnnotations) To UBound(myAnnotations)

                        myAnnotation = myAnnotations(intI)
                        ' The layer name is compared case-insensitively, so "cavitydimension" also
                        ' matches. Success means the annotation could be selected, not merely that
                        ' it exists.
                        If myAnnotation.Layer.ToUpperInvariant = "CavityDimension".ToUpperInvariant Then
                            boolstatus = myAnnotation.Select3(False, Nothing)
                            If boolstatus = True Then boolvar = True
                        End If

                        ' The search stops at the first annotation that was selected successfully.
                        If boolvar = True Then
                            Exit For
                        End If

                    Next
                    If boolvar = True Then
                        ' The selection made by the test is cleared before the result is returned,
                        ' and the remaining views are skipped.
                        CObj(oDDoc).ClearSelection2(True)
                        boolRetVal = True
                        Exit While
                    End If
                End If

            Catch ex As Exception

            End Try
            End If

            oView = oView.GetNextView

        End While

        Return boolRetVal

    End Function

    ''This Function returns the MDTools Name of the View
    ''Using the ModelToView Transformation matrix
    Public Function GetMDToolsViewName1(ByVal SWApp As SldWorks, ByVal oView As View) As String
        Dim dX As Double
        Dim dY As Double
        Dim dZ As Double
        Dim strViewName As String
        Dim oModelToViewTransform As MathTransform
        Dim dbls() As Double
        Dim mathUtils As MathUtility
        Dim vectorPoint As MathVector
        Dim dotX1 As MathVector
        Dim dotZ1 As MathVector

        ' The result starts as the view's own name. An oblique view that matches none of the six
        ' axes returns that name unchanged, and a failure to read the name gives an empty string.
        Try
            strViewName = oView.Name
        Catch ex As Exception
            strViewName = String.Empty
        End Try

        Try
            ' The inverse of the model-to-view transform carries view directions back into model
            ' space. Vectors ignore the transform's translation, so only rotation and scale apply;
            ' normalising removes the scale.
            oModelToViewTransform = oView.ModelToViewTransform

            ReDim dbls(2)

            dbls(0) = 1
            mathUtils = SWApp.GetMathUtility
            ' The view's X axis (1,0,0) is expressed in model coordinates here, and the view's Y
            ' axis (0,1,0) is expressed the same way below.
            vectorPoint = mathUtils.CreateVector(dbls)
            vectorPoint = vectorPoint.MultiplyTransform(oModelToViewTransform.IInverse)
            vectorPoint = vectorPoint.Normalise

            dbls = Nothing
            ReDim dbls(2)
            dbls(1) = 1
            dotX1 = mathUtils.CreateVector(dbls)
            dotX1 = dotX1.MultiplyTransform(oModelToViewTransform.IInverse)
            dotX1 = dotX1.Normalise


            dbls = Nothing
            ReDim dbls(2)
            dbls(2) = 1
            ' The cross product of the view's X and Y axes is the view normal in model
            ' coordinates. Example: a view whose X runs along model +X and whose Y runs along
            ' model +Y gives (0,0,1), which maps to "B".
            dotZ1 = vectorPoint.Cross(dotX1)
            dotZ1 = dotZ1.Normalise
            dbls = Nothing

            ' Rounding to five places lets a value such as 0.9999999 count as exactly 1, while any
            ' oblique normal falls through every test.
            dX = Math.Round(dotZ1.ArrayData(0), 5)
            dY = Math.Round(dotZ1.ArrayData(1), 5)
            dZ = Math.Round(dotZ1.ArrayData(2), 5)

            ' Mapping: model +X gives E, -X gives D, +Y gives A, -Y gives C, +Z gives B and -Z
            ' gives F. The tests run in that order and the first match wins.
            If dX = 1 Then
                strViewName = "E"
            ElseIf dX = -1 Then
                strViewName = "D"
            ElseIf dY = 1 Then
                strViewName = "A"
            ElseIf dY = -1 Then
                strViewName = "C"
            ElseIf dZ = 1 Then
                strViewName = "B"
            ElseIf dZ = -1 Then
                strViewName = "F"
            End If

            oModelToViewTransform = Nothing
            vectorPoint = Nothing
            dotX1 = Nothing
            dotZ1 = Nothing

        Catch ex As Exception
            ' On any error a message box is shown and the name set so far is still returned.
            MsgBox(ex.Message, vbCritical, "GetMDToolsViewName")
        End Try

        Return strViewName

    End Function


    ''' <summary>
    ''' Returns the velocity unit label: "ft/s" when ImperialUnit is True, otherwise "m/s".
    ''' </summary>
    Public Function EEUnitVelocity(ByVal ImperialUnit As Boolean) As String
        If ImperialUnit Then
            EEUnitVelocity = "ft/s"
        Else
            EEUnitVelocity = "m/s"
        End If
    End Function

    ''' <summary>
    ''' Numeric text, judged after trimming, is rounded to five decimals. For example, "12.3456789"
    ''' becomes "12.34568". Anything non-numeric is returned exactly as given.
    ''' </summary>
    Public Function GetRoundedOffDia(ByVal input As String) As String
        If IsNumeric(input.Trim) Then
            Return Math.Round(CDbl(input), 5).ToString

        Else
            Return input
        End If
    End Function

    ''' <summary>
    ''' Saves the transparency toggle, the current filter list and the apply status, then limits
    ''' selection to faces, with selection through transparent faces on.
    ''' </summary>
    Public Sub SetCavitySelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            ' Passing the current list with False switches those types off, so after the next call
            ' only the newly listed types are active.
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

            Dim vSelectionFilters(0) As Integer

            vSelectionFilters(0) = swSelectType_e.swSelFACES


            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)

        End If

    End Sub

    ''' <summary>
    ''' Same save-and-switch sequence as the cavity filter, but only arrows (swSelARROWS) can be
    ''' picked.
    ''' </summary>
    Public Sub SetVertexSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

            Dim vSelectionFilters(0) As Integer

            vSelectionFilters(0) = swSelectType_e.swSelARROWS


            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)

        End If
    End Sub

    ''' <summary>
    ''' Saves the current state, then allows faces and body features, with selection through
    ''' transparency on.
    ''' </summary>
    Public Sub SetFeatureSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

            Dim vSelectionFilters(1) As Integer

            vSelectionFilters(0) = swSelectType_e.swSelFACES
            vSelectionFilters(1) = swSelectType_e.swSelBODYFEATURES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)

        End If

    End Sub

    ''' <summary>
    ''' Saves nothing, so a following ResetSelectionFilters restores what an earlier saving call
    ''' captured. It limits selection to faces, with selection through transparency on.
    ''' </summary>
    Public Sub SetTempCavitySelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)

            Dim vSelectionFilters(0) As Integer

            vSelectionFilters(0) = swSelectType_e.swSelFACES

            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)

        End If

    End Sub

    ''' <summary>
    ''' Saves only the transparency toggle, not the filter list or apply status. It limits selection
    ''' to edges and turns selection through transparency off.
    ''' </summary>
    Public Sub SetEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)

            Dim vSelectionFilters(0) As Integer
            vSelectionFilters(0) = swSelectType_e.swSelEDGES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, False)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)

        End If
    End Sub

    ''' <summary>
    ''' Saves only the transparency toggle, then allows edges and faces, with selection through
    ''' transparency on.
    ''' </summary>
    Public Sub SetFaceEdgeSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)

            Dim vSelectionFilters(1) As Integer

            vSelectionFilters(0) = swSelectType_e.swSelEDGES
            vSelectionFilters(1) = swSelectType_e.swSelFACES

            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)

        End If
    End Sub

    ''' <summary>
    ''' Saves the full state and allows faces, plus sketches when AllowSketch is True. The array
    ''' grows from one slot to two in that case, and selection through transparency is turned off.
    ''' </summary>
    Public Sub SetFaceSelectionFilters(ByVal swAppObj As SldWorks, Optional ByVal AllowSketch As Boolean = False)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            vCurrentSelectionFilter = swAppObj.GetSelectionFilters()
            bCurrentSelectionFilterStatus = swAppObj.GetApplySelectionFilter()
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, False)

            Dim vSelectionFilters(0) As Integer
            vSelectionFilters(0) = swSelectType_e.swSelFACES
            If AllowSketch Then
                ReDim Preserve vSelectionFilters(1)
                vSelectionFilters(1) = swSelectType_e.swSelSKETCHES
            End If
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, False)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Saves only the transparency toggle, then limits selection to sketches.
    ''' </summary>
    Public Sub SetSketchSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)

            Dim vSelectionFilters(0) As Integer
            vSelectionFilters(0) = swSelectType_e.swSelSKETCHES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub
    ''' <summary>
    ''' Saves only the transparency toggle, then allows sketches and faces, with selection through
    ''' transparency on.
    ''' </summary>
    Public Sub SetCavityAndSketchSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then

            bEnableSelectionThruTransparency = swAppObj.GetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)

            Dim vSelectionFilters(1) As Integer
            vSelectionFilters(0) = swSelectType_e.swSelSKETCHES
            vSelectionFilters(1) = swSelectType_e.swSelFACES
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, True)
            swAppObj.SetSelectionFilters(vSelectionFilters, True)
            swAppObj.SetApplySelectionFilter(True)
        End If
    End Sub

    ''' <summary>
    ''' Puts back the state saved by the Set helpers. It restores the transparency toggle, switches
    ''' off the filters active now, re-enables the saved list and restores the saved apply status.
    ''' It relies on a saving Set call having run first.
    ''' </summary>
    Public Sub ResetSelectionFilters(ByVal swAppObj As SldWorks)
        If swAppObj IsNot Nothing Then
            swAppObj.SetUserPreferenceToggle(swUserPreferenceToggle_e.swSelEnableFacePointSelectionThruTransparency, bEnableSelectionThruTransparency)
            swAppObj.SetSelectionFilters(swAppObj.GetSelectionFilters(), False)
            swAppObj.SetSelectionFilters(vCurrentSelectionFilter, True)
            swAppObj.SetApplySelectionFilter(bCurrentSelectionFilterStatus)
        End If
    End Sub

    ''' <summary>
    ''' A Collection is indexed from 1. Each item is handled in its own Try, so one failing feature
    ''' does not stop the others from being cleared.
    ''' </summary>
    Public Sub RemoveHighLightFromCavities(ByVal oSelectedCavities As Collection)
        If oSelectedCavities IsNot Nothing Then
            Dim Count As Integer
            Dim objFeature As Feature

            For Count = 1 To oSelectedCavities.Count
                Try
                    objFeature = oSelectedCavities.Item(Count)
                    CommonFunctions.RemoveHighLightFromCavity(objFeature)
                    objFeature = Nothing
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns off the custom display of every edge on every face of the feature. An exception ends
    ''' the walk quietly, so faces after the failing one keep their highlight.
    ''' </summary>
    Public Sub RemoveHighLightFromCavity(ByVal oFeature As Feature)
        Try
            Dim vFaces As Object
            Dim vEdges As Object
            Dim oFace As Face2
            Dim oEdge As Edge
            Dim count As Short
            Dim edgecount As Short
            vFaces = oFeature.GetFaces
            For count = LBound(vFaces) To UBound(vFaces)
                oFace = vFaces(count)
                vEdges = oFace.GetEdges
                For edgecount = LBound(vEdges) To UBound(vEdges)
                    oEdge = vEdges(edgecount)
                    oEdge.Display(0, 0, 0, 0, False)
                    oEdge = Nothing
                Next
                oFace = Nothing
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Colours every edge of the face in the user's selected-item colour, or clears it when
    ''' RemoveHighlight is True. Graphics updating is paused during the loop and switched back on in
    ''' both the normal and the error path; only the normal path redraws.
    ''' </summary>
    Public Sub HighLightFace(ByVal oApp As SldWorks, ByVal oFace As Face2, Optional ByVal RemoveHighlight As Boolean = False)
        Dim vEdges As Object
        Dim oEdge As Edge
        Dim lngRGB As Integer
        Try
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = False
            Dim edgecount As Short
            vEdges = oFace.GetEdges
            lngRGB = oApp.GetUserPreferenceIntegerValue(swUserPreferenceIntegerValue_e.swSystemColorsSelectedItem1)
            For edgecount = LBound(vEdges) To UBound(vEdges)
                oEdge = vEdges(edgecount)
                If RemoveHighlight Then
                    oEdge.Display(0, 0, 0, 0, False)
                Else
                    ' The colour integer is split into bytes 1, 2 and 3 and scaled from 0 to 255
                    ' down to the 0 to 1 range that Display takes.
                    oEdge.Display(1, GetRGB(lngRGB, 1) / 255, GetRGB(lngRGB, 2) / 255, GetRGB(lngRGB, 3) / 255, True)
                End If
                oEdge = Nothing
            Next
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
            oApp.ActiveDoc.GraphicsRedraw2()
        Catch ex As Exception
            oApp.ActiveDoc.ActiveView.EnableGraphicsUpdate = True
        End Try

    End Sub

    ''' <summary>
    ''' Returns byte Num of a 24-bit colour, counting from 1 at the lowest byte. For example, RGBval
    ''' 16744512 (hex FF8040) gives 64 for Num 1, 128 for Num 2 and 255 for Num 3. A Num outside 1
    ''' to 3 or a value outside 0 to 16777215 gives 0.
    ''' </summary>
    Private Function GetRGB(ByRef RGBval As Integer, ByRef Num As Short) As Byte
        If Num > 0 And Num < 4 And RGBval > -1 And RGBval < 16777216 Then
            GetRGB = CByte((RGBval \ (256 ^ (Num - 1))) And 255)
        Else
            GetRGB = 0
        End If
    End Function

    ''' <summary>
    ''' Places the form using the main frame's rectangle and elements 0 and 1 of the active view's
    ''' visible box. positionTopOnly is checked before positionFromTop. If the application object is
    ''' missing, the form goes to (0,30); if the form is missing, nothing happens.
    ''' </summary>
    Public Sub SetDialogPosition(ByRef FormObj As Form, ByVal SWAppObj As SldWorks, Optional ByVal positionTopOnly As Boolean = False, Optional ByVal positionFromTop As Boolean = False)
        Dim vVisibileBox As Object
        Dim myRect As New RECT


        If Not FormObj Is Nothing And Not SWAppObj Is Nothing Then
            vVisibileBox = SWAppObj.ActiveDoc.ActiveView.GetVisibleBox
            GetWindowRect(SWAppObj.Frame.GetHWnd, myRect)
            If positionTopOnly Then
                FormObj.Left = myRect.Left
                FormObj.Top = vVisibileBox(1)
            ElseIf positionFromTop Then
                FormObj.Top = myRect.Top + 30
                FormObj.Left = myRect.Left
            Else
                ' A visible-box left above 9 puts the form 10 pixels to its left; for example, 250
                ' gives 240. Smaller values fall back to the frame's left edge.
                If vVisibileBox(0) > 0 Then
                    If vVisibileBox(0) > 9 Then
                        FormObj.Left = vVisibileBox(0) - 10
                    Else
                        FormObj.Left = myRect.Left
                    End If
                Else
                    FormObj.Left = myRect.Left
                End If
                FormObj.Top = vVisibileBox(1)
            End If

        ElseIf Not FormObj Is Nothing Then
            FormObj.Left = 0
            FormObj.Top = 30
        End If

    End Sub

    ' The host's windows are this program's own forms under Mono, which has no user32: they are
    ' found by handle and activated or measured.
    Public Function SetForegroundWindow(ByVal hWnd As Integer) As IntPtr
        ' Returns IntPtr.Zero whether or not a form was found, so callers cannot use the result to
        ' tell success from failure.
        Dim oForm As Form = TryCast(Control.FromHandle(New IntPtr(hWnd)), Form)
        If Not oForm Is Nothing Then oForm.Activate()
        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Fills lpRect from the control's Left, Top, Right and Bottom, which are relative to its
    ''' parent, and returns 1. If no control owns the handle, it returns 0 and leaves lpRect
    ''' unchanged.
    ''' </summary>
    Public Function GetWindowRect(ByVal HWND As Integer, ByRef lpRect As RECT) As Integer
        Dim oCtl As Control = Control.FromHandle(New IntPtr(HWND))
        If oCtl Is Nothing Then Return 0
        lpRect.Left = oCtl.Left : lpRect.Top = oCtl.Top : lpRect.Right = oCtl.Right : lpRect.Bottom = oCtl.Bottom
        Return 1
    End Function


End Module
