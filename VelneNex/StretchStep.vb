Option Strict Off
Option Explicit On
Imports VestLocalization

''' <summary>
''' The step-stretch dialog that frmAddModifyCavity opens from a step's sink button. The caller
''' sets the caption, the step, its current depth (changeDepthVal) and the least depth the step
''' may take (MinStepDepth); after OK, changeDepthVal holds the depth typed, and
''' StretchStepFunctions moves the step and those below it by the difference.
''' Written for this build from its caller.
''' </summary>
Public Class StretchStep
    Inherits System.Windows.Forms.Form

    Public StepIndex As Integer
    Public MinStepDepth As Double
    Public changeDepthVal As Double

    Private Shared resManager As VestLocalization.ResManager

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        If Not resManager Is Nothing Then
            resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        End If
    End Sub

    Public WriteOnly Property DialogCaption() As String
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        StretchStep.resManager = oResourceManager
    End Sub

    Private Sub StretchStep_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtDepth.Text = CStr(changeDepthVal)
        txtDepth.SelectAll()
    End Sub

    ''' <summary>
    ''' The depth must be numeric and not less than MinStepDepth; otherwise the dialog stays open.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not IsNumeric(txtDepth.Text.Trim) Then
            MsgBox(resManager.GetString("PleaseEnterANumericValue"), MsgBoxStyle.Information, "MDTools")
            txtDepth.Focus()
            Exit Sub
        End If
        If CDbl(txtDepth.Text.Trim) < MinStepDepth Then
            MsgBox(resManager.GetString("DrillDepthShouldBeGreaterThan") & Math.Round(MinStepDepth, 4), MsgBoxStyle.Information, "MDTools")
            txtDepth.Focus()
            Exit Sub
        End If
        changeDepthVal = CDbl(txtDepth.Text.Trim)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
