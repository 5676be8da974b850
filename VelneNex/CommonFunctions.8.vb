' Helpers that find, test and update faces carrying the group-BH attribute on a cavity feature,
' plus small utilities for refreshing a plane, redrawing, logging and styling controls on Windows
' 11. Each face method builds its attribute definitions on every call. It looks up a face's
' attribute under the older eight-parameter set and, failing that, under the newer ten-parameter
' set, then reads parameters such as HoleCavityID, HoleFootprintID and HoleMachiningID. The
' methods that walk a whole feature take the faces from GetFaces and keep only those whose owning
' feature shares the cavity feature's base name. All of them except the first-match search first
' read the expected footprint from the cavity's stored XML through GetStoredVirtualCavAttribute.
' These methods keep no state of their own between calls.
Imports VESTReadCavityData980.Extensions.classes
Partial Public Module CommonFunctions

    ''' <summary>
    ''' Finds the first face of oCavityFeature that comes from a feature with the same base name and
    ''' whose group-BH attribute has HoleCavityID equal to CavityID, ignoring case and surrounding
    ''' spaces, and hands it back through BHFace. When no face matches, or GetFaces returns Nothing,
    ''' BHFace keeps whatever the caller passed in, so a caller that tests it for Nothing afterwards
    ''' should clear it first. No footprint check is made here.
    ''' </summary>
    Public Sub GetBHCavityFaceFromGroupBHFeature(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByVal CavityID As String, ByRef BHFace As SolidWorks.Interop.sldworks.Face2)

        Dim oRefFaces As Object = Nothing
        Dim oFace As Object = Nothing
        Dim swFace As SolidWorks.Interop.sldworks.Face2 = Nothing
        Dim BHFaceColl As New Collection
        Dim swEnt As SolidWorks.Interop.sldworks.Entity
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim swParam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim FPAttList As String
        Dim FPAttValue As String = ""

        oRefFaces = oCavityFeature.GetFaces()
        If oRefFaces IsNot Nothing Then
            ' The attribute set is defined, and its eight parameters are added in this order,
            ' before FindAttribute can match faces tagged with it; the boolean results in swReturn
            ' do not steer anything.
            swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)

            Dim swReturn As Boolean
            swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)


            Dim swAttDefOld As SolidWorks.Interop.sldworks.AttributeDef = swAttDef
            For Each oFace In oRefFaces
                swFace = oFace
                swAttDef = swAttDefOld
                Try
                    ' Both names lose their last Len(GROUPBHNAME) + 2 characters before they are
                    ' compared, so a face whose owning feature differs from the cavity feature
                    ' only in that tail counts as the same group. For instance, if GROUPBHNAME
                    ' were seven characters long, a 20-character name would be cut to its first 11
                    ' characters, then trimmed and upper-cased.
                    If Left(swFace.GetFeature().Name, Len(swFace.GetFeature().Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper() <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper() Then Continue For
                Catch ex As Exception
                    ' Left throws when the computed length is negative, that is when a name is
                    ' shorter than the removed tail, and a face whose GetFeature returns Nothing
                    ' raises a null reference. Either way that face is skipped and the search goes
                    ' on.
                    Continue For
                End Try

                swEnt = swFace
                ' The index 0 picks the first attribute of this definition on the face; any later
                ' instance is not looked at.
                swAtt = swEnt.FindAttribute(swAttDef, 0)
                If swAtt Is Nothing Then
                    ' A face without the older attribute set is searched again under the newer
                    ' set, which has two more parameters. swAttDef goes back to the older
                    ' definition at the start of the next face.
                    swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("Free", 1, 0, 0)
                    swAtt = swEnt.FindAttribute(swAttDef, 0)
                End If
                If swAtt IsNot Nothing Then
                    swParam = swAtt.GetParameter("HoleCavityID")
                    If swParam IsNot Nothing Then
                        ' ToUpperInvariant and Trim make the match blind to case and to leading or
                        ' trailing spaces, so " p100a " matches "P100A".
                        If Trim(CavityID.ToUpperInvariant()) = Trim(swParam.GetStringValue.ToUpperInvariant()) Then
                            BHFace = swFace
                            ' Returning at the first match means a second face with the same
                            ' cavity ID is never reported; GetAllCavityFacesOfBHFromGroupBHFeature
                            ' collects them all.
                            Exit Sub
                        End If
                    End If
                End If
            Next oFace
        End If
    End Sub

    ''' <summary>
    ''' Collects every face of oCavityFeature that comes from a feature with the same base name,
    ''' whose HoleCavityID equals CavityID and whose HoleFootprintID agrees with the footprint
    ''' stored on the cavity feature. The Collection is created in this call and comes back empty,
    ''' not Nothing, when no face matches or the feature has no faces. CavityID is passed ByRef but
    ''' only read.
    ''' </summary>
    Public Function GetAllCavityFacesOfBHFromGroupBHFeature(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, ByRef CavityID As String) As Collection
        Dim oRefFaces As Object = Nothing
        Dim oFace As Object = Nothing
        Dim swFace As SolidWorks.Interop.sldworks.Face2 = Nothing
        Dim BHFaceColl As New Collection
        Dim swEnt As SolidWorks.Interop.sldworks.Entity
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim swParam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim FPAttList As String
        Dim FPAttValue As String = ""
        Dim VirtualCavityAttribute As String

        ' The cavity's stored structure string is read once, before any face is visited, and
        ' parsed as XML like the sample below; its FootPrintID becomes the footprint that every
        ' face must match.
        VirtualCavityAttribute = CommonFunctions.GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)

        '<FOOTPRINT>
        '  <FootPrintID>P1450 LAM</FootPrintID>
        '<XDIM>2.284800000</XDIM> <YDIM>2.284800000</YDIM>
        '</FOOTPRINT>
        FPAttList = VirtualCavityAttribute
        If FPAttList IsNot Nothing Then
            Try
                Dim xmlDoc As New Xml.XmlDocument
                ' With the resolver cleared, LoadXml does not fetch any external DTD or entity
                ' that the stored text might reference.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(FPAttList)
                Dim oFoorPrintElem As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("FootPrintID")
                If oFoorPrintElem.Count > 0 Then
                    ' Only the first FootPrintID element counts, and its first child node supplies
                    ' the text, so the sample gives "P1450 LAM". An empty element has no child, so
                    ' Item(0) is Nothing, and the exception that follows is swallowed like any
                    ' parse error, leaving FPAttValue as the empty string.
                    FPAttValue = oFoorPrintElem.Item(0).ChildNodes.Item(0).InnerText.Trim
                End If

            Catch ex As Exception
            End Try
        End If

        oRefFaces = oCavityFeature.GetFaces()
        If oRefFaces IsNot Nothing Then
            swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)

            Dim swReturn As Boolean
            swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)


            Dim swAttDefOld As SolidWorks.Interop.sldworks.AttributeDef = swAttDef
            For Each oFace In oRefFaces
                swFace = oFace
                swAttDef = swAttDefOld
                Try
                    If Left(swFace.GetFeature().Name, Len(swFace.GetFeature().Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper() <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper() Then Continue For
                Catch ex As Exception
                    Continue For
                End Try

                swEnt = swFace
                swAtt = swEnt.FindAttribute(swAttDef, 0)
                If swAtt Is Nothing Then
                    swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("Free", 1, 0, 0)
                    swAtt = swEnt.FindAttribute(swAttDef, 0)
                End If
                If swAtt IsNot Nothing Then

                    ' The footprint test applies only when the attribute has a HoleFootprintID
                    ' parameter; without one the face goes straight to the cavity ID test. When
                    ' FPAttValue stayed empty, only faces whose stored footprint is blank pass; a
                    ' stored " " trims to "" and matches.
                    swParam = swAtt.GetParameter("HoleFootprintID")
                    If swParam IsNot Nothing Then
                        If FPAttValue.Trim.ToUpperInvariant() <> swParam.GetStringValue.ToUpperInvariant.Trim Then Continue For
                    End If

                    swParam = swAtt.GetParameter("HoleCavityID")
                    If swParam IsNot Nothing Then
                        ' The loop carries on after a match, so several faces of one cavity are
                        ' added, in the order GetFaces returned them.
                        If Trim(CavityID.ToUpperInvariant()) = Trim(swParam.GetStringValue.ToUpperInvariant()) Then BHFaceColl.Add(swFace)
                    End If
                End If
            Next oFace
        End If
        Return BHFaceColl
    End Function

    ''' <summary>
    ''' Writes NewMachID into HoleMachiningID on every face of oCavityFeature that passes the same
    ''' base-name, footprint and cavity ID filters as GetAllCavityFacesOfBHFromGroupBHFeature. Faces
    ''' that fail a filter or lack the parameter are left untouched, and nothing reports how many
    ''' faces changed.
    ''' </summary>
    Public Sub UpdateBHMachIDForGroupBH(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, NewMachID As String, CavityID As String)
        Dim oRefFaces As Object = Nothing
        Dim oFace As Object = Nothing
        Dim swFace As SolidWorks.Interop.sldworks.Face2 = Nothing
        Dim BHFaceColl As New Collection
        Dim swEnt As SolidWorks.Interop.sldworks.Entity
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim swParam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim FPAttList As String
        Dim FPAttValue As String = ""
        Dim VirtualCavityAttribute As String

        ' An unreadable, missing or empty FootPrintID leaves FPAttValue empty, which limits the
        ' update to faces whose stored footprint is blank or absent.
        VirtualCavityAttribute = CommonFunctions.GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)

        '<FOOTPRINT>
        '  <FootPrintID>P1450 LAM</FootPrintID>
        '<XDIM>2.284800000</XDIM> <YDIM>2.284800000</YDIM>
        '</FOOTPRINT>
        FPAttList = VirtualCavityAttribute
        If FPAttList IsNot Nothing Then
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(FPAttList)
                Dim oFoorPrintElem As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("FootPrintID")
                If oFoorPrintElem.Count > 0 Then
                    FPAttValue = oFoorPrintElem.Item(0).ChildNodes.Item(0).InnerText.Trim
                End If

            Catch ex As Exception
            End Try
        End If

        oRefFaces = oCavityFeature.GetFaces()
        If oRefFaces IsNot Nothing Then
            swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)

            Dim swReturn As Boolean
            swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)

            Dim swAttDefOld As SolidWorks.Interop.sldworks.AttributeDef = swAttDef
            For Each oFace In oRefFaces
                swFace = oFace
                swAttDef = swAttDefOld

                Try
                    If Left(swFace.GetFeature().Name, Len(swFace.GetFeature().Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper() <> Left(oCavityFeature.Name, Len(oCavityFeature.Name) - (Len(GROUPBHNAME) + 2)).Trim.ToUpper() Then Continue For
                Catch ex As Exception
                    Continue For
                End Try

                swEnt = swFace
                swAtt = swEnt.FindAttribute(swAttDef, 0)
                If swAtt Is Nothing Then
                    swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                    swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                    swReturn = swAttDef.AddParameter("Free", 1, 0, 0)
                    swAtt = swEnt.FindAttribute(swAttDef, 0)
                End If

                If swAtt IsNot Nothing Then
                    swParam = swAtt.GetParameter("HoleFootprintID")
                    If swParam IsNot Nothing Then

                        If FPAttValue.Trim.ToUpperInvariant <> swParam.GetStringValue.ToUpperInvariant.Trim Then Continue For

                    End If
                    swParam = swAtt.GetParameter("HoleCavityID")
                    If swParam IsNot Nothing Then
                        If Trim(CavityID.ToUpperInvariant()) = Trim(swParam.GetStringValue.ToUpperInvariant()) Then
                            swParam = Nothing
                            swParam = swAtt.GetParameter("HoleMachiningID")                        'GUI10532
                            If swParam IsNot Nothing Then
                                ' An empty NewMachID is stored as a single space, so the parameter
                                ' is never set to an empty string; any other value, even one made
                                ' only of spaces, is written as given.
                                swReturn = swParam.SetStringValue2(IIf(NewMachID = "", " ", NewMachID), 2, "")
                            End If
                        End If
                    End If
                    ' Any value left in the legacy Err object is cleared before the next face; a
                    ' non-zero Err.Number converts to True.
                    If Err.Number Then Call Err.Clear()
                    swParam = Nothing
                End If
            Next oFace
        End If

    End Sub

    ''' <summary>
    ''' Makes a reference plane regenerate by writing its own definition back unchanged. The plane
    ''' is selected with append set to True, so existing selections are kept. On SolidWorks feature
    ''' data, AccessSelections comes before ModifyDefinition, which applies the definition and
    ''' releases the accessed selections.
    ''' </summary>
    Public Sub RefreshPlane(oPlane As SolidWorks.Interop.sldworks.RefPlane, oPartDoc As SolidWorks.Interop.sldworks.ModelDoc2)
        Dim swSelMgr As SolidWorks.Interop.sldworks.SelectionMgr
        Dim swEnt As SolidWorks.Interop.sldworks.Entity
        Dim swFeat As SolidWorks.Interop.sldworks.Feature = Nothing
        Dim swRefPlaneFeatData As SolidWorks.Interop.sldworks.RefPlaneFeatureData = Nothing
        Dim bRet As Boolean
        bRet = False
        swSelMgr = oPartDoc.SelectionManager
        swEnt = oPlane
        bRet = swEnt.Select2(True, 0)
        ' oPlane is used both as an Entity for selection and as a Feature for its definition, so
        ' the object passed in must support both interfaces or the cast throws
        ' InvalidCastException.
        swFeat = oPlane
        swRefPlaneFeatData = swFeat.GetDefinition
        swRefPlaneFeatData.AccessSelections(oPartDoc, Nothing)
        swFeat.ModifyDefinition(swRefPlaneFeatData, oPartDoc, Nothing)

    End Sub

    ''' <summary>
    ''' Repaints the model's active view. ActiveView is not checked, so a model shown in no view
    ''' raises a null reference here; swView is set to Nothing only to drop the reference.
    ''' </summary>
    Public Sub UpdatedSolidworksGraphicRedraw(swModel As SolidWorks.Interop.sldworks.ModelDoc2)

        Dim swView As SolidWorks.Interop.sldworks.ModelView

        swView = swModel.ActiveView
        swView.GraphicsRedraw(Nothing)
        swView = Nothing

    End Sub

    ''' <summary>
    ''' Appends one line to a fixed log file: the current time in the culture's long time format
    ''' inside brackets, a tab, then the text, as in "[10:15:30 AM]" followed by a tab and the
    ''' message. StreamWriter creates the file when it is absent but not its folder, and a missing
    ''' folder, locked file or other error is swallowed, so logging does not interrupt the caller.
    ''' </summary>
    Public Sub WriteToLog(txtToWrite As String)
        Try
            Dim fileName As String = My.Computer.FileSystem.CombinePath("C:\VEST", "SlownessChangeFace.log")
            Using writer As New IO.StreamWriter(fileName, True)
                writer.WriteLine("[" + DateAndTime.Now.ToLongTimeString() + "]" + ControlChars.Tab + txtToWrite)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restyles a CheckBox or RadioButton, passed late-bound as Object, only when
    ''' Utility.CheckIfWindows11 reports Windows 11; elsewhere the control is left as it is. The
    ''' colors follow Checked at the moment of the call, so callers must run it again after the
    ''' state changes. An object lacking FlatStyle, Checked, BackColor or FlatAppearance fails at
    ''' run time with a missing member error.
    ''' </summary>
    Public Sub ChangeAppearanceOfCheckBoxForWin11(oChkboxOrRadioBtn As Object)
        Dim oForm As New VESTReadCavityData980.Extensions.classes.Utility
        If oForm.CheckIfWindows11 Then
            oChkboxOrRadioBtn.FlatStyle = FlatStyle.Flat
            ' Checked controls get the first fill and border pair; unchecked ones get a white fill
            ' with a grey border.
            If oChkboxOrRadioBtn.Checked = True Then
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(99, 184, 255)
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(65, 105, 225)
            Else
                oChkboxOrRadioBtn.BackColor = Color.FromArgb(255, 255, 255)
                oChkboxOrRadioBtn.FlatAppearance.BorderColor = Color.FromArgb(189, 189, 189)
            End If
        End If
        oForm = Nothing
    End Sub

    ''' <summary>
    ''' Tells whether the face's group-BH attribute records the same footprint as oCavityFeature's
    ''' stored structure, comparing trimmed text without regard to case. oCavityFeature supplies
    ''' only that footprint, and neither the face's owning feature nor its cavity ID is checked. The
    ''' result is False when the face is Nothing, has no attribute under either set, or lacks
    ''' HoleFootprintID, because the function then reaches its end and returns the Boolean default.
    ''' </summary>
    Public Function IsBHFaceHasOwnerFeatureofSameFP(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, ByRef oCavityFeature As SolidWorks.Interop.sldworks.Feature, oFace As SolidWorks.Interop.sldworks.Face2) As Boolean

        Dim BHFaceColl As New Collection
        Dim swEnt As SolidWorks.Interop.sldworks.Entity
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim swParam As SolidWorks.Interop.sldworks.Parameter = Nothing
        Dim FPAttList As String
        Dim FPAttValue As String = ""
        Dim VirtualCavityAttribute As String

        VirtualCavityAttribute = CommonFunctions.GetStoredVirtualCavAttribute(oApplication, oApplication.ActiveDoc, oCavityFeature, ATTB_FEATURECAVITYSTRUCTURE)

        FPAttList = VirtualCavityAttribute
        ' As in the collection method, an unreadable or empty FootPrintID leaves FPAttValue empty,
        ' and then only a blank stored footprint gives True.
        If FPAttList IsNot Nothing Then
            Try
                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(FPAttList)
                Dim oFoorPrintElem As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("FootPrintID")
                If oFoorPrintElem.Count > 0 Then
                    FPAttValue = oFoorPrintElem.Item(0).ChildNodes.Item(0).InnerText.Trim
                End If

            Catch ex As Exception
            End Try
        End If

        If oFace IsNot Nothing Then
            swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)

            Dim swReturn As Boolean
            swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)


            swEnt = oFace
            swAtt = swEnt.FindAttribute(swAttDef, 0)
            ' The newer set is tried only when the older one is absent, so a face tagged under
            ' both sets is read through the older set.
            If swAtt Is Nothing Then
                swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
                swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
                swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)
                swReturn = swAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                swReturn = swAttDef.AddParameter("Free", 1, 0, 0)
                swAtt = swEnt.FindAttribute(swAttDef, 0)
            End If

            If swAtt IsNot Nothing Then
                swParam = swAtt.GetParameter("HoleFootprintID")
                If swParam IsNot Nothing Then
                    If FPAttValue.Trim.ToUpperInvariant <> swParam.GetStringValue.ToUpperInvariant.Trim Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    ' This branch runs only when the attribute lacks HoleFootprintID; after
                    ' clearing Err it falls through to the False default.
                    If Err.Number Then Call Err.Clear()
                    swParam = Nothing
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Reads the trimmed HoleCavityID from a face's group-BH attribute, looking under the older set
    ''' first and then the newer one. When the face is Nothing, carries no attribute under either
    ''' set, or lacks the parameter, the result is Nothing rather than an empty string, so callers
    ''' that compare it must allow for that.
    ''' </summary>
    Public Function GetCavityIDFromBHFace(ByRef oApplication As SolidWorks.Interop.sldworks.SldWorks, oFace As SolidWorks.Interop.sldworks.Face2) As String

        Dim BHFaceColl As New Collection
        Dim swEnt As SolidWorks.Interop.sldworks.Entity
        Dim swAttDef As SolidWorks.Interop.sldworks.AttributeDef
        Dim swAtt As SolidWorks.Interop.sldworks.Attribute = Nothing
        Dim swParam As SolidWorks.Interop.sldworks.Parameter = Nothing

        If oFace IsNot Nothing Then
            swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBH)

            Dim swReturn As Boolean
            swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
            swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
            swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)


            swEnt = oFace
            swAtt = swEnt.FindAttribute(swAttDef, 0)
            If swAtt Is Nothing Then
                swAttDef = oApplication.DefineAttribute(ATTSET_GROUPBHNew)
                swReturn = swAttDef.AddParameter("HoleCavityID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("PortApplicationName", 1, 0, 0)
                swReturn = swAttDef.AddParameter("HoleFootprintID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("CavityVersion", 1, 0, 0)
                swReturn = swAttDef.AddParameter("PersistentID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("HoleMachiningID", 1, 0, 0)
                swReturn = swAttDef.AddParameter("CavityXDim", 1, 0, 0)
                swReturn = swAttDef.AddParameter("CavityYDim", 1, 0, 0)
                swReturn = swAttDef.AddParameter("IsDimensionFromThisCavity", 1, 0, 0)
                swReturn = swAttDef.AddParameter("Free", 1, 0, 0)
                swAtt = swEnt.FindAttribute(swAttDef, 0)
            End If

            If swAtt IsNot Nothing Then
                swParam = swAtt.GetParameter("HoleCavityID")
                If swParam IsNot Nothing Then
                    ' Assigning to the function name sets the return value without leaving the
                    ' function, so the Err cleanup below still runs.
                    GetCavityIDFromBHFace = swParam.GetStringValue.Trim()
                End If
                If Err.Number Then Call Err.Clear()
                swParam = Nothing
            End If
        End If
    End Function


End Module
