' A modeless dialog, parented to the SolidWorks main window, asks the user to pick a cavity for a
' named command or, for the rotate-footprint command, to enter a rotation angle. A caller gets the
' single instance from GetInstance, sets the command with SelectCavity, then calls ShowForm. The
' constructor records the selection filters and the load handler records preference toggle 204;
' FormClosed restores both and clears the shared instance. Callers read IsOK, IsCancel and
' IsLoaded to learn the outcome, and SetResourceManager must run before SelectCavity or Load,
' since both look up text through it.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VestLocalization
Friend Class frmSelectCavity
    Inherits System.Windows.Forms.Form
#Region "Variable declaration"
    ' Public variables
    Public IsRotateFPCommand As Boolean = False ' Is set when Rotate command is selected by user.
    Public IsCancel As Boolean = False ' Holds the value if the user presses cancel
    Public IsLoaded As Boolean = False
    Public IsOK As Boolean = False
    ' Private variables
    Private Shared myInstance As frmSelectCavity
    ''' <summary>
    ''' True only when the constructor received a non-null application and a part document; ShowForm
    ''' and Load do nothing while it is False.
    ''' </summary>
    Private isInitialised As Boolean = False
    ' SW Variables
    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private swSelMgr As SelectionMgr
    Private oCavdata As VESTReadCavityData980.Extensions.classes.CavityData
    Private oSelectedCavity As Feature
    Private LengthUnit As swLengthUnit_e ' Used for storing the Length Unit (units settings of the active CAD)
    ''' <summary>
    ''' Value of toggle 204 read at load, written back on close.
    ''' </summary>
    Private bEnableSelectionThruTransparency As Boolean
    Private strSelectedCommand As String
    '-- Creating a ResManager to handle text and error messages in different languages
    Dim Shared resManager As ResManager
#End Region

#Region "New and Dispose functions"
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Dim oResWriter As New ResWriter
        Dim toolTips As New Collection
        toolTips.Add(ToolTip1)
        oResWriter.SaveToResourceFile(Me.Controls, Me.Text, toolTips)

        ' Any other document type leaves isInitialised False, so the form never shows or touches
        ' SolidWorks.
        If Not value Is Nothing And Not oDocument Is Nothing Then
            If CType(oDocument, IModelDoc2).GetType = swDocumentTypes_e.swDocPART Then
                oApp = value
                Model = oDocument
                swSelMgr = Model.SelectionManager
                'Store the current selection filters in a variable
                vCurrentSelectionFilter = oApp.GetSelectionFilters
                bCurrentSelectionFilterStatus = oApp.GetApplySelectionFilter
                LengthUnit = nLengthUnit
                isInitialised = True
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns Nothing while an instance is already open rather than that instance, so callers must
    ''' check the result.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oDocument As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e) As frmSelectCavity
        If myInstance Is Nothing Then
            myInstance = New frmSelectCavity(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    Public Sub ShowForm()
        If isInitialised Then
            ' Shown modeless with the SolidWorks frame as owner.
            Show(New SolidWorksWindow(oApp.Frame.GetHWnd))
            SetDialogPosition(Me, oApp, False, False)
        End If
    End Sub

    ''' <summary>
    ''' For other commands the caption becomes the localized "SelectCavity" text, a colon and the
    ''' command name; Load compares against the same localized string, so this must run before
    ''' ShowForm.
    ''' </summary>
    Public Sub SelectCavity(ByRef strCommandName As String)

        strSelectedCommand = strCommandName

        If strSelectedCommand <> resManager.GetString("Rotate_Footprint") Then
            Me.Text = resManager.GetString("SelectCavity") & ":" & strSelectedCommand
        Else
            Me.Text = strSelectedCommand
        End If


    End Sub

#Region "Command buttons Event handler"
    ''' <summary>
    ''' Does not close the form; it sets IsCancel for callers polling the flags and stops applying
    ''' selection filters.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        IsCancel = True
        oApp.SetApplySelectionFilter(False)
    End Sub

    ''' <summary>
    ''' For the rotate command the angle must be non-empty, numeric and within -360 to 360
    ''' inclusive: "400" fails, "-360" passes. On success IsCancel is also True, so callers tell OK
    ''' apart by IsOK. Other commands only switch off the selection filter.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If IsRotateFPCommand Then
            If TxtRotationAngle.Text = "" Then
                MsgBox(resManager.GetString("RotationAngleCannotBeNull"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If
            If Not IsNumeric(TxtRotationAngle.Text) Then
                MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If
            If CDbl(TxtRotationAngle.Text) > 360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeGreaterThan360Degrees"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If
            If CDbl(TxtRotationAngle.Text) < -360 Then
                MsgBox(resManager.GetString("RotationAngleCannotBeLessThan360Degrees"), MsgBoxStyle.Information, "MDTools")
                IsOK = False
                TxtRotationAngle.Focus()
                Exit Sub
            End If
            strRotationAngle = TxtRotationAngle.Text
            IsOK = True
            IsCancel = True
        End If
        oApp.SetApplySelectionFilter(False)
    End Sub
#End Region

#Region "Load Event handler"
    ''' <summary>
    ''' Resets the result flags for a new session. OK stays disabled unless the command is rotate
    ''' and showTextBox is False; the checkbox ends disabled in every branch.
    ''' </summary>
    Private Sub frmSelectCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        If isInitialised Then
            bEnableSelectionThruTransparency = oApp.GetUserPreferenceToggle(204)
            IsLoaded = True
            IsOK = False
            IsCancel = False
            If strSelectedCommand <> resManager.GetString("Rotate_Footprint") Then
                cmdOK.Enabled = False
            ElseIf showTextBox Then
                cmdOK.Enabled = False
            Else
                chkCavity.Enabled = False
                cmdOK.Enabled = True
            End If
            chkCavity.Enabled = False
            ' Reparents the dialog window to the SolidWorks frame.
            SetParent(Me.Handle.ToInt32, oApp.Frame.gethwnd)
        End If
    End Sub
#End Region

#Region "FormClosed Event handler"
    ''' <summary>
    ''' Clearing myInstance lets GetInstance create a new dialog; clearing resManager means
    ''' SetResourceManager must be called again before the next one. Any exception is swallowed, but
    ''' a collection still runs.
    ''' </summary>
    Private Sub frmSelectCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try

            IsCancel = True
            IsLoaded = False
            If Not Model Is Nothing Then
                Model.ClearSelection2(True)
            End If

            If Not oApp Is Nothing Then
                SetForegroundWindow(oApp.Frame.GetHwnd())
                oApp.SetUserPreferenceToggle(204, bEnableSelectionThruTransparency)
                oApp.SetSelectionFilters(vCurrentSelectionFilter, True)
                oApp.SetApplySelectionFilter(bCurrentSelectionFilterStatus)
            End If


            oApp = Nothing
            Model = Nothing
            swSelMgr = Nothing
            oSelectedCavity = Nothing
            oCavdata = Nothing
            myInstance = Nothing
            resManager = Nothing

            GC.Collect()


        Catch ex As Exception
            GC.Collect()
        End Try
    End Sub
#End Region

#Region "TextChanged Event handler"
    Private Sub TxtRotationAngle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtRotationAngle.TextChanged

        ' Colour only gives feedback; cmdOK_Click does the real validation.
        If IsNumeric(TxtRotationAngle.Text) Then
            TxtRotationAngle.ForeColor = System.Drawing.Color.Black

        Else
            TxtRotationAngle.ForeColor = System.Drawing.Color.Red
        End If

    End Sub
#End Region

#Region "Checkbox buttons Event handler"

    ''' <summary>
    ''' Clicking the label toggles the checkbox.
    ''' </summary>
    Private Sub lblCavity_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblCavity.Click
        chkCavity.Checked = Not chkCavity.Checked
    End Sub

#End Region

    ''' <summary>
    ''' A close from the title bar runs the cancel logic, so IsCancel is set and filters are
    ''' switched off; any exception during cancel or Dispose is ignored.
    ''' </summary>
    Private Sub frmSelectCavity_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            If e.CloseReason = CloseReason.UserClosing Then
                cmdCancel_Click(sender, Nothing)
            End If
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared across instances and cleared by FormClosed.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
End Class
