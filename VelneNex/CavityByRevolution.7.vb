' Copies UC and Oring items for a cavity feature. A footprint cavity has each of its member
' cavities read and handled separately; any other cavity is handled alone. The per-cavity copy is
' done by CopyUCOringIfExistsForCavity.
Imports Microsoft.VisualBasic.ControlChars
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports System.Runtime.InteropServices
Imports VESTReadCavityData980.Extensions.enums
Imports VESTReadCavityData980.Extensions.classes
Imports VESTReadCavityData980.Extensions.functions
Imports CavityUnit = VelneNex.CavityByRevolution

Partial Public Class CavityByRevolution
#Region " Unit UC"
    Public Sub CopyUCAndOrings(ByVal CavIDColl As Collection, ByVal oCavity As Feature, ByVal UCcoll As Collection, ByVal OringColl As Collection, ByVal copyAllUC As Boolean, ByVal CutAndPaste As Boolean)
        Dim lstCavities As Collection
        Dim oCavityData As CavityData
        ' Nothing is read when both collections are empty.
        If UCcoll.Count > 0 Or OringColl.Count > 0 Then
            Try
                lstCavities = New Collection
                oCavityData = New CavityData(swApp, oCavity, partDoc, LengthUnit)
                ' A cavity that fails PrepareCavityForRead is skipped without any message.
                If oCavityData.PrepareCavityForRead Then
                    If oCavityData.IsFootPrint Then
                        oCavityData.GetAllCavitiesOfFootprint(lstCavities)
                        If lstCavities.Count > 0 Then
                            Dim FootCavity As Feature
                            Dim FC_Data As CavityData
                            For Each FootCavity In lstCavities
                                FC_Data = New CavityData(swApp, FootCavity, partDoc, LengthUnit)
                                If FC_Data.PrepareCavityForRead Then
                                    ' A missing "k-" plus port-application-name key makes the
                                    ' Collection lookup throw, which ends the loop for every
                                    ' remaining cavity.
                                    CopyUCOringIfExistsForCavity(CavIDColl("k-" & FC_Data.PortApplicationName), FC_Data, UCcoll, OringColl, copyAllUC, CutAndPaste)
                                End If
                            Next
                        End If
                    Else
                        ' The Collection is 1-based, so index 1 is its first ID.
                        CopyUCOringIfExistsForCavity(CavIDColl(1), oCavityData, UCcoll, OringColl, copyAllUC, CutAndPaste)
                    End If
                End If
            Catch ex As Exception
                ' Errors are shown to the user, not rethrown, so the caller cannot detect a
                ' failure.
                MsgBox(ex.Message, MsgBoxStyle.Critical, "MDTools")
            End Try
        End If
    End Sub
#End Region


End Class
