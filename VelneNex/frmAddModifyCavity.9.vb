' Runs the net-picker popup and the net validation for the cavity form's net grid, and holds a few
' drawing, DPI and orifice helpers. Clicking a cell in grid column 5 opens a frmPopup just below
' that cell. Clicks elsewhere, key presses or header clicks close it, and moving the form moves it
' along by the stored offsets LocOffsetX/LocOffsetY. Choosing a net writes it into the cell and
' redraws the cross-section preview, including built-in undercuts. Editing a connection type
' checks it against other rows with the same net name and against the types kept in
' CavityNetInfoColl, then shows any conflict as cell error text.
Imports VESTReadCavityData980.Extensions
Imports VESTManifold980
Imports VESTDatabaseutility980
Imports VestLocalization
Imports VESTCavityGraphics980
Imports System.Drawing.Printing
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTNetColor980
Imports VESTCreateSlot980
Imports CavityXSectionControl980
Imports VESTCavityStructure980
Imports VESTCavityBrowser980

Partial Public Class frmAddModifyCavity
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Declared WithEvents so that NetSelected can handle the popup's event. Every close path also
    ''' sets this to Nothing, and opening a new popup closes the old one first, so at most one popup
    ''' exists at a time.
    ''' </summary>
    Private WithEvents objPopup As frmPopup

#Region "Variables"

#End Region

#Region "Declarations"
#End Region


#Region "Dialog properties taken from VESTNetColor980"

    Private Sub dataGridNetInfo_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dataGridNetInfo.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Takes the display rectangle of the last row. A left click below its bottom edge
            ' lands in the grid's empty area and closes the popup.
            Dim objRowRectangle As Rectangle = dataGridNetInfo.GetRowDisplayRectangle(sender.RowCount - 1, True)
            If e.Y > objRowRectangle.Bottom Then
                If objPopup IsNot Nothing Then
                    objPopup.Close()
                    objPopup = Nothing
                End If

            End If
        End If
    End Sub

    Private Sub NetSelected(ByVal NewNet As String) Handles objPopup.NetSelected
        ' An empty selection changes nothing. A value is written only while the current cell is
        ' still in column 5, the column that opened the popup.
        If NewNet <> String.Empty Then
            If dataGridNetInfo.CurrentCell IsNot Nothing AndAlso dataGridNetInfo.CurrentCell.ColumnIndex = 5 Then
                dataGridNetInfo.CurrentCell.Value = NewNet
                dataGridNetInfo.RefreshEdit()
                dataGridNetInfo.Focus()
                Try



                    ' Rebuilds the preview from scratch: it erases the drawing, reassigns the
                    ' cavity and nets, and dimensions the port for this row. The grid row index is
                    ' zero-based and the port number is one more, so row 0 dimensions port 1. Any
                    ' drawing failure is swallowed, and the new net value stays in the cell.
                    cavityXSectionControl.EraseDrawing()
                    cavityXSectionControl.CavityToDraw = cavity

                    cavityXSectionControl.Nets = getNets()
                    cavityXSectionControl.DimensionPort(dataGridNetInfo.CurrentCell.RowIndex + 1, True)
                    DrawCavityPreviewWithUndercut()
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub

    Private Sub dataGridNetInfo_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dataGridNetInfo.CellMouseClick
        ' A row index of -1 means the click was on the column header.
        If e.RowIndex = -1 Then
            '----Click on the header
            If objPopup IsNot Nothing Then
                objPopup.Close()
                objPopup = Nothing
            End If
        Else
            If e.ColumnIndex = 5 And e.RowIndex <> -1 Then
                ' Closes any open popup before this check, so a click on a read-only row still
                ' dismisses an existing popup but opens no new one.
                If objPopup IsNot Nothing Then
                    objPopup.Close()
                    objPopup = Nothing
                End If
                If dataGridNetInfo.Rows(e.RowIndex).ReadOnly Then
                    Exit Sub
                End If

                Dim objRectangle As Rectangle = dataGridNetInfo.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, True)

                ' The shared resource manager is handed to frmPopup before construction, so the
                ' new popup can localize its strings.
                frmPopup.SetResourceManager(resManager)
                objPopup = New frmPopup(swApp, partDoc)

                ' The offsets place the popup's top-left corner under the clicked cell: the frame,
                ' grid and cell lefts plus 3, and the frame, grid and cell tops plus 21 plus the
                ' cell height. They are kept in fields so that Form_LocationChanged can reapply
                ' them after the form moves.
                LocOffsetX = framCartidgeValvePortDetail.Left + dataGridNetInfo.Left + objRectangle.Left + 3
                LocOffsetY = framCartidgeValvePortDetail.Top + dataGridNetInfo.Top + objRectangle.Top + 21 + objRectangle.Height
                objPopup.Left = Me.Left + LocOffsetX
                objPopup.Top = Me.Top + LocOffsetY

                ' Shows the popup with this form as owner, then returns focus to the grid and
                ' keeps the cell selected, so the later NetSelected call finds the same current
                ' cell.
                objPopup.Show(Me)
                dataGridNetInfo.Focus()
                dataGridNetInfo.CurrentCell.Selected = True
            End If
        End If
    End Sub

    Private Sub Form_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Only a click on bare form background, where no child control sits at the point,
            ' closes the popup.
            If Me.GetChildAtPoint(e.Location) Is Nothing Then
                If objPopup IsNot Nothing Then
                    objPopup.Close()
                    objPopup = Nothing
                End If
            Else

            End If
        End If
    End Sub

    Private Sub GroupBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles grpPreview.Click, CavityDimensions.Click, frmMachiningSequence.Click, PortPlugDetailGroupBox.Click, GroupBox3.Click, CompoundAngle.Click, sunCavityGroupBox.Click
        If objPopup IsNot Nothing Then
            objPopup.Close()
            objPopup = Nothing
        End If
    End Sub

    Private Sub Form_LocationChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        Try
            If objPopup IsNot Nothing Then
                Try
                    ' Reapplies the offsets saved when the popup opened, so it follows the form.
                    ' Any failure while moving it is ignored.
                    objPopup.Left = Me.Left + LocOffsetX
                    objPopup.Top = Me.Top + LocOffsetY
                Catch exc As Exception

                End Try

            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub dataGridNetInfo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dataGridNetInfo.KeyDown
        ' Any key pressed in the grid dismisses the popup.
        If (objPopup IsNot Nothing) Then
            objPopup.Close()
            objPopup = Nothing
        End If
    End Sub


    ''' <summary>
    ''' Returns True as soon as another row has the same net name, compared case-insensitively, with
    ''' no error text on its name or type cell. Otherwise it returns False. NetWithConflictexist is
    ''' only ever set to True, so the caller must pass False in. If several rows with that name
    ''' carry errors, ExistingNetTypeMatch ends up holding the last one's type.
    ''' </summary>
    Function OtherNetTypeExist(ByVal SelectedCellRowIndex As Integer, ByVal CurNetName As String, ByRef NetWithConflictexist As Boolean, ByRef ExistingNetTypeMatch As String, ByRef SelectedDataGrid As DataGridView) As Boolean

        For Each objRow As DataGridViewRow In SelectedDataGrid.Rows
            If objRow.Index <> SelectedCellRowIndex Then
                If objRow.Cells(Column2.Index).Value IsNot Nothing And objRow.Cells(clmConnType.Index).Value IsNot Nothing Then
                    If objRow.Cells(Column2.Index).Value.ToString.ToLowerInvariant = CurNetName.ToLowerInvariant Then
                        If objRow.Cells(clmConnType.Index).ErrorText Is String.Empty And objRow.Cells(Column2.Index).ErrorText Is String.Empty Then
                            Return True
                        Else
                            NetWithConflictexist = True
                            ExistingNetTypeMatch = objRow.Cells(clmConnType.Index).Value
                        End If
                    End If
                End If
            End If
        Next
        If NetWithConflictexist Then
            ' The second pass also covers the selected row. Rows whose type equals the recorded
            ' type, or that CheckMisMatchInNet accepts, have their errors cleared, and every other
            ' row with this net gets an error message. Example: if "P1" is recorded with type "x",
            ' a row of another, non-accepted type gets "P1 contains X type ports."
            For Each objRow As DataGridViewRow In SelectedDataGrid.Rows
                If objRow.Cells(Column2.Index).Value IsNot Nothing AndAlso objRow.Cells(clmConnType.Index).Value IsNot Nothing Then
                    If objRow.Cells(Column2.Index).Value.ToString.ToLowerInvariant = CurNetName.ToLowerInvariant Then
                        If (objRow.Cells(clmConnType.Index).Value.ToString.ToLowerInvariant = ExistingNetTypeMatch.ToLowerInvariant) Or (CheckMisMatchInNet(objRow.Cells(clmConnType.Index).Value.ToString, ExistingNetTypeMatch)) Then
                            If objRow.Cells(clmConnType.Index).ErrorText IsNot String.Empty Then
                                objRow.Cells(clmConnType.Index).ErrorText = String.Empty
                                objRow.Cells(Column2.Index).ErrorText = String.Empty
                            End If

                        Else
                            objRow.Cells(clmConnType.Index).ErrorText = CurNetName & " contains " & StrConv(ExistingNetTypeMatch, VbStrConv.ProperCase) & " type ports."
                        End If

                    End If
                End If
            Next
        End If
        Return False
    End Function

    Private Sub dataGridNetInfo_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dataGridNetInfo.CurrentCellDirtyStateChanged
        ' Runs while a connection-type cell is being edited. If the type or net name is blank, the
        ' row's errors are cleared and no validation happens.
        If dataGridNetInfo.CurrentCell IsNot Nothing Then
            If dataGridNetInfo.CurrentCell.ColumnIndex = clmConnType.Index Then
                Dim NetConstraint As String = dataGridNetInfo.CurrentCell.FormattedValue
                Dim strNetName As String = dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(Column2.Index).Value
                If NetConstraint Is Nothing Or strNetName Is Nothing Or NetConstraint = "" Or strNetName = "" Then

                    dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
                    dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
                    Exit Sub
                End If
                oNetInfo = New CNetColor

                Dim strPreviousNetType As String = String.Empty
                ' Asks CNetColor for the type already recorded for this net in the part document.
                ' When none comes back, the form's own CavityNetInfoColl, keyed by net name, is
                ' used instead.
                oNetInfo.GetNetType(swApp, strNetName, strPreviousNetType, partDoc)
                If strPreviousNetType Is String.Empty Then
                    If CavityNetInfoColl.Contains(strNetName) Then
                        strPreviousNetType = CavityNetInfoColl.Item(strNetName)
                        If CheckMisMatchInNet(NetConstraint, strPreviousNetType) Then
                            CavityNetInfoColl.Remove(strNetName)
                            CavityNetInfoColl.Add(strPreviousNetType, strNetName)
                        End If
                        Dim NetWithConflictexist As Boolean = False
                        Dim ExistingNetTypeMatch As String = String.Empty
                        ' If another error-free row already holds this net, the handler exits at
                        ' once: no validation, no commit and no update to the collection.
                        If (OtherNetTypeExist(dataGridNetInfo.CurrentCell.RowIndex, strNetName, NetWithConflictexist, ExistingNetTypeMatch, dataGridNetInfo)) Then
                            Exit Sub
                        Else
                            If NetWithConflictexist Then
                                ' A VB Collection cannot overwrite an item in place, so the entry
                                ' is removed and added again under the same net-name key. A
                                ' conflicting row's type wins over the new constraint.
                                CavityNetInfoColl.Remove(strNetName)
                                CavityNetInfoColl.Add(ExistingNetTypeMatch, strNetName)
                            Else
                                CavityNetInfoColl.Remove(strNetName)
                                CavityNetInfoColl.Add(NetConstraint, strNetName)
                            End If
                        End If
                    Else
                        CavityNetInfoColl.Add(NetConstraint, strNetName)
                    End If
                End If

                Dim strTempError As String = String.Empty
                dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(clmConnType.Index).ErrorText = String.Empty
                dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(Column2.Index).ErrorText = String.Empty
                ' Re-reads the stored type, because the steps above may just have added it for a
                ' net that was new to the collection.
                If strPreviousNetType Is String.Empty Then
                    If CavityNetInfoColl.Contains(strNetName) Then
                        strPreviousNetType = CavityNetInfoColl.Item(strNetName)
                    End If
                End If

                ValidationForNetType(NetConstraint, strNetName, strTempError, strPreviousNetType)
                ' Puts the validation message on the edited cell, or clears it, then commits the
                ' edit. Setting CurrentCell to Nothing ends editing, so this handler does not fire
                ' again for the same change.
                dataGridNetInfo.Rows(dataGridNetInfo.CurrentCell.RowIndex).Cells(dataGridNetInfo.CurrentCell.ColumnIndex).ErrorText = strTempError
                dataGridNetInfo.CommitEdit(DataGridViewDataErrorContexts.Commit)
                dataGridNetInfo.CurrentCell = Nothing
            End If
        End If
    End Sub
    ''' <summary>
    ''' Method to set the global resource manager to be used for localizing strings.
    ''' </summary>
    ''' <param name="oResourceManager">Resource manager.</param>
    ''' <remarks></remarks>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        ' The field is shared, so one call sets the manager for every instance of this form.
        resManager = oResourceManager

    End Sub

#End Region


    ''' <summary>
    ''' Because this handler exists, the grid's default error dialog is suppressed and its data
    ''' errors are silently ignored.
    ''' </summary>
    Private Sub dataGridNetInfo_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dataGridNetInfo.DataError

    End Sub
    ''' <summary>
    ''' Forwards to the shared CavityData scaling helper using this form. ChangeValueAccordingToDPI
    ''' below does the same.
    ''' </summary>
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        Return classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function

    Public Function ChangeValueToBaseDPI(Value As Double) As Double
        Dim canvas As Graphics = Me.CreateGraphics()
        Const BaseDPI As Double = 96
        ' Converts from the screen's horizontal DPI back to 96. For example, at 120 DPI a value of
        ' 150 becomes 150 × 96 / 120 = 120.
        Dim FinalValue As Double = (Value * BaseDPI) / canvas.DpiX
        canvas.Dispose()
        Return FinalValue
    End Function

#Region "Undercut implementations"
    ''' <summary>
    ''' Gathers the undercuts attached to the cavity being edited that are flagged as built-in, and
    ''' draws the preview with them. When there is no cavity to edit, the collection stays empty. If
    ''' the undercut drawing throws, a plain Draw is done instead.
    ''' </summary>
    Private Sub DrawCavityPreviewWithUndercut()
        '---Cavity has no Undercutdata then Normal cavity Drawing

        Dim CavityUndercutColl As New Collection


        If CavityDataToEdit IsNot Nothing Then

            Dim CavityUndercutDatacoll As Collection = CavityDataToEdit.GetUndercutsAttachedWithThisCavity()

            For Each UcData As VESTReadCavityData980.mUndercutData In CavityUndercutDatacoll

                If UcData.IsBuiltInCavity Then

                    Dim mUncercut As New VESTManifold980.CUnderCut
                    PopulateUCData(mUncercut, UcData)
                    CavityUndercutColl.Add(mUncercut)
                End If
            Next

        End If

        Try

            cavityXSectionControl.DrawWithUndercuts(True, False, CavityUndercutColl, True, False, 0, False, True)
        Catch ex As Exception
            cavityXSectionControl.Draw()
        End Try

    End Sub

    Private Sub PopulateUCData(ByRef mUndercut As VESTManifold980.CUnderCut, UndercutData As VESTReadCavityData980.mUndercutData)
        ' If either argument is Nothing, the target is left untouched.
        If (mUndercut IsNot Nothing) And (UndercutData IsNot Nothing) Then
            ' Every length value goes through MOrificePlug.evaluateCircleDia before it is
            ' assigned.
            mUndercut.Diameter = MOrificePlug.evaluateCircleDia(UndercutData.Diameter)
            mUndercut.Depth = MOrificePlug.evaluateCircleDia(UndercutData.Depth)
            mUndercut.Height = MOrificePlug.evaluateCircleDia(UndercutData.Height)
            mUndercut.OffsetDistance = MOrificePlug.evaluateCircleDia(UndercutData.Offset)
            mUndercut.IsBuiltInCavity = UndercutData.IsBuiltInCavity
            ' Free10 holds the index of the parent cavity port.
            mUndercut.Free10 = UndercutData.ParentCavityPortIndex
            ' Rotation keeps three decimals, so 45.12345 becomes 45.123.
            mUndercut.Rotation = Math.Round(UndercutData.Rotation, 3)
        End If
    End Sub

#End Region

    Private Function ChangeValueAccordingToDPI(Value As Double) As Double
        Return VESTReadCavityData980.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(Value, Me)

    End Function
#Region "Change Attach Orfice Begin"
    Private Function GetAttachedOrificeData(ByVal oCavityData As classes.CavityData, ByRef OrificeCavityName As String) As Boolean
        ' Only cavity types "CV" and "Port" qualify, compared trimmed and case-insensitively. For
        ' any other type the function returns False and leaves OrificeCavityName unchanged.
        If Not ((Trim(oCavityData.CavityType).ToLowerInvariant = "CV".ToLowerInvariant) Or (Trim(oCavityData.CavityType).ToLowerInvariant = "Port".ToLowerInvariant)) Then
            Return False
        End If

        GetAttachedOrificeData = False
        Try
            Dim AttachedOrificeXmlData As New Xml.XmlDocument
            ' With no resolver, the XML load cannot fetch any external DTDs or entities.
            AttachedOrificeXmlData.XmlResolver = Nothing
            Dim CavDataOrificeXmlData As String = oCavityData.AddedOrificeData
            If CavDataOrificeXmlData Is Nothing Then
                GetAttachedOrificeData = False
            ElseIf CavDataOrificeXmlData.Trim = String.Empty Then
                GetAttachedOrificeData = False
            Else
                Try
                    AttachedOrificeXmlData.LoadXml(CavDataOrificeXmlData)
                    ' A null, blank or unparsable string, or a root element not named OrificeData
                    ' (any case), all give False.
                    If AttachedOrificeXmlData.DocumentElement.Name.ToLowerInvariant <> "OrificeData".ToLowerInvariant Then
                        GetAttachedOrificeData = False
                    Else
                        GetAttachedOrificeData = True
                    End If
                Catch ex As Exception
                    GetAttachedOrificeData = False
                End Try
            End If
            If GetAttachedOrificeData Then
                ' Each child with a CavityName attribute overwrites the output, so the last one
                ' wins. If no child has that attribute, the result is still True and the name
                ' keeps its incoming value.
                For Each Childnode As System.Xml.XmlNode In AttachedOrificeXmlData.DocumentElement.ChildNodes
                    If Childnode.Attributes.GetNamedItem("CavityName") IsNot Nothing Then
                        OrificeCavityName = Childnode.Attributes.GetNamedItem("CavityName").Value

                    End If
                Next
            End If

        Catch ex As Exception
        End Try
        Return GetAttachedOrificeData
    End Function


    Private Sub cmdDrillTool_Enter(sender As Object, e As System.EventArgs) Handles cmdDrillTool.Enter
        ' Uses the same step index, 12, that _txtCircleAngle_12 uses when it loses focus.
        StepDimUpdate(12)
    End Sub

#End Region

    Private Sub _txtCircleAngle_0_Leave(sender As Object, e As System.EventArgs) Handles _txtCircleAngle_0.Leave
        Try
            ' The step-0 update runs only for a single-step cavity. Errors, including a missing
            ' CavityDataToEdit, are swallowed.
            If CavityDataToEdit.NumberOfSteps = 1 Then
                StepDimUpdate(0)
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub _txtCircleAngle_12_Leave(sender As Object, e As System.EventArgs) Handles _txtCircleAngle_12.Leave
        StepDimUpdate(12)

    End Sub

End Class
