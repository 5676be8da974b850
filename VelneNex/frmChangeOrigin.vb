' Lets the user reposition a coordinate triad that lies on one face of the active SolidWorks part
' in one of three ways: cycling automatic corner placements on the face's bounding box, picking a
' feature, face or vertex for the origin, or picking a straight edge on the face for the X or Y
' axis. The constructor copies the incoming axes and origin into the shared oCoordinateSystem. It
' also saves the host's selection filters and preference toggle 204, which the pick handlers
' overwrite and FormClosed writes back. Each pick option runs a loop that pumps messages with
' DoEvents and polls the selection manager until a pick arrives or a flag ends it. The static
' myInstance allows one open form at a time, and closing the form releases its references and
' clears that slot.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Imports VESTCavityGraphics980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' The public IsOK and isCancel fields record how the dialog ended: they are never both True, and
''' when FormClosed runs to the end exactly one of them is True.
''' </summary>
Friend Class frmChangeOrigin
    Inherits System.Windows.Forms.Form
    Private unhookRequired As Boolean = True
    Private isKeyPressed As Boolean = False
    ''' <summary>
    ''' Unit the caller works in; the manifold size is converted from it into internal units, and it
    ''' is passed on to CavityByRevolution.
    ''' </summary>
    Private LengthUnit As swLengthUnit_e
    ''' <summary>
    ''' IsAutomatic is True only while cmdAutoMatic_Click runs. IsOK is set only by the OK button,
    ''' which does not close the form, and every pick loop stops once IsOK or isCancel is True.
    ''' </summary>
    Public IsAutomatic, IsOK As Boolean
    Public isCancel As Boolean
#Region "Set window to foreground"
#End Region

    ''' <summary>
    ''' Copy of the shared nOriginIndex taken in InitialiseVar when the form is built, so Cancel can
    ''' put the automatic placement counter back to where it was before any automatic clicks.
    ''' </summary>
    Private nCurrentIndex As Short
    ''' <summary>
    ''' The option handlers set at most one of these to True. Each pick loop keeps running only
    ''' while its own flag stays True, so clearing the flag from another handler lets that loop end.
    ''' </summary>
    Private IsOrigin As Boolean
    Private isX As Boolean
    Private IsY As Boolean
    ''' <summary>
    ''' bEnableSelectionThruTransparency keeps the host's value of preference toggle 204 for
    ''' FormClosed to restore. The three block sizes are fetched on the first automatic click, while
    ''' dBlockLength is still 0, and are kept in internal units after that.
    ''' </summary>
    Private bEnableSelectionThruTransparency As Boolean, dBlockHeight As Double, dBlockLength As Double, dBlockWidth As Double
    ''' <summary>
    ''' The face the triad lies on: automatic placement uses its bounding box, picked origins are
    ''' projected onto it, and edges picked for an axis must lie on it.
    ''' </summary>
    Public oSelectedFace As Face2

    ''' <summary>
    ''' Per-axis minimum and maximum corners of oSelectedFace's box, built on the first automatic
    ''' click and reused until the form closes.
    ''' </summary>
    Dim oMinPoint As MathPoint
    Dim oMaxPoint As MathPoint

    Dim swApp As SldWorks
    Dim partDoc As ModelDoc2
    Dim swMathUtil As MathUtility
    Dim swSelMgr As SelectionMgr

    ''' <summary>
    ''' Host selection filters and apply-filter state as they were when the form opened; FormClosed
    ''' writes both back after the option handlers have replaced them.
    ''' </summary>
    Dim vCurrentSelectionFilters As Object, bCurrentSelectionFilterStatus As Boolean
    Dim newThread As System.Threading.Thread
    ''' <summary>
    ''' The one live form. GetInstance and DisplayForm will not make or show a second form while
    ''' this is set, and FormClosed clears it.
    ''' </summary>
    Private Shared myInstance As frmChangeOrigin
    Dim FAccessCode As String

    ''' <summary>
    ''' InitialiseVar runs before the fields below are assigned, so it cleans up whatever triad the
    ''' shared oCoordinateSystem still holds and clears oSelectedFace; both are then set from the
    ''' arguments. The caller's axes and origin are assigned into a new CoordinateSystem, and the
    ''' handlers replace properties on that new object, not on oCoordSystem. resManager must already
    ''' be set through SetResourceManager, because control texts and tooltips are filled from it
    ''' first.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Sub New(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByRef oCoordSystem As CoordinateSystem, ByRef oFace As Face2, ByVal nLengthUnit As swLengthUnit_e)

        InitializeComponent()
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        InitialiseVar()
        swApp = Value
        partDoc = oDocument
        swMathUtil = swApp.GetMathUtility()
        swSelMgr = partDoc.SelectionManager
        LengthUnit = nLengthUnit
        ' Read before any option handler changes them, so FormClosed can put the host back as it
        ' was.
        vCurrentSelectionFilters = swApp.GetSelectionFilters()
        bCurrentSelectionFilterStatus = swApp.GetApplySelectionFilter()
        bEnableSelectionThruTransparency = swApp.GetUserPreferenceToggle(204)
        oCoordinateSystem = New CoordinateSystem(swApp, partDoc)
        oCoordinateSystem.XAxis = oCoordSystem.XAxis
        oCoordinateSystem.YAxis = oCoordSystem.YAxis
        oCoordinateSystem.ZAxis = oCoordSystem.ZAxis
        oCoordinateSystem.Origin = oCoordSystem.Origin
        oCoordinateSystem.DoNotShow(1017)
        oSelectedFace = oFace
        ' Draws the triad at its starting position so the user sees it before choosing any option.
        oCoordinateSystem.showTriad()
        Try
            IsOK = False
            isCancel = False
        Catch excep As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds the form only when none is open and records it in myInstance. While a form is open it
    ''' returns Nothing, so each caller has to check the result before showing it.
    ''' </summary>
    Public Shared Function GetInstance(ByRef Value As SldWorks, ByRef oDocument As ModelDoc2, ByRef oCoordSystem As CoordinateSystem, ByRef oFace As Face2, ByVal nLengthUnit As swLengthUnit_e) As frmChangeOrigin
        If myInstance Is Nothing Then
            myInstance = New frmChangeOrigin(Value, oDocument, oCoordSystem, oFace, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Shows the form modelessly, passing a wrapper around the host frame's window handle as its
    ''' owner window.
    ''' </summary>
    Public Sub ShowForm()
        Show(New SolidWorksWindow(CType(swApp.Frame().GetHWnd, Long)))
    End Sub
    ''' <summary>
    ''' Same as ShowForm, but first registers this form as myInstance if none is set, and does
    ''' nothing when a different form is already registered.
    ''' </summary>
    Public Sub DisplayForm()
        If myInstance Is Nothing Then myInstance = Me
        If myInstance IsNot Me Then Exit Sub
        Show(New SolidWorksWindow(CType(swApp.Frame().GetHWnd, Long)))
    End Sub

    ''' <summary>
    ''' Resets the flags and options, takes the nCurrentIndex snapshot and cleans up the shared
    ''' triad; the constructor calls it before setting up the new triad.
    ''' </summary>
    Public Sub InitialiseVar()
        nCurrentIndex = nOriginIndex
        OptOrigin.Checked = False
        OptXAxis.Checked = False
        OptYAxis.Checked = False
        IsAutomatic = False
        IsOK = False
        isCancel = False
        IsOrigin = False
        isX = False
        IsY = False
        If oCoordinateSystem IsNot Nothing Then oCoordinateSystem.CleanUP()
        oCoordinateSystem = Nothing
        oSelectedFace = Nothing

        ' Automatic placement depends on the shared face letter in strFaceName, so with no letter
        ' the button and its frame are disabled.
        If strFaceName = "" Then
            cmdAutoMatic.Enabled = False
            frmAutomatic.Enabled = False
        Else
            cmdAutoMatic.Enabled = True
            frmAutomatic.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by every instance and filled by SetResourceManager. FormClosed sets it to Nothing, so
    ''' it has to be set again before the next form is built.
    ''' </summary>
    Private Shared resManager As ResManager
    ''' <summary>
    ''' Steps to the next of four corner placements on the face's bounding box and rebuilds the
    ''' triad there. The face letter and step index choose the origin corner and the X and Y
    ''' directions, and Z is X × Y. For example, face "A" at index 0 puts the origin at (minX, minY,
    ''' maxZ) with X = (1,0,0) and Y = (0,0,-1), so Z = (0,1,0).
    ''' </summary>
    Private Sub cmdAutoMatic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAutoMatic.Click

        Dim dmaxX As Double, dminX As Double, dmaxY As Double, dminY As Double, dmaxZ As Double, dminZ As Double
        IsAutomatic = True

        ' The index cycles 0, 1, 2, 3 and back to 0: from 3 it wraps to 0, otherwise it adds one,
        ' so a click at index 1 gives placement 2.
        If nOriginIndex = 3 Then
            nOriginIndex = 0
        Else
            nOriginIndex = nOriginIndex + 1
        End If
        Dim oUtility As VESTReadCavityData980.Extensions.classes.Utility = New VESTReadCavityData980.Extensions.classes.Utility()

        ' The manifold size is fetched only while dBlockLength is still 0, and is converted once
        ' from LengthUnit into internal units.
        If dBlockLength = 0 Then
            Dim oLayoutVariables As New LayoutVariables(Nothing, Nothing)
            oLayoutVariables.GetManifoldSize(swApp, partDoc, dBlockLength, dBlockWidth, dBlockHeight, 0, 0, 0)
            oLayoutVariables = Nothing
            dBlockLength = oUtility.ChangeValueInInternalUnit(dBlockLength, LengthUnit)
            dBlockHeight = oUtility.ChangeValueInInternalUnit(dBlockHeight, LengthUnit)
            dBlockWidth = oUtility.ChangeValueInInternalUnit(dBlockWidth, LengthUnit)
            oUtility = Nothing
        End If
        ' The box is read only once; later clicks reuse oMinPoint and oMaxPoint until the form
        ' closes.
        If oMinPoint Is Nothing Or oMaxPoint Is Nothing Then
            Dim dBox As Object
            dBox = oSelectedFace.GetBox
            ' GetBox gives two opposite corners as six values (x, y, z, then x, y, z). Each axis
            ' is sorted so the min and max points hold whatever the corner order; for example,
            ' dBox(0) = 0.05 and dBox(3) = 0.01 give minX = 0.01 and maxX = 0.05.
            If dBox(0) < dBox(3) Then
                dminX = dBox(0)
                dmaxX = dBox(3)
            Else
                dmaxX = dBox(0)
                dminX = dBox(3)
            End If

            If dBox(1) < dBox(4) Then
                dminY = dBox(1)
                dmaxY = dBox(4)
            Else
                dmaxY = dBox(1)
                dminY = dBox(4)
            End If

            If dBox(2) < dBox(5) Then
                dminZ = dBox(2)
                dmaxZ = dBox(5)
            Else
                dmaxZ = dBox(2)
                dminZ = dBox(5)
            End If

            oMinPoint = mdlUCS.CreatePoint(swMathUtil, dminX, dminY, dminZ)
            oMaxPoint = mdlUCS.CreatePoint(swMathUtil, dmaxX, dmaxY, dmaxZ)
        End If

        If oSelectedFace IsNot Nothing Then
            ' The face letter is trimmed and uppercased. Only A through F are handled; any other
            ' letter leaves the origin, X and Y as they were.
            Select Case UCaseN(Trim(strFaceName))
                ' For faces A and C, X lies along model ±X and Y along model ±Z, so Z = X × Y
                ' comes out along model ±Y.
                Case "A"
                    Select Case nOriginIndex
                        Case 0
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMinPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                        Case 1
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                        Case 2
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                        Case 3
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                    End Select
                ' For faces B and F, X lies along model ±X and Y along model ±Y, so Z comes out
                ' along model ±Z.
                Case "B"
                    Select Case nOriginIndex
                        Case 0
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                        Case 1
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMinPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                        Case 2
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                        Case 3
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                    End Select
                Case "C"
                    Select Case nOriginIndex
                        Case 0
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                        Case 1
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                        Case 2
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                        Case 3
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                    End Select
                ' For faces D and E, X lies along model ±Z and Y along model ±Y, so Z lies along
                ' model ±X. For example, face "D" at index 0 has X = (0,0,-1) and Y = (0,-1,0),
                ' giving Z = (-1,0,0).
                Case "D"
                    Select Case nOriginIndex
                        Case 0
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                        Case 1
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                        Case 2
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                        Case 3
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                    End Select
                Case "E"
                    Select Case nOriginIndex
                        Case 0
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                        Case 1
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMinPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, -1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                        Case 2
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                        Case 3
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 0, 0, 1)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                    End Select
                Case "F"
                    Select Case nOriginIndex
                        Case 0
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                        Case 1
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMaxPoint.ArrayData(1), oMaxPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, -1, 0)
                        Case 2
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMaxPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                        Case 3
                            oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, oMinPoint.ArrayData(0), oMinPoint.ArrayData(1), oMinPoint.ArrayData(2))
                            oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, 1, 0, 0)
                            oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, 0, 1, 0)
                    End Select
            End Select
            ' Z is rebuilt from the current X and Y after every placement, so the triad stays
            ' right-handed even when the letter matched no case.
            oCoordinateSystem.ZAxis = oCoordinateSystem.XAxis.Cross(oCoordinateSystem.YAxis)
        End If
        oCoordinateSystem.showTriad()
        IsAutomatic = False
    End Sub

    ''' <summary>
    ''' Drops the triad, puts the shared placement counter back to its value from when the form was
    ''' built, and marks the dialog cancelled. isCancel also ends any pick loop still running, and
    ''' Close leads to FormClosed, which restores the host settings.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        If oCoordinateSystem IsNot Nothing Then oCoordinateSystem.CleanUP()
        oCoordinateSystem = Nothing
        nOriginIndex = nCurrentIndex
        IsOK = False
        isCancel = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only records the result: the form stays open and the triad is kept, and any running pick
    ''' loop stops at its next check because IsOK is now True.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        isCancel = False
        IsOK = True
    End Sub
    Private Sub cmdXAxis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdXAxis.Click
        ' X is negated and Z rebuilt as X × Y, so Z turns about with it and the axes stay
        ' right-handed.
        oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.XAxis.ArrayData(0), -oCoordinateSystem.XAxis.ArrayData(1), -oCoordinateSystem.XAxis.ArrayData(2))
        ' Example: with X = (1,0,0) and Y = (0,1,0), X becomes (-1,0,0) and Z = X × Y = (0,0,-1).
        oCoordinateSystem.ZAxis = oCoordinateSystem.XAxis.Cross(oCoordinateSystem.YAxis)
        oCoordinateSystem.showTriad()
    End Sub

    Private Sub cmdyAxis_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdYAxis.Click
        ' Y is negated and Z rebuilt as X × Y, so Z turns about with it and the axes stay
        ' right-handed.
        oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, -oCoordinateSystem.YAxis.ArrayData(0), -oCoordinateSystem.YAxis.ArrayData(1), -oCoordinateSystem.YAxis.ArrayData(2))
        ' Example: with X = (1,0,0) and Y = (0,1,0), Y becomes (0,-1,0) and Z = X × Y = (0,0,-1).
        oCoordinateSystem.ZAxis = oCoordinateSystem.XAxis.Cross(oCoordinateSystem.YAxis)
        oCoordinateSystem.showTriad()
    End Sub

    Private Sub frmChangeOrigin_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try

        Catch ex As Exception

        End Try
    End Sub



    Private Sub frmChangeOrigin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Undoes what the constructor and option handlers changed in the host, then drops the
    ''' references the form held and clears myInstance so a new form can be created.
    ''' </summary>
    Private Sub frmChangeOrigin_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            If swApp IsNot Nothing Then
                ' Gives the host main window the foreground again before its settings are
                ' restored.
                SetForegroundWindow(swApp.Frame.GetHwnd())
                swApp.SetApplySelectionFilter(bCurrentSelectionFilterStatus)
                swApp.SetUserPreferenceToggle(204, bEnableSelectionThruTransparency)
                swApp.SetSelectionFilters(vCurrentSelectionFilters, True)
            End If

            ' A close that came from neither button, such as the window's close box, is recorded
            ' as a cancel.
            If IsOK = False And isCancel = False Then isCancel = True
            oSelectedFace = Nothing
            If oCoordinateSystem IsNot Nothing Then oCoordinateSystem.CleanUP()
            oCoordinateSystem = Nothing
            oMinPoint = Nothing
            oMaxPoint = Nothing
            swApp = Nothing
            partDoc = Nothing
            swMathUtil = Nothing
            swSelMgr = Nothing
            ' Clearing resManager here means SetResourceManager must run again before the next
            ' form is built.
            resManager = Nothing
            ' myInstance is disposed and cleared, so GetInstance and DisplayForm will accept a new
            ' form afterwards.
            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
            ' If any step above throws, the instance slot is still cleared so the next form can
            ' open.
            myInstance = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' When Origin is checked, switches the host into picking faces, type 22 objects and vertices,
    ''' then loops. Each pick becomes a new origin, is projected onto a face and drawn, and the
    ''' selection is cleared for the next pick. A RevCut or AdvHoleWzd feature gives the first point
    ''' of its sketch, a BaseBody feature gives its cavity centre on the face, and a vertex gives
    ''' the pick point.
    ''' </summary>
    Private Sub OptOrigin_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptOrigin.CheckedChanged
        ' The handler runs on both check and uncheck; only a check starts the picking, so the
        ' unchecks it causes on the other options do nothing.
        If eventSender.Checked Then
            Dim p_delta(2) As Integer
            Dim oFaces As Face2 = Nothing
            Dim oSelFace As Face2 = Nothing
            Dim swFeat As Feature
            OptXAxis.Checked = False
            OptYAxis.Checked = False
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(OptOrigin)
            If OptOrigin.Checked Then
                ' Preference toggle 204 is switched on here; FormClosed restores the value saved
                ' by the constructor.
                swApp.SetUserPreferenceToggle(204, True)
                IsOrigin = True
                ' Clearing isX and IsY lets an X or Y pick loop that is still lower on the call
                ' stack end once control gets back to it.
                isX = False
                IsY = False
                ' The filter list allows faces, object type 22 and vertices. The previous filters
                ' and apply state come back in FormClosed.
                p_delta(0) = EnumAndConst.swSelFACES
                p_delta(1) = 22
                p_delta(2) = EnumAndConst.swSelVERTICES
                swApp.SetApplySelectionFilter(False)
                swApp.SetSelectionFilters(p_delta, True)
                ' Starts with an empty selection so the loop below waits for a fresh pick, and
                ' brings the part window to the front so the user can pick in it.
                partDoc.ClearSelection2(True)
                swApp.ActivateDoc(partDoc.GetTitle())
                Try
                    SetForegroundWindow(swApp.Frame.GetHWnd())
                Catch ex As Exception

                End Try
                ' The outer loop takes one pick per pass. After each pick the selection is
                ' cleared, the count drops back to 0 and the loop waits again, until IsAutomatic,
                ' IsOK, isCancel or a cleared IsOrigin stops it.
                While swSelMgr.GetSelectedObjectCount = 0 And IsAutomatic = False And IsOK = False And isCancel = False And IsOrigin = True

                    ' DoEvents pumps the message queue, so button clicks on this form, including
                    ' those that set the stop flags, run while this handler is still on the stack.
                    While swSelMgr.GetSelectedObjectCount = 0 And IsAutomatic = False And IsOK = False And isCancel = False And IsOrigin = True
                        System.Windows.Forms.Application.DoEvents()
                        ' FormClosed sets swSelMgr to Nothing, so if the form closes during
                        ' DoEvents the handler leaves at once.
                        If swSelMgr Is Nothing Then Exit Sub

                    End While
                    ' The newest selected object is used; selection indices are 1-based, so index
                    ' GetSelectedObjectCount is the last item.
                    If swSelMgr.GetSelectedObjectCount > 0 Then
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = EnumAndConst.swSelFACES Or swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = 22 Then '/* Get The Feature comprised of the face */
                            ' A face leads to the feature that owns it, while a type 22 selection
                            ' is taken as the feature itself.
                            Select Case swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount)
                                Case EnumAndConst.swSelFACES
                                    oFaces = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                                    swFeat = oFaces.GetFeature
                                Case 22
                                    swFeat = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)
                            End Select
                            ' "RevCut" is compared case-sensitively and "AdvHoleWzd"
                            ' case-insensitively. For these features the origin is the first point
                            ' of the sketch in the first sub-feature, and the feature's name is
                            ' shown in TxtOrigin.
                            If swFeat.GetTypeName = "RevCut" Or swFeat.GetTypeName.ToUpperInvariant = "AdvHoleWzd".ToUpperInvariant Then
                                TxtOrigin.Text = swFeat.Name
                                swFeat = swFeat.GetFirstSubFeature()

                                Dim swSketch As Sketch = swFeat.GetSpecificFeature2()
                                Dim swTransform As MathTransform = swSketch.ModelToSketchTransform
                                Dim vSPArr As Object = swSketch.GetSketchPoints()
                                Dim swSkPt As SketchPoint = vSPArr(0)
                                oCoordinateSystem.Origin = mdlUCS.CreatePoint(swMathUtil, swSkPt.X, swSkPt.Y, swSkPt.Z)
                                ' Sketch points are in sketch space; multiplying by the inverse of
                                ' ModelToSketchTransform brings the point into model space.
                                oCoordinateSystem.Origin = oCoordinateSystem.Origin.MultiplyTransform(swTransform.Inverse())
                                swSkPt = Nothing
                                swTransform = Nothing
                                swSketch = Nothing
                            ElseIf UCaseN(swFeat.GetTypeName) = UCaseN("BaseBody") Then
                                Try
                                    ' Cavity data is read with meters as the unit. If preparing or
                                    ' reading it throws, the exception is dropped and the origin
                                    ' stays as it was.
                                    Dim oCavityData As New CavityData(swApp, swFeat, Nothing, swLengthUnit_e.swMETER)
                                    If oCavityData.PrepareCavityForRead Then
                                        oCoordinateSystem.Origin = oCavityData.getCavityCenterPointOnFace(swMathUtil)
                                        TxtOrigin.Text = swFeat.Name
                                    End If
                                    oCavityData = Nothing
                                Catch ex As Exception

                                End Try


                            Else
                                ' Any other feature type is not used: the selection is cleared and
                                ' the origin is not changed, though it is still projected and
                                ' redrawn below.
                                partDoc.ClearSelection2(True)
                            End If
                            swFeat = Nothing
                            oFaces = Nothing
                        ElseIf swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = EnumAndConst.swSelVERTICES Then
                            TxtOrigin.Text = resManager.GetString("Vertex")
                            ' The point where the vertex was picked becomes the origin. The
                            ' existing body's faces are then searched for one that passes through
                            ' that point, and any match is returned in oSelFace.
                            oCoordinateSystem.Origin = swMathUtil.CreatePoint(swSelMgr.GetSelectionPoint(swSelMgr.GetSelectedObjectCount))
                            Dim oCavityByRevolution As CavityByRevolution = New CavityByRevolution(swApp, partDoc, LengthUnit)
                            Dim vFaceArr As Object

                            vFaceArr = oCavityByRevolution.GetFacesFromExistingBody(partDoc)
                            If GetFaceForPointOnBlock(vFaceArr, oCoordinateSystem.Origin, oSelFace) Then
                            End If
                        Else
                            partDoc.ClearSelection2(True)
                        End If
                        ' The new origin is snapped to the nearest point on a face: oSelFace when
                        ' its normal matches oSelectedFace, otherwise oSelectedFace. oSelFace is
                        ' declared once per handler call, so a face found on one vertex pick is
                        ' still used on later picks in the same loop.
                        Dim oPoint As MathPoint = oCoordinateSystem.Origin
                        If oSelFace Is Nothing Then
                            oPoint = EnumAndConst.GetNearestPointOnFace(swMathUtil, oSelectedFace, oPoint.ArrayData(0), oPoint.ArrayData(1), oPoint.ArrayData(2))
                        Else
                            ' Normals are compared component by component with exact equality, so
                            ' only faces with identical normals count as matching.
                            If oSelFace.Normal(0) = oSelectedFace.Normal(0) And oSelFace.Normal(1) = oSelectedFace.Normal(1) And oSelFace.Normal(2) = oSelectedFace.Normal(2) Then
                                oPoint = EnumAndConst.GetNearestPointOnFace(swMathUtil, oSelFace, oPoint.ArrayData(0), oPoint.ArrayData(1), oPoint.ArrayData(2))
                            Else
                                oPoint = EnumAndConst.GetNearestPointOnFace(swMathUtil, oSelectedFace, oPoint.ArrayData(0), oPoint.ArrayData(1), oPoint.ArrayData(2))
                            End If
                        End If
                        oCoordinateSystem.Origin = oPoint
                        oPoint = Nothing
                        oCoordinateSystem.showTriad()
                        ' Clearing the selection drops the count to 0, so the outer loop waits for
                        ' the next pick.
                        partDoc.ClearSelection()
                    Else
                        ' Reached when the inner loop stopped through a flag rather than a pick:
                        ' IsOrigin is cleared so the outer loop ends, and the option is unchecked.
                        IsOrigin = False
                        partDoc.ClearSelection()
                        OptOrigin.Checked = False
                    End If

                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' When X Axis is checked, only edges can be picked. Each straight edge that lies on the
    ''' triad's face sets the X direction, Y is rebuilt from Z and the new X, and Z is kept. The
    ''' loop structure and stop flags match the origin option.
    ''' </summary>
    Private Sub OptXAxis_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptXAxis.CheckedChanged
        If eventSender.Checked Then
            OptOrigin.Checked = False
            OptYAxis.Checked = False
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(OptXAxis)

            If OptXAxis.Checked Then
                IsOrigin = False

                isX = True
                IsY = False
                swApp.SetApplySelectionFilter(False)
                ' Turns the edge filter on; the saved filters and apply state come back in
                ' FormClosed.
                swApp.SetSelectionFilter(EnumAndConst.swSelEDGES, True)
                partDoc.ClearSelection2(True)
                swApp.ActivateDoc(partDoc.GetTitle())
                Try
                    SetForegroundWindow(swApp.Frame.GetHWnd())
                Catch ex As Exception

                End Try
                While swSelMgr.GetSelectedObjectCount = 0 And IsAutomatic = False And IsOK = False And isCancel = False And isX = True
                    While swSelMgr.GetSelectedObjectCount = 0 And IsAutomatic = False And IsOK = False And isCancel = False And isX = True
                        System.Windows.Forms.Application.DoEvents()
                        If swSelMgr Is Nothing Then Exit Sub
                    End While

                    If swSelMgr.GetSelectedObjectCount > 0 Then
                        ' A pick that is not an edge only clears the selection.
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = EnumAndConst.swSelEDGES Then
                            Dim oEdge As Edge = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                            ' The edge must lie on oSelectedFace and be a line; anything else
                            ' leaves the axes unchanged but still redraws the triad.
                            If EnumAndConst.DoesEdgeLieOnFace(swMathUtil, oEdge, oSelectedFace) Then
                                Dim oCurve As Curve
                                oCurve = oEdge.GetCurve()
                                If oCurve.IsLine Then
                                    Dim CurveParam As Object
                                    CurveParam = oEdge.GetCurveParams2
                                    ' The first six curve parameters are the start and end points,
                                    ' so X is end minus start, then normalised. For example, start
                                    ' (0,0,0) and end (0.02,0,0) give (0.02,0,0) and then (1,0,0).
                                    oCoordinateSystem.XAxis = mdlUCS.CreateVector(swMathUtil, (CurveParam(3) - CurveParam(0)), (CurveParam(4) - CurveParam(1)), (CurveParam(5) - CurveParam(2)))
                                    oCoordinateSystem.XAxis = oCoordinateSystem.XAxis.Normalise()
                                    ' Y = Z × X keeps Z and the right-handed order; with Z =
                                    ' (0,0,1) and X = (1,0,0) this gives Y = (0,1,0).
                                    oCoordinateSystem.YAxis = oCoordinateSystem.ZAxis.Cross(oCoordinateSystem.XAxis)
                                    TxtXAxis.Text = resManager.GetString("Edge")
                                    oEdge = Nothing
                                    oCurve = Nothing
                                End If
                            End If
                            oCoordinateSystem.showTriad()
                        End If
                        partDoc.ClearSelection()
                    Else
                        ' Reached when a flag ended the inner loop: isX is cleared to end the
                        ' outer loop and the option is unchecked.
                        isX = False
                        partDoc.ClearSelection()
                        OptXAxis.Checked = False
                        swApp.SetApplySelectionFilter(False)
                    End If
                End While
            End If
        End If
    End Sub

    Private Sub TxtOrigin_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtOrigin.TextChanged

    End Sub

    ''' <summary>
    ''' Mirrors the X Axis option with the roles swapped: a straight edge on the face sets Y, and X
    ''' is rebuilt from the new Y and the unchanged Z.
    ''' </summary>
    Private Sub OptYAxis_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptYAxis.CheckedChanged
        If eventSender.Checked Then
            OptOrigin.Checked = False
            OptXAxis.Checked = False
            Call CommonFunctions.ChangeAppearanceOfCheckBoxForWin11(OptYAxis)
            If OptYAxis.Checked Then
                IsOrigin = False
                isX = False
                IsY = True
                swApp.SetApplySelectionFilter(False)
                swApp.SetSelectionFilter(EnumAndConst.swSelEDGES, True)
                partDoc.ClearSelection2(True)
                swApp.ActivateDoc(partDoc.GetTitle())
                Try
                    SetForegroundWindow(swApp.Frame.GetHWnd())
                Catch ex As Exception

                End Try
                While swSelMgr.GetSelectedObjectCount = 0 And IsAutomatic = False And IsOK = False And isCancel = False And IsY = True

                    While swSelMgr.GetSelectedObjectCount = 0 And IsAutomatic = False And IsOK = False And isCancel = False And IsY = True
                        System.Windows.Forms.Application.DoEvents()
                        If swSelMgr Is Nothing Then Exit Sub


                    End While
                    If swSelMgr.GetSelectedObjectCount > 0 Then
                        If swSelMgr.GetSelectedObjectType2(swSelMgr.GetSelectedObjectCount) = EnumAndConst.swSelEDGES Then
                            Dim oEdge As Edge = swSelMgr.GetSelectedObject5(swSelMgr.GetSelectedObjectCount)

                            If EnumAndConst.DoesEdgeLieOnFace(swMathUtil, oEdge, oSelectedFace) Then
                                Dim oCurve As Curve
                                oCurve = oEdge.GetCurve()
                                If oCurve.IsLine Then
                                    Dim CurveParam As Object
                                    CurveParam = oEdge.GetCurveParams2
                                    ' As for X: the end point minus the start point, normalised on
                                    ' the next line.
                                    oCoordinateSystem.YAxis = mdlUCS.CreateVector(swMathUtil, (CurveParam(3) - CurveParam(0)), (CurveParam(4) - CurveParam(1)), (CurveParam(5) - CurveParam(2)))
                                    oCoordinateSystem.YAxis = oCoordinateSystem.YAxis.Normalise()
                                    ' X = Y × Z keeps the triad right-handed; with Y = (0,1,0) and
                                    ' Z = (0,0,1) this gives X = (1,0,0).
                                    oCoordinateSystem.XAxis = oCoordinateSystem.YAxis.Cross(oCoordinateSystem.ZAxis)
                                    TxtYAxis.Text = resManager.GetString("Edge")
                                    oEdge = Nothing
                                    oCurve = Nothing
                                End If
                            End If
                            oCoordinateSystem.showTriad()
                        End If
                        partDoc.ClearSelection()
                    Else
                        ' The inner loop ended through a stop flag, so IsY is cleared to leave the
                        ' outer loop and the option box is unchecked.
                        IsY = False
                        partDoc.ClearSelection()
                        OptYAxis.Checked = False
                        swApp.SetApplySelectionFilter(False)
                    End If
                End While
            End If
        End If
    End Sub

    Private Sub TxtXAxis_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtXAxis.TextChanged

    End Sub

    Private Sub TxtyAxis_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtYAxis.TextChanged
    End Sub


    Private Sub frmChangeOrigin_Shown(sender As Object, e As EventArgs) Handles Me.Shown
    End Sub

    ''' <summary>
    ''' KeyPressEventArgs carries only a character, so the key code recorded by From_KeyDown, which
    ''' fires first, decides the action: Enter clicks OK, Tab moves focus, and Escape clicks Cancel.
    ''' </summary>
    Private Sub From_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        If KeyPressKeyCode = Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Keys.Tab Then
            ' notShift is True when Shift was up, so Tab moves focus forward and Shift+Tab moves
            ' it back.
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    Private Sub From_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Saved into shared fields because From_KeyPress needs the key code and Shift state, which
        ' its own event arguments lack.
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Taking focus when the pointer enters lets key presses reach this form right after the user
    ''' has been working in the part window.
    ''' </summary>
    Private Sub frmChangeOrigin_MouseEnter(sender As Object, e As EventArgs) Handles Me.MouseEnter
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Must be called before a form is built, since the constructor fills texts from resManager,
    ''' and again after each close, because FormClosed clears it.
    ''' </summary>
    Public Shared Sub SetResourceManager(oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    '/* This function checks to see if the point given, lies on the boundingbox */
    Private Function GetFaceForPointOnBlock(ByRef vFaceArr As Object, ByRef oPt As MathPoint, ByRef oSelFace As Face2) As Boolean

        ' Returns True and sets oSelFace to the first face in vFaceArr whose closest point to oPt
        ' matches oPt within IsTendsToZero on every coordinate. Otherwise it returns False and
        ' leaves oSelFace as it was.
        Dim dArr As Object
        ' bFound means "still searching": it starts True, turns False on a match, and the result
        ' is its inverse.
        Dim nIndex As Short = 0, bFound As Boolean = True
        Dim oFace As Face2
        Dim oUtility As VESTReadCavityData980.Extensions.classes.Utility = New VESTReadCavityData980.Extensions.classes.Utility()

        Try
            ' The loop stops at the first match. If vFaceArr is Nothing, UBound throws and the
            ' function returns False; any other exception is dropped, and the result reflects only
            ' the faces checked before it.
            While bFound And nIndex <= UBound(vFaceArr)
                oFace = vFaceArr(nIndex)
                dArr = oFace.GetClosestPointOn(oPt.ArrayData(0), oPt.ArrayData(1), oPt.ArrayData(2))
                If oUtility.IsTendsToZero(dArr(0) - oPt.ArrayData(0)) And oUtility.IsTendsToZero(dArr(1) - oPt.ArrayData(1)) And oUtility.IsTendsToZero(dArr(2) - oPt.ArrayData(2)) Then
                    oSelFace = oFace
                    bFound = False
                End If
                nIndex = nIndex + 1
            End While
        Catch ex As Exception

        End Try
        oFace = Nothing
        oUtility = Nothing
        If bFound = True Then
            Return False
        Else
            Return True
        End If
    End Function


End Class
