' Lets the user review and reorder the up to seven machining steps stored on a Cavity, each
' holding an operation, diameter, depth and tool text. The constructor localizes the controls
' through a shared resource manager, which SetResourceManager must supply first. Load copies the
' non-blank steps into the grid. The Up and Down buttons move the selected row's values while
' leaving the numbering column in place. OK checks that no blank row sits below a filled one, then
' writes each grid row back to the matching cavity slot. Closing returns focus to the SolidWorks
' main window and clears the shared resource manager.
Option Explicit On

Imports VESTManifold980
Imports VESTReadCavityData980.Extensions.classes

Partial Friend Class frmMachiningSequence
    Inherits System.Windows.Forms.Form
    Dim isKeyPressed As Boolean = False


    ''' <summary>
    ''' Raw window handle that showForm wraps so the SolidWorks window owns this dialog; set it
    ''' before calling showForm.
    ''' </summary>
    Friend SWHandle As Integer
    ''' <summary>
    ''' SolidWorks application, used to position the dialog on load and to bring its main frame back
    ''' to the foreground on close.
    ''' </summary>
    Friend SWApp As SolidWorks.Interop.sldworks.SldWorks
    ''' <summary>
    ''' Cavity whose machining slots 1 to 7 are read on load and overwritten on OK; the form edits
    ''' this object in place rather than returning new values.
    ''' </summary>
    Private cavity As Cavity
    '---------------------------------------
    Private Shared resManager As VestLocalization.ResManager

    ''' <summary>
    ''' Localizes captions and tooltips through the shared resource manager, so SetResourceManager
    ''' must have been called since the last form closed, because FormClosed sets it to Nothing. The
    ''' cavity is only stored here; the grid is filled in Load.
    ''' </summary>
    Public Sub New(cavity_ As Cavity)
        InitializeComponent()

        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        cavity = cavity_
    End Sub

    Private Sub frmMachiningSequence_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub


    Private Sub frmMachiningSequence_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Positioning failures are ignored so the form still opens at its default location.
        Try
            CommonFunctions.SetDialogPosition(Me, SWApp, True, False)
        Catch ex As Exception
        End Try

        Dim col(3) As Double
        For ii As Short = 0 To 3
            col(ii) = 80
        Next

        Dim rowCount As Short = 0

        ' The first pass counts the slots that have at least one non-blank field after trimming,
        ' so the grid can be sized to the number of steps.
        For i As Short = 1 To 7

            If Not Trim(cavity.GetMachineDia(i)) = "" Or Not Trim(cavity.GetMachineDepth(i)) = "" Or Not Trim(cavity.GetMachineTool(i)) = "" Or Not Trim(cavity.GetMachineOperation(i)) = "" Then
                rowCount = rowCount + 1
                Dim tmp As Double

                tmp = 100 * (Len(Trim(cavity.GetMachineOperation(i))) * 0.081 + 0.05)
                If tmp > col(0) Then
                    col(0) = tmp
                End If

                tmp = 100 * (Len(Trim(cavity.GetMachineTool(i))) * 0.081 + 0.05)
                If tmp > col(1) Then
                    col(1) = tmp
                End If

                tmp = 100 * (Len(Trim(cavity.GetMachineDia(i))) * 0.081 + 0.05)
                If tmp > col(2) Then
                    col(2) = tmp
                End If

                tmp = 10 * (Len(Trim(cavity.GetMachineDepth(i))) * 0.081 + 0.05)
                If tmp > col(3) Then
                    col(3) = tmp
                End If
            End If

        Next i
        ' Setting RowCount before filling creates the rows that the second pass indexes.
        Me.dataGridView.RowCount = rowCount
        ' rowCount is reused from here on as the 1-based sequence number shown in the first
        ' column.
        rowCount = 1

        For i As Short = 1 To 7
            If Not Trim(cavity.GetMachineDia(i)) = "" Or Not Trim(cavity.GetMachineDepth(i)) = "" Or Not Trim(cavity.GetMachineTool(i)) = "" Or Not Trim(cavity.GetMachineOperation(i)) = "" Then

                ' Each non-blank slot i goes to grid row i - 1, while the number in column 0
                ' counts only non-blank slots; with slots 1 to 3 filled the rows read 1, 2, 3. The
                ' Remarks column carries the tool text, which cmdOK writes back through
                ' SetMachineTool.
                Me.dataGridView.Rows(i - 1).Cells(0).Value = CStr(rowCount)
                Me.dataGridView.Rows(i - 1).Cells("Operation").Value = cavity.GetMachineOperation(i)
                Me.dataGridView.Rows(i - 1).Cells("Diameter").Value = cavity.GetMachineDia(i)
                Me.dataGridView.Rows(i - 1).Cells("Depth").Value = cavity.GetMachineDepth(i)
                Me.dataGridView.Rows(i - 1).Cells("Remarks").Value = cavity.GetMachineTool(i)
                rowCount = rowCount + 1
            End If
        Next

        ' OK sits 16 scaled units below the grid and is right-aligned with 29 units of margin
        ' after Cancel's width, and Cancel sits 6 units to its right, so the buttons follow the
        ' grid's height and the display DPI.
        cmdOK.Top = dataGridView.Top + dataGridView.Height + ChangeValAccToDPI(16)
        cmdOK.Left = Me.Width - cmdOK.Width - cmdCancel.Width - ChangeValAccToDPI(29)


        cmdCancel.Top = cmdOK.Top
        cmdCancel.Left = cmdOK.Left + cmdOK.Width + ChangeValAccToDPI(6)


        ' Form height is the grid height plus 84 scaled units, leaving room under the grid for the
        ' button row.
        Me.Height = dataGridView.Height + ChangeValAccToDPI(84)
    End Sub

    ''' <summary>
    ''' Shows the form modelessly with the SolidWorks window as owner, so SWHandle must be set first
    ''' and this call returns before the user presses OK or Cancel.
    ''' </summary>
    Public Sub showForm()

        Dim iswWindow As New SolidWorksWindow(SWHandle)
        Me.Show(iswWindow)

    End Sub


    ''' <summary>
    ''' Moves the selected row's four value cells, columns 1 to 4, up one place; column 0, the
    ''' sequence number, never moves, so the numbering stays 1 to n. Expects a selected row, since
    ''' SelectedRows(0) is read unconditionally. Blank cells are carried as empty strings.
    ''' </summary>
    Private Sub cmdUP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUP.Click

        Dim tmp(3) As String
        Dim indx, i As Short
        Dim rowIndex As Integer = dataGridView.SelectedRows(0).Index

        ' The selected row's values are saved first because the loops below overwrite that row.
        For indx = 0 To 3
            If Not dataGridView.SelectedRows(0).Cells(indx + 1).Value Is Nothing Then
                tmp(indx) = dataGridView.SelectedRows(0).Cells(indx + 1).Value.ToString()
            Else
                tmp(indx) = ""
            End If
        Next indx

        ' From the top row the move wraps around: every other row shifts up one and the saved
        ' values go to the last row. With rows A, B, C and A selected, the result is B, C, A with
        ' the last row selected.
        If rowIndex = 0 Then


            For i = 0 To dataGridView.RowCount - 2
                For indx = 0 To 3
                    If Not dataGridView.Rows(i + 1).Cells(indx + 1).Value Is Nothing Then
                        dataGridView.Rows(i).Cells(indx + 1).Value = dataGridView.Rows(i + 1).Cells(indx + 1).Value.ToString()
                    Else
                        dataGridView.Rows(i).Cells(indx + 1).Value = ""
                    End If
                Next indx
            Next i

            For indx = 0 To 3
                dataGridView.Rows(dataGridView.RowCount - 1).Cells(indx + 1).Value = tmp(indx)
            Next indx

            dataGridView.ClearSelection()


            dataGridView.Rows(dataGridView.RowCount - 1).Selected = True

        Else
            ' Otherwise the row is swapped with the one above, and the selection follows the
            ' values so repeated clicks keep moving the same step.
            For indx = 0 To 3
                If Not dataGridView.Rows(rowIndex - 1).Cells(indx + 1).Value Is Nothing Then
                    dataGridView.Rows(rowIndex).Cells(indx + 1).Value = dataGridView.Rows(rowIndex - 1).Cells(indx + 1).Value.ToString()
                Else
                    dataGridView.Rows(rowIndex).Cells(indx + 1).Value = ""
                End If
                dataGridView.Rows(rowIndex - 1).Cells(indx + 1).Value = tmp(indx)
            Next indx
            dataGridView.ClearSelection()
            dataGridView.Rows(rowIndex - 1).Selected = True
        End If

        ' Focus returns to the grid so the moved row stays the keyboard target.
        dataGridView.Focus()
    End Sub


    ''' <summary>
    ''' Mirror of cmdUP_Click: moves the selected row's columns 1 to 4 down one place, leaving the
    ''' number column fixed and likewise expecting a selected row.
    ''' </summary>
    Private Sub cmdDOWN_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDOWN.Click
        Dim tmp(3) As String
        Dim indx, i As Short
        Dim rowIndex As Integer = dataGridView.SelectedRows(0).Index


        For indx = 0 To 3

            If Not dataGridView.SelectedRows(0).Cells(indx + 1).Value Is Nothing Then
                tmp(indx) = dataGridView.SelectedRows(0).Cells(indx + 1).Value.ToString()
            Else
                tmp(indx) = ""
            End If
        Next indx
        ' From the last row the move wraps around. Rows are shifted down starting from the bottom,
        ' so each copy reads a row that has not yet been overwritten, and the saved values go to
        ' row 0. With A, B, C and C selected, the result is C, A, B.
        If rowIndex = dataGridView.RowCount - 1 Then


            For i = 1 To dataGridView.RowCount - 1
                For indx = 0 To 3
                    If Not dataGridView.Rows(dataGridView.RowCount - i - 1).Cells(indx + 1).Value Is Nothing Then
                        dataGridView.Rows(dataGridView.RowCount - i).Cells(indx + 1).Value = dataGridView.Rows(dataGridView.RowCount - i - 1).Cells(indx + 1).Value.ToString
                    Else
                        dataGridView.Rows(dataGridView.RowCount - i).Cells(indx + 1).Value = ""
                    End If
                Next indx
            Next i

            For indx = 0 To 3
                dataGridView.Rows(0).Cells(indx + 1).Value = tmp(indx)
            Next indx

            dataGridView.ClearSelection()
            dataGridView.Rows(0).Selected = True
        Else
            ' Otherwise the row is swapped with the one below, and the selection moves with it.
            For indx = 0 To 3
                If Not dataGridView.Rows(rowIndex + 1).Cells(indx + 1).Value Is Nothing Then
                    dataGridView.Rows(rowIndex).Cells(indx + 1).Value = dataGridView.Rows(rowIndex + 1).Cells(indx + 1).Value.ToString()
                Else
                    dataGridView.Rows(rowIndex).Cells(indx + 1).Value = ""
                End If
                dataGridView.Rows(rowIndex + 1).Cells(indx + 1).Value = tmp(indx)
            Next indx

            dataGridView.ClearSelection()
            dataGridView.Rows(rowIndex + 1).Selected = True
        End If
        dataGridView.Focus()
    End Sub

    ''' <summary>
    ''' Closes without writing anything to the cavity.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' A failed validation leaves the form open, with its message already shown. DialogResult is
    ''' set before the write, so if the loop throws, the exception is swallowed and the form still
    ''' closes reporting OK.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If Not ValidateMachiningInfo(Me.dataGridView) Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

        Try
            Dim i As Short

            ' Grid row i is written to cavity slot i + 1: column 1 is the operation, 2 the
            ' diameter, 3 the depth and 4 the tool, with blank cells stored as empty strings.
            ' Slots beyond the grid's row count are not written here and keep their earlier
            ' values.
            For i = 0 To dataGridView.RowCount - 1
                If Not dataGridView.Rows(i).Cells(1).Value Is Nothing Then
                    cavity.SetMachineOperation(i + 1, dataGridView.Rows(i).Cells(1).Value.ToString())
                Else
                    cavity.SetMachineOperation(i + 1, String.Empty)
                End If

                If Not dataGridView.Rows(i).Cells(2).Value Is Nothing Then
                    cavity.SetMachineDia(i + 1, dataGridView.Rows(i).Cells(2).Value.ToString())
                Else
                    cavity.SetMachineDia(i + 1, String.Empty)
                End If

                If Not dataGridView.Rows(i).Cells(3).Value Is Nothing Then
                    cavity.SetMachineDepth(i + 1, dataGridView.Rows(i).Cells(3).Value.ToString())
                Else
                    cavity.SetMachineDepth(i + 1, String.Empty)
                End If

                If Not dataGridView.Rows(i).Cells(4).Value Is Nothing Then
                    cavity.SetMachineTool(i + 1, dataGridView.Rows(i).Cells(4).Value.ToString())
                Else
                    cavity.SetMachineTool(i + 1, String.Empty)
                End If

            Next
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks that the filled rows form an unbroken run from row 0: if row k is the highest
    ''' non-blank row, every row below k must be non-blank. Only the first gap is reported,
    ''' searching downward from the row just below k, and the function then returns False. Example:
    ''' rows 0 and 2 filled with row 1 empty gives the row 1 message and False.
    ''' </summary>
    Public Function ValidateMachiningInfo(ByVal oDataGridView As DataGridView) As Boolean
        Dim tmpReturn As Boolean = True

        Dim Row0 As String = String.Empty ' row 0

        Try
            ' Each row is reduced to the text of cells 0 to 3 joined together, that is the number
            ' column plus operation, diameter and depth; the tool column takes no part in the
            ' check. Empty cells join as empty text. A row index beyond the grid throws, which is
            ' caught here so that row counts as blank.
            Row0 = oDataGridView.Rows(0).Cells(0).Value & oDataGridView.Rows(0).Cells(1).Value & oDataGridView.Rows(0).Cells(2).Value & oDataGridView.Rows(0).Cells(3).Value

        Catch ex As Exception
        End Try

        Dim Row1 As String = String.Empty ' row 1
        Try
            Row1 = oDataGridView.Rows(1).Cells(0).Value & oDataGridView.Rows(1).Cells(1).Value & oDataGridView.Rows(1).Cells(2).Value & oDataGridView.Rows(1).Cells(3).Value
        Catch ex As Exception
        End Try


        Dim Row2 As String = String.Empty ' row 2


        Try
            Row2 = oDataGridView.Rows(2).Cells(0).Value & oDataGridView.Rows(2).Cells(1).Value & oDataGridView.Rows(2).Cells(2).Value & oDataGridView.Rows(2).Cells(3).Value
        Catch ex As Exception
        End Try

        Dim Row3 As String = String.Empty ' row 3

        Try
            Row3 = oDataGridView.Rows(3).Cells(0).Value & oDataGridView.Rows(3).Cells(1).Value & oDataGridView.Rows(3).Cells(2).Value & oDataGridView.Rows(3).Cells(3).Value
        Catch ex As Exception
        End Try


        Dim Row4 As String = String.Empty ' row 4


        Try
            Row4 = oDataGridView.Rows(4).Cells(0).Value & oDataGridView.Rows(4).Cells(1).Value & oDataGridView.Rows(4).Cells(2).Value & oDataGridView.Rows(4).Cells(3).Value
        Catch ex As Exception
        End Try

        Dim Row5 As String = String.Empty ' row 5

        Try
            Row5 = oDataGridView.Rows(5).Cells(0).Value & oDataGridView.Rows(5).Cells(1).Value & oDataGridView.Rows(5).Cells(2).Value & oDataGridView.Rows(5).Cells(3).Value
        Catch ex As Exception
        End Try


        Dim Row6 As String = String.Empty ' row 6

        Try
            Row6 = oDataGridView.Rows(6).Cells(0).Value & oDataGridView.Rows(6).Cells(1).Value & oDataGridView.Rows(6).Cells(2).Value & oDataGridView.Rows(6).Cells(3).Value
        Catch ex As Exception
        End Try

        ' Only row 6 is trimmed before testing; the other rows count as filled if they hold any
        ' text at all, spaces included.
        If Not Row6.Trim = "" Then '== if row6 is not empty
            If Row5 = "" Then
                MsgBox(resManager.GetString("MachiningRow5CanNotBeBlank"), , "MDTools")
                ' Only this branch also selects the offending row.
                oDataGridView.Rows(5).Selected = True
                tmpReturn = False
            ElseIf Row4 = "" Then

                ' row 5 is not empty
                MsgBox(resManager.GetString("MachiningRow4CanNotBeBlank"), , "MDTools")

                tmpReturn = False
            ElseIf Row3 = "" Then
                ' row 4 is not empty

                MsgBox(resManager.GetString("MachiningRow3CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row2 = "" Then
                MsgBox(resManager.GetString("MachiningRow2CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row1 = "" Then
                MsgBox(resManager.GetString("MachiningRow1CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row0 = "" Then
                MsgBox(resManager.GetString("MachiningRow0CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            Else

            End If
        ElseIf Not Row5 = "" Then
            If Row4 = "" Then
                ' row 5 is not empty
                MsgBox(resManager.GetString("MachiningRow4CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row3 = "" Then

                ' row 4 is not empty

                MsgBox(resManager.GetString("MachiningRow3CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row2 = "" Then
                MsgBox(resManager.GetString("MachiningRow2CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row1 = "" Then
                MsgBox(resManager.GetString("MachiningRow1CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row0 = "" Then
                MsgBox(resManager.GetString("MachiningRow0CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            Else
            End If

        ElseIf Not Row4 = "" Then
            If Row3 = "" Then
                ' row 4 is not empty
                MsgBox(resManager.GetString("MachiningRow3CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row2 = "" Then
                MsgBox(resManager.GetString("MachiningRow2CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row1 = "" Then
                MsgBox(resManager.GetString("MachiningRow1CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row0 = "" Then
                MsgBox(resManager.GetString("MachiningRow0CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            Else
            End If
        ElseIf Not Row3 = "" Then
            If Row2 = "" Then
                MsgBox(resManager.GetString("MachiningRow2CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row1 = "" Then
                MsgBox(resManager.GetString("MachiningRow1CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row0 = "" Then
                MsgBox(resManager.GetString("MachiningRow0CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            Else
            End If
        ElseIf Not Row2 = "" Then
            'row 5, 4, 3 are empty 
            If Row1 = "" Then
                MsgBox(resManager.GetString("MachiningRow1CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            ElseIf Row0 = "" Then
                MsgBox(resManager.GetString("MachiningRow0CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            Else
            End If
        ElseIf Not Row1 = "" Then
            'row 5 to 2 is empty
            If Row0 = "" Then
                MsgBox(resManager.GetString("MachiningRow0CanNotBeBlank"), , "MDTools")
                tmpReturn = False
            Else
            End If
        ElseIf Not Row0 = "" Then
        Else

        End If
        ' True when no gap was found, which includes the case where every row is blank.
        Return tmpReturn
    End Function

    ''' <summary>
    ''' Hands focus back to the SolidWorks frame and clears the shared resource manager, so the next
    ''' instance needs SetResourceManager again. Any failure during this cleanup is ignored.
    ''' </summary>
    Private Sub frmMachiningSequence_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            'changing focus to solidworks mainframe
            CommonFunctions.SetForegroundWindow(SWApp.Frame.GetHwnd())
            resManager = Nothing
            Me.Dispose()
            GC.Collect()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Acts on the key recorded by From_KeyDown, which runs before KeyPress: Enter clicks OK,
    ''' Escape clicks Cancel, and Tab moves focus forward, or backward when Shift was held.
    ''' </summary>
    Private Sub From_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If CommonFunctions.KeyPressKeyCode = Keys.Enter Then

            e.Handled = True
            cmdOK.PerformClick()

        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Tab Then

            ProcessTabKey(CommonFunctions.notShift)
            e.Handled = True

        ElseIf CommonFunctions.KeyPressKeyCode = Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()

        End If
    End Sub
    ''' <summary>
    ''' Records the key and the Shift state in shared CommonFunctions fields for From_KeyPress to
    ''' read.
    ''' </summary>
    Private Sub From_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CommonFunctions.KeyPressKeyCode = e.KeyCode
        CommonFunctions.notShift = Not e.Shift
    End Sub
    Private Sub frmMachiningSequence_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

    End Sub

    ''' <summary>
    ''' Must be called before the form is constructed, because the constructor reads this shared
    ''' manager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
        resManager = oResourceManager
    End Sub

    ''' <summary>
    ''' Scales a layout offset in pixels for the current display DPI by delegating to CavityData.
    ''' </summary>
    Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
        Return CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
    End Function

End Class
