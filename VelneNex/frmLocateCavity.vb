' A single-instance modeless dialog that lists the active cavities of the open SolidWorks document
' in a grid and highlights whichever one the user clicks. On load it reads all cavity data and the
' carrier collection through objLayoutVariable, which the constructor builds for the given app and
' document. It keeps non-O-ring, non-built-in, active cavities, pairs each with a built-in carrier
' whose Free1 matches its CavityID, and fills the grid through a SortedList ordered by ListSorter.
' Grid clicks highlight features and record them in SelectedFeaturesColl so that Clear and closing
' can remove those highlights. SetResourceManager must run before the constructor, and GetInstance
' returns Nothing while a form is already open.
Option Explicit On

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTReadCavityData980.Extensions.xtns
Imports VestLocalization
Imports VESTMDToolsSettings980
Imports VESTCavityStructure980
Imports VESTReadCavityData980.Extensions.classes
Imports VestCommonGeneric980
Imports VESTDatabaseUtility980

Public Class frmLocateCavity
#Region "Member Declerations"
    ''' <summary>
    ''' The one open form; GetInstance creates a new form only while this is Nothing, and FormClosed
    ''' disposes it and resets it.
    ''' </summary>
    Private Shared myInstance As frmLocateCavity
    Private swApp As SldWorks
    Private model As ModelDoc2
    ''' <summary>
    ''' Features highlighted by grid clicks, kept so ClearHighlight removes exactly those.
    ''' </summary>
    Private SelectedFeaturesColl As Collection
    Private objSortedList As SortedList
    ''' <summary>
    ''' Shared by all instances; FormClosed sets it to Nothing, so SetResourceManager has to be
    ''' called again before the next form is built.
    ''' </summary>
    Private Shared resManager As ResManager
#End Region

    Public Sub New(ByVal value As SldWorks, ByVal oDocument As ModelDoc2)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Needs the shared resManager already set; after an earlier form has closed it is Nothing
        ' until SetResourceManager runs again.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        ' Add any initialization after the InitializeComponent() call.
        swApp = value
        model = oDocument
        objLayoutVariable = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, model)
    End Sub
    ' Method Name: GetInstance
    ' Description: method to create a new instance of frmLocateCavity Class
    Public Shared Function GetInstance(ByVal Value As SldWorks, ByVal oDocument As ModelDoc2) As frmLocateCavity
        ' A second call while the form is open returns Nothing, so callers must check the result.
        If (myInstance Is Nothing) Then
            myInstance = New frmLocateCavity(Value, oDocument)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    Public Sub showForm()
        ' Wraps the SolidWorks main window handle so the modeless dialog is owned by it.
        Dim mOwner As SolidWorksWindow = New SolidWorksWindow(swApp.Frame.GetHWnd())
        Me.Show(mOwner)
    End Sub
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        ClearHighlight()
        GridCavName.ClearSelection()
        ' Clear becomes enabled again only after the next grid click.
        cmdClear.Enabled = False


    End Sub
    Private Sub ClearHighlight()
        Try
            If Not SelectedFeaturesColl Is Nothing Then
                If SelectedFeaturesColl.Count > 0 Then
                    ' Graphics updates are suspended while highlights are removed and are switched
                    ' back on in the Catch as well, so an error does not leave the view frozen.
                    model.ActiveView.EnableGraphicsUpdate = False
                    RemoveHighLightFromCavities(SelectedFeaturesColl)
                    model.ActiveView.EnableGraphicsUpdate = True
                    ' Emptied so a later Clear does not act on features already restored.
                    SelectedFeaturesColl.Clear()
                End If
            End If
        Catch ex As Exception
            model.ActiveView.EnableGraphicsUpdate = True
        End Try
    End Sub
    Private Sub frmLocateCavity_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ClearHighlight()
        objSortedList = Nothing
        swApp = Nothing
        model = Nothing
        resManager = Nothing
        objLayoutVariable = Nothing
        myInstance.Dispose()
        myInstance = Nothing
    End Sub

    Private Sub frmLocateCavity_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Positioning errors are ignored so the list still loads.
            SetDialogPosition(Me, swApp, False, False)
        Catch ex As Exception

        End Try
        Try
            SelectedFeaturesColl = New Collection
            Dim AllCavityCol As New Collection
            Dim SBCarrierCol As New Collection
            Dim FootPrintCavityCol As New Collection
            Dim ManifoldCol As New Collection

            ' Both reads get -1 cast to swLengthUnit_e as their unit.
            AllCavityCol = objLayoutVariable.GetAllCavityDataCollection(swApp, model, CType(-1, swLengthUnit_e))
            ' Fills the three collections passed in; only SBCarrierCol is used below.
            objLayoutVariable.GetMiscCavityDataCollections(swApp, model, SBCarrierCol, FootPrintCavityCol, ManifoldCol, CType(-1, swLengthUnit_e))

            objSortedList = New SortedList(New ListSorter)
            ' Capacity starts at 0 and grows by one for each accepted cavity just before it is
            ' added.
            objSortedList.Capacity = 0

            If AllCavityCol.Count > 0 Then
                Dim CavityLocate As frmLocateCavity.MDToolsCavity
                For Each CavityData As CavityData In AllCavityCol
                    ' Skips O-ring cavities (compared case-insensitively through UCaseN), built-in
                    ' cavities and inactive ones.
                    If UCaseN(CavityData.CavityType) <> UCaseN("Oring") And CavityData.IsBulitInUC = False And CavityData.IsActiveCavity = True Then
                        CavityLocate = New frmLocateCavity.MDToolsCavity
                        If CavityData.IsFootPrint Then
                            ' Footprint entries read "ComponentID-PortApplicationName", so
                            ' ListSorter sees the port name as a separate part.
                            CavityLocate.DisplayText = CavityData.ComponentID & "-" & CavityData.PortApplicationName
                            CavityLocate.DisplayMachiningID = CavityData.CavityIDMachining
                        Else
                            CavityLocate.DisplayText = CavityData.ComponentID
                            CavityLocate.DisplayMachiningID = CavityData.CavityIDMachining
                        End If
                        CavityLocate.oCavityData = CavityData
                        objSortedList.Capacity = objSortedList.Capacity + 1
                        If SBCarrierCol.Count > 0 Then
                            ' Any built-in carrier whose trimmed Free1 equals this cavity's
                            ' trimmed CavityID becomes its child; with several matches the last
                            ' one wins.
                            For Each BHData As CavityData In SBCarrierCol
                                If BHData.IsBulitInUC Then
                                    If (Trim(CavityData.CavityID) = Trim(BHData.Free1)) Then
                                        CavityLocate.ChildCavityData = BHData
                                    End If
                                End If
                                BHData = Nothing
                            Next
                        End If
                        ' The key is "DisplayText,MachiningID". ListSorter never returns 0, so
                        ' keys that would compare equal are both kept instead of raising a
                        ' duplicate-key error.
                        objSortedList.Add(CavityLocate.DisplayText & "," & CavityLocate.DisplayMachiningID, CavityLocate)
                        CavityLocate = Nothing
                    End If
                Next
                Dim RowIndex As Integer
                ' Rows are added in the list's order, and each row's Tag holds its MDToolsCavity
                ' so a click can reach the cavity's features.
                For Each GridData As frmLocateCavity.MDToolsCavity In objSortedList.Values
                    RowIndex = GridCavName.Rows.Add(GridData.DisplayText, GridData.DisplayMachiningID)
                    GridCavName.Rows(RowIndex).Tag = GridData
                Next

                ' Re-sorts the first column through the SortCompare handler, which orders by
                ' IsGreaterInPosition instead of plain text.
                GridCavName.Sort(GridCavName.Columns(0), System.ComponentModel.ListSortDirection.Ascending)
                GridCavName.ClearSelection()
            Else
                ' With no cavities the grid is disabled, so there is nothing to click.
                GridCavName.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Links one grid row to its cavity and to an optional built-in carrier that is highlighted
    ''' with it.
    ''' </summary>
    Private Class MDToolsCavity
        Public DisplayText As String
        Public DisplayMachiningID As String
        Public oCavityData As CavityData
        Public ChildCavityData As CavityData
        Public Overrides Function ToString() As String
            Return Me.DisplayText
        End Function
    End Class
    Private Class ListSorter
        Implements System.Collections.IComparer

        ''' <summary>
        ''' Splits both keys at "-" and compares part by part, up to the shorter part count, with
        ''' IsGreaterInPosition; the first part that differs decides. It returns 1 when every
        ''' compared part ties or when an exception occurs, so "A-2" against "A-2-B" gives 1.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ''Comparer function. 
            Dim retVal As Integer = 1
            Try
                Dim strArr1() As String = Split(x.ToString, "-")
                Dim strArr2() As String = Split(y.ToString, "-")

                Dim MaxLevel As Integer = UBound(strArr1)
                If UBound(strArr2) < MaxLevel Then
                    MaxLevel = UBound(strArr2)
                End If
                For i As Integer = LBound(strArr1) To MaxLevel
                    If IsGreaterInPosition(strArr2(i), strArr1(i)) = True Then
                        retVal = -1
                        Exit For
                    ElseIf IsGreaterInPosition(strArr1(i), strArr2(i)) = True Then
                        retVal = 1
                        Exit For
                    End If
                Next
            Catch ex As Exception

            End Try
            Return retVal
        End Function
    End Class
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPressKeyCode is set in KeyDown, which fires first: Enter acts as OK, Escape as
        ' Cancel, and Tab moves focus backwards when Shift is held.
        If (KeyPressKeyCode = Keys.Enter) Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf (KeyPressKeyCode = Keys.Tab) Then
            Me.ProcessTabKey(notShift)
            e.Handled = True
        ElseIf (KeyPressKeyCode = Keys.Escape) Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If
    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        notShift = Not e.Shift
    End Sub

    ''' <summary>
    ''' Must be called before the constructor runs, because the constructor localizes its controls
    ''' through this manager.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub

    Private Sub GridCavName_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles GridCavName.CellMouseClick
        Try
            ' Clicks on the header row (index -1) are ignored.
            If e.RowIndex < 0 Then Exit Sub
            Dim MDTools As frmLocateCavity.MDToolsCavity = GridCavName.Rows(e.RowIndex).Tag
            If Not MDTools Is Nothing Then
                ' Features whose name contains "BHGroup" are highlighted as a group through
                ' HighLightCavityBHGroup; all others are highlighted one by one.
                If MDTools.oCavityData.swFeature.Name.Contains("BHGroup") Then
                    objLayoutVariable.HighLightCavityBHGroup(swApp, MDTools.oCavityData, True)
                Else
                    objLayoutVariable.HighLightCavity(swApp, MDTools.oCavityData.swFeature, True)
                End If
            End If
            If Not MDTools.ChildCavityData Is Nothing Then
                objLayoutVariable.HighLightCavity(swApp, MDTools.ChildCavityData.swFeature, True)
                ' The child feature is recorded as well so Clear removes both highlights.
                SelectedFeaturesColl.Add(MDTools.ChildCavityData.swFeature)
            End If
            SelectedFeaturesColl.Add(MDTools.oCavityData.swFeature)
            cmdClear.Enabled = True
            ' The redraw and DoEvents make the highlight appear at once.
            model.GraphicsRedraw2()
            Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub GridCavName_SortCompare(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles GridCavName.SortCompare
        ' Asks IsGreaterInPosition in both directions; when neither cell is greater, the cells
        ' sort as equal.
        If IsGreaterInPosition(e.CellValue1.ToString, e.CellValue2.ToString) Then
            e.SortResult = 1
        ElseIf IsGreaterInPosition(e.CellValue2.ToString, e.CellValue1.ToString) Then
            e.SortResult = -1
        Else
            e.SortResult = 0
        End If
        e.Handled = True

        ' Clears the selection after each comparison so that sorting leaves no row selected.
        GridCavName.ClearSelection()

    End Sub
End Class
