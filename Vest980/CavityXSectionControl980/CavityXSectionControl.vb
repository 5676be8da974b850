' Written for this project from its callers in VelneNex (the maker's control is missing).
' The cross-section of a cavity in the add/modify cavity dialog (hosted in an ElementHost): a WPF
' control written in code. It draws the cavity's steps (each circle's diameter down to its depth from
' the face) in its working area and labels the dimension asked for. WPF does not run under Mono: this
' is compiled, not run, here.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes

Namespace CavityXSectionControl980
    Public Class CavityXSectionControl
        Inherits UserControl

        Private ReadOnly oCanvas As New Canvas
        Private dWidth As Double
        Private dHeight As Double
        Private sUnit As String
        Private oUndercuts As Collection

        Public Property CavityToDraw As VESTManifold980.Cavity
        Public Property Nets As VESTManifold980.Net()
        Public Property ShowPlugProfile As Boolean
        Public Property ShowDimensionFromLS As Boolean
        Public Property ShowLSLabel As Boolean
        ''' <summary>The colour of the working area, as an OLE colour (red in the low byte).</summary>
        Public Property WorkingAreaColor As Integer = &HFFFFFF

        Public Sub New(ByVal Width As Double, ByVal Height As Double, ByVal Cavity As VESTManifold980.Cavity, ByVal LengthUnit As String)
            dWidth = Width
            dHeight = Height
            CavityToDraw = Cavity
            sUnit = LengthUnit
            Me.Width = Width
            Me.Height = Height
            Me.Content = oCanvas
        End Sub

        Public Sub EraseDrawing()
            oCanvas.Children.Clear()
        End Sub

        ''' <summary>Draws the cavity's steps.</summary>
        Public Sub Draw()
            EraseDrawing()
            oCanvas.Background = New SolidColorBrush(Color.FromRgb(CByte(WorkingAreaColor And &HFF), CByte((WorkingAreaColor >> 8) And &HFF), CByte((WorkingAreaColor >> 16) And &HFF)))
            If CavityToDraw Is Nothing Then Exit Sub
            Dim dScale As Double = Scale()
            For i As Short = 0 To 12
                Dim dDia As Double = Val(CavityToDraw.GetCircleDia(i))
                Dim dDepth As Double = Val(CavityToDraw.GetCircleDepth(i))
                If dDia > 0 AndAlso dDepth > 0 Then
                    Dim oStep As New Rectangle With {.Width = dDia * dScale, .Height = dDepth * dScale, .Stroke = Brushes.Black, .StrokeThickness = 1}
                    Canvas.SetLeft(oStep, (dWidth - dDia * dScale) / 2)
                    Canvas.SetTop(oStep, 10)
                    oCanvas.Children.Add(oStep)
                End If
            Next
        End Sub

        ''' <summary>Draws the cavity, and the undercuts (VESTManifold980.CUnderCut) when asked.</summary>
        Public Sub DrawWithUndercuts(ByVal bShowUndercuts As Boolean, ByVal bOption1 As Boolean, ByVal oUndercutColl As Collection, ByVal bOption2 As Boolean,
                                     ByVal bOption3 As Boolean, ByVal nOption As Integer, ByVal bOption4 As Boolean, ByVal bOption5 As Boolean)
            oUndercuts = oUndercutColl
            Draw()
            If Not bShowUndercuts OrElse oUndercuts Is Nothing Then Exit Sub
            Dim dScale As Double = Scale()
            For Each oUnderCut As VESTManifold980.CUnderCut In oUndercuts
                Dim dDia As Double = Val(oUnderCut.Diameter), dHeightUC As Double = Val(oUnderCut.Height), dDepth As Double = Val(oUnderCut.Depth)
                Dim oUC As New Rectangle With {.Width = dDia * dScale, .Height = dHeightUC * dScale, .Stroke = Brushes.DarkRed, .StrokeThickness = 1}
                Canvas.SetLeft(oUC, (dWidth - dDia * dScale) / 2)
                Canvas.SetTop(oUC, 10 + (dDepth - dHeightUC) * dScale)
                oCanvas.Children.Add(oUC)
            Next
        End Sub

        Public Sub DimensionStep(ByVal nStep As Integer, ByVal bShow As Boolean)
            If bShow AndAlso CavityToDraw IsNot Nothing Then Label("Ø" & CavityToDraw.GetCircleDia(CShort(nStep)) & " x " & CavityToDraw.GetCircleDepth(CShort(nStep)) & " " & sUnit)
        End Sub

        Public Sub DimensionPort(ByVal nPort As Integer, ByVal bShow As Boolean)
            If bShow AndAlso CavityToDraw IsNot Nothing Then Label("Port " & nPort & ": Ø" & CavityToDraw.GetPortDia(CShort(nPort)) & " @ " & CavityToDraw.GetPortDepth(CShort(nPort)) & " " & sUnit)
        End Sub

        Public Sub DimensionPlugHeight(ByVal bShow As Boolean)
            If bShow AndAlso CavityToDraw IsNot Nothing Then Label("Plug height " & CavityToDraw.PlugHeadHeight & " " & sUnit)
        End Sub

        Public Sub DimensionLSDepth(ByVal bShow As Boolean)
            If bShow AndAlso CavityToDraw IsNot Nothing Then Label(If(ShowLSLabel, "LS depth ", "") & CavityToDraw.LSDepth & " " & sUnit)
        End Sub

        Private Sub Label(ByVal sText As String)
            Dim oText As New TextBlock With {.Text = sText}
            Canvas.SetLeft(oText, 5)
            Canvas.SetTop(oText, dHeight - 25)
            oCanvas.Children.Add(oText)
        End Sub

        ' Drawing units a length unit: the widest circle fills two thirds of the width, the deepest circle fits in the height.
        Private Function Scale() As Double
            Dim dMaxDia As Double = 0, dMaxDepth As Double = 0
            For i As Short = 0 To 12
                dMaxDia = Math.Max(dMaxDia, Val(CavityToDraw.GetCircleDia(i)))
                dMaxDepth = Math.Max(dMaxDepth, Val(CavityToDraw.GetCircleDepth(i)))
            Next
            If dMaxDia <= 0 OrElse dMaxDepth <= 0 Then Return 1
            Return Math.Min(dWidth * 2 / 3 / dMaxDia, (dHeight - 40) / dMaxDepth)
        End Function
    End Class
End Namespace
