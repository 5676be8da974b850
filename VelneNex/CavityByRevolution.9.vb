' Validates the open part document and the shared selected cavity before inserting an orifice plug
' or an offset hole, then hands off to the matching plane-creation routine. Each entry point reads
' the alpha and beta angles from selectedCavityData as text, treats blank text as zero, and passes
' them back to the caller through ByRef parameters. Both orifice plug paths clear
' selectedCavityData and selectedFeature after a successful creation, so they must be set again
' before the next insertion. Failed checks show a localized message and return False.
Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports System.Text
Imports System.Windows.Threading
Imports CavityXSectionControl980
Imports Microsoft.Win32
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports VESTAssyEnvelope980
Imports VESTCavityBrowser980
Imports VESTCavityGraphics980
Imports VESTCavityStructure980
Imports VESTColorCavity980
Imports VESTCreateSlot980
Imports VESTDRC980
Imports VESTLockCheck980
Imports VESTManifold980
Imports VESTMDToolsSettings980
Imports VESTNetColor980
Imports VESTORingGroove980
Imports VESTReadCavityData980
Imports TeltaTo980
Imports VESTVirtualFeature980
Imports VESTEmbossText980
Imports VestLocalization

Partial Public Class CavityByRevolution
#Region "Orifice Plug"

    ''' <summary>
    ''' Checks run in this order: the document must be a part, the ID must be unique unless merging
    ''' is checked, and BH or LP cavities are rejected. A DH cavity that is not a footprint needs a
    ''' Yes from the user. Answering No returns True without creating anything.
    ''' </summary>
    Friend Function InsertOrificePlugOnCavity(ByRef oOrificePlugFormObj As FInsertOrificePlugOnCavity, ByRef orificePlugCavity As Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0) As Boolean

        'Trapping the error for empty part document
        If partDoc Is Nothing OrElse Not partDoc.GetType = swDocumentTypes_e.swDocPART Then
            ' The reference is cleared when it points to a non-part document, so later code sees
            ' Nothing rather than a drawing or an assembly.
            partDoc = Nothing
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), vbInformation, "MDTools")
            Return False
        End If

        ' The duplicate ID test is skipped when merging is checked, so a merged insertion may
        ' reuse an existing ID.
        If oOrificePlugFormObj.optMergeCavities.CheckState = CheckState.Unchecked Then

            'Check for valid handle id
            If CheckDuplicateCompID(swApp, Trim(oOrificePlugFormObj.txtComponentID.Text)) Then
                MsgBox(resManager.GetString("CavityIdAlreadyExists") & resManager.GetString("PleaseEnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
                Return False
            End If
        End If

        If UCaseN(selectedCavityData.CavityType) = "BH" Or UCaseN(selectedCavityData.CavityType) = "LP" Then
            MsgBox(resManager.GetString("CannotInsertAOrificePlugInThisTypeOfCavity"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If

        ' A footprint drill hole bypasses the confirmation prompt and goes straight on to the
        ' angle reading.
        If UCaseN(selectedCavityData.CavityType) = "DH" And Not (selectedCavityData.IsFootPrint = True) Then

            Dim nMsgBoxAns As MsgBoxResult
            nMsgBoxAns = MsgBox(resManager.GetString("InsertingOrificePlugInADrillHoleContinue") & vbNewLine & vbNewLine & resManager.GetString("DoYouWantToContinue"), (MsgBoxStyle.YesNo + MsgBoxStyle.Information), "MDTools")
            If nMsgBoxAns = MsgBoxResult.No Then
                Return True
            End If
        End If

        'Get the Alpha and Beta angles.
        If Not Trim(selectedCavityData.AngleAlpha) = "" Then
            ' Surrounding spaces are trimmed first, so " 30 " gives 30. Text that is not numeric
            ' makes CDbl throw rather than fall back to zero.
            dAngleAlpha = CDbl(Trim(selectedCavityData.AngleAlpha))
        Else
            dAngleAlpha = 0
        End If

        If Not Trim(selectedCavityData.AngleBeta) = "" Then
            dAngleBeta = CDbl(Trim(selectedCavityData.AngleBeta))
        Else
            dAngleBeta = 0
        End If

        ' The shared selection is cleared only on success, so it stays available for a retry after
        ' a failure.
        If CreatePlaneOrificePlugOnCavity(oOrificePlugFormObj, orificePlugCavity, dAngleBeta, dAngleAlpha) Then
            selectedCavityData = Nothing
            selectedFeature = Nothing
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Unlike the form-based path, this one does no document, duplicate ID or cavity type checks.
    ''' It passes oEmbossText through to the creation routine unchanged.
    ''' </summary>
    Friend Function InsertOrificePlugOnCavityHI(ByRef oOrificePlugFormObj As frmSelectOrificeCavity, ByRef orificePlugCavity As Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oEmbossText As EmbossText = Nothing) As Boolean

        'Get the Alpha and Beta angles.
        If Not Trim(selectedCavityData.AngleAlpha) = "" Then
            dAngleAlpha = CDbl(Trim(selectedCavityData.AngleAlpha))
        Else
            dAngleAlpha = 0
        End If

        If Not Trim(selectedCavityData.AngleBeta) = "" Then
            dAngleBeta = CDbl(Trim(selectedCavityData.AngleBeta))
        Else
            dAngleBeta = 0
        End If

        If CreatePlaneOrificePlugOnCavityHI(oOrificePlugFormObj, orificePlugCavity, dAngleBeta, dAngleAlpha, oEmbossText) Then
            selectedCavityData = Nothing
            selectedFeature = Nothing
            Return True
        Else
            Return False
        End If

    End Function

#End Region
#Region "Offset Hole"

    Friend Function InsertOffsetHole(ByRef oOffsetHoleFormObj As FInsertOffsetHole, ByRef offsetHoleCavity As Cavity, Optional ByRef dAngleBeta As Double = 0, Optional ByRef dAngleAlpha As Double = 0, Optional ByRef oface As Face2 = Nothing, Optional ByRef oInsertionPoint As MathPoint = Nothing) As Boolean

        ' A missing document gets a message, but a document that is not a part returns False with
        ' no message.
        If partDoc Is Nothing Then
            MsgBox(resManager.GetString("APartDocumentShouldBeOpenedForThisCommandToRunProperly"), vbInformation, "MDTools")
            Return False
        End If

        If Not partDoc.GetType = swDocumentTypes_e.swDocPART Then Return False

        'Check for valid handle id
        If CheckDuplicateCompID(swApp, Trim(oOffsetHoleFormObj.txtComponentID.Text)) Then
            MsgBox(resManager.GetString("CavityIdAlreadyExists") & resManager.GetString("EnterADifferentCavityId"), MsgBoxStyle.Information, "MDTools")
            Return False
        End If

        'Get the Alpha and Beta angles.
        If Not Trim(selectedCavityData.AngleAlpha) = "" Then
            dAngleAlpha = CDbl(Trim(selectedCavityData.AngleAlpha))
        Else
            dAngleAlpha = 0
        End If

        If Not Trim(selectedCavityData.AngleBeta) = "" Then
            dAngleBeta = CDbl(Trim(selectedCavityData.AngleBeta))
        Else
            dAngleBeta = 0
        End If

        ' The face and insertion point are forwarded unchanged. This path does not clear
        ' selectedCavityData or selectedFeature after success.
        If CreatePlaneOffsetHole(oOffsetHoleFormObj, offsetHoleCavity, dAngleBeta, dAngleAlpha, oface, oInsertionPoint) Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

End Class
