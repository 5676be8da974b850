Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes

''' <summary>
''' Lets the user choose cavities, a face, or footprints and a rotation angle in this part's
''' selection dialogs, and hands back what was chosen.
''' </summary>
Public Class Utility
    Public Enum SelectionObject
        Cavity      ' one cavity (frmSelectCavity)
        Face        ' one planar face (frmSelectFace)
        Cavities    ' several cavities (frmSelectMultipleCavities); the footprints to rotate for command 4
    End Enum

    ' The command numbers the callers pass (3 delete, 4 rotate footprint, 5 suppress/unsuppress).
    Private Const RotateFootprintCommand As Short = 4

    Private oApp As SldWorks
    Private Model As ModelDoc2
    Private LengthUnit As swLengthUnit_e
    Private resManager As VestLocalization.ResManager

    Public Sub New(ByVal swApp As SldWorks, ByVal oModel As ModelDoc2, ByVal nLengthUnit As swLengthUnit_e)
        oApp = swApp
        Model = oModel
        LengthUnit = nLengthUnit
        resManager = New VestLocalization.ResManager
    End Sub

    ''' <summary>
    ''' Opens the dialog for SelectObjectType and waits, pumping messages, until the user has
    ''' finished with it. Returns the chosen features (for Face the face), or Nothing when the
    ''' dialog is cancelled or cannot open.
    ''' Face: oSelectedPoint gets the pick point; oCavityStructure and oFPStructures are previewed
    ''' on the picked face.
    ''' Cavities with command 4 (Rotate Footprint): strAngle is the angle shown first and gets the
    ''' angle typed, or "" (no turn) on Cancel. With bShowTextBox the footprints are picked in the
    ''' dialog (OK waits for a pick, and bMultipleSelection lets more than one be picked); without it
    ''' only the angle is asked.
    ''' Other Cavities: bShowOptionForFP shows the whole-footprint box.
    ''' </summary>
    Public Function SelectObject(ByVal SelectObjectType As SelectionObject, ByRef oSelectedPoint As MathPoint, ByVal bShowOptionForFP As Boolean, ByVal bShowTextBox As Boolean, ByVal bMultipleSelection As Boolean, ByRef strAngle As String, ByVal nCommand As Short, ByVal oCavityStructure As CCavityStructure, ByVal oFPStructures As CCavityStructs) As Collection
        Select Case SelectObjectType
            Case SelectionObject.Face
                Return SelectFace(oSelectedPoint, oCavityStructure, oFPStructures)
            Case SelectionObject.Cavities
                If nCommand <> RotateFootprintCommand Then
                    Return SelectCavities(bShowOptionForFP, nCommand)
                End If
        End Select
        Return SelectCavity(nCommand, bShowTextBox, bMultipleSelection, strAngle)
    End Function

    Private Function CommandName(ByVal nCommand As Short) As String
        Select Case nCommand
            Case 3
                Return resManager.GetString("DeleteCavity")
            Case RotateFootprintCommand
                Return resManager.GetString("Rotate_Footprint")
            Case 5
                Return resManager.GetString("UnSuppressCavity")
            Case Else
                Return "MDTools"
        End Select
    End Function

    ''' <summary>
    ''' frmSelectCavity has no pick handling of its own: picks in the model are read here while it
    ''' is open. A face is taken as its feature; a feature that reads as a cavity is kept. For
    ''' Rotate Footprint OK ends the dialog; for other commands the first cavity picked does.
    ''' </summary>
    Private Function SelectCavity(ByVal nCommand As Short, ByVal bShowTextBox As Boolean, ByVal bMultipleSelection As Boolean, ByRef strAngle As String) As Collection
        Dim frm As frmSelectCavity
        Dim oCollection As New Collection
        Dim bPicking As Boolean
        Dim swSelMgr As SelectionMgr = Model.SelectionManager

        frmSelectCavity.SetResourceManager(resManager)
        frm = frmSelectCavity.GetInstance(oApp, Model, LengthUnit)
        If frm Is Nothing Then
            Return Nothing
        End If

        showTextBox = bShowTextBox
        strRotationAngle = ""
        frm.IsRotateFPCommand = (nCommand = RotateFootprintCommand)
        frm.SelectCavity(CommandName(nCommand))
        If frm.IsRotateFPCommand Then
            frm.TxtRotationAngle.Text = strAngle
            frm.LblRotationAngle.Visible = True
            frm.TxtRotationAngle.Visible = True
            frm.lblDeg.Visible = True
            ' The frame and the buttons are anchored: the form grows until the angle row fits in
            ' the frame.
            frm.Height += frm.TxtRotationAngle.Bottom + 10 - frm.frameShowPorts.Height
        End If
        frm.ShowForm()

        bPicking = (Not frm.IsRotateFPCommand) Or showTextBox
        If bPicking Then
            Dim SelFilter(1) As Integer
            SelFilter(0) = swSelectType_e.swSelFACES
            SelFilter(1) = swSelectType_e.swSelBODYFEATURES
            oApp.SetUserPreferenceToggle(204, True)
            oApp.SetSelectionFilters(SelFilter, True)
            Model.ClearSelection2(True)
        End If

        While frm.Visible And Not frm.IsCancel
            System.Windows.Forms.Application.DoEvents()
            If bPicking And Not frm.IsCancel And swSelMgr.GetSelectedObjectCount > 0 Then
                Dim aFeature As Feature = Nothing
                Dim nLast As Integer = swSelMgr.GetSelectedObjectCount
                If swSelMgr.GetSelectedObjectType2(nLast) = swSelectType_e.swSelFACES Then
                    aFeature = CType(swSelMgr.GetSelectedObject5(nLast), Face2).GetFeature
                ElseIf swSelMgr.GetSelectedObjectType2(nLast) = swSelectType_e.swSelBODYFEATURES Then
                    aFeature = swSelMgr.GetSelectedObject5(nLast)
                End If
                If Not aFeature Is Nothing Then
                    Dim oCavData As New CavityData(oApp, aFeature, Model, LengthUnit)
                    If oCavData.PrepareCavityForRead Then
                        If Not bMultipleSelection Then
                            oCollection.Clear()
                        End If
                        If Not oCollection.Contains(aFeature.Name) Then
                            oCollection.Add(aFeature, aFeature.Name)
                        End If
                        frm.chkCavity.CheckState = CheckState.Checked
                        If frm.IsRotateFPCommand Then
                            frm.cmdOK.Enabled = True
                        Else
                            frm.IsCancel = True
                        End If
                    End If
                End If
                Model.ClearSelection2(True)
            End If
        End While

        If frm.IsRotateFPCommand Then
            strAngle = strRotationAngle
            If Not frm.IsOK Then
                oCollection = Nothing
            End If
        End If
        If Not frm.IsDisposed Then
            frm.Close()
        End If
        If Not oCollection Is Nothing AndAlso oCollection.Count = 0 And bPicking Then
            oCollection = Nothing
        End If
        Return oCollection
    End Function

    ''' <summary>
    ''' frmSelectMultipleCavities collects the picks itself once its Cavity box is checked; OK
    ''' hands back its collection.
    ''' </summary>
    Private Function SelectCavities(ByVal bShowOptionForFP As Boolean, ByVal nCommand As Short) As Collection
        Dim frm As frmSelectMultipleCavities
        Dim oCollection As Collection = Nothing

        frmSelectMultipleCavities.SetResourceManager(resManager)
        frm = New frmSelectMultipleCavities(oApp, Model, LengthUnit)
        CheckBoxChecked = False
        frm.SelectCavity(CommandName(nCommand), oApp)
        frm.ChkSelectFP.Visible = bShowOptionForFP
        frm.showForm()
        If frm.Visible Then
            frm.chkCavity.CheckState = CheckState.Checked
            While Not frm.IsOK And Not frm.IsCancel
                System.Windows.Forms.Application.DoEvents()
            End While
            If frm.IsOK Then
                oCollection = frm.oCavityCollection
            End If
        End If
        If Not frm.IsDisposed Then
            frm.Close()
        End If
        Return oCollection
    End Function

    ''' <summary>
    ''' The user checks Face in frmSelectFace and picks a planar face; OK hands it back with the
    ''' pick point.
    ''' </summary>
    Private Function SelectFace(ByRef oSelectedPoint As MathPoint, ByVal oCavityStructure As CCavityStructure, ByVal oFPStructures As CCavityStructs) As Collection
        Dim frm As frmSelectFace
        Dim oCollection As Collection = Nothing

        oSelFace = Nothing
        oSelPt = Nothing
        oCavityS = oCavityStructure
        oFPS = oFPStructures
        frmSelectFace.SetResourceManager(resManager)
        frm = New frmSelectFace(oApp, Model, LengthUnit)
        frm.showForm()
        If frm.Visible Then
            While Not frm.IsSelected And Not frm.IsCancel
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Read before closing: the dialog's cancel path, which closing takes, clears them.
            If frm.IsSelected And Not oSelFace Is Nothing Then
                oCollection = New Collection
                oCollection.Add(oSelFace)
                oSelectedPoint = oSelPt
            End If
        End If
        If Not frm.IsDisposed Then
            frm.Close()
        End If
        Return oCollection
    End Function
End Class
