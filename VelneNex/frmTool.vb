Imports VestLocalization
Imports VESTDatabaseutility980

Public Class frmTool
  Private lengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
  Private Const strDataBaseName As String = "ToolingAndManufacturing.mdb"
  Public toolOption As Short
  Public maxDia As Double
  Public minDia As Double
  Private toolLibrary As ToolLibrary
  Private toolList() As String
  Public swAppObj As SolidWorks.Interop.sldworks.SldWorks
  Private diaSelected As Boolean
  Private selectedToolDiaLocal As String
  Private CurrentlySelectedToolDia As String
  Public ParentFormObj As Form
  Private Shared resManager As VestLocalization.ResManager
  Public Shared Sub SetResourceManager(ByVal oResourceManager As VestLocalization.ResManager)
    resManager = oResourceManager
  End Sub

  Public Sub New(ByRef Value As SolidWorks.Interop.sldworks.SldWorks _
                            , ByVal lengthUnit_ As SolidWorks.Interop.swconst.swLengthUnit_e, ByVal toolOption_ As Short)
    MyBase.New()
    InitializeComponent()
    ' The shared manager is created here only if SetResourceManager was not called first.
    If resManager Is Nothing Then
      resManager = New VestLocalization.ResManager
    End If
    resManager.UpdateFromResourceFile(Me.Controls, Me.Text)
    resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)

    Me.swAppObj = Value
    Me.lengthUnit = lengthUnit_

    utility = New VESTReadCavityData980.Extensions.classes.Utility
    Dim objLayoutVariables As New VESTReadCavityData980.Extensions.classes.LayoutVariables(swAppObj, Nothing)
    Dim strLibPath As String
    Try
      strLibPath = UnqualifyPath(objLayoutVariables.LibraryPath)
    Catch ex As Exception
      MsgBox(resManager.GetString("InvalidLibraryPath") & vbCrLf & resManager.GetString("PleaseSpecifyTheCorrectLibraryPath"), MsgBoxStyle.Critical, "MDTools")
      ' Every early exit leaves toolLibrary as Nothing, so showForm, Load and the option handlers
      ' do nothing.
      Exit Sub
    End Try
    objLayoutVariables = Nothing
    Dim lengthUnitstr As String
    lengthUnitstr = ""
    ' Any unit other than millimetres is treated as inches.
    If Me.lengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
      lengthUnitstr = "MM"
    Else
      lengthUnitstr = "Inch"
    End If
    If strLibPath = "" Then
      MsgBox(resManager.GetString("LibraryPathCouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
      Exit Sub
    End If

    toolOption = toolOption_
    If toolOption = 1 Then
      ' For plugs the form is shortened to hide the drill option buttons; the 60 margin is scaled
      ' for DPI.
      Me.Height = (Me.dataGridView.Height + Me.cmdOK.Height + ChangeValAccToDPI(60))
    End If
    Try
      toolLibrary = New ToolLibrary(strLibPath, lengthUnitstr)

    Catch ex As Exception
      MsgBox(resManager.GetString("DatabaseFileCouldNotBeFound"), MsgBoxStyle.Critical, "MDTools")
      Exit Sub
    End Try
  End Sub

  ''' <summary> Public method showing the tool form in dialog mode over the SolidWorks window.</summary>
  Public Sub showForm()
    If Not toolLibrary Is Nothing Then
      ' The SolidWorks main window is the owner, so the dialog stays modal over it.
      Me.ShowDialog(New SolidWorksWindow(swAppObj.Frame.GetHWnd))
      Exit Sub
    Else
      Exit Sub
    End If
  End Sub
  ''' <summary> Private method to close the connection with the database.</summary>
  ''' <param name = "sender"></param>
  ''' <param name = "e"></param>
  Private Sub frmTool_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Try
      ' The connection is closed at most once, because toolLibrary is cleared right after closing
      ' it.
      If Not toolLibrary Is Nothing Then
        toolLibrary.CloseConn()
        toolLibrary = Nothing
      End If
      MyBase.Dispose()
    Catch ex As Exception
    End Try
  End Sub
  ''' <summary> Private method called when the form is loaded. It positions the form, retrieves the tools
  ''' for the current tool option from the database and fills the grid.</summary>
  ''' <param name = "eventSender"></param>
  ''' <param name = "eventArgs"></param>
  Private Sub frmTool_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
    If toolLibrary Is Nothing Then
      Exit Sub
    Else
      Try
        ' A parent form fixes the top-left corner; otherwise the dialog is placed against the
        ' SolidWorks window. Any positioning error is ignored.
        If (Not ParentFormObj Is Nothing) Then
          Me.Left = ParentFormObj.Left
          Me.Top = ParentFormObj.Top
        Else
          SetDialogPosition(Me, swAppObj, False, False)
        End If
      Catch
      End Try
      If Me.toolOption = 1 Then
        Me.optStandard.Visible = False
        Me.optFlatBottom.Visible = False
      End If

      ' A maxDia of 0 means no upper limit, which 99999 stands for.
      If maxDia = 0.0 Then
        maxDia = 99999
      End If
      Try
        If toolOption = 1 Then
          Me.chkFltBtmDrill.Visible = False
          toolLibrary.GetToolsList(ToolLibrary.VestToolType.vtyp_Orifice_Plug, minDia, maxDia, toolList)
        ElseIf toolOption = 2 Then
          toolLibrary.GetToolsList(ToolLibrary.VestToolType.vtyp_Drill, minDia, maxDia, toolList)
        End If
      Catch
        MsgBox(resManager.GetString("DrillToolDataIsNotAvailable"), MsgBoxStyle.Critical, "MDTools")
        Me.Close()
        Exit Sub
      End Try

      If toolList Is Nothing = False Then
        If toolList.Length <> 0 Then
          Call populateDataGridView(toolList)
        Else
          MsgBox(resManager.GetString("DrillToolDataIsNotAvailable"), MsgBoxStyle.Critical, "MDTools")
          Me.Close()
        End If
      Else
        MsgBox(resManager.GetString("DrillToolDataIsNotAvailable"), MsgBoxStyle.Critical, "MDTools")
        Me.Close()
      End If
    End If
  End Sub
  ''' <summary> Private method to select the flat bottom drill</summary>
  ''' <param name = "eventSender"></param>
  ''' <param name = "eventArgs"></param>
  Private Sub optFlatBottom_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optFlatBottom.CheckedChanged
    If toolLibrary Is Nothing Then
      Exit Sub
    Else
      ' CheckedChanged fires for the button being unchecked too, so only the newly checked button
      ' reloads the list.
      If eventSender.Checked Then
        IsFlatBottomDrillSelected = True
        ' The choice is also stored in mdlFromToolingDatabase for code outside this form.
        mdlFromToolingDatabase.FlatBottomDrill = True
        toolList = Nothing
        toolLibrary.GetToolsList(ToolLibrary.VestToolType.vtyp_Flat_Bottom_Drill, minDia, maxDia, toolList)
        ' Both drill kinds use option 2, so the maxDia filter applies to flat-bottom drills as
        ' well.
        toolOption = 2
        Call populateDataGridView(toolList)
      End If
    End If
  End Sub
  ''' <summary> Private method to select the standard drill</summary>
  ''' <param name = "eventSender"></param>
  ''' <param name = "eventArgs"></param>
  Private Sub optStandard_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStandard.CheckedChanged
    If toolLibrary Is Nothing Then
      Exit Sub
    Else
      If eventSender.Checked Then
        IsFlatBottomDrillSelected = False
        mdlFromToolingDatabase.FlatBottomDrill = False
        toolList = Nothing
        toolLibrary.GetToolsList(ToolLibrary.VestToolType.vtyp_Drill, minDia, maxDia, toolList)
        toolOption = 2
        Call populateDataGridView(toolList)
      End If
    End If
  End Sub
  ''' <summary> Private method to populate the datagrid view with the list of tools recieved.
  ''' The diameter and length of each tool are separated from each other, the diameter is checked
  ''' against the limits and compared with the tool selected earlier to find the row to select.</summary>
  ''' <param name = "toolList"></param>
  Private Sub populateDataGridView(ByVal toolList() As String)

    If toolList Is Nothing Then
      Exit Sub
    End If

    Dim toolCount As Integer
    Dim toolstrings() As String

    Dim currentDia As Double
    Dim i As Integer, increment As Integer = -1
    ' Row 0 is removed RowCount times to empty the grid, so later rows are numbered from 0 and
    ' toolCount is always the index of the row just added.
    Dim setCount As Integer = dataGridView.RowCount - 1

    For i = 0 To setCount
      dataGridView.Rows.RemoveAt(0)
    Next
    Try
      SortByDiaAscending(toolList)
    Catch ex As Exception

    End Try
    For i = LBound(toolList) To UBound(toolList)
      ' Each entry is "diameter;length", so both parts are expected after the split.
      toolstrings = Split(toolList(i), ";")

      currentDia = utility.EvaluateCircleDia(toolstrings(0))
      ' Entries whose diameter evaluates to 0 are never listed.
      If currentDia <> 0 Then
        If toolOption = 1 Then

          If minDia <> 0.0 Then ' added so greater than not checked for 0

            ' Plug diameters must be strictly above minDia. Example: with minDia 6, a 6 plug is
            ' dropped and a 6.5 plug is kept.
            If currentDia > minDia Then
              dataGridView.Rows.Add()
              dataGridView.Rows(toolCount).Cells(0).Value = CStr(toolCount + 1)
              dataGridView.Rows(toolCount).Cells(1).Value = toolstrings(0)
              dataGridView.Rows(toolCount).Cells(2).Value = toolstrings(1)
              Try
                ' If the comparison with the earlier diameter throws, the row is still listed,
                ' just not preselected.
                If CDouble(toolstrings(0)) = CDouble(CurrentlySelectedToolDia) Then
                  increment = toolCount
                End If
              Catch ex As Exception

              End Try
              toolCount += 1
            End If
          Else
            dataGridView.Rows.Add()
            dataGridView.Rows(toolCount).Cells(0).Value = CStr(toolCount + 1)
            dataGridView.Rows(toolCount).Cells(1).Value = toolstrings(0)
            dataGridView.Rows(toolCount).Cells(2).Value = toolstrings(1)
            Try

              If CDouble(toolstrings(0)) = CDouble(CurrentlySelectedToolDia) Then
                increment = toolCount
              End If
            Catch ex As Exception

            End Try

            toolCount += 1
          End If
        ElseIf toolOption = 2 Then
          If maxDia <> 0.0 Then

            ' Drill diameters must be below maxDia, or equal only when
            ' CommonFunctions.IsEqualIncluded is set. Example: with maxDia 10, a 10 tool is listed
            ' only with that flag.
            If currentDia < maxDia Or (currentDia = maxDia And CommonFunctions.IsEqualIncluded = True) Then
              dataGridView.Rows.Add()
              dataGridView.Rows(toolCount).Cells(0).Value = CStr(toolCount + 1)
              dataGridView.Rows(toolCount).Cells(1).Value = toolstrings(0)
              dataGridView.Rows(toolCount).Cells(2).Value = toolstrings(1)
              Try
                If CDouble(toolstrings(0)) = CDouble(CurrentlySelectedToolDia) Then
                  increment = toolCount
                End If
              Catch ex As Exception

              End Try
              toolCount += 1
            End If
          Else
            dataGridView.Rows.Add()
            dataGridView.Rows(toolCount).Cells(0).Value = CStr(toolCount + 1)
            dataGridView.Rows(toolCount).Cells(1).Value = toolstrings(0)
            dataGridView.Rows(toolCount).Cells(2).Value = toolstrings(1)
            Try
              If CDouble(toolstrings(0)) = CDouble(CurrentlySelectedToolDia) Then
                increment = toolCount
              End If
            Catch ex As Exception

            End Try
            toolCount += 1
          End If
        End If

      End If
    Next
    ' When no row matches the earlier diameter nothing is selected, and OK then asks the user to
    ' select a tool.
    If increment <> -1 And CurrentlySelectedToolDia <> String.Empty Then
      Me.dataGridView.ClearSelection()
      Me.dataGridView.Rows(increment).Selected = True
      Try
        ' Drill lists scroll so the selected row is the last visible one; plug lists put it at the
        ' top. Example: row 12 with 8 rows shown gives first row 5; a negative result is clamped
        ' to 0.
        Dim firstRow As Integer = If(toolOption = 2, increment - dataGridView.DisplayedRowCount(False) + 1, increment)
        dataGridView.FirstDisplayedScrollingRowIndex = IIf(firstRow >= 0, firstRow, 0)
      Catch ex As Exception

      End Try
    Else
      Me.dataGridView.ClearSelection()

    End If
  End Sub
  ''' <summary> Sorts the tool list in ascending order of diameter.</summary>
  ''' <param name = "toolList"></param>
  Public Sub SortByDiaAscending(ByRef toolList As String())
    If toolList Is Nothing Then
      Exit Sub
    End If
    Dim temp() As String
    Dim i As Integer
    Dim Dia As String() ' initially to hold the diameters from the tooldata
    Dim DepthValue As String() ' holds the max depth for the corresponding dia
    For i = LBound(toolList) To UBound(toolList)
      temp = Split(toolList(i), ";")
      ReDim Preserve Dia(i)
      Dia(i) = temp(0)
      ReDim Preserve DepthValue(i)
      DepthValue(i) = temp(1)

    Next
    ' CShort throws once there are more than 32767 entries; the caller ignores sort errors and
    ' keeps database order.
    Dim dcount As Short = CShort(UBound(toolList)) ' declared to catch the count 
    Dim outloop As Integer ' count used for bubble sort
    Dim tempDia As String ' used to hold valueS for swapping purpose
    Dim tempDepth As String ' used to hold valueS for swapping purpose
    For outloop = 0 To dcount ' performing bubble sort to get the dia in ascending order
      Dim inloop As Integer
      For inloop = outloop + 1 To dcount
        ' Diameters are compared as evaluated numbers, not as text, so "10" sorts after "9". Dia
        ' and DepthValue are swapped together so each length stays with its diameter.
        If (MOrificePlug.evaluateCircleDia(Dia(outloop)) > MOrificePlug.evaluateCircleDia(Dia(inloop))) Then
          tempDia = Dia(outloop)
          tempDepth = DepthValue(outloop)
          Dia(outloop) = Dia(inloop)
          DepthValue(outloop) = DepthValue(inloop)
          Dia(inloop) = tempDia
          DepthValue(inloop) = tempDepth
        End If
      Next
    Next
    ' The rebuilt array replaces the caller's through ByRef and has the same length as the input.
    ReDim toolList(0)
    For i = LBound(Dia) To UBound(Dia)
      ReDim Preserve toolList(i)
      toolList(i) = Dia(i) & ";" & DepthValue(i)
    Next
  End Sub
  ''' <summary> Public method to set the minimum and maximum dia of the tools to be retrieved from the database passed as parameters and showing toolform
  ''' in dialog mode.</summary>
  ''' <param name = "minDia_"></param>
  ''' <param name = "maxDia_"></param>
  ''' <param name = "selectedToolDia"></param>
  Public Sub showToolDialog(ByVal minDia_ As Double, ByVal maxDia_ As Double, ByRef selectedToolDia As String)
    ' A maxDia_ of 0 means no upper limit. selectedToolDia goes in as the row to preselect and
    ' comes back as the chosen diameter text, or "" on cancel.
    Try
      minDia = minDia_
      If maxDia_ = 0.0 Then
        maxDia = 99999
      Else
        maxDia = maxDia_
      End If

      selectedToolDiaLocal = ""
      CurrentlySelectedToolDia = selectedToolDia
      Me.ShowDialog(New SolidWorksWindow(swAppObj.Frame.GetHWnd))
      selectedToolDia = selectedToolDiaLocal

      ' These references are dropped only after the dialog has closed; FormClosing has already
      ' closed the database connection.
      utility = Nothing
      toolLibrary = Nothing
    Catch
    End Try

  End Sub
  ''' <summary> Private method called when the cancel button is clicked; it clears the selected diameter and closes the form.</summary>
  ''' <param name = "eventSender"></param>
  ''' <param name = "eventArgs"></param>
  Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
    selectedToolDiaLocal = ""
    Me.Close()
  End Sub
  Public IsFlatBottomDrillSelected As Boolean
  ''' <summary> Private method called when the ok button is clicked; it takes the diameter of the selected row and closes the form.</summary>
  ''' <param name = "eventSender"></param>
  ''' <param name = "eventArgs"></param>
  Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
    If dataGridView.SelectedRows.Count > 0 Then
      diaSelected = True
      ' The diameter is returned as the grid text, not as a number.
      selectedToolDiaLocal = dataGridView.SelectedRows(0).Cells(1).Value.ToString
      Me.Close()
    Else
      MsgBox(resManager.GetString("SelectATool"), MsgBoxStyle.Information, "MDTools")
    End If

  End Sub
  ''' <summary> Private method is used while closed it releases the memory blocks of the variable.</summary>
  ''' <param name = "eventSender"></param>
  ''' <param name = "eventArgs"></param>
  Private Sub frmTool_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    Try
      ' Gives focus back to SolidWorks after the dialog closes.
      SetForegroundWindow(swAppObj.Frame.GetHwnd)
    Catch ex As Exception
    End Try
    Try
      GC.Collect()
    Catch
    End Try
  End Sub

  Private Sub dataGridView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dataGridView.CellDoubleClick
    If e.RowIndex >= 0 Then
      ' With full-row selection the double-clicked row is the selected one, so a double-click acts
      ' like OK.
      If Not dataGridView.SelectedRows(0).Cells(1).Value Is Nothing Then
        cmdOK.PerformClick()
      End If
    End If
  End Sub

  Private Function ChangeValAccToDPI(ByVal InpVal As Double) As Double
    ChangeValAccToDPI = VESTReadCavityData980.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(InpVal, Me)
  End Function
End Class
