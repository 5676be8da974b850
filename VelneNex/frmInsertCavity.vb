' Runs the dialog that picks a cavity from a cavity-library database and hands it on for placement
' in the open SolidWorks part. The cavity comes either from the user's choices or from a
' schematic's cavity array. Loading opens the library and lists its libraries and cavities, and
' each selection change rebuilds the port net-name rows. OK or InsertCavityforSchmInt then copies
' the library cavity and its sub-cavities into cavityStruct and cavityStructures, links each
' sub-cavity to the main one through FootPrintID, and passes both to a location form.
' InsertSelectedCavity later builds the feature from those fields, and myInstance keeps at most
' one dialog open until FormClosed clears it.
Imports System.Windows.Forms
Imports VestLocalization

Public Class frmInsertCavity
    Inherits System.Windows.Forms.Form

    Dim unhookRequired As Boolean = True
    ''' <summary>
    ''' Together with isKeyDown, this is put back to its starting value when the dialog is shown
    ''' again for another cavity in multiple-insert mode.
    ''' </summary>
    Dim isKeyPressed As Boolean = False
    Dim isKeyDown As Boolean = True
    ''' <summary>
    ''' Chooses the library database file name and the unit string passed to the library.
    ''' </summary>
    Private lengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private partDoc As SolidWorks.Interop.sldworks.PartDoc
    ''' <summary>
    ''' Sub-cavities of the selected cavity, rebuilt on every collect; the loops in this form index
    ''' it from 1 to Count.
    ''' </summary>
    Private cavityStructures As VESTCavityStructure980.CCavityStructs
    ''' <summary>
    ''' The single open dialog. GetInstance creates one only while this is Nothing, and FormClosed
    ''' clears it.
    ''' </summary>
    Private Shared myInstance As frmInsertCavity
    ''' <summary>
    ''' Opened by Load, then closed and set to Nothing at the end of CollectCavDiameterData and on
    ''' close. Code that reads the library after a collect must open it again.
    ''' </summary>
    Private cavityLibrary As VESTDatabaseutility980.CavityLibrary      ' Cavity library object 
    ''' <summary>
    ''' Set by InsertCavityforSchmInt and kept for InsertSelectedCavity, which passes it to the
    ''' stamping and insert calls.
    ''' </summary>
    Dim oEmbossText As VESTManifold980.EmbossText = Nothing
    ''' <summary>
    ''' Shared resource manager handed to the location form; cmdOK_Click replaces it with a new one
    ''' before each insert.
    ''' </summary>
    Private Shared resManager As ResManager

    ''' <summary>
    ''' Stores the SolidWorks session and the document as a PartDoc, and creates fresh layout
    ''' variables, a utility object and empty cavity structures before any library is opened.
    ''' </summary>
    Public Sub New(ByRef value As SolidWorks.Interop.sldworks.SldWorks, _
                   ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, _
                   nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e)
        MyBase.New()
        InitializeComponent()
        swApp = value
        partDoc = CType(oDocument, SolidWorks.Interop.sldworks.PartDoc)
        layoutVariable = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp)
        utility = New VESTReadCavityData980.Extensions.classes.Utility
        cavityStruct = New VESTCavityStructure980.CCavityStructure
        cavityStructures = New VESTCavityStructure980.CCavityStructs
        lengthUnit = nLengthUnit
    End Sub
    ''' <summary>
    ''' Returns the new dialog only when none exists. While one is open it returns Nothing, and
    ''' DisplayForm treats that as the signal to show nothing.
    ''' </summary>
    Public Shared Function GetInstance(ByRef value As SolidWorks.Interop.sldworks.SldWorks, _
                                       ByRef oDocument As SolidWorks.Interop.sldworks.ModelDoc2, _
                                       nLengthUnit As SolidWorks.Interop.swconst.swLengthUnit_e) As frmInsertCavity
        'Construct a new instance only if necessary
        If myInstance Is Nothing Then
            myInstance = New frmInsertCavity(value, oDocument, nLengthUnit)
            Return myInstance
        Else
            Return Nothing
        End If
    End Function
    Public Sub ShowForm()
        DisplayForm()
    End Sub
    ''' <summary>
    ''' Shows the dialog modeless, owned by the SolidWorks main window, and does nothing when
    ''' GetInstance returns Nothing.
    ''' </summary>
    Public Sub DisplayForm()
        Dim insertCavForm As frmInsertCavity = frmInsertCavity.GetInstance(swApp, partDoc, lengthUnit)
        If insertCavForm Is Nothing Then Exit Sub
        insertCavForm.Show(New SolidWorksWindow(swApp.Frame.GetHWnd()))
    End Sub

    ''' <summary>
    ''' Runs on first show and runs again, with Nothing as sender, after Apply and after each cavity
    ''' in multiple-insert mode. Each run reopens the library and adds to the library list without
    ''' clearing it, so those callers empty the list first.
    ''' </summary>
    Private Sub frmInsertCavity_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try
            ' Only the real Load event moves the dialog, so running Load again from code leaves
            ' the dialog where the user put it.
            If eventSender IsNot Nothing Then CommonFunctions.SetDialogPosition(Me, swApp)
        Catch ex As Exception

        End Try

        Dim LibraryPath As String
        Dim vestlengthunit As String
        Try
            ' The library is opened with "MM" for millimetre parts and "Inch" for every other
            ' unit.
            If lengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
                vestlengthunit = "MM"
            Else
                vestlengthunit = "Inch"
            End If
            Try
                ' A connection left from an earlier run is closed before a new one is opened.
                If cavityLibrary Is Nothing = False Then
                    cavityLibrary.CloseConn()
                    cavityLibrary = Nothing
                End If
            Catch ex As Exception

            End Try
            Try
                ' An empty stored path ends the load with no library open, and cmdOK_Click then
                ' just closes the dialog.
                LibraryPath = UnqualifyPath(layoutVariable.LibraryPath)
                If LibraryPath <> "" Then
                    txtLibraryPath.Text = LibraryPath
                Else
                    MsgBox("The Library path could not be found.", MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                ' Any failure while opening the library at this path is reported as an invalid
                ' path, not only a missing folder.
                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(LibraryPath, vestlengthunit)
            Catch
                MsgBox("Invalid library path." & vbNewLine & "Please specify the correct library path.", MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try

            Dim varLibraryNameList() As String
            ' If the library returns no names, LBound fails and the outer handler shows the error
            ' instead of filling the list.
            Call cavityLibrary.PopulateLibraryName(varLibraryNameList)
            Dim Index1, Index2, i As Integer
            Index1 = LBound(varLibraryNameList)
            Index2 = UBound(varLibraryNameList)
            For i = Index1 To Index2
                Call lstLibraryName.Items.Add(varLibraryNameList(i))
            Next

            Dim layoutLibraryName As String
            layoutLibraryName = layoutVariable.GetActiveLibraryName(swApp, CType(partDoc, SolidWorks.Interop.sldworks.ModelDoc2))
            'If there already have layout library variable set previously, select that
            'else select the active library name
            If layoutLibraryName <> "" Then
                SetActiveLibrary(lstLibraryName, layoutLibraryName)
            Else
                ' Selecting an entry raises lstLibraryName_SelectedIndexChanged, which fills the
                ' cavity list for that library.
                lstLibraryName.SetSelected(0, True)
            End If
            ' Setting txtLibraryPath.Text above enabled Apply through TextChanged, so Apply is
            ' disabled again until the user edits the path.
            cmdApply.Enabled = False
        Catch eFE As Exception
            MsgBox(Err.Description, MsgBoxStyle.Critical, "MDTools")
            Exit Sub
        End Try
    End Sub
    Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
        ' The folder dialog opens at the current path. A chosen folder replaces the text only when
        ' LibraryExistance finds a database for the current unit there; otherwise the old text
        ' stays.
        Dim strLibPath As String = Trim(txtLibraryPath.Text())


        FolderDialog1.SelectedPath = strLibPath

        If FolderDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            strLibPath = FolderDialog1.SelectedPath
            If LibraryExistance(strLibPath) Then
                txtLibraryPath.Text = strLibPath
            End If
        End If


    End Sub
    Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click
        ' The path is stored in the layout variables before the reload, because Load reads the
        ' path from there and not from the text box.
        If Trim(txtLibraryPath.Text) <> "" Then
            If LibraryExistance(Trim(txtLibraryPath.Text)) = True Then
                layoutVariable.LibraryPath = Trim(txtLibraryPath.Text())
                ' Load adds names without clearing, so the list is emptied here first.
                lstLibraryName.Items.Clear()
                frmInsertCavity_Load(Nothing, Nothing)
            End If
        Else
            MsgBox("Select the Library Path.", MsgBoxStyle.OkOnly, "MDTools")
            txtLibraryPath.Focus()
        End If
    End Sub
    Public Function isDatabaseFileExist(ByVal libraryPath As String) As Boolean
        ' Uses the COM file-system object, which reports True only for an existing file, not for a
        ' folder.
        Dim oFileSysObj As New Scripting.FileSystemObject
        isDatabaseFileExist = oFileSysObj.FileExists(libraryPath)
        oFileSysObj = Nothing
    End Function
    Public Function isFolderExist(ByVal folderPath As String) As Boolean
        Dim oFileSysObj As New Scripting.FileSystemObject
        isFolderExist = oFileSysObj.FolderExists(folderPath)
        oFileSysObj = Nothing
    End Function
    ''' <summary>
    ''' Looks for the unit's database file in the folder, trying the .mdb name first and the .accdb
    ''' name second. Only when both are missing does it show a message and return False. Any unit
    ''' other than millimetres uses the inch file names.
    ''' </summary>
    Private Function LibraryExistance(ByVal strLibPath As String) As Boolean
        Dim sLibDirectory As String, libraryName As String, strLibraryname As String
        sLibDirectory = UnqualifyPath(Trim(strLibPath))

        If lengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
            libraryName = "MMVESTMDToolsLibrary.mdb"
        Else
            libraryName = "InchVESTMDToolsLibrary.mdb"
        End If

        strLibraryname = sLibDirectory & "\" & libraryName

        If Not isDatabaseFileExist(strLibraryname) Then
            If lengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swMM Then
                libraryName = "MMVESTMDToolsLibrary.accdb"
            Else
                libraryName = "InchVESTMDToolsLibrary.accdb"
            End If
            strLibraryname = sLibDirectory & "\" & libraryName
            If Not isDatabaseFileExist(strLibraryname) Then
                MsgBox("Library database does not exist.", MsgBoxStyle.OkOnly, "MDTools")
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function
    Private Sub txtLibraryPath_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtLibraryPath.TextChanged
        cmdApply.Enabled = True
    End Sub

    ''' <summary>
    ''' UpdateNetNameFeilds sets the construction box from PlugPort. The value set here from
    ''' IsConstructionPort comes after it and wins. A missing selection makes GetSelectedCavity
    ''' fail, and that failure is ignored.
    ''' </summary>
    Private Sub lstCavityName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstCavityName.SelectedIndexChanged
        UpdateNetNameFeilds()
        Dim oCavity As VESTManifold980.Cavity
        Dim oCavityArray() As VESTManifold980.Cavity
        Try
            oCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, lstCavityName.SelectedItem.ToString, oCavityArray)
            chkISConstruction.Checked = oCavity.IsConstructionPort
        Catch ex As Exception

        End Try

    End Sub

    Private Sub lstLibraryName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstLibraryName.SelectedIndexChanged

        ' The cavity list is rebuilt for the chosen library. An empty result makes LBound fail,
        ' which leaves the list empty.
        lstCavityName.Items.Clear()
        Dim varCavityList() As String
        cavityLibrary.PopulateCavityList(lstLibraryName.SelectedItem.ToString(), varCavityList)
        Dim Index1, Index2, i As Integer
        Try
            Index1 = LBound(varCavityList)
            Index2 = UBound(varCavityList)
            For i = Index1 To Index2
                Call lstCavityName.Items.Add(varCavityList(i))
            Next
        Catch ex As Exception
            Err.Clear()
        End Try
        ' No cavity is selected in the new list yet, so this refresh hides every port row and then
        ' stops when it reads the selection.
        UpdateNetNameFeilds()
    End Sub


    Private Sub optInches_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optInches.CheckedChanged
        ' eventSender is read late-bound as the option button, and only the button that turns on
        ' enables Apply.
        If eventSender.Checked Then cmdApply.Enabled = True
    End Sub

    Private Sub optMM_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optMM.CheckedChanged
        If eventSender.Checked Then cmdApply.Enabled = True
    End Sub

    Private Sub txtComponentID_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtComponentID.KeyPress
        Dim KeyAscii As Char = eventArgs.KeyChar
        ' A True result from IntFeild_onkeyPress marks the key as handled, so the character is not
        ' typed into the box.
        If IntFeild_onkeyPress(KeyAscii, txtComponentID) Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Closing raises FormClosed, which frees the library and clears the single instance.
    ''' </summary>
    Public Sub CancelInsertCavity()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds cavityStruct and cavityStructures from the library. The main cavity and each
    ''' sub-cavity get a new GUID, and each sub-cavity's FootPrintID is set to the main cavity's new
    ''' CavityID. The connection is opened here when needed and closed again once the data is read,
    ''' so every call reopens it.
    ''' </summary>
    Public Sub CollectCavDiameterData(ByVal cavName As String, ByVal LibName As String)
        If cavityStruct Is Nothing = False Then
            cavityStruct = Nothing
        End If
        If cavityStructures Is Nothing = False Then
            cavityStructures = Nothing
        End If
        Dim oCavity As VESTManifold980.Cavity
        Dim oCavityArray() As VESTManifold980.Cavity
        If cavityLibrary Is Nothing Then
            Try
                Dim LibraryPath As String = UnqualifyPath(layoutVariable.LibraryPath)
                If LibraryPath <> "" Then
                    txtLibraryPath.Text = LibraryPath
                Else
                    MsgBox("The Library path could not be found.", MsgBoxStyle.Information, "MDTools")
                    Exit Sub
                End If
                ' Here the unit string is "INCH" only for inch parts and "MM" for every other
                ' unit.
                cavityLibrary = New VESTDatabaseutility980.CavityLibrary(LibraryPath, CStr(IIf(lengthUnit = SolidWorks.Interop.swconst.swLengthUnit_e.swINCHES, "INCH", "MM")))
            Catch
                MsgBox("Invalid library path." & vbNewLine & "Please specify the correct library path.", MsgBoxStyle.Critical, "MDTools")
                Exit Sub
            End Try
        End If

        ' oCavityArray receives the sub-cavities. When it stays Nothing, the main cavity is kept
        ' and cavityStructures stays empty.
        oCavity = cavityLibrary.GetSelectedCavity(LibName, cavName, oCavityArray)
        cavityStruct = New VESTCavityStructure980.CCavityStructure
        CopyDataFromWELRITOCavity(oCavity, cavityStruct)
        cavityStruct.LibraryName = LibName
        cavityStructures = New VESTCavityStructure980.CCavityStructs
        Dim oCavityStruct As VESTCavityStructure980.CCavityStructure
        If oCavityArray Is Nothing Then
            If cavityLibrary Is Nothing = False Then
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            End If
            Exit Sub
        Else
            Dim Index1, Index2, i As Integer
            Index1 = LBound(oCavityArray)
            Index2 = UBound(oCavityArray)
            For i = Index1 To Index2
                oCavityStruct = New VESTCavityStructure980.CCavityStructure
                CopyDataFromWELRITOCavity(oCavityArray(i), oCavityStruct)
                oCavityStruct.LibraryName = LibName
                ' Each sub-cavity is tied to its footprint, as the schematic, copy and convert
                ' paths tie theirs.
                oCavityStruct.FootPrintID = cavityStruct.CavityID
                cavityStructures.Add(oCavityStruct)
                oCavityStruct = Nothing
            Next i
            If cavityLibrary Is Nothing = False Then
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies one library cavity into a structure field by field, giving it a fresh GUID on every
    ''' call, so two copies of the same library cavity never share an ID. Most values are copied
    ''' only when they are not Nothing; otherwise the structure keeps its own value.
    ''' </summary>
    Public Shared Sub CopyDataFromWELRITOCavity(ByVal welritoCavity As VESTManifold980.Cavity, ByRef CavityStruct As VESTCavityStructure980.CCavityStructure)
        Dim intIntterupt As Short
        CavityStruct.CavityID = GetGUID()
        CavityStruct.CavityName = welritoCavity.CavityName
        CavityStruct.CavityType = welritoCavity.CavityType
        CavityStruct.CavityIDMachining = "?"

        ' Step circles 0 to 12, thirteen in all, are copied by index.
        For intIntterupt = 0 To 12
            If welritoCavity.GetCircleAngle(intIntterupt) Is Nothing = False Then CavityStruct.SetCircleAngle(intIntterupt, welritoCavity.GetCircleAngle(intIntterupt))
            If welritoCavity.GetCircleDia(intIntterupt) Is Nothing = False Then CavityStruct.SetCircleDia(intIntterupt, welritoCavity.GetCircleDia(intIntterupt))
            If welritoCavity.GetCircleDepth(intIntterupt) Is Nothing = False Then CavityStruct.SetCircleDepth(intIntterupt, welritoCavity.GetCircleDepth(intIntterupt))
        Next

        CavityStruct.NumberOfSteps = welritoCavity.NumberOfSteps

        ' All ten O-ring groups share one handler. The first read that throws leaves that O-ring
        ' and every later one unchanged, while the rest of the copy carries on.
        Try
            CavityStruct.ORing1CavityDia = welritoCavity.ORing1CavityDia
            CavityStruct.ORing1Depth = welritoCavity.ORing1Depth
            CavityStruct.ORing1Width = welritoCavity.ORing1Width

            CavityStruct.ORing2CavityDia = welritoCavity.ORing2CavityDia
            CavityStruct.ORing2Depth = welritoCavity.ORing2Depth
            CavityStruct.ORing2Width = welritoCavity.ORing2Width

            CavityStruct.ORing3CavityDia = welritoCavity.ORing3CavityDia
            CavityStruct.ORing3Depth = welritoCavity.ORing3Depth
            CavityStruct.ORing3Width = welritoCavity.ORing3Width

            CavityStruct.ORing4CavityDia = welritoCavity.ORing4CavityDia
            CavityStruct.ORing4Depth = welritoCavity.ORing4Depth
            CavityStruct.ORing4Width = welritoCavity.ORing4Width

            CavityStruct.ORing5CavityDia = welritoCavity.ORing5CavityDia
            CavityStruct.ORing5Depth = welritoCavity.ORing5Depth
            CavityStruct.ORing5Width = welritoCavity.ORing5Width

            CavityStruct.ORing6CavityDia = welritoCavity.ORing6CavityDia
            CavityStruct.ORing6Depth = welritoCavity.ORing6Depth
            CavityStruct.ORing6Width = welritoCavity.ORing6Width

            CavityStruct.ORing7CavityDia = welritoCavity.ORing7CavityDia
            CavityStruct.ORing7Depth = welritoCavity.ORing7Depth
            CavityStruct.ORing7Width = welritoCavity.ORing7Width

            CavityStruct.ORing8CavityDia = welritoCavity.ORing8CavityDia
            CavityStruct.ORing8Depth = welritoCavity.ORing8Depth
            CavityStruct.ORing8Width = welritoCavity.ORing8Width

            CavityStruct.ORing9CavityDia = welritoCavity.ORing9CavityDia
            CavityStruct.ORing9Depth = welritoCavity.ORing9Depth
            CavityStruct.ORing9Width = welritoCavity.ORing9Width

            CavityStruct.ORing10CavityDia = welritoCavity.ORing10CavityDia
            CavityStruct.ORing10Depth = welritoCavity.ORing10Depth
            CavityStruct.ORing10Width = welritoCavity.ORing10Width
        Catch ex As Exception

        End Try
        CavityStruct.IsSunCavity = welritoCavity.IsSunCavity
        If welritoCavity.Step0Angle Is Nothing = False Then CavityStruct.Step0Angle = welritoCavity.Step0Angle
        If welritoCavity.Step0Depth Is Nothing = False Then CavityStruct.Step0Depth = welritoCavity.Step0Depth
        If welritoCavity.Step0Dia Is Nothing = False Then CavityStruct.Step0Dia = welritoCavity.Step0Dia

        If welritoCavity.LSDepth Is Nothing = False Then CavityStruct.LSDepth = welritoCavity.LSDepth
        ' Val turns the circle-number text into a number, so text that does not begin with digits
        ' gives 0.
        If welritoCavity.LSCircleNumber Is Nothing = False Then CavityStruct.LSCircleNumber = CType(Val(welritoCavity.LSCircleNumber), Short)
        CavityStruct.MaxLSDepth = CStr(welritoCavity.MaxLSDepth)
        ' Library thread set 1 goes to the unsuffixed fields, and thread set 2 goes to the fields
        ' ending in 1.
        If welritoCavity.ThreadCircle1 Is Nothing = False Then CavityStruct.ThreadCircle = welritoCavity.ThreadCircle1
        If welritoCavity.ThreadSize1 Is Nothing = False Then CavityStruct.ThreadSize = welritoCavity.ThreadSize1
        If welritoCavity.ThreadPitch1 Is Nothing = False Then CavityStruct.ThreadPitch = welritoCavity.ThreadPitch1
        If welritoCavity.ThreadClass1 Is Nothing = False Then CavityStruct.ThreadClass = welritoCavity.ThreadClass1

        If welritoCavity.ThreadCircle2 Is Nothing = False Then CavityStruct.ThreadCircle1 = welritoCavity.ThreadCircle2
        If welritoCavity.ThreadSize2 Is Nothing = False Then CavityStruct.ThreadSize1 = welritoCavity.ThreadSize2
        If welritoCavity.ThreadPitch2 Is Nothing = False Then CavityStruct.ThreadPitch1 = welritoCavity.ThreadPitch2
        If welritoCavity.ThreadClass2 Is Nothing = False Then CavityStruct.ThreadClass1 = welritoCavity.ThreadClass2


        CavityStruct.NumberofPorts = welritoCavity.NumberOfPorts

        ' Ports are numbered 1 to 6. A flow is copied only when it is above zero, so a zero or
        ' negative library flow leaves the structure's value unchanged.
        For intIntterupt = 1 To 6
            If welritoCavity.GetPortConnectingCavity(intIntterupt) Is Nothing = False Then CavityStruct.SetPortConnectingCavity(intIntterupt, welritoCavity.GetPortConnectingCavity(intIntterupt))
            If welritoCavity.GetPortDepth(intIntterupt) Is Nothing = False Then CavityStruct.SetPortDepth(intIntterupt, welritoCavity.GetPortDepth(intIntterupt))
            If welritoCavity.GetPortDia(intIntterupt) Is Nothing = False Then CavityStruct.SetPortDiameter(intIntterupt, welritoCavity.GetPortDia(intIntterupt))
            If welritoCavity.GetPortNetName(intIntterupt) Is Nothing = False Then CavityStruct.SetPortNetName(intIntterupt, welritoCavity.GetPortNetName(intIntterupt))
            If welritoCavity.GetPortFlow(intIntterupt) > 0 Then
                CavityStruct.SetPortFlow(intIntterupt, welritoCavity.GetPortFlow(intIntterupt))
            End If
            If welritoCavity.GetPortConnectionType(intIntterupt) Is Nothing = False Then CavityStruct.SetPortType(intIntterupt, welritoCavity.GetPortConnectionType(intIntterupt))

        Next

        If welritoCavity.PlugHeadHeight Is Nothing = False Then CavityStruct.PlugHeadHeight = welritoCavity.PlugHeadHeight
        If welritoCavity.InsertionDepth Is Nothing = False Then CavityStruct.InsertionDepth = welritoCavity.InsertionDepth
        If welritoCavity.MaxPressure Is Nothing = False Then CavityStruct.MaxPressure = welritoCavity.MaxPressure

        ' Machining operations use indexes 1 to 7.
        For intIntterupt = 1 To 7
            If welritoCavity.GetMachineDepth(intIntterupt) Is Nothing = False Then CavityStruct.SetMachineDepth(intIntterupt, welritoCavity.GetMachineDepth(intIntterupt))
            If welritoCavity.GetMachineDia(intIntterupt) Is Nothing = False Then CavityStruct.SetMachineDia(intIntterupt, welritoCavity.GetMachineDia(intIntterupt))
            If welritoCavity.GetMachineOperation(intIntterupt) Is Nothing = False Then CavityStruct.SetMachineOperation(intIntterupt, welritoCavity.GetMachineOperation(intIntterupt))
            If welritoCavity.GetMachineTool(intIntterupt) Is Nothing = False Then CavityStruct.SetMachineTool(intIntterupt, welritoCavity.GetMachineTool(intIntterupt))
        Next

        If welritoCavity.FootPrintOEMName Is Nothing = False Then CavityStruct.FootPrintOEMName = welritoCavity.FootPrintOEMName
        CavityStruct.IsFootPrint = welritoCavity.IsFootPrint
        If welritoCavity.PlugPort Is Nothing = False Then CavityStruct.PlugPort = welritoCavity.PlugPort
        If welritoCavity.CavityXDim Is Nothing = False Then CavityStruct.CavityXDim = welritoCavity.CavityXDim
        If welritoCavity.CavityYDim Is Nothing = False Then CavityStruct.CavityYDim = welritoCavity.CavityYDim
        If welritoCavity.EnvelopDimensions Is Nothing = False Then CavityStruct.EnvelopDimensions = welritoCavity.EnvelopDimensions
        If welritoCavity.PortApplicationName Is Nothing = False Then CavityStruct.PortApplicationName = welritoCavity.PortApplicationName
        If welritoCavity.MaxCircle12Dia Is Nothing = False Then CavityStruct.MaxCircle12Dia = welritoCavity.MaxCircle12Dia
        CavityStruct.IsDimensionedFromThisCav = welritoCavity.IsDimensionedFromThisCav
        ' Comments are carried in Free7. Below, the assembly envelope goes into Free9, which is
        ' written only when the value is non-empty.
        CavityStruct.Free7 = welritoCavity.Comments
        CavityStruct.PreferredFaces = CType(welritoCavity.FacePreference, Integer)
        If welritoCavity.AssemblyEnvelopDimensions <> "" Then
            CavityStruct.Free9 = welritoCavity.AssemblyEnvelopDimensions
        End If

    End Sub

    ''' <summary>
    ''' Maps a row index from 0 to 7 to the designer's label; any other index returns Nothing.
    ''' </summary>
    Public Function lblPort(ByVal index As Short) As System.Windows.Forms.Label
        Select Case index
            Case 0
                lblPort = _lblPort_0
            Case 1
                lblPort = _lblPort_1
            Case 2
                lblPort = _lblPort_2
            Case 3
                lblPort = _lblPort_3
            Case 4
                lblPort = _lblPort_4
            Case 5
                lblPort = _lblPort_5
            Case 6
                lblPort = _lblPort_6
            Case 7
                lblPort = _lblPort_7
        End Select
    End Function
    ''' <summary>
    ''' Maps a row index from 0 to 7 to the designer's net-name box; any other index returns
    ''' Nothing.
    ''' </summary>
    Public Function txtNetName(ByVal index As Short) As System.Windows.Forms.TextBox
        Select Case index
            Case 0
                txtNetName = _txtNetName_0
            Case 1
                txtNetName = _txtNetName_1
            Case 2
                txtNetName = _txtNetName_2
            Case 3
                txtNetName = _txtNetName_3
            Case 4
                txtNetName = _txtNetName_4
            Case 5
                txtNetName = _txtNetName_5
            Case 6
                txtNetName = _txtNetName_6
            Case 7
                txtNetName = _txtNetName_7
        End Select
    End Function
    ''' <summary>
    ''' Rebuilds the eight port rows for the selected cavity. Every row is first reset and hidden.
    ''' Rows are then shown for the main cavity's ports, followed by one row for each port-like
    ''' sub-cavity. A failure after the reset stops the rebuild where it is and leaves the remaining
    ''' rows hidden.
    ''' </summary>
    Public Sub UpdateNetNameFeilds()
        Dim intPortCount As Short
        Dim intBasicCount As Short
        Dim strPortCavityType As String
        Dim strPortApplication As String
        Dim oCavity As VESTManifold980.Cavity
        Dim oCavityArray() As VESTManifold980.Cavity
        Dim isFootprint As Boolean
        Try
            LabelNet.Visible = False
            For intBasicCount = 0 To 7
                lblPort(intBasicCount).Enabled = True
                lblPort(intBasicCount).Visible = False
                lblPort(intBasicCount).Text = "Port " & (intBasicCount + 1)
                txtNetName(intBasicCount).Enabled = True
                txtNetName(intBasicCount).Visible = False
                txtNetName(intBasicCount).BackColor = System.Drawing.ColorTranslator.FromOle(ColorConstants.vbButtonFace)
                txtNetName(intBasicCount).Text = ""
            Next

            intBasicCount = 0
            '' If the Cavitytype is BH or LP disnable all the Net Feilds.
            oCavity = cavityLibrary.GetSelectedCavity(lstLibraryName.SelectedItem.ToString, lstCavityName.SelectedItem.ToString, oCavityArray)
            strPortCavityType = oCavity.CavityType
            ' A missing PlugPort clears the construction box; otherwise its value is converted to
            ' Boolean.
            If oCavity.PlugPort Is Nothing Then
                chkISConstruction.Checked = False
            Else
                chkISConstruction.Checked = CType(oCavity.PlugPort, Boolean)
            End If
            isFootprint = oCavity.IsFootPrint
            ' BH and LP cavities take no net names, so every row is disabled and hidden and the
            ' sub-cavities are not examined.
            If UCaseN(strPortCavityType) = "BH" Or UCaseN(strPortCavityType) = "LP" Then
                LabelNet.Visible = False
                For intBasicCount = 0 To 7
                    lblPort(intBasicCount).Enabled = False
                    lblPort(intBasicCount).Visible = False
                    lblPort(intBasicCount).Text = "Port " & (intBasicCount + 1)
                    txtNetName(intBasicCount).Enabled = False
                    txtNetName(intBasicCount).Visible = False
                    txtNetName(intBasicCount).BackColor = System.Drawing.ColorTranslator.FromOle(ColorConstants.vbButtonFace)
                    txtNetName(intBasicCount).Text = ""
                Next
                Exit Sub
            Else
                LabelNet.Visible = True
                intPortCount = oCavity.NumberOfPorts
                ' Footprint labels use the port application name, or "DH" when none is set.
                If oCavity.PortApplicationName Is Nothing = True Then
                    strPortApplication = "DH"
                Else
                    strPortApplication = oCavity.PortApplicationName
                End If
                ' A CV cavity shows one row per port. For example, three ports give rows 0 to 2,
                ' and for a footprint they are labelled with the application name followed by -1
                ' to -3. Every other type shows only row 0.
                If UCaseN(strPortCavityType) = "CV" Then
                    For intBasicCount = 0 To intPortCount - 1
                        lblPort(intBasicCount).Visible = True
                        txtNetName(intBasicCount).Visible = True
                        txtNetName(intBasicCount).BackColor = System.Drawing.SystemColors.Window
                        If isFootprint Then
                            lblPort(intBasicCount).Text = strPortApplication & "-" & (intBasicCount + 1)
                            lblPort(intBasicCount).Tag = strPortApplication
                        End If
                    Next
                Else
                    lblPort(0).Visible = True
                    txtNetName(0).Visible = True
                    txtNetName(0).BackColor = System.Drawing.SystemColors.Window
                    If isFootprint Then
                        ' intBasicCount is 0 here, so this labels row 0; a row that is not a
                        ' footprint gets the tag "1".
                        lblPort(intBasicCount).Text = strPortApplication
                        lblPort(intBasicCount).Tag = strPortApplication
                    Else
                        lblPort(intBasicCount).Tag = CStr(1)
                    End If
                End If
            End If
            ' Rows for sub-cavities begin after this point; for a main cavity that is not CV they
            ' start at row 1.
            intBasicCount = intBasicCount + 1
            If oCavityArray Is Nothing = False Then
                Dim Index1, Index2, i As Integer
                Index1 = LBound(oCavityArray)
                Index2 = UBound(oCavityArray)

                For i = Index1 To Index2
                    strPortCavityType = oCavityArray(i).CavityType
                    ' Only CV, PORT and DH sub-cavities take a row, one each, and none past row 7.
                    ' For example, a non-CV main cavity with two PORT sub-cavities shows rows 0 to
                    ' 2.
                    If UCaseN(strPortCavityType) = "CV" Or UCaseN(strPortCavityType) = "PORT" Or UCaseN(strPortCavityType) = "DH" Then
                        intPortCount = 1
                        If oCavityArray(i).PortApplicationName Is Nothing = True Then
                            strPortApplication = "DH"
                        Else
                            strPortApplication = oCavityArray(i).PortApplicationName
                        End If
                        For intPortCount = 0 To 0
                            If intBasicCount < 8 Then
                                lblPort(intBasicCount).Visible = True
                                txtNetName(intBasicCount).Visible = True
                                txtNetName(intBasicCount).BackColor = System.Drawing.SystemColors.Window
                                If isFootprint Then
                                    lblPort(intBasicCount).Text = strPortApplication
                                    lblPort(intBasicCount).Tag = strPortApplication
                                End If
                                intBasicCount = intBasicCount + 1
                            End If
                        Next intPortCount
                    End If
                Next i
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each net-name box passes itself to SelectText when it gets focus.
    ''' </summary>
    Private Sub _txtNetName_0_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_0.Enter
        SelectText(_txtNetName_0)
    End Sub

    Private Sub _txtNetName_1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_1.Enter
        SelectText(_txtNetName_1)
    End Sub

    Private Sub _txtNetName_2_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_2.Enter
        SelectText(_txtNetName_2)
    End Sub

    Private Sub _txtNetName_3_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_3.Enter
        SelectText(_txtNetName_3)
    End Sub

    Private Sub _txtNetName_4_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_4.Enter
        SelectText(_txtNetName_4)
    End Sub

    Private Sub _txtNetName_5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_5.Enter
        SelectText(_txtNetName_5)
    End Sub

    Private Sub _txtNetName_6_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_6.Enter
        SelectText(_txtNetName_6)
    End Sub

    Private Sub _txtNetName_7_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _txtNetName_7.Enter
        SelectText(_txtNetName_7)
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Builds the cavity structures for one schematic cavity and opens the location form for it.
    ''' objCavity(0) is the main cavity and later entries are its sub-cavities. Net names, flows and
    ''' connection types are then matched from the schematic entries onto the main cavity and onto
    ''' the sub-cavity structures by port application name, ignoring case.
    ''' </summary>
    Public Sub InsertCavityforSchmInt(ByVal CavityName As String, ByVal LibraryName As String, ByVal objCavity() As VESTManifold980.Cavity, ByRef success As Boolean, ByVal UseLibraryData As Boolean, Optional ByVal EmbossText As VESTManifold980.EmbossText = Nothing, Optional ByVal FlushXDrill As Boolean = False)
        If UseLibraryData Then
            ' With library data, the geometry comes from the library, but the main ID and
            ' footprint ID are replaced by the schematic's ID, and every sub-cavity is linked to
            ' that ID.
            CollectCavDiameterData(CavityName, LibraryName)
            cavityStruct.CavityID = objCavity(0).CavityID
            cavityStruct.FootPrintID = objCavity(0).CavityID
            For i As Integer = 1 To cavityStructures.Count
                cavityStructures(i).FootPrintID = cavityStruct.FootPrintID
            Next
        Else
            ' Without library data, each schematic entry is copied directly, and the sub-cavities
            ' are linked to the main cavity's newly generated ID.
            cavityStruct = New VESTCavityStructure980.CCavityStructure
            CopyDataFromWELRITOCavity(objCavity(0), cavityStruct)
            cavityStruct.LibraryName = objCavity(0).LibraryName
            cavityStruct.FootPrintID = cavityStruct.CavityID

            cavityStructures = New VESTCavityStructure980.CCavityStructs
            Dim oCavityStruct As VESTCavityStructure980.CCavityStructure
            ' Only entries after index 0 become sub-cavities, so a one-element array leaves
            ' cavityStructures empty.
            If UBound(objCavity) > 0 Then
                For i As Integer = 1 To UBound(objCavity)
                    oCavityStruct = New VESTCavityStructure980.CCavityStructure
                    CopyDataFromWELRITOCavity(objCavity(i), oCavityStruct)
                    oCavityStruct.LibraryName = objCavity(i).LibraryName
                    oCavityStruct.FootPrintID = cavityStruct.FootPrintID
                    cavityStructures.Add(oCavityStruct)
                    oCavityStruct = Nothing
                Next i
            End If
        End If

        ' Free6 carries the construction flag: "1" for a construction port and "0" for a manifold
        ' port. cmdOK_Click sets it from the check box instead.
        If objCavity(0).IsConstructionPort Then 'Adding construction port data
            cavityStruct.Free6 = "1"


            ' For a flush cross drill on a PORT cavity, circle 0 is made at least as deep as the
            ' plug head. A head height of 5 over a depth of 3 sets the depth to 5.
            If (FlushXDrill) Then
                If cavityStruct.CavityType.ToLowerInvariant = ("Port").ToLowerInvariant Then
                    If MOrificePlug.evaluateCircleDia(cavityStruct.PlugHeadHeight) > MOrificePlug.evaluateCircleDia(cavityStruct.Circle0Depth) Then
                        cavityStruct.Circle0Depth = CStr(MOrificePlug.evaluateCircleDia(cavityStruct.PlugHeadHeight))
                    End If
                End If
            End If
           
        Else 'Adding manifold port data
            cavityStruct.Free6 = "0"
        End If
        ' This overwrites Free9 from the schematic even when the value is empty, unlike the
        ' non-empty check in CopyDataFromWELRITOCavity.
        cavityStruct.Free9 = objCavity(0).AssemblyEnvelopDimensions


        cavityStruct.PreferredFaces = CType(objCavity(0).FacePreference, Integer)

        ' If reading ComponentID throws, the earlier value is kept; a match below may still
        ' replace it.
        Try
            cavityStruct.ComponentID = objCavity(0).ComponentID
        Catch ex As Exception

        End Try

        Dim foundSamePortAppName As Boolean
        Dim foundTypeAOrBOrC As Boolean
        Dim foundTypeT As Boolean
        Dim colChamber As Collection

        ' foundTypeT is set when any schematic entry is named TA or TB. It turns off the
        ' contains-matching for sub-cavities below.
        For i As Integer = 0 To UBound(objCavity)
            If UCaseN(objCavity(i).PortApplicationName) = ("TA").ToUpperInvariant Or UCaseN(objCavity(i).PortApplicationName) = ("TB").ToUpperInvariant Then
                foundTypeT = True
                Exit For
            End If
        Next
        ' foundTypeAOrBOrC is set when any entry is named A, B or C, which lets unmatched entries
        ' be gathered as chambers.
        For i As Integer = 0 To UBound(objCavity)
            If UCaseN(objCavity(i).PortApplicationName) = ("A").ToUpperInvariant Or UCaseN(objCavity(i).PortApplicationName) = ("B").ToUpperInvariant Or UCaseN(objCavity(i).PortApplicationName) = ("C").ToUpperInvariant Then
                foundTypeAOrBOrC = True
                Exit For
            End If
        Next
        
        ' The main cavity takes nets, positive flows, connection types and the component ID from
        ' the first schematic entry with the same application name.
        For port_i As Integer = 0 To UBound(objCavity)
            If UCaseN(cavityStruct.PortApplicationName) = UCaseN(objCavity(port_i).PortApplicationName) Then
                foundSamePortAppName = True
                cavityStruct.Port1NetName = objCavity(port_i).Port1NetName
                cavityStruct.Port2NetName = objCavity(port_i).Port2NetName
                cavityStruct.Port3NetName = objCavity(port_i).Port3NetName
                cavityStruct.Port4NetName = objCavity(port_i).Port4NetName
                cavityStruct.Port5NetName = objCavity(port_i).Port5NetName
                cavityStruct.Port6NetName = objCavity(port_i).Port6NetName
                Try
                    For index As Integer = 1 To 6
                        If objCavity(port_i).GetPortFlow(index) > 0 Then cavityStruct.SetPortFlow(CShort(index), objCavity(port_i).GetPortFlow(index))
                        If objCavity(port_i).GetPortConnectionType(index) Is Nothing = False Then cavityStruct.SetPortType(CShort(index), objCavity(port_i).GetPortConnectionType(index))
                    Next
                Catch ex As Exception

                End Try
                cavityStruct.ComponentID = objCavity(port_i).ComponentID
                Exit For
            End If
        Next
        If foundSamePortAppName = False Then

            ' With no exact match, the first entry whose name contains the main cavity's name is
            ' used. For example, a main name "T" matches a schematic entry "TA".
            For port_i As Integer = 0 To UBound(objCavity)
                If UCaseN(objCavity(port_i).PortApplicationName).Contains(UCaseN(cavityStruct.PortApplicationName)) Then
                    cavityStruct.Port1NetName = objCavity(port_i).Port1NetName
                    cavityStruct.Port2NetName = objCavity(port_i).Port2NetName
                    cavityStruct.Port3NetName = objCavity(port_i).Port3NetName
                    cavityStruct.Port4NetName = objCavity(port_i).Port4NetName
                    cavityStruct.Port5NetName = objCavity(port_i).Port5NetName
                    cavityStruct.Port6NetName = objCavity(port_i).Port6NetName
                    Try
                        For index As Integer = 1 To 6
                            If objCavity(port_i).GetPortFlow(index) > 0 Then cavityStruct.SetPortFlow(CShort(index), objCavity(port_i).GetPortFlow(index))
                            If objCavity(port_i).GetPortConnectionType(index) Is Nothing = False Then cavityStruct.SetPortType(CShort(index), objCavity(port_i).GetPortConnectionType(index))
                        Next
                    Catch ex As Exception

                    End Try
                    cavityStruct.ComponentID = objCavity(port_i).ComponentID
                    Exit For
                End If
            Next
        End If
        ' intindex counts schematic entries of type DH, PORT or CV, and intSingleNetCavity keeps
        ' the index of the last such entry.
        Dim intindex As Integer = 0

        Dim intSingleNetCavity As Integer
        If cavityStructures Is Nothing = False Then
            For i As Integer = 0 To UBound(objCavity)
                ' Entries of other types are neither counted nor matched to sub-cavities.
                If objCavity(i).CavityType.ToLowerInvariant = ("dh").ToLowerInvariant Or objCavity(i).CavityType.ToLowerInvariant = ("port").ToLowerInvariant Or objCavity(i).CavityType.ToLowerInvariant = ("cv").ToLowerInvariant Then
                    intindex = intindex + 1
                    intSingleNetCavity = i
                Else
                    Continue For
                End If
                foundSamePortAppName = False
                ' First try: a sub-cavity whose application name equals the entry's name.
                For j As Integer = 1 To cavityStructures.Count
                    If UCaseN(cavityStructures(j).PortApplicationName) = UCaseN(objCavity(i).PortApplicationName) Then
                        foundSamePortAppName = True
                        cavityStructures(j).Port1NetName = objCavity(i).Port1NetName
                        cavityStructures(j).Port2NetName = objCavity(i).Port2NetName
                        cavityStructures(j).Port3NetName = objCavity(i).Port3NetName
                        cavityStructures(j).Port4NetName = objCavity(i).Port4NetName
                        cavityStructures(j).Port5NetName = objCavity(i).Port5NetName
                        cavityStructures(j).Port6NetName = objCavity(i).Port6NetName
                        Try
                            For index As Integer = 1 To 6
                                If objCavity(i).GetPortFlow(index) > 0 Then cavityStructures(j).SetPortFlow(CShort(index), objCavity(i).GetPortFlow(index))
                                If objCavity(i).GetPortConnectionType(index) Is Nothing = False Then cavityStructures(j).SetPortType(CShort(index), objCavity(i).GetPortConnectionType(index))
                            Next

                        Catch ex As Exception

                        End Try
                        Exit For
                    End If
                Next

                ' Second try, made only when no entry is TA or TB: a sub-cavity whose name is
                ' contained in the entry's name. For example, an entry "PA" can feed a sub-cavity
                ' "P".
                If Not foundSamePortAppName Then
                    If Not foundTypeT Then
                        For j As Integer = 1 To cavityStructures.Count
                            If UCaseN(objCavity(i).PortApplicationName).Contains(UCaseN(cavityStructures(j).PortApplicationName)) Then
                                foundSamePortAppName = True
                                cavityStructures(j).Port1NetName = objCavity(i).Port1NetName
                                cavityStructures(j).Port2NetName = objCavity(i).Port2NetName
                                cavityStructures(j).Port3NetName = objCavity(i).Port3NetName
                                cavityStructures(j).Port4NetName = objCavity(i).Port4NetName
                                cavityStructures(j).Port5NetName = objCavity(i).Port5NetName
                                cavityStructures(j).Port6NetName = objCavity(i).Port6NetName
                                Try
                                    For index As Integer = 1 To 6
                                        If objCavity(i).GetPortFlow(index) > 0 Then cavityStructures(j).SetPortFlow(CShort(index), objCavity(i).GetPortFlow(index))
                                        If objCavity(i).GetPortConnectionType(index) Is Nothing = False Then cavityStructures(j).SetPortType(CShort(index), objCavity(i).GetPortConnectionType(index))
                                    Next

                                Catch ex As Exception

                                End Try
                                Exit For
                            End If
                        Next
                    End If
                End If

                ' Third try: an entry named T feeds a sub-cavity named TA.
                If Not foundSamePortAppName Then
                    For j As Integer = 1 To cavityStructures.Count
                        If UCaseN(objCavity(i).PortApplicationName) = ("T").ToUpperInvariant And cavityStructures(j).PortApplicationName.ToUpperInvariant = ("TA").ToUpperInvariant Then
                            foundSamePortAppName = True
                            cavityStructures(j).Port1NetName = objCavity(i).Port1NetName
                            cavityStructures(j).Port2NetName = objCavity(i).Port2NetName
                            cavityStructures(j).Port3NetName = objCavity(i).Port3NetName
                            cavityStructures(j).Port4NetName = objCavity(i).Port4NetName
                            cavityStructures(j).Port5NetName = objCavity(i).Port5NetName
                            cavityStructures(j).Port6NetName = objCavity(i).Port6NetName
                            Try
                                For index As Integer = 1 To 6
                                    If objCavity(i).GetPortFlow(index) > 0 Then cavityStructures(j).SetPortFlow(CShort(index), objCavity(i).GetPortFlow(index))
                                    If objCavity(i).GetPortConnectionType(index) Is Nothing = False Then cavityStructures(j).SetPortType(CShort(index), objCavity(i).GetPortConnectionType(index))
                                Next

                            Catch ex As Exception

                            End Try
                            Exit For
                        End If
                    Next

                End If

                ' Entries still unmatched are remembered as chambers, but only when some entry is
                ' A, B or C.
                If foundSamePortAppName = False Then
                    If foundTypeAOrBOrC Then
                        If colChamber Is Nothing Then colChamber = New Collection
                        colChamber.Add(i)

                    End If
                End If
            Next
        End If

        Dim intCC As Short = 0
        ' Chamber nets are used only for a footprint main cavity, and only when exactly one CV
        ' exists among the main cavity and its sub-cavities.
        If foundTypeAOrBOrC And colChamber Is Nothing = False And cavityStruct.IsFootPrint Then
            If cavityStruct.CavityType.ToUpperInvariant = ("CV").ToUpperInvariant Then
                intCC = intCC + 1
            End If
            For j As Integer = 1 To cavityStructures.Count
                If cavityStructures(j).CavityType = "CV".ToUpperInvariant Then
                    intCC = intCC + 1
                End If
            Next
            If intCC = 1 Then

                If colChamber.Count > 0 Then
                    ' Each unmatched A, B or C entry gives its port 1 net to the main cavity's
                    ' port 1, 2 or 3. For example, an unmatched B sets Port2NetName.
                    For Each index As Short In colChamber
                        If UCaseN(objCavity(index).PortApplicationName) = ("A").ToUpperInvariant Then
                            cavityStruct.Port1NetName = objCavity(index).Port1NetName
                        ElseIf UCaseN(objCavity(index).PortApplicationName) = ("B").ToUpperInvariant Then
                            cavityStruct.Port2NetName = objCavity(index).Port1NetName
                        ElseIf UCaseN(objCavity(index).PortApplicationName) = ("C").ToUpperInvariant Then
                            cavityStruct.Port3NetName = objCavity(index).Port1NetName
                        End If
                    Next
                End If
            End If

        End If
        ' When exactly one DH, PORT or CV entry exists, its nets, flows and types overwrite
        ' whatever the matching above gave the main cavity, even when that entry is index 0
        ' itself.
        If intindex = 1 Then

            cavityStruct.Port1NetName = objCavity(intSingleNetCavity).Port1NetName
            cavityStruct.Port2NetName = objCavity(intSingleNetCavity).Port2NetName
            cavityStruct.Port3NetName = objCavity(intSingleNetCavity).Port3NetName
            cavityStruct.Port4NetName = objCavity(intSingleNetCavity).Port4NetName
            cavityStruct.Port5NetName = objCavity(intSingleNetCavity).Port5NetName
            cavityStruct.Port6NetName = objCavity(intSingleNetCavity).Port6NetName
            Try
                For index As Integer = 1 To 6
                    If objCavity(intSingleNetCavity).GetPortFlow(index) > 0 Then cavityStruct.SetPortFlow(CShort(index), objCavity(intSingleNetCavity).GetPortFlow(index))
                    If objCavity(intSingleNetCavity).GetPortConnectionType(index) Is Nothing = False Then cavityStruct.SetPortType(CShort(index), objCavity(intSingleNetCavity).GetPortConnectionType(index))
                Next

            Catch ex As Exception

            End Try
        End If
        Try
            ' Kept in the field for InsertSelectedCavity.
            oEmbossText = EmbossText
        Catch ex As Exception

        End Try
        Try
            ' A two-port orifice covers the steps from the start step to NumberOfSteps. With 6
            ' steps and a start index of 3, StepsCount is 3. The new Orifice element is appended
            ' to any OrificeData already held in AddedOrificeData.
            If cavityStruct.NumberofPorts = 2 And objCavity(0).IsOrifice Then

                Dim strOrificeInsertedData As String = cavityStruct.AddedOrificeData
                Dim startstepindex As Short   'Orifice start step index always starts with  port 2 step index 
                Dim StepsCount As Short
                Dim PortsCount As Short = 2
                startstepindex = GetStartStepIndexOfOrifice(cavityStruct)
                StepsCount = CType((cavityStruct.NumberOfSteps - startstepindex), Short)
                AddOrificeDataInCavity(strOrificeInsertedData, CavityName, startstepindex, StepsCount, PortsCount, True)
                cavityStruct.AddedOrificeData = strOrificeInsertedData

            End If


        Catch ex As Exception

        End Try
       
        ' The location form is requested through its GetInstance and is given the shared resource
        ' manager, both structures and this form.
        frmSpecifyLocation.SetResourceManager(resManager)
        Dim oSpecifyLocFace As frmSpecifyLocation = frmSpecifyLocation.GetInstance(swApp, partDoc, lengthUnit, cavityStruct, cavityStructures, Nothing, Nothing, Me)
        ' When GetInstance gives Nothing, no location form opens and nothing is inserted from this
        ' call; success tells the caller whether the cavity went to the location form.
        If oSpecifyLocFace IsNot Nothing Then
            success = True
            oSpecifyLocFace.cavity = objCavity(0)
            oSpecifyLocFace.showForm(Nothing)
            oSpecifyLocFace.SelectFace("InsertfromSchematic")
            oSpecifyLocFace = Nothing
        End If


    End Sub
    ''' <summary>
    ''' Checking the box proposes a component ID made from the default prefix and the index after
    ''' the layout's last one, stepping the index past every number a feature name already uses. For
    ''' example, with a last index of 4 and the prefix followed by 5 and by 6 both taken, it
    ''' proposes 7. Unchecking clears the ID.
    ''' </summary>
    Private Sub chkISConstruction_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkISConstruction.CheckStateChanged
        If chkISConstruction.Checked = True Then
            XDrillIndex = CInt(layoutVariable.LastXDrillIndex) + 1
            Dim XDrllID As String = layoutVariable.XDrillDefaultID
            Dim CompIDArr() As String = partDoc.FeatureManager.FeatureStatistics.FeatureNames
            While (CheckDuplicateCompID(CompIDArr, XDrllID & CStr(XDrillIndex)))
                XDrillIndex = XDrillIndex + 1
            End While
            Me.txtComponentID.Text = XDrllID & CStr(XDrillIndex)
        Else
            Me.txtComponentID.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' With no library open there is nothing to insert, so the dialog just closes.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If cavityLibrary Is Nothing Then
            Me.Close()
            Exit Sub
        End If

        If Trim(txtLibraryPath.Text) = "" Then
            MsgBox("Please select the Library Path.", MsgBoxStyle.Information, "MDTools")
            txtLibraryPath.Focus()
            Exit Sub
        End If

        If Trim(txtComponentID.Text) = "" Then
            MsgBox("Please enter the Component ID.", MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        If (lstCavityName.SelectedItems.Count < 1 Or lstLibraryName.SelectedItems.Count < 1) Then
            MsgBox("No Cavity selected. Please select a cavity to insert.", MsgBoxStyle.Information, "MDTools")
            Exit Sub
        End If

        ' Duplicate IDs are checked against the session before anything is collected.
        If CheckDuplicateCompID(swApp, txtComponentID.Text) Then
            MsgBox("Cavity ID already exists. Please enter a different Cavity ID.", MsgBoxStyle.Information, "MDTools")
            txtComponentID.Focus()
            Exit Sub
        End If

        ' The dialog is hidden, not closed, and InsertSelectedCavity shows it again in
        ' multiple-insert mode.
        Me.Visible = False
        Dim oSpecifyLocFace As frmSpecifyLocation
        Dim sLibName As String
        sLibName = Trim(lstLibraryName.Text())
        layoutVariable.SetActiveLibraryName(sLibName, swApp)

        ' Collecting closes the library connection again at the end.
        Call CollectCavDiameterData(lstCavityName.SelectedItem.ToString, lstLibraryName.SelectedItem.ToString)
        ' The typed component ID replaces the one copied from the library.
        cavityStruct.ComponentID = Trim(txtComponentID.Text)

        If chkISConstruction.Checked Then
            cavityStruct.Free6 = "1"

        Else
            cavityStruct.Free6 = "0"
        End If

        Try
            ' A PORT cavity takes row 0's text as its port 1 net. Other types give one net only,
            ' to the first port whose diameter evaluates to 0, taken from that port's row; for
            ' example, port 3 takes row 2.
            If UCaseN(cavityStruct.CavityType.Trim) = "PORT" Then
                cavityStruct.SetPortNetName(CShort(1), txtNetName(0).Text)
            Else
                For intport As Integer = 1 To cavityStruct.NumberofPorts
                    If MOrificePlug.evaluateCircleDia(cavityStruct.GetPortDiameter(CShort(intport))) = 0 Then
                        cavityStruct.SetPortNetName(CType(intport, Short), txtNetName(CShort((intport - 1))).Text)
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception

        End Try

		' The location form is created directly here with a new resource manager, not through
		' GetInstance as in the schematic path.
		resManager = New ResManager
		frmSpecifyLocation.SetResourceManager(resManager)
		oSpecifyLocFace = New frmSpecifyLocation(swApp, partDoc, lengthUnit, cavityStruct, cavityStructures, Nothing, Nothing, Me)
		oSpecifyLocFace.showForm(Nothing)


		oSpecifyLocFace.SelectFace("Insert Cavity")
		oSpecifyLocFace = Nothing
    End Sub

    ''' <summary>
    ''' Builds the cavity into the part from cavityStruct and cavityStructures, which cmdOK_Click or
    ''' InsertCavityforSchmInt must have filled, and from oFaceToInsert and oPointToInsert. It first
    ''' sets newCavityDepth, newCavityDia and newCavityNetname.
    ''' </summary>
    Public Sub InsertSelectedCavity(Optional ByVal isSchematic As Boolean = False)
        Dim oImportCavity As CavityByRevolution = New CavityByRevolution(swApp, partDoc, lengthUnit)
        newCavityDepth = CDbl(cavityStruct.GetDrillDepth())
        newCavityDia = cavityStruct.GetDrillDia()
        ' For types other than PORT and DH, the net name comes from the first port with zero
        ' diameter and a depth that is non-zero after rounding to two decimals.
        If UCaseN(cavityStruct.CavityType) <> "PORT" And UCaseN(cavityStruct.CavityType) <> "DH" Then
            Dim portCount As Integer = cavityStruct.NumberofPorts
            For i As Integer = 1 To portCount
                If MOrificePlug.evaluateCircleDia(cavityStruct.GetPortDiameter(CShort(i))) = 0 And Math.Round(MOrificePlug.evaluateCircleDia(cavityStruct.GetPortDepth(CShort(i))), 2) <> 0 Then
                    newCavityNetname = cavityStruct.GetPortNetName(CShort(i))
                    Exit For
                End If
            Next
        Else
            If Not (UCaseN(cavityStruct.CavityType) = "BH") Then
                newCavityNetname = cavityStruct.GetPortNetName(CShort(1))
            End If
        End If

        Dim cavitystructs() As VESTCavityStructure980.CCavityStructure
        Try

            If isSchematic Then
                txtComponentID.Text = cavityStruct.ComponentID
                If IsVirtualCavity Then

                    ' Browser updates are held back while the virtual footprint and its extras are
                    ' built, then released and refreshed once at the end.
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = True
                    End If
                    ' A footprint becomes its own footprint. Each sub-cavity is copied into the
                    ' array with its port data adjusted by changePortInformation and linked to
                    ' that ID.
                    If cavityStruct.IsFootPrint Then cavityStruct.FootPrintID = cavityStruct.CavityID
                    If cavityStructures Is Nothing = False And cavityStruct.IsFootPrint Then
                        Dim intTotalCount As Integer = cavityStructures.Count
                        For i As Integer = 1 To intTotalCount
                            Dim objCavityStrutc As New VESTCavityStructure980.CCavityStructure
                            objCavityStrutc = cavityStructures(i)
                            ' The array grows by one per sub-cavity, so item i of the collection
                            ' lands at index i - 1.
                            ReDim Preserve cavitystructs(i - 1)
                            changePortInformation(objCavityStrutc)
                            objCavityStrutc.FootPrintID = cavityStruct.FootPrintID
                            cavitystructs(i - 1) = objCavityStrutc
                        Next
                    End If
					changePortInformation(cavityStruct)
                    ' The sub-cavity array stays Nothing when the cavity is not a footprint or has
                    ' no sub-cavities.
                    Dim virtualCavity As VESTVirtualFeature980.VirtualFootprint = New VESTVirtualFeature980.VirtualFootprint(swApp, partDoc, lengthUnit, cavityStruct, cavitystructs)
                    If virtualCavity IsNot Nothing Then
                        virtualCavity.ComponetID = cavityStruct.ComponentID
                        Call virtualCavity.InsertCavity(oFaceToInsert, oPointToInsert, FootPrintRotation)
                    End If
                    virtualCavity = Nothing
                    ' The outline, stamping, O-ring and undercut steps each have their own
                    ' handler, so a failure in one does not stop the others or the browser
                    ' refresh.
                    Try
                        '' Insert Outline
                        Call oImportCavity.CreateVirtualComponentOutline(cavityStruct)
                    Catch ex As Exception

                    End Try
                    Try
                        Call oImportCavity.CreateStampingInVirtualMode(cavityStruct, oPointToInsert, oFaceToInsert, oEmbossText)
                    Catch ex As Exception

                    End Try
                    Try
                        InsertMandatoryORingIfExistForVirtualCavity(swApp, cavityStruct, cavityStructures)
                        InsertMandatoryUnderCutIfExistForVirtualCavity(swApp, cavityStruct, cavityStructures)
                    Catch ex As Exception

                    End Try
                    If Not objMDToolsBrowser Is Nothing Then
                        objMDToolsBrowser.differUpdate = False
                        objMDToolsBrowser.UpdateBrowser()
                    End If

                Else
                    ' Cavities that are not virtual are built by CavityByRevolution with the
                    ' emboss text, and its result is not used.
                    If oImportCavity.InsertCavity(cavityStruct, cavityStructures, cavityStruct.CavityName, 0, 0, oEmbossText) Then
                    End If
                End If
                ' After insertion, footprint DH and PORT cavities, main or sub, that have ports
                ' but an empty port 1 net are passed by CavityID to
                ' SupressCavityAndDrawSuppressedCircle.
                If cavityStruct.IsFootPrint Then
                    If cavityStruct.NumberofPorts > 0 Then
                        If cavityStruct.Port1NetName.Trim() = "" And (cavityStruct.CavityType.ToUpperInvariant() = ("DH").ToUpperInvariant Or cavityStruct.CavityType.ToUpperInvariant() = ("Port").ToUpperInvariant) Then
                            If cavityStruct.CavityID.Trim <> "" Then
                                SupressCavityAndDrawSuppressedCircle(swApp, partDoc, cavityStruct.CavityID)
                            End If
                        End If
                    End If
                    For j As Integer = 1 To cavityStructures.Count
                        If cavityStructures(j).NumberofPorts > 0 Then
                            If cavityStructures(j).Port1NetName.Trim() = "" And (cavityStructures(j).CavityType.ToUpperInvariant() = ("DH").ToUpperInvariant Or cavityStructures(j).CavityType.ToUpperInvariant() = ("Port").ToUpperInvariant) Then
                                If cavityStructures(j).CavityID.Trim <> "" Then
                                    SupressCavityAndDrawSuppressedCircle(swApp, partDoc, cavityStructures(j).CavityID)
                                End If
                            End If
                        End If
                    Next
                End If

            Else
                ' A virtual cavity the location dialog has inserted already.
                If IsVirtualCavity OrElse oImportCavity.InsertCavity(cavityStruct, cavityStructures, Trim(lstCavityName.Text), CDbl(0), CDbl(0)) Then
                    ' The ID box is cleared only when the cavity is virtual or the insert reports
                    ' success.
                    txtComponentID.Text = ""
                End If

            End If
            ' In multiple-insert mode the face and point are reset and the selection is cleared,
            ' so the next cavity needs a new pick.
            If chkMutipleCavity.Checked = True Then
                oFaceToInsert = Nothing
                oPointToInsert = Nothing
                partDoc.ClearSelection2(True)
                ' The library that CollectCavDiameterData closed is opened and listed again, as
                ' Apply does.
                lstLibraryName.Items.Clear()
                frmInsertCavity_Load(Nothing, Nothing)
                Me.Visible = True
                ' Unchecking and then checking again raises CheckStateChanged twice, and the
                ' second run proposes a fresh component ID for the next cavity.
                If chkISConstruction.CheckState = CheckState.Checked Then
                    chkISConstruction.CheckState = CheckState.Unchecked
                    chkISConstruction.CheckState = CheckState.Checked
                End If
                isKeyPressed = False
                isKeyDown = True
            Else
                Me.Close()
            End If
            oImportCavity = Nothing
        Catch eFE As Exception
            ' Any failure is shown and the dialog closes, which also releases the library and the
            ' single instance.
            MsgBox(eFE.Message, MsgBoxStyle.Critical, "MDTools")
            Me.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Returns focus to the SolidWorks window, closes the library, drops the shared references and
    ''' clears myInstance so GetInstance can open a new dialog. If any step throws, the handler
    ''' still clears myInstance and disposes the form.
    ''' </summary>
    Private Sub frmInsertCavity_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Try

            SetForegroundWindow(swApp.Frame.GetHwnd())
            Try
                ' Closing throws when the library is already Nothing, as it is after a collect,
                ' and that failure is ignored.
                cavityLibrary.CloseConn()
                cavityLibrary = Nothing
            Catch ex As Exception

            End Try
            swApp = Nothing
            partDoc = Nothing
            layoutVariable = Nothing
            utility = Nothing
            cavityStruct = Nothing
            cavityStructures = Nothing
            myInstance.Dispose()
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()
        Catch ex As Exception
            myInstance = Nothing
            MyBase.Dispose()
            GC.Collect()

        End Try
    End Sub
    ''' <summary>
    ''' Acts on the key recorded by From_KeyDown, which runs first. Enter presses OK, Escape presses
    ''' Cancel, and Tab moves focus forward, or backward when Shift was held.
    ''' </summary>
    Private Sub From_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress

        If KeyPressKeyCode = Windows.Forms.Keys.Enter Then
            e.Handled = True
            cmdOK.PerformClick()
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Tab Then
            ProcessTabKey(notShift)
            e.Handled = True
        ElseIf KeyPressKeyCode = Windows.Forms.Keys.Escape Then
            e.Handled = True
            cmdCancel.PerformClick()
        End If

    End Sub

    Private Sub From_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        KeyPressKeyCode = e.KeyCode
        ' Stored in KeyPressKeyCode and notShift for From_KeyPress to read.
        notShift = Not e.Shift
    End Sub
    Private Sub frmInsertCavity_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        ' Hovering over the dialog gives it focus, so key presses reach the form's handlers.
        Me.Focus()
    End Sub

    Private Sub chkISConstruction_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkISConstruction.CheckedChanged

    End Sub


    ''' <summary>
    ''' Appends one Orifice element to the OrificeData XML held in xmlStr and writes the whole
    ''' document back through the ByRef argument. A null, blank or unreadable string, or one with a
    ''' different root, starts a new OrificeData document and drops what was there.
    ''' </summary>
    Private Sub AddOrificeDataInCavity(ByRef xmlStr As String, ByVal CavityName As String, ByVal StartStepIndex As Integer, ByVal StepsCount As Integer, ByVal PortsCount As Integer, Optional ByVal IsTwoPortOrifice As Boolean = True)
        Dim xmlDoc As New System.Xml.XmlDocument
        ' No resolver is set, so loading does not fetch external resources named in the text.
        xmlDoc.XmlResolver = Nothing
        Dim xmlElement As System.Xml.XmlElement
        Dim firstTime As Boolean = False
        Dim orificeDataNode As System.Xml.XmlElement
        If xmlStr Is Nothing Then
            firstTime = True
        ElseIf xmlStr.Trim = String.Empty Then
            firstTime = True
        Else
            Try
                xmlDoc.LoadXml(xmlStr)
                If xmlDoc.DocumentElement.Name.ToLowerInvariant <> ("OrificeData").ToLowerInvariant Then
                    firstTime = True
                End If
            Catch ex As Exception
                firstTime = True
            End Try
        End If


        If Not firstTime Then
            orificeDataNode = xmlDoc.DocumentElement
        Else
            orificeDataNode = xmlDoc.CreateElement("OrificeData")
            Call xmlDoc.AppendChild(orificeDataNode)
        End If

        xmlElement = xmlDoc.CreateElement("Orifice")
        xmlElement.SetAttribute("CavityName", CavityName)
        xmlElement.SetAttribute("StartStepIndex", CStr(StartStepIndex))
        xmlElement.SetAttribute("StepsCount", CStr(StepsCount))
        xmlElement.SetAttribute("PortsCount", CStr(PortsCount))
        ' CStr of the Boolean writes True or False.
        xmlElement.SetAttribute("IsTwoPortOrifice", CStr(IsTwoPortOrifice))

        orificeDataNode.AppendChild(xmlElement)
        xmlStr = xmlDoc.OuterXml
        xmlDoc = Nothing
        xmlElement = Nothing
    End Sub

    ''' <summary>
    ''' The search depth is port 2's depth plus half its diameter; a depth of 10 and a diameter of 4
    ''' give 12. The step found below that depth is where the orifice starts.
    ''' </summary>
    Private Function GetStartStepIndexOfOrifice(ByVal CavityStruct As VESTCavityStructure980.CCavityStructure) As Short
        Dim startDepth As Double = MOrificePlug.evaluateCircleDia(CavityStruct.GetPortDepth(CShort(2))) + MOrificePlug.evaluateCircleDia(CavityStruct.GetPortDiameter(CShort(2))) / 2
        Dim stepdepth As Double = GetStepIndexBelowThisDepth(CavityStruct, startDepth)
        ' stepdepth holds a step index, so a -1 from NextStepIndex is returned as -1.
        Return CType(stepdepth, Short)
    End Function

	''' <summary>
	''' Finds the first of circles 0 to 12 whose depth, or depth plus taper, reaches DepthVal, then
	''' returns the next circle index with a non-zero diameter, or -1 if there is none. When no
	''' circle reaches the depth, the search for the next index starts from circle 0.
	''' </summary>
	Public Function GetStepIndexBelowThisDepth(ByVal oCavityData As VESTCavityStructure980.CCavityStructure, ByVal DepthVal As Double) As Short
		Dim StepIndex As Short = 0
		' The target gets circle 0's depth added, the same offset that circles 1 to 11 add below;
		' circles 0 and 12 are compared by their own depth alone.
		DepthVal += MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(0))

		Dim StepDepth As Double
		Dim StepZDepth As Double
		Dim StepRadius As Double
		Dim StepZTaperDepth As Double

		Dim intTempIndex As Short = 0

		For I As Integer = 0 To 12

			' A circle whose values cannot be evaluated is skipped by the empty handler.
			Try

				If I = 0 Or I = 12 Then

                    StepDepth = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(CShort(I)))
                Else

                    StepDepth = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(CShort(I))) + MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDepth(0))
                End If

				' StepRadius is the shoulder width. It is half the gap to the next circle's
				' diameter, or to circle 12's diameter when the next is zero, or half the full
				' diameter for circle 12 and when both are zero. For example, diameters 10 and 6
				' give 2.
				If I = 12 Then
                    StepRadius = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort(I))) / 2
                ElseIf (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort((I + 1)))) > 0) Then
                    StepRadius = (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort(I))) - MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort((I + 1))))) / 2
                ElseIf (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort(12))) > 0) Then
                    StepRadius = (MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort(I))) - MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort(12)))) / 2
                Else
                    StepRadius = MOrificePlug.evaluateCircleDia(oCavityData.GetCircleDia(CShort(I))) / 2
                End If

                ' A 90 degree wall, after rounding to one decimal, adds no taper. Otherwise the
                ' taper depth is StepRadius divided by the tangent of the angle, so a radius of 2
                ' at 45 degrees adds 2.
                StepZTaperDepth = CDbl(IIf(Math.Round(MOrificePlug.evaluateCircleDia(oCavityData.GetCircleAngle(CShort(I))), 1) = 90, 0, StepRadius / Math.Tan(MOrificePlug.evaluateCircleDia(oCavityData.GetCircleAngle(CShort(I))) * _
                 Math.PI / 180)))


				StepZDepth = StepDepth + StepZTaperDepth

				If ((DepthVal <= StepDepth) Or (DepthVal <= StepZDepth)) Then
                    intTempIndex = CShort(I)

                    Exit For
                End If
            Catch
            End Try
        Next
        'Added Next step index
        StepIndex = NextStepIndex(oCavityData, intTempIndex)
		Return StepIndex
	End Function
	''' <summary>
	''' Returns the first index after index whose circle diameter evaluates to non-zero, or -1 when
	''' index is 12 or every later circle is zero. For example, from index 3, with circle 4 at zero
	''' and circle 5 at 8, it gives 5.
	''' </summary>
	Private Function NextStepIndex(ByVal oCavity As VESTCavityStructure980.CCavityStructure, ByVal index As Short) As Short
		If index = 12 Then
			Return -1
		End If
		Dim intIndex As Integer

        For intIndex = CInt(index + 1) To 12
            ' The Double is used as a condition, so any non-zero diameter ends the search.
            If MOrificePlug.evaluateCircleDia(oCavity.GetCircleDia(CShort(intIndex))) Then Exit For
        Next
		' When the loop runs out, the counter is 13, which becomes -1.
		If intIndex > 12 Then
            intIndex = -1
        End If
        Return CType(intIndex, Short)
    End Function
End Class
