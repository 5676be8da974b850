' Dialog that places an offset hole cavity from a library onto the face of the cavity already held
' in MOrificePlug.selectedCavityData, with a live temporary-body preview in the open SolidWorks
' model. GetInstance allows at most one open form. On load, the form fills the library list,
' proposes a free component ID and builds a local coordinate system on the selected cavity's face,
' at the point nearest that cavity's centre. Choosing a cavity sets the hole diameter, and typing
' X/Y offsets converts them to metres; each change rebuilds the preview, which also stores the
' model-space insertion point. OK validates the inputs and passes the cavity, face and point to
' CavityByRevolution.InsertOffsetHole; closing releases the connection, preview, triad and shared
' selection.
Option Strict Off
Option Explicit On
Imports VestLocalization
Imports SolidWorks.Interop
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold980
Imports VESTData = VESTReadCavityData980.Extensions.classes

Public Class FInsertOffsetHole
    Inherits System.Windows.Forms.Form


    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False

    Private LengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    ''' <summary>
    ''' X and Y offsets in metres, read from the text boxes and measured along the local coordinate
    ''' system built on the cavity face; 0 when the text is not numeric.
    ''' </summary>
    Private XDimension As Double = 0
    Private YDimension As Double = 0
    ''' <summary>
    ''' Diameter of the chosen library hole in metres; CreatePreviewBody draws nothing while it is
    ''' 0.
    ''' </summary>
    Private cavityDia As Double = 0

    Private swApp As SldWorks
    Private model As ModelDoc2
    Private mathUtility As MathUtility
    Private previewBody As Body2
    ''' <summary>
    ''' Centre of the existing cavity, its face and its axis, read once in Load from
    ''' MOrificePlug.selectedCavityData and used for every preview rebuild.
    ''' </summary>
    Private origine As MathPoint
    Private face As Face2
    ''' <summary>
    ''' Model-space insertion point written by CreatePreviewBody and handed to InsertOffsetHole by
    ''' cmdOK_Click, so it reflects the last preview built.
    ''' </summary>
    Private insertionPoint As MathPoint
    Private cavityAxis As MathVector
    Private cavityLibrary As VESTDatabaseutility980.CavityLibrary
    Private offsetHoleCavity As VESTManifold980.Cavity

    ''' <summary>
    ''' The single open dialog, set by GetInstance and cleared in FormClosed so a later call can
    ''' create a new one.
    ''' </summary>
    Private Shared myInstance As FInsertOffsetHole
    Private libName As String

    ''' <summary>
    ''' Must be assigned through SetResourceManager before an instance is built, because the
    ''' constructor reads it; FormClosed sets it to Nothing, so it has to be assigned again before
    ''' the next dialog.
    ''' </summary>
    Private Shared resManager As VestLocalization.ResManager

    Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()

        InitializeComponent()

        ' Replaces control captions and tooltips with localized text, which is why the resource
        ' manager must exist before construction.
        FInsertOffsetHole.resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        FInsertOffsetHole.resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        swApp = value
        model = oDocument
        mathUtility = swApp.GetMathUtility
        LengthUnit = nLengthUnit
        coordinateSystem = New VESTCavityGraphics980.CoordinateSystem(swApp, model)
        layoutVariable = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, model)
        ' The precisions go into shared module fields; the X/Y KeyPress handlers read
        ' nDecimalLocation to limit how many decimals can be typed.
        mdlFunctions.nDecimalLocation = layoutVariable.GetCurrentPrecision(swApp, model, VESTReadCavityData980.PrecisionType.ePT_Location)
        mdlFunctions.nDecimalDepth = layoutVariable.GetCurrentPrecision(swApp, model, VESTReadCavityData980.PrecisionType.ePT_Depth)
        mdlFunctions.nDecimalAngle = layoutVariable.GetCurrentPrecision(swApp, model, VESTReadCavityData980.PrecisionType.ePT_Angle)
    End Sub

    ''' <summary>
    ''' Returns a new form only when none is open; while one is open it returns Nothing, so callers
    ''' must check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As FInsertOffsetHole
        If myInstance Is Nothing = True Then
            SetResourceManager(resManager)

            myInstance = New FInsertOffsetHole(Value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub showForm()
        ' Parents the dialog to the SolidWorks main window through its handle so it stays in front
        ' of that window.
        Me.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
    End Sub

    Private Sub FInsertOffsetHole_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FInsertOffsetHole_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Try
            Try
                ' Positioning failures are ignored so they cannot stop the form from loading.
                CommonFunctions.SetDialogPosition(Me, swApp, True, False)
            Catch ex As Exception
            End Try

            Dim sLengthUnit As String = ""
            Dim libPath As String
            Dim outLibraryList() As String

            If LengthUnit = swconst.swLengthUnit_e.swMM Then
                sLengthUnit = "MM"
            Else
                sLengthUnit = "Inch"
            End If

            Try
                ' An empty unqualified path ends loading after a message, leaving both lists
                ' empty; a constructor exception is reported as an invalid path.
                libPath = mdlInsertCavity.UnqualifyPath(layoutVariable.LibraryPath)
                'Validate library path
                If libPath = "" Then
                    MsgBox(resManager.GetString("TheLibraryPathCouldNotBeFound"), MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If

                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(libPath, sLengthUnit)
            Catch ex As Exception
                MsgBox(resManager.GetString("InvalidLibraryPath") & vbNewLine & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            cavityLibrary.PopulateLibraryName(outLibraryList)
            If outLibraryList Is Nothing = False Then
                For i As Integer = 0 To UBound(outLibraryList)
                    lstLibraryName.Items.Add(outLibraryList(i))
                Next
            End If

            libName = layoutVariable.GetActiveLibraryName(swApp, model)
            ' Selection order is the library saved by the last successful OK, then the model's
            ' active library, then the first item; any of these raises SelectedIndexChanged, which
            ' fills the cavity list.
            lstLibraryName.SelectedIndex = lstLibraryName.Items.IndexOf(My.Settings.OffsetHoleLibrary.Trim)
            If lstLibraryName.SelectedIndex < 0 Then
                If libName <> "" Then
                    EnumAndConst.SetActiveLibrary(lstLibraryName, libName)
                Else
                    ' If the list is empty this throws, and the outer handler shows the error
                    ' text.
                    lstLibraryName.SetSelected(0, True)
                End If
            End If

            cavityDia = 0.0016
            layoutVariable.Application = swApp
            ' Proposes the next ID after the last X-drill index and skips any ID already used.
            ' Example: last index 4 and prefix "X" try X5; if X5 exists, X6 is tried, and so on.
            mdlInsertCavity.XDrillIndex = CInt(layoutVariable.LastXDrillIndex) + 1
            Dim compIDprefix As String = layoutVariable.XDrillDefaultID
            While EnumAndConst.CheckDuplicateCompID(swApp, compIDprefix & mdlInsertCavity.XDrillIndex)
                mdlInsertCavity.XDrillIndex = mdlInsertCavity.XDrillIndex + 1
            End While
            txtComponentID.Text = compIDprefix & mdlInsertCavity.XDrillIndex

            ' Without readable data for the selected cavity, loading stops and no coordinate
            ' system or preview is created.
            If MOrificePlug.selectedCavityData.PrepareCavityForRead Then
                MOrificePlug.selectedCavityData.CavityCenterModelCord(origine)
                MOrificePlug.selectedCavityData.GetCavityFace(face)
                MOrificePlug.selectedCavityData.CavityAxis(cavityAxis)
                If MOrificePlug.selectedCavityData.FaceLocation = "" Then
                    ' The local system is placed at the point of the face nearest the cavity
                    ' centre; when a face name is stored, it is used instead of the face object.
                    coordinateSystem.GetCoordinateSystemFromFace(face, EnumAndConst.GetNearestPointOnFace(mathUtility, face, origine.ArrayData(0), origine.ArrayData(1), origine.ArrayData(2)), True)
                Else
                    coordinateSystem.GetCoordinateSystemFromFaceName(MOrificePlug.selectedCavityData.FaceLocation, EnumAndConst.GetNearestPointOnFace(mathUtility, face, origine.ArrayData(0), origine.ArrayData(1), origine.ArrayData(2)))
                End If
                coordinateSystem.DoNotShow(1017)
                coordinateSystem.showTriad()

                CreatePreviewBody()
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the yellow temporary preview: a cylinder along the existing cavity's axis from the
    ''' offset insertion point, joined with a conical tip at its far end. It is called on load, on
    ''' cavity change and on every X/Y edit, and any exception is swallowed, leaving no preview.
    ''' </summary>
    Private Sub CreatePreviewBody()
        Try
            If swApp Is Nothing = False Then
                Dim modeler As Modeler
                Dim insertionPoint As MathPoint
                Dim oAxisBody As Body2
                Dim TempBodyArray(7) As Double
                Dim coneInformation(8) As Double
                Dim status As Object
                Dim errors As Integer

                ' Hides the previous temporary body first so only one preview is shown at a time.
                If previewBody Is Nothing = False Then
                    previewBody.Hide(model)
                    previewBody = Nothing
                End If

                modeler = swApp.GetModeler

                If cavityDia <> 0 And cavityAxis Is Nothing = False And coordinateSystem Is Nothing = False And origine Is Nothing = False Then
                    If MOrificePlug.selectedCavityData.IsSunCavity Then
                        insertionPoint = mdlUCS.CreatePoint(mathUtility, XDimension, YDimension, 0)
                    Else
                        insertionPoint = mdlUCS.CreatePoint(mathUtility, XDimension, YDimension, 0)
                    End If

                    If (insertionPoint Is Nothing = False) Then
                        ' Converts the local (X, Y, 0) point into model coordinates with the face
                        ' coordinate system's transform.
                        insertionPoint = insertionPoint.MultiplyTransform(coordinateSystem.GetTransformation)
                        Me.insertionPoint = insertionPoint
                    End If

                    ' CreateBodyFromCyl takes centre (3 values), axis (3 values), radius and
                    ' length, in that order.
                    TempBodyArray(0) = (insertionPoint.ArrayData(0))
                    TempBodyArray(1) = (insertionPoint.ArrayData(1))
                    TempBodyArray(2) = (insertionPoint.ArrayData(2))
                    TempBodyArray(3) = (cavityAxis.ArrayData(0))
                    TempBodyArray(4) = (cavityAxis.ArrayData(1))
                    TempBodyArray(5) = (cavityAxis.ArrayData(2))
                    TempBodyArray(6) = cavityDia / 2

                    Dim props As New VESTData.Utility
                    Dim depth As Double

                    ' Uses the circle 12 depth when that entry is filled, otherwise the circle 0
                    ' depth, converted from library units to internal units.
                    If offsetHoleCavity.GetCircleDepth(12).Trim = "" Then
                        depth = props.ChangeValueInInternalUnit(offsetHoleCavity.Circle0Depth, LengthUnit)
                    Else
                        depth = props.ChangeValueInInternalUnit(offsetHoleCavity.Circle12Depth, LengthUnit)
                    End If

                    ' Cylinder length is the hole depth plus the existing cavity's drill depth
                    ' less the evaluated offset distance, both converted to internal units.
                    TempBodyArray(7) = depth + props.ChangeValueInInternalUnit((MOrificePlug.selectedCavityData.GetDrillDepth - MOrificePlug.EvaluateCircleDia(MOrificePlug.selectedCavityData.OffsetDistance)), LengthUnit)
                    props = Nothing


                    oAxisBody = modeler.CreateBodyFromCyl((TempBodyArray))

                    ' The cone base sits at the cylinder's end: insertion point plus axis times
                    ' length. Example: point (0,0,0), axis (0,0,1), length 0.02 gives a base
                    ' centre of (0,0,0.02).
                    coneInformation(0) = (insertionPoint.ArrayData(0) + (cavityAxis.ArrayData(0) * TempBodyArray(7)))
                    coneInformation(1) = (insertionPoint.ArrayData(1) + (cavityAxis.ArrayData(1) * TempBodyArray(7)))
                    coneInformation(2) = (insertionPoint.ArrayData(2) + (cavityAxis.ArrayData(2) * TempBodyArray(7)))
                    coneInformation(3) = (cavityAxis.ArrayData(0))
                    coneInformation(4) = (cavityAxis.ArrayData(1))
                    coneInformation(5) = (cavityAxis.ArrayData(2))
                    ' Base radius equals the cylinder radius and the top radius is 0, giving a
                    ' point. The height r / tan(59°) makes the side 59° from the axis, so the
                    ' tip's included angle is 118°. Example: diameter 0.01 m gives about 0.005 /
                    ' 1.664 ≈ 0.003 m.
                    coneInformation(6) = (cavityDia / 2)
                    coneInformation(7) = (0)
                    coneInformation(8) = (cavityDia / (2 * Math.Tan(Math.PI / 180 * 59)))

                    previewBody = modeler.CreateBodyFromCone(coneInformation)

                    ' Unites cylinder and cone; only when there are no errors and exactly one body
                    ' results does the union replace the cone as the preview.
                    status = oAxisBody.Operations2(swBodyOperationType_e.SWBODYADD, previewBody, errors)

                    If errors = 0 And UBound(status) = 0 Then
                        previewBody = status(0)
                    End If

                    If Not previewBody Is Nothing Then
                        previewBody.Display2(model, RGB(255, 255, 0), swTempBodySelectOptions_e.swTempBodySelectOptionNone)
                    End If
                End If

                modeler = Nothing
                insertionPoint = Nothing
                oAxisBody = Nothing

            End If
        Catch ex As Exception

        End Try



    End Sub

    ''' <summary>
    ''' Refills the cavity list for the chosen library. If the library returns no array, LBound
    ''' throws and the error is swallowed, so the list stays empty.
    ''' </summary>
    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged
        Try
            Dim outCavityList() As String

            lstCavityName.Items.Clear()

            cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString, outCavityList)

            Dim m As Integer

            For m = LBound(outCavityList) To UBound(outCavityList)
                lstCavityName.Items.Add(outCavityList(m))
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        Dim selectedCavities() As Cavity

        ' Looks the cavity up by library and cavity name; the returned cavity drives the diameter,
        ' preview depth and final insertion.
        offsetHoleCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, CStr(lstCavityName.SelectedItem), selectedCavities)

        If Not offsetHoleCavity Is Nothing Then
            If offsetHoleCavity.IsFootPrint = False Then
                cavityDia = GetSelectedHoleDia()
            Else
                ' Footprints are rejected and the cavity is cleared, so OK cannot use it and the
                ' old preview is not rebuilt.
                MsgBox(resManager.GetString("CannotInsertAFootprintAsOffsetHole"), MsgBoxStyle.Information, "MDTools")
                offsetHoleCavity = Nothing
                Exit Sub
            End If
        Else
            MsgBox(resManager.GetString("CavityDataDoestExist"), MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End If

        CreatePreviewBody()
    End Sub

    ''' <summary>
    ''' Converts the evaluated circle 0 diameter to metres: mm × 0.001, inches × 0.0254. For any
    ''' other unit it returns 0, so no preview is drawn.
    ''' </summary>
    Private Function GetSelectedHoleDia() As Double

        If LengthUnit = swconst.swLengthUnit_e.swMM Then
            GetSelectedHoleDia = MOrificePlug.EvaluateCircleDia(offsetHoleCavity.Circle0Dia) * 0.001
        ElseIf LengthUnit = swconst.swLengthUnit_e.swINCHES Then
            GetSelectedHoleDia = MOrificePlug.EvaluateCircleDia(offsetHoleCavity.Circle0Dia) * 0.0254
        End If

    End Function

    Private Sub txtComponentID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar

        ' A True result from the helper rejects the typed character.
        If CommonFunctions.IntFeild_onkeyPress(KeyAscii, txtComponentID) Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub txtXVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXVal.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtXVal, e, mdlFunctions.nDecimalLocation, True)
    End Sub

    Private Sub txtXVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.TextChanged
        ' Invalid text turns red and sets the offset to 0 instead of keeping the old value.
        ' Example in mm: "12.5" gives 0.0125 m; in inches, "1" gives 0.0254 m.
        If IsNumeric(txtXVal.Text) Then
            txtXVal.ForeColor = System.Drawing.Color.Black
            If LengthUnit = swconst.swLengthUnit_e.swMM Then
                XDimension = txtXVal.Text * 0.001
            Else
                XDimension = txtXVal.Text * 0.0254
            End If
        Else
            txtXVal.ForeColor = System.Drawing.Color.Red
            XDimension = 0
        End If

        ' Rebuilding here keeps the stored insertion point in step with the typed offset.
        CreatePreviewBody()
    End Sub


    Private Sub txtXVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtXVal.Enter
        ' Selecting all text on entry lets typing replace the whole value.
        txtXVal.SelectionStart = 0
        txtXVal.SelectionLength = Len(txtXVal.Text)
    End Sub

    Private Sub txtYVal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtYVal.KeyPress
        CommonFunctions.ProcessTextBoxForNumericValueNew(txtYVal, e, mdlFunctions.nDecimalLocation, True)
    End Sub

    Private Sub txtYVal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.TextChanged
        If IsNumeric(txtYVal.Text) Then
            txtYVal.ForeColor = System.Drawing.Color.Black
            If LengthUnit = swconst.swLengthUnit_e.swMM Then
                YDimension = txtYVal.Text * 0.001
            Else
                YDimension = txtYVal.Text * 0.0254
            End If
        Else
            txtYVal.ForeColor = System.Drawing.Color.Red
            YDimension = 0
        End If

        CreatePreviewBody()
    End Sub

    Private Sub txtYVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtYVal.Enter
        txtYVal.SelectionStart = 0
        txtYVal.SelectionLength = Len(txtYVal.Text)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks ID, selection, offsets and diameter in turn, stopping with a message at the first
    ''' failure. It then inserts the hole at the last preview's insertion point and closes the form
    ''' only on success.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            If Trim(txtComponentID.Text) = "" Then
                MsgBox(resManager.GetString("PleaseEnterTheCavityId"), MsgBoxStyle.Information, "MDTools")
                txtComponentID.Focus()
                Exit Sub
            End If

            If lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1 Then
                MsgBox(resManager.GetString("NoCavitySelected") & " " & resManager.GetString("PleaseSelectACavityToInsert"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            End If

            If Not IsNumeric(txtXVal.Text) And Trim(txtXVal.Text) <> "" Then
                MsgBox(resManager.GetString("PleaseEnterAValidNumberForXOffset"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            ElseIf Trim(txtXVal.Text) = "" Then
                ' Setting the text raises TextChanged, which sets the offset to 0 and rebuilds the
                ' preview and insertion point before insertion.
                txtXVal.Text = CStr(0)
            End If

            If Not IsNumeric(txtYVal.Text) And Trim(txtYVal.Text) <> "" Then
                MsgBox(resManager.GetString("PleaseEnterAValidNumberForYOffset"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            ElseIf Trim(txtYVal.Text) = "" Then
                txtYVal.Text = CStr(0)
            End If

            Dim dia As Double
            dia = MOrificePlug.GetMaxDiaExistingCavity(MOrificePlug.selectedCavityData)
            ' The existing cavity's largest diameter must be strictly greater than the new hole's
            ' circle 0 diameter; equal diameters are rejected too.
            If Not (dia > MOrificePlug.EvaluateCircleDia(offsetHoleCavity.Circle0Dia)) Then
                MsgBox(resManager.GetString("OffsetHoleDiaIsGreaterThanMaxDiaOfTheFirstCavity"), MsgBoxStyle.Information, "MDTools")
                Me.Visible = True
                Exit Sub
            End If

            Try
                ' The saved library becomes the first choice next time the dialog loads; a failure
                ' to save is ignored.
                My.Settings.OffsetHoleLibrary = Trim(lstLibraryName.Text)
                My.Settings.Save()
            Catch ex As Exception
            End Try

            Dim cavityRevolution As New CavityByRevolution(swApp, model, LengthUnit) With {.IsOffsetHole = True}
            If cavityRevolution.InsertOffsetHole(Me, offsetHoleCavity, 0, 0, face, insertionPoint) = True Then
                ' Records the part change only after a successful insert; if insertion fails, the
                ' form stays open for another try.
                VESTReadCavityData980.DrawingAnnotations.StoreChangeIdentifier(swApp, model, VESTReadCavityData980.DrawingAnnotations.eChangeInPart.eCIP_ComponentDelta, False, False, False, False, False, False, False, False)

                Try
                    ' Refreshes the add-in's browser; failures are ignored so the form still
                    ' closes.
                    Dim addInObj As Object = swApp.GetAddInObject("VESTMDTools980.SwAddin")
                    addInObj.ActivateBrowser()
                Catch ex As Exception
                End Try
                Me.Close()
            Else
            End If
        Catch
            MsgBox(Err.Description, MsgBoxStyle.OkOnly, "MDTools")
        End Try
    End Sub

    ''' <summary>
    ''' Releases everything the dialog holds. It clears the shared cavity selection, so a new offset
    ''' hole needs a new selection, and clears the single instance so GetInstance can build another.
    ''' Even when cleanup throws, the instance is cleared.
    ''' </summary>
    Private Sub FInsertOffsetHole_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            Try
                ' The library connection is closed in its own try so a failure there does not skip
                ' the remaining cleanup.
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            Catch ex As Exception
            End Try
            CommonFunctions.SetForegroundWindow(swApp.Frame.GetHwnd)
            'clear Layout Variable object
            layoutVariable = Nothing

            If previewBody Is Nothing = False Then
                previewBody.Hide(model)
                previewBody = Nothing
                ' The redraw removes the hidden preview from the screen.
                model.GraphicsRedraw2()
            End If

            If Not coordinateSystem Is Nothing Then
                ' Removes the triad shown on load.
                coordinateSystem.CleanUP()
            End If
            coordinateSystem = Nothing
            origine = Nothing
            face = Nothing
            cavityAxis = Nothing
            MOrificePlug.selectedCavityData = Nothing
            MOrificePlug.selectedFeature = Nothing
            insertionPoint = Nothing

            swApp = Nothing
            model = Nothing
            previewBody = Nothing
            mathUtility = Nothing

            myInstance.Dispose()
            myInstance = Nothing
            resManager = Nothing
            MyBase.Dispose()

            System.GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            MyBase.Dispose()

            System.GC.Collect()
        End Try
    End Sub

    Private Sub FInsertOffsetHole_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
    End Sub

    ''' <summary>
    ''' KeyDown runs before KeyPress and stores the key code and shift state in shared fields; Enter
    ''' triggers OK, Tab moves focus (backwards with Shift) and Escape triggers Cancel.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then 'return key
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then 'tab key
            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True
        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then 'escape key
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not (e.Shift)
    End Sub


    Private Sub FInsertOffsetHole_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Me.Focus()
    End Sub

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        FInsertOffsetHole.resManager = oResourceManager
    End Sub
End Class
