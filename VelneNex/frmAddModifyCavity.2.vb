' Builds the dialog for adding or modifying a cavity in a SolidWorks part. The constructor stores
' the application, part, feature and optional bolt-hole face, loads the cavity data into a Cavity
' object and hosts a cross-section control that draws that cavity. Setup runs only for part
' documents and sets isInitialised, which ShowForm checks before showing the dialog modally.
' GetInstance and DisplayForm share myInstance, so a new form comes from them only while none
' exists.
Imports VelneNex.TeltaTo980
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTManifold980
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.Extensions
Imports Microsoft.VisualBasic.FileIO
Imports VESTCavityGraphics980
Imports VESTNetColor980
Imports System.Drawing.Color
Imports VESTEmbossText980
Imports VESTCreateSlot980
Imports VESTORingGroove980
Imports VESTVirtualFeature980
Imports VESTDatabaseutility980
Imports VESTLockCheck980
Imports CavityXSectionControl980

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    Private WithEvents cavityXSectionControl As CavityXSectionControl980.CavityXSectionControl

#Region "Variables"


    'added
    Dim isInitialised As Boolean = False
    Dim isfocused As Boolean = False
    Dim currentStepNo As Integer = 0

    Dim IsFormLoaded As Boolean = False
    Dim CavityNetInfoColl As New Collection

#End Region

    'The Contructor
    Public Sub New(ByRef value As SldWorks, ByRef oPartDocument As ModelDoc2, ByRef feature_ As Feature, _
                ByVal nLengthUnit As swLengthUnit_e, Optional ByVal oFace As SolidWorks.Interop.sldworks.Face2 = Nothing)
        InitializeComponent()

        ' The resource manager is created on first use because the column setup at the end of the
        ' constructor needs it even when initialisation is skipped.
        If resManager Is Nothing Then resManager = New VestLocalization.ResManager
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, Me.ToolTip1)

        If Not value Is Nothing And Not oPartDocument Is Nothing Then
            ' For any other document type nothing is stored and isInitialised stays False, so
            ' ShowForm will not show the form.
            If oPartDocument.GetType = swDocumentTypes_e.swDocPART Then

                swApp = value
                partDoc = oPartDocument
                oScreenGraphics = Me.CreateGraphics
                feature = feature_
                oBoltHoleFace = oFace
                LengthUnit = nLengthUnit

                oUtility = New VESTReadCavityData980.Extensions.classes.Utility
                isInitialised = True
            End If

            ' Without initialisation the cavity, the drawing control and the decimal precisions
            ' are never set.
            If isInitialised Then
            Dim sLengthUnit As String
            If LengthUnit = swLengthUnit_e.swMM Then
                sLengthUnit = "MM"
            Else
                sLengthUnit = "INCH"
            End If
            '    ''start debug-area-------------
            feature = feature_
            ' A feature name containing "BHGroup" selects the bolt-hole constructor, which reads
            ' from the face passed in; every other feature is read from the feature itself.
            If feature.Name.Contains("BHGroup") Then
                CavityDataToEdit = New CavityData(oBoltHoleFace, swApp, LengthUnit, swApp.ActiveDoc)
            Else
                CavityDataToEdit = New CavityData(swApp, feature, swApp.ActiveDoc, LengthUnit)
            End If


            '    ''end of debug area
            cavity = New VESTManifold980.Cavity
            ' The Cavity must be filled before the drawing control is built, because the control
            ' receives it in its constructor.
            CavityDataToEdit.PopulateCavityObject(cavity)

            ' The host size is passed through ChangeValueToBaseDPI, and the unit string is either
            ' "MM" or "INCH" as chosen above.
            Me.cavityXSectionControl = New CavityXSectionControl980.CavityXSectionControl(Me.ChangeValueToBaseDPI(ElementHost1.Width), Me.ChangeValueToBaseDPI(ElementHost1.Height), Me.cavity, sLengthUnit)
            Me.ElementHost1.Child = Me.cavityXSectionControl
            Me.cavityXSectionControl.CavityToDraw = cavity
            Dim localVariables As New classes.LayoutVariables(swApp, partDoc)
            ' Location, depth and angle each get their own decimal count, read from the current
            ' part.
            nDecimalLocation = localVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.Location)
            nDecimalDepth = localVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.Depth)
            nDecimalAngle = localVariables.GetCurrentPrecision(swApp, partDoc, VESTReadCavityData980.PrecisionType.Angle)

            localVariables = Nothing
            End If
        End If

        'sets the type to have 4 as enne as sinle combobox
        Dim comboBoxColumn As New DataGridViewComboBoxColumn()
        comboBoxColumn.HeaderText = resManager.GetString("Type")
        comboBoxColumn.Width = Me.clmConnType.Width
        comboBoxColumn.AutoSizeMode = Me.clmConnType.AutoSizeMode
        comboBoxColumn.Resizable = Me.clmConnType.Resizable
        comboBoxColumn.DisplayStyle = Me.clmConnType.DisplayStyle
        ' The first item is an empty string, so a row can have no connection type.
        comboBoxColumn.Items.AddRange(New Object() {"", resManager.GetString("Pressure"), resManager.GetString("Tank"), resManager.GetString("Pilot"), _
                                                    resManager.GetString("Drain"), resManager.GetString("Suction")})
        ' Column 4 is replaced by this combo box, which copies the width, sizing, resizing and
        ' display style of clmConnType.
        dataGridNetInfo.Columns.RemoveAt(4)
        dataGridNetInfo.Columns.Insert(4, comboBoxColumn)
    End Sub

    Public Shared Function GetInstance(ByRef value As SldWorks, ByRef oPartDocument As ModelDoc2, ByRef feature_ As Feature, _
                ByVal nLengthUnit As swLengthUnit_e) As frmAddModifyCavity
        ' When an instance already exists this returns Nothing instead of the existing form.
        If myInstance Is Nothing Then
            myInstance = New frmAddModifyCavity(value, oPartDocument, feature_, nLengthUnit)

            Return myInstance
        Else
            Return Nothing
        End If
    End Function

    Public Sub ShowForm()
        If isInitialised Then
            ' Modal, owned by the SolidWorks main window through its handle.
            Me.ShowDialog(New SolidWorksWindow(swApp.Frame.GetHWnd))
        End If
    End Sub

    Public Shadows Sub DisplayForm()
        SetResourceManager(resManager)

        Dim myform = frmAddModifyCavity.GetInstance(swApp, partDoc, feature, LengthUnit)

        ' Nothing here means a form was already created, so no second one is shown.
        If myform Is Nothing Then
            'Myform is created. Dont call it again
        Else
            ' Shown modeless, unlike ShowForm, and owned by the SolidWorks window.
            myform.Show(New SolidWorksWindow(swApp.Frame.GetHWnd))
        End If
    End Sub
End Class
