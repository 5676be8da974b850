' Replaces a requested drill diameter with the nearest standard tool diameter from the tool
' library. It first reads the layout variables to confirm that the active part uses standard
' diameters and to get the library path. It then opens the library in MM or Inch, reads the whole
' tool list and closes the connection before scanning. Each "diameter;maxDepth" entry is scored by
' its distance from the requested diameter. Any early exit or exception leaves strDrillDia
' unchanged.
Option Strict Off
Option Explicit On

Imports SolidWorks.Interop
Imports VESTDatabaseutility980
Imports VESTReadCavityData980
Imports VestLocalization

Module mdlFromToolingDatabase

    Public FlatBottomDrill As Boolean

    ''' <summary>
    ''' Searches the tool library for the tool diameter closest to the given drill diameter
    ''' whose maximum depth covers the drill depth.
    ''' </summary>
    ''' <param name="swApp">application pointer</param>
    ''' <param name="lengthUnit">length unit in solidworks model</param>
    ''' <param name="strDrillDia">current drill dia string</param>
    ''' <param name="drillDepth">current depth</param>
    Public Sub PickTool(ByVal swApp As SolidWorks.Interop.sldworks.SldWorks, ByVal lengthUnit As swconst.swLengthUnit_e, ByRef strDrillDia As String, Optional ByVal drillDepth As Double = 0,
                            Optional ByVal BiggerDiaAllowed As Boolean = False, Optional ByVal ChooseBiggerDiaOnly As Boolean = False)

        Dim toolList As String()
        Dim s As String
        Dim toollib As ToolLibrary
        Dim ss As String
        Dim ss_dia As Double
        Dim ss_maxDepth As Double
        Dim takenToolString As Double
        Dim templength As Double
        Dim vars As VESTReadCavityData980.Extensions.classes.LayoutVariables

        Try

            vars = New VESTReadCavityData980.Extensions.classes.LayoutVariables(swApp, Nothing)
            ' Parts that do not use standard diameters keep the caller's value untouched.
            If vars.GetUseStandardDiaInPart(swApp, swApp.ActiveDoc) = False Then
                Exit Sub
            End If

            ss = vars.LibraryPath
            If ss = "" Then Exit Sub
            vars = Nothing

            Dim unitString As String = ""
            ' Any unit other than millimetres opens the library in inch units.
            If lengthUnit = swconst.swLengthUnit_e.swMM Then
                unitString = "MM"
            Else
                unitString = "Inch"
            End If

            ' A library that cannot be opened ends the search silently.
            Try
                toollib = New ToolLibrary(ss, unitString)
            Catch ex As Exception
                Exit Sub
            End Try

            toollib.GetToolsList(ToolLibrary.VestToolType.All, 0, 999999, toolList)

            ' The connection is closed right away, so the scan below works only on the string
            ' array.
            If Not (toollib Is Nothing) Then toollib.CloseConn()
            toollib = Nothing

            If (toolList Is Nothing) Then Exit Sub

            takenToolString = MOrificePlug.evaluateCircleDia(strDrillDia)
            s = CStr(0)

            ' A negative distance means no candidate yet, so the first entry that qualifies is
            ' always taken.
            templength = -1

            For i As Integer = LBound(toolList) To UBound(toolList)

                ' Each entry is split into diameter text and maximum depth; the diameter text
                ' itself becomes the result.
                Dim parts() As String = Split(toolList(i), ";")

                ss = parts(0)
                ss_dia = MOrificePlug.evaluateCircleDia(ss)
                ss_maxDepth = MOrificePlug.evaluateCircleDia(parts(1))
                Dim tempdouble As Double

                ' This flag overrides BiggerDiaAllowed and accepts only diameters at or above the
                ' request.
                If ChooseBiggerDiaOnly Then
                    If ss_dia >= takenToolString And ss_maxDepth >= drillDepth Then
                        tempdouble = Math.Abs(ss_dia - takenToolString)
                        ' The strict comparison keeps the earlier entry on ties, e.g. a request of
                        ' 10 with 9.5 then 10.5 listed.
                        If tempdouble < templength Or templength < 0 Then
                            templength = tempdouble
                            s = ss
                        End If
                    End If
                Else
                    ' With a request of 10 and tools 9 and 10.2, this picks 10.2 (distance 0.2)
                    ' when bigger is allowed, otherwise 9.
                    If (ss_dia <= takenToolString Or BiggerDiaAllowed) And ss_maxDepth >= drillDepth Then
                        tempdouble = Math.Abs(ss_dia - takenToolString)
                        If tempdouble < templength Or templength < 0 Then
                            templength = tempdouble
                            s = ss
                        End If
                    End If
                End If
            Next

            ' The diameter is overwritten only when the chosen text evaluates to a positive
            ' diameter.
            If MOrificePlug.evaluateCircleDia(s) > 0 Then
                strDrillDia = s
            End If
        Catch ex As Exception
        End Try

    End Sub
End Module
