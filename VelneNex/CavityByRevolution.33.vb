' Adds to the partial CavityByRevolution class a small tolerance constant and a check that step
' diameters in a table shrink by more than that tolerance from one nonzero step to the next. It
' also adds three plain value structures that carry bolt-hole, O-ring and stamp settings. The
' check only reads its argument, and the structures have no behavior of their own, so nothing here
' depends on the order of calls.
Option Explicit On

Imports System.Drawing
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Imports System.Windows.Forms
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop.swpublished
Imports VestCommonGeneric980
Imports SolidWorks.Interop.cosworks
Imports VESTNetColor980
Imports VESTCavityStructure980

Partial Public Class CavityByRevolution
#Region "CONSTANTS"
    ''' <summary>
    ''' Smallest drop, in metres, accepted between two consecutive nonzero step diameters;
    ''' IsDiaDifferenceValid compares against it after rounding the difference to 7 decimals.
    ''' </summary>
    Private Const MinDiaDifference As Double = 0.0000003 '0.0000003m = 0.30u'
#End Region
#Region "Local Functions"
    ''' <summary>
    ''' The argument is untyped, so Length and the indexing are late bound; it is read as a
    ''' two-dimensional array whose column 0 holds one step diameter per row. Returns False as soon
    ''' as a nonzero diameter is smaller than the previous nonzero one by no more than
    ''' MinDiaDifference, e.g. 0.0100000 then 0.0099998 gives 0.0000002 and fails.
    ''' </summary>
    Private Function IsDiaDifferenceValid(ByVal dCavityData) As Boolean
        '' Check whether it is Valid Structure variable
        If dCavityData Is Nothing OrElse dCavityData.Length <= 1 Then Return True

        Dim PreDiaDifference As Double = (dCavityData(0, 0) - dCavityData(1, 0))
        Dim Previndex As Short = 0, nextindex As Short

        ' Reads rows 0 through 12 of column 0, so the table needs at least 13 rows.
        For index As Short = 0 To 11 '** Step Dia Collection*****12 diameters
            ' Zero rows are skipped and Previndex stays on the last nonzero row, so a gap is
            ' bridged: rows 0.02, 0, 0.015 compare 0.02 with 0.015.
            If dCavityData(index + 1, 0) <> 0 Then
                nextindex = index + 1
                Dim CurrentDiaDifference As Double = dCavityData(Previndex, 0) - dCavityData(nextindex, 0)
                Previndex = nextindex

                ' A negative difference (the next step is wider) passes; only a drop from zero up
                ' to the tolerance fails, so two equal diameters are rejected.
                If System.Math.Round(CurrentDiaDifference, 7) <= MinDiaDifference And CurrentDiaDifference >= 0 Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function
#End Region

#Region "Structure Variables"
    ''' <summary>
    ''' Structure For Port Bolt Holes
    ''' </summary>
    Structure BoltHole
        Dim Step0Dia As String
        Dim Step0Depth As String
        Dim Step0Angle As String
        Dim Step1Dia As String
        Dim Step1Depth As String
        Dim Step1Angle As String
        Dim Step12Dia As String
        Dim Step12Depth As String
        Dim Step12Angle As String
        Dim ThreadStep0 As String
        Dim ThreadSize0 As String
        Dim ThreadClass0 As String
        Dim ThreadPitch0 As String
        Dim ThreadStep1 As String
        Dim ThreadSize1 As String
        Dim ThreadClass1 As String
        Dim ThreadPitch1 As String
        Dim MSOperation0 As String
        Dim MSDia0 As String
        Dim MSDepth0 As String
        Dim MSRemarks0 As String
        Dim MSOperation1 As String
        Dim MSDia1 As String
        Dim MSDepth1 As String
        Dim MSRemarks1 As String
        Dim Comments As String
        Dim MaxPilotDia As String
        Dim CavityID As String
        Dim PortAppName As String
        ''' <summary>
        ''' Only non-text member apart from the string fields; every other bolt-hole value is held
        ''' as text.
        ''' </summary>
        Dim CavityStructures As CCavityStructs
        Dim Free7 As String
    End Structure

    ''' <summary>
    ''' Structure For O-Ring Attributes
    ''' </summary>
    Structure ORing
        Dim Dia As Double
        Dim Width As Double
        Dim Height As Double
        Dim GrooveRad As Double
        Dim ParentCavID As String
        Dim IsCounterBore As Boolean
        Dim OringDashNumber As Integer
        ''' <summary>
        ''' Both machining arrays stay Nothing until a caller assigns them.
        ''' </summary>
        Dim MachiningOpn1() As String
        Dim MachiningOpn2() As String
    End Structure

    ' Structure To store the stamp Information
    Structure stampinfo
        Dim StampName As String
        Dim AttachedCavityID As String
        Dim TextFont As String
        Dim TextFontSize As Double
        Dim TextFontStyle As String
        Dim TextHeight As Double
        Dim TextRotation As Double
        Dim DepthOfCut As Double
        Dim DiffInXCor As Double
        Dim DiffInYcor As Double
        Dim FaceName As String
        Dim FormattedText As String
        ''' <summary>
        ''' Holds the SolidWorks face object itself, while FaceName keeps its name as text.
        ''' </summary>
        Dim Face As Face2
        Dim IsItalic As Boolean
        Dim IsUnderline As Boolean
        Dim IsBold As Boolean
        Dim IsFontStrikeThru As Boolean
        Dim FontColor As Integer
    End Structure
#End Region
End Class
