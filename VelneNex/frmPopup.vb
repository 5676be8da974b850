' Shows a popup list of nets, each with a small icon in its color, and raises NetSelected with the
' name the user left-clicks before closing. The constructor stores the SolidWorks application and
' document, and on load the form restores its saved size, fits it to the screen and calls
' PopulateNets to build two sorted name-to-color collections. PopulateNetInList then turns those
' collections into list items, and the checkbox toggles whether default nets are added after the
' nets already used. WndProc and the Paint handler together give the form a working bottom-right
' resize corner, and FormClosed saves the size and checkbox state to settings.
Imports VestNetColor980.CNetColor
Imports VestManifold980
Imports VestLocalization
Imports SolidWorks.Interop.sldworks

Partial Public Class frmPopup
    ''' <summary>
    ''' Side in pixels of the bottom-right square that is both painted as the size grip and reported
    ''' as the resize area in WndProc, so one value keeps the two in step.
    ''' </summary>
    Private Const cGrip As Integer = 12  'Grip size
    Private Const cCaption As Integer = 2  'Caption bar height
    ''' <summary>
    ''' Raised with the selected item's text just before the form closes on a left click.
    ''' </summary>
    Public Event NetSelected(ByVal NewNetName As String)

    ''' <summary>
    ''' Net name to OLE color for nets in the model that the manifold uses; rebuilt by PopulateNets
    ''' and released on close.
    ''' </summary>
    Public ExistingNetColl As SortedList(Of String, Integer)
    ''' <summary>
    ''' Net name to color for defined nets, read from the stored schematic data when present,
    ''' otherwise from the layout variables.
    ''' </summary>
    Public DefaultNetColl As SortedList(Of String, Integer)
    Public SWApp As SldWorks             'Solidworks application
    Public oDoc As ModelDoc2
    ''' <summary>
    ''' Keeps chkAllNets_CheckedChanged from repopulating while Load is still setting the checkbox
    ''' and before the collections exist.
    ''' </summary>
    Private FormLoaded As Boolean = False
    ''' <summary>
    ''' Height before Load shrank the form to fit the screen; saved on close instead of the shrunken
    ''' height when FormRisize is set.
    ''' </summary>
    Private FormHeight As Integer
    Private FormRisize As Boolean
    ''' <summary>
    ''' Raised only from the close label, not after a list selection.
    ''' </summary>
    Event closed()
    ''' <summary>
    ''' Shared by every instance, so the constructor, SetResourceManager and FormClosed all replace
    ''' or clear the one manager.
    ''' </summary>
    Private Shared resManager As ResManager

    Public Sub New(ByVal _SWApp As SldWorks, ByVal _oDoc As ModelDoc2)

        resManager = New ResManager

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        resManager = New ResManager
        ' Localization needs the designer's controls to exist, so it runs after
        ' InitializeComponent.
        resManager.UpdateFromResourceFile(Me.Controls, Me.Text)

        resManager.UpdateToolTipFromResourseFile(Me.Controls, ToolTip1)
        SWApp = _SWApp
        oDoc = _oDoc

        ' Fallback source of default nets when the part has no stored schematic data.
        oLVar = New VESTReadCavityData980.Extensions.classes.LayoutVariables(SWApp, oDoc)
    End Sub


    ''' <summary>
    ''' The first block releases the collections and document references; the second persists width,
    ''' height and the checkbox even if the first fails.
    ''' </summary>
    Private Sub frmPopup_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If ExistingNetColl IsNot Nothing Then
                ExistingNetColl.Clear()
                ExistingNetColl = Nothing
            End If
            If DefaultNetColl IsNot Nothing Then
                DefaultNetColl.Clear()
                DefaultNetColl = Nothing
            End If
            SWApp = Nothing
            oDoc = Nothing
            oLVar = Nothing
        Catch ex As Exception

        End Try

        Try
            My.Settings.NetPopupW = Me.Width
            ' Example: stored height 303 but only 243 fit the screen, so Load shrank the form;
            ' saving FormHeight keeps 303 for the next opening.
            If FormRisize = True Then
                My.Settings.NetPopupH = FormHeight
            Else
                My.Settings.NetPopupH = Me.Height
            End If

            My.Settings.ShowAllNetsinPopup = chkAllNets.Checked
            My.Settings.Save()
            resManager = Nothing
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Order matters: size from settings, then DPI-scaled limits that clamp it, then fit to the
    ''' screen, then restore the checkbox, and only then populate and set FormLoaded.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormLoaded = False
        Me.Width = My.Settings.NetPopupW
        Me.Height = My.Settings.NetPopupH
        Dim SizeLimit As System.Drawing.Size

        ' At 96 DPI the form is limited to between 90x126 and 150x303 pixels; the helper scales
        ' these for other DPI settings.
        SizeLimit.Height = ChangeValueAccordingToDPI(303)
        SizeLimit.Width = ChangeValueAccordingToDPI(150)
        Me.MaximumSize = SizeLimit


        SizeLimit.Height = ChangeValueAccordingToDPI(126)
        SizeLimit.Width = ChangeValueAccordingToDPI(90)
        Me.MinimumSize = SizeLimit

        FormHeight = Me.Height
        ' If the form overflows the working area, its height drops by the overflow, for example
        ' bottom 1100 over 1040 turns height 303 into 243, and the minimum size is raised to that
        ' height and the current width.
        If Me.DesktopBounds.Bottom > Screen.GetWorkingArea(Me).Bottom Then
            FormRisize = True
            SizeLimit.Height = Me.Height - (Me.DesktopBounds.Bottom - Screen.GetWorkingArea(Me).Bottom)
            SizeLimit.Width = Me.Width
            Me.MinimumSize = SizeLimit
            Me.Height = Me.Height - (Me.DesktopBounds.Bottom - Screen.GetWorkingArea(Me).Bottom)

        End If

        ' Set while FormLoaded is still False, so the change handler does not repopulate yet.
        chkAllNets.Checked = My.Settings.ShowAllNetsinPopup


        Me.DoubleBuffered = True
        Me.SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)
        Me.SizeGripStyle = Windows.Forms.SizeGripStyle.Show

        Dim i_YCord As Integer = 132
        Try
            ' Makes the list order items through IsGreaterInPosition instead of plain text
            ' comparison.
            Me.ListView1.ListViewItemSorter = New AlphaNumericSorterListView
        Catch ex As Exception

        End Try


        PopulateNets()
        PopulateNetInList(chkAllNets.Checked)
        FormLoaded = True
        ' With no used nets to show, ticking the box fires the handler now that FormLoaded is
        ' True, so the default nets get listed.
        If ListView1.Items.Count < 1 And chkAllNets.Checked = False Then
            chkAllNets.Checked = True
        End If


    End Sub
    ''' <summary>
    ''' Rebuilds both collections from the document but leaves filling the list to
    ''' PopulateNetInList.
    ''' </summary>
    Private Sub PopulateNets()
        Dim sNetName As String, iRed As Integer, iGreen As Integer, _
        iBlue As Integer

        Try
            ListView1.Items.Clear()
            BrowserImageList.Images.Clear()
        Catch ex As Exception

        End Try

        If ExistingNetColl IsNot Nothing Then
            ExistingNetColl.Clear()
            ExistingNetColl = Nothing
        End If

        If DefaultNetColl IsNot Nothing Then
            DefaultNetColl.Clear()
            DefaultNetColl = Nothing
        End If
        ExistingNetColl = New SortedList(Of String, Integer)

        Dim oNetColor As New VestNetColor980.CNetColor

        Dim oNetColl As New SortedList(Of String, Integer)
        ' Every colored net in the part is fetched, but only names that pass NetNameUsedInManifold
        ' are kept.
        oNetColl = oNetColor.GetNetColorCollFromPartModelV2(oDoc, SWApp)
        Dim nn As Integer
        For nn = 0 To oNetColl.Count - 1

            If NetNameUsedInManifold(oDoc, oNetColl.Keys(nn)) = True Then

                oNetColor.GetNetConstituentColor(oNetColl.Keys(nn), iRed, iGreen, iBlue, SWApp, oDoc)
                ' RGB packs red + green*256 + blue*65536, the same layout FromOle reads back, so
                ' RGB(255,0,0) gives 255 and shows as red.
                ExistingNetColl.Add(oNetColl.Keys(nn), RGB(iRed, iGreen, iBlue))

            End If

        Next
        oNetColl.Clear()
        oNetColl = Nothing
        oNetColor = Nothing

        DefaultNetColl = New SortedList(Of String, Integer)
        Dim sCompressedMani As String
        ' An empty string means no schematic data, which selects the layout-variable branch below.
        sCompressedMani = GetStoredManifoldDataHI(oDoc)

        If sCompressedMani <> String.Empty Then
            Try
                ToolTip1.SetToolTip(chkAllNets, resManager.GetString("ShownetsdefinedintheHydrawSchematic"))

                Dim oManifold As New VestManifold980.Manifold
                Dim oNC As New VestNetColor980.CNetColor
                Dim nnet As Short, ii As Integer, iColor As Integer
                ' If the XML does not parse, DefaultNetColl stays empty. Nets are numbered from 1,
                ' and each is added in its own Try, so a duplicate name or failed color lookup
                ' skips only that net.
                If oManifold.ReadFromXMLString(sCompressedMani) = True Then
                    nnet = oManifold.NumberOfNets
                    For ii = 1 To nnet
                        Try
                            oNC.GetNetColor(oManifold.GetNet(ii).NetName, iColor, SWApp, oDoc)
                            DefaultNetColl.Add(oManifold.GetNet(ii).NetName, iColor)
                        Catch ex As Exception

                        End Try

                    Next
                End If
                oNC = Nothing
            Catch ex As Exception

            Finally
            End Try

        Else
            ToolTip1.SetToolTip(chkAllNets, resManager.GetString("ShowNetsDefinedInMDToolsOptions"))

            ' Layout nets are numbered from 1; empty names and repeated names are skipped, and a
            ' color string that does not parse as an integer drops that net.
            Dim nntst As Integer = oLVar.GetNumberOfNets
            If nntst > 0 Then

                For intIndex As Integer = 1 To nntst
                    sNetName = oLVar.GetNetName(intIndex)
                    If sNetName <> String.Empty Then

                        If Not DefaultNetColl.ContainsKey(sNetName) Then

                            Try
                                DefaultNetColl.Add(sNetName, Integer.Parse(oLVar.GetNetColor(intIndex)))

                            Catch ex As Exception

                            End Try

                        End If

                    End If
                Next


            End If
        End If
    End Sub
    Private Sub frmPopup_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseEnter, ListView1.MouseEnter
        ' Taking focus as soon as the pointer enters lets the popup react to input without a prior
        ' click.
        Me.Focus()
    End Sub
    Private Sub Form1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        '====================================================================================================='
        '===CODE TO PAINT THE SIZE GRIP IN THE CORNER AND KEEP IT DISPLAYED CORRECTLY DURING PAINT EVENTS.===='
        '====================================================================================================='
        Dim rect As Rectangle = New Rectangle(Me.ClientSize.Width - cGrip, Me.ClientSize.Height - cGrip, cGrip, cGrip)
        ' Draws the grip in the same cGrip square that WndProc treats as the resize corner.
        System.Windows.Forms.ControlPaint.DrawSizeGrip(e.Graphics, Me.BackColor, rect)
        Me.SizeGripStyle = Windows.Forms.SizeGripStyle.Show
        'Create the rectangle object
        Dim r As New Rectangle(0, 0, Me.ClientSize.Width, 32)
        'Paint using the filled rectangle method
        e.Graphics.FillRectangle(Brushes.DarkBlue, r)
        '===================================================================================================='
        '===CODE TO PAINT A BLACK BORDER AROUND THE FORM====================================================='
        'Paint the form border
        Dim winRect As New Rectangle(Me.ClientSize.Height = 0, Me.ClientSize.Width = 0, Me.Width - 1, Me.Height - 1)
        e.Graphics.DrawRectangle(Pens.Black, winRect)
    End Sub

    ''' <summary>
    ''' 0x84 is WM_NCHITTEST; answering it for the grip square lets the user resize the form from
    ''' that corner.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        '======================================================================================================'
        '===Override the base proc for the case of a WM_NCHITTEST message to get window resizing working.======'
        '======================================================================================================='
        If m.Msg = Integer.Parse("84", System.Globalization.NumberStyles.HexNumber) Then
            'Get the screen coordinates of the message and convert to client coordinates with PointToClient.
            Dim lp As Long = m.LParam.ToInt64
            ' LParam holds screen x in the low word and y in the high word as signed 16-bit
            ' values; the Xor and subtract sign-extend them, so low word &HFFF6 becomes &H7FF6 and
            ' then -10, which keeps monitors left of or above the primary one working.
            Dim pos As New Point(CInt(((lp And &HFFFFL) Xor &H8000L) - &H8000L), CInt((((lp >> 16) And &HFFFFL) Xor &H8000L) - &H8000L))
            pos = Me.PointToClient(pos)
            'Get client coordinates and if the point in the bottom-right corner return HTBOTTOMRIGHT (17)
            If pos.X >= Me.ClientSize.Width - cGrip And pos.Y >= Me.ClientSize.Height - cGrip Then
                ' 17 is HTBOTTOMRIGHT, so a drag there resizes from that corner; Exit Sub stops
                ' the base procedure from overwriting the result.
                m.Result = CType(17, IntPtr)
                Exit Sub
            End If
        End If
        'Otherwise let the base proc handle the message.
        MyBase.WndProc(m)
    End Sub


    ''' <summary>
    ''' Only a left click with an item selected raises the event and closes; the event comes first
    ''' so handlers run while the form is still open.
    ''' </summary>
    Private Sub ListView1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseClick
        If ListView1.SelectedItems IsNot Nothing Then
            If ListView1.SelectedItems.Count > 0 Then
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    RaiseEvent NetSelected(ListView1.SelectedItems(0).Text)
                    Me.Close()
                End If
            End If
        End If

    End Sub


    Private Sub chkAllNets_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAllNets.CheckedChanged
        If FormLoaded = True Then
            PopulateNetInList(Me.chkAllNets.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Returns 1 when x ranks after y by IsGreaterInPosition, -1 when y ranks after x, and 0 when
    ''' neither does.
    ''' </summary>
    Public Class AlphaNumericSorterListView
        Implements IComparer
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim p1 As ListViewItem = CType(x, ListViewItem)
            Dim p2 As ListViewItem = CType(y, ListViewItem)
            If IsGreaterInPosition(p1.Text, p2.Text) = True Then
                Return 1
            ElseIf IsGreaterInPosition(p2.Text, p1.Text) = True Then
                Return -1
            Else
                Return 0
            End If

        End Function
    End Class

    ''' <summary>
    ''' Clears the list and images, then adds the used nets and, when PopulateAll is set, the
    ''' default nets not already listed. Each item gets a 16x16 icon filled with its color and
    ''' overlaid with TransBox1. Any error leaves the list as far as it got.
    ''' </summary>
    Private Sub PopulateNetInList(ByVal PopulateAll As Boolean)
        Try
            Dim sNetName As String
            Dim sKey As String
            Try
                ListView1.Items.Clear()
                BrowserImageList.Images.Clear()
            Catch ex As Exception

            End Try
            If ExistingNetColl.Count > 0 Then

                Dim intIndex1 As Integer
                For intIndex1 = 0 To ExistingNetColl.Count - 1

                    sNetName = ExistingNetColl.Keys.Item(intIndex1)
                    Dim bmpBrowserBMP As New Bitmap(16, 16)
                    Dim gBMP As Graphics = Graphics.FromImage(bmpBrowserBMP)
                    ' FromOle reads the integer as 0x00BBGGRR, matching the RGB packing in
                    ' PopulateNets.
                    Dim myColor As Color = ColorTranslator.FromOle(ExistingNetColl.Values.Item(intIndex1))

                    Using brFill As New SolidBrush(myColor)
                        gBMP.FillRectangle(brFill, _
                                   0, 0, 16, 16)
                    End Using

                    Using bmpBox As Bitmap = My.Resources.TransBox1.ToBitmap()
                        gBMP.DrawImage(bmpBox, 0, 0)
                    End Using
                    gBMP.Dispose()

                    myColor = New Color()

                    sKey = "Connection" & sNetName
                    Try
                        ' Dropping an older image under the same key lets the key resolve to the
                        ' new bitmap when the item is added.
                        If BrowserImageList.Images.ContainsKey(sKey) = True Then
                            BrowserImageList.Images.RemoveByKey(sKey)
                        End If
                    Catch ex As Exception

                    End Try

                    BrowserImageList.Images.Add(sKey, bmpBrowserBMP)
                    ' The item is linked to its icon by key, not by index.
                    ListView1.Items.Add(sNetName, sKey)

                    gBMP = Nothing
                    bmpBrowserBMP = Nothing
                Next

            End If
            If DefaultNetColl.Count > 0 And PopulateAll = True Then
                Dim intIndex1 As Integer
                For intIndex1 = 0 To DefaultNetColl.Count - 1

                    sNetName = DefaultNetColl.Keys.Item(intIndex1)

                    ' Names already listed as used nets are skipped, so each name appears once.
                    If ExistingNetColl.Count > 0 Then
                        If ExistingNetColl.ContainsKey(sNetName) = True Then
                            Continue For
                        End If
                    End If

                    Dim bmpBrowserBMP As New Bitmap(16, 16)
                    Dim gBMP As Graphics = Graphics.FromImage(bmpBrowserBMP)
                    Dim myColor As Color = ColorTranslator.FromOle(DefaultNetColl.Values.Item(intIndex1))

                    Using brFill As New SolidBrush(myColor)
                        gBMP.FillRectangle(brFill, _
                                   0, 0, 16, 16)
                    End Using

                    Using bmpBox As Bitmap = My.Resources.TransBox1.ToBitmap()
                        gBMP.DrawImage(bmpBox, 0, 0)
                    End Using
                    gBMP.Dispose()

                    myColor = New Color()

                    sKey = "Connection" & sNetName
                    Try
                        If BrowserImageList.Images.ContainsKey(sKey) = True Then
                            BrowserImageList.Images.RemoveByKey(sKey)
                        End If
                    Catch ex As Exception

                    End Try

                    BrowserImageList.Images.Add(sKey, bmpBrowserBMP)
                    ListView1.Items.Add(sNetName, sKey)

                    gBMP = Nothing
                    bmpBrowserBMP = Nothing
                Next


            End If
            ' Widens the column to the longest net name.
            ListView1.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the ManifoldData parameter of the VESTSchematicData attribute feature through late
    ''' binding; a missing feature or any error gives an empty string, which sends PopulateNets to
    ''' the layout variables.
    ''' </summary>
    Private Function GetStoredManifoldDataHI(ByVal oPartDoc As ModelDoc2) As String
        Try

            If CObj(oPartDoc).FeatureByName("VESTSchematicData") Is Nothing Then
                Return String.Empty

            End If

            Dim suppAttrib As SolidWorks.Interop.sldworks.Attribute = CObj(oPartDoc).FeatureByName("VESTSchematicData").GetSpecificFeature2

            Dim oParam As Parameter = CType(suppAttrib.GetParameter("ManifoldData"), Parameter)

            Return oParam.GetStringValue

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    Private Sub frmPopup_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Try
            ' Refits the column after the user finishes resizing, since the visible width has
            ' changed.
            ListView1.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub LblClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblClose.Click
        Me.Close()
        RaiseEvent closed()
    End Sub

    ''' <summary>
    ''' Replaces the shared manager for all instances; the constructor makes a new one, so a call
    ''' made before construction is overwritten.
    ''' </summary>
    Public Shared Sub SetResourceManager(ByVal oResourceManager As ResManager)
        resManager = oResourceManager
    End Sub
    ''' <summary>
    ''' Scales a design-time pixel value for the current DPI through the CavityData helper.
    ''' </summary>
    Private Function ChangeValueAccordingToDPI(ByVal Value As Double) As Double
        ChangeValueAccordingToDPI = VESTReadCavityData980.Extensions.classes.CavityData.ChangeDimValueAccordingToDPI(Value, Me)
    End Function
End Class
