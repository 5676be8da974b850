' Stand-in for the CAD host: the application object, its frame, command manager, attribute definitions and modeler.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    ''' <summary>The host application: its documents, the active one, preferences, selection filters and add-ins.</summary>
    Public Class SldWorks
        Private ReadOnly docs As New List(Of ModelDoc2)
        Private active As ModelDoc2
        Private ReadOnly toggles As New Dictionary(Of Integer, Boolean)
        Private ReadOnly filters As New Dictionary(Of Integer, Boolean)
        Private applyFilter As Boolean
        Private ReadOnly addIns As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly commandManagers As New Dictionary(Of Integer, CommandManager)
        Private ReadOnly mathUtil As New MathUtility
        Private ReadOnly theFrame As New Frame
        Private ReadOnly theModeler As New Modeler
        Private partCount As Integer

        ''' <summary>The object whose public methods are the add-in's command callbacks.</summary>
        Friend CallbackObject As Object

        ''' <summary>Makes a new part (a rectangular block), adds it to the documents and makes it active.</summary>
        Public Function NewPart() As PartDoc
            partCount += 1
            Dim part As New PartDoc(Me, "Part" & partCount)
            docs.Add(part)
            active = part
            Return part
        End Function

        ''' <summary>Adds a loaded add-in under its name, as GetAddInObject finds it.</summary>
        Public Sub RegisterAddIn(ByVal name As String, ByVal addIn As Object)
            addIns(name) = addIn
        End Sub

        Public ReadOnly Property ActiveDoc As Object
            Get
                Return active
            End Get
        End Property

        Public Function ActivateDoc(ByVal Name As String) As Object
            For Each d As ModelDoc2 In docs
                If String.Equals(d.GetTitle(), Name, StringComparison.OrdinalIgnoreCase) Then
                    active = d
                    Return d
                End If
            Next
            Return Nothing
        End Function

        Public Function GetMathUtility() As Object
            Return mathUtil
        End Function

        Public Function GetModeler() As Object
            Return theModeler
        End Function

        Public Function Frame() As Frame
            Return theFrame
        End Function

        Public Function IFrameObject() As Frame
            Return theFrame
        End Function

        ''' <summary>
        ''' FrameLeft, FrameTop and FrameState are fixed at 0 in this stub, whereas SolidWorks
        ''' reports the actual position and state of its main window.
        ''' </summary>
        Public ReadOnly Property FrameLeft As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property FrameTop As Integer
            Get
                Return 0
            End Get
        End Property

        Public ReadOnly Property FrameState As Integer
            Get
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' This stub always returns this fixed revision, while SolidWorks returns the revision of
        ''' the running host.
        ''' </summary>
        Public Function RevisionNumber() As String
            Return "30.0.0"
        End Function

        Public Function GetUserPreferenceToggle(ByVal UserPreferenceValue As Integer) As Boolean
            Dim v As Boolean
            toggles.TryGetValue(UserPreferenceValue, v)
            Return v
        End Function

        Public Sub SetUserPreferenceToggle(ByVal UserPreferenceValue As Integer, ByVal OnFlag As Boolean)
            toggles(UserPreferenceValue) = OnFlag
        End Sub

        ''' <summary>No integer preference is set in the stand-in: 0.</summary>
        Public Function GetUserPreferenceIntegerValue(ByVal UserPreferenceValue As Integer) As Integer
            ' UserPreferenceValue is ignored here, unlike SolidWorks, which returns the stored
            ' value of the named preference.
            Return 0
        End Function

        Public Function GetApplySelectionFilter() As Boolean
            Return applyFilter
        End Function

        Public Sub SetApplySelectionFilter(ByVal State As Boolean)
            applyFilter = State
        End Sub

        ''' <summary>The selection types whose filter is on.</summary>
        Public Function GetSelectionFilters() As Object
            Dim l As New List(Of Integer)
            For Each kv As KeyValuePair(Of Integer, Boolean) In filters
                If kv.Value Then l.Add(kv.Key)
            Next
            If l.Count = 0 Then Return Nothing
            Return l.ToArray()
        End Function

        Friend Function GetSelectionFilter(ByVal SelType As Integer) As Boolean
            Dim v As Boolean
            filters.TryGetValue(SelType, v)
            Return v
        End Function

        Public Sub SetSelectionFilter(ByVal SelType As Integer, ByVal State As Boolean)
            filters(SelType) = State
        End Sub

        Public Sub SetSelectionFilters(ByVal SelType As Object, ByVal State As Boolean)
            If SelType Is Nothing Then Return
            If TypeOf SelType Is Array Then
                For Each t As Object In CType(SelType, Array)
                    filters(CInt(t)) = State
                Next
            Else
                filters(CInt(SelType)) = State
            End If
        End Sub

        ''' <summary>True when a pick of this type passes the selection filters.</summary>
        Friend Function PassesFilter(ByVal SelType As Integer) As Boolean
            If Not applyFilter Then Return True
            If Not filters.ContainsValue(True) Then Return True
            Return GetSelectionFilter(SelType)
        End Function

        ''' <summary>Runs one of the host's own commands: the stand-in has none, so nothing happens.</summary>
        Public Function RunCommand(ByVal CommandID As Integer, ByVal NewTitle As String) As Boolean
            ' CommandID and NewTitle are ignored and the result is always False, whereas
            ' SolidWorks runs the command with that ID.
            Return False
        End Function

        ''' <summary>
        ''' The body is empty, so the setting is not kept; SolidWorks uses it to decide whether
        ''' failed features are still created.
        ''' </summary>
        Public Sub AllowFailedFeatureCreation(ByVal YesNo As Boolean)
        End Sub

        ''' <summary>A new definition of attributes of this name: it makes no instance until its parameters are added and it is registered.</summary>
        Public Function DefineAttribute(ByVal Name As String) As Object
            Return New AttributeDef(Name)
        End Function

        Public Function GetAddInObject(ByVal clsid As String) As Object
            Dim o As Object = Nothing
            addIns.TryGetValue(clsid, o)
            Return o
        End Function

        ''' <summary>
        ''' Only the callback object is kept: ModuleHandle and Cookie are ignored and the result is
        ''' always True. RunAddInCommand later calls methods on that object by name.
        ''' </summary>
        Public Function SetAddinCallbackInfo(ByVal ModuleHandle As Long, ByVal AddinCallbacks As Object, ByVal Cookie As Integer) As Boolean
            CallbackObject = AddinCallbacks
            Return True
        End Function

        Public Function GetCommandManager(ByVal Cookie As Integer) As CommandManager
            Dim cm As CommandManager = Nothing
            If Not commandManagers.TryGetValue(Cookie, cm) Then
                cm = New CommandManager(Me)
                commandManagers(Cookie) = cm
            End If
            Return cm
        End Function

        ''' <summary>Every command the add-ins registered, in order.</summary>
        Public Function GetCommands() As List(Of CommandItem)
            Dim l As New List(Of CommandItem)
            For Each cm As CommandManager In commandManagers.Values
                For Each g As CommandGroup In cm.Groups
                    l.AddRange(g.Items)
                Next
            Next
            Return l
        End Function

        ''' <summary>Runs a registered command as a click on it does: its callback is called by name on the callback object.</summary>
        Public Function RunAddInCommand(ByVal name As String) As Boolean
            For Each c As CommandItem In GetCommands()
                If String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase) Then
                    ' An error in the add-in's command does not end the host: it is reported.
                    Try
                        CallByName(CallbackObject, c.CallbackFunction, CallType.Method)
                    Catch ex As Exception
                        Console.Error.WriteLine(name & ": " & ex.GetBaseException().Message)
                    End Try
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    ''' <summary>The host's main window.</summary>
    Public Class Frame
        ''' <summary>The handle of the host's main window (0 while it has none).</summary>
        Friend Handle As Integer

        Public Function GetHWnd() As Integer
            Return Handle
        End Function

        Public Function GetStatusBarPane() As StatusBarPane
            Return New StatusBarPane
        End Function
    End Class

    Public Class StatusBarPane
        Public Property Visible As Boolean
    End Class

    Public Class CommandManager
        Private ReadOnly app As SldWorks
        Friend ReadOnly Groups As New List(Of CommandGroup)

        Friend Sub New(ByVal app As SldWorks)
            Me.app = app
        End Sub

        ''' <summary>
        ''' Only UserID is used. The title, tooltip, hint and position, which SolidWorks shows on
        ''' the group's menu and toolbar, are dropped, and Errors is always 0.
        ''' </summary>
        Public Function CreateCommandGroup2(ByVal UserID As Integer, ByVal Title As String, ByVal ToolTip As String, ByVal Hint As String, ByVal Position As Integer, ByVal IgnorePreviousVersion As Boolean, ByRef Errors As Integer) As CommandGroup
            Dim g As New CommandGroup(UserID)
            Groups.Add(g)
            Errors = 0
            Return g
        End Function

        Public Function RemoveCommandGroup(ByVal UserID As Integer) As Boolean
            Return Groups.RemoveAll(Function(g) g.UserID = UserID) > 0
        End Function
    End Class

    Public Class CommandGroup
        Friend ReadOnly UserID As Integer
        Friend ReadOnly Items As New List(Of CommandItem)
        Public Property HasToolbar As Boolean
        Public Property HasMenu As Boolean

        Friend Sub New(ByVal UserID As Integer)
            Me.UserID = UserID
        End Sub

        ''' <summary>
        ''' EnableMethod is ignored, so no enable callback is ever called, whereas SolidWorks calls
        ''' it to enable or grey out the command. Only the name and the callback are kept.
        ''' </summary>
        Public Function AddCommandItem2(ByVal Name As String, ByVal Position As Integer, ByVal HintString As String, ByVal ToolTip As String, ByVal ImageListIndex As Integer, ByVal CallbackFunction As String, ByVal EnableMethod As String, ByVal UserID As Integer, ByVal MenuTBOption As Integer) As Integer
            Items.Add(New CommandItem(Name, CallbackFunction))
            Return Items.Count - 1
        End Function

        ''' <summary>
        ''' Nothing is created and the result is always True, while SolidWorks builds the group's
        ''' menus and toolbars here.
        ''' </summary>
        Public Function Activate() As Boolean
            Return True
        End Function
    End Class

    ''' <summary>One registered command: its name and the callback method it runs.</summary>
    Public Class CommandItem
        Public ReadOnly Property Name As String
        Friend ReadOnly CallbackFunction As String

        Friend Sub New(ByVal Name As String, ByVal CallbackFunction As String)
            Me.Name = Name
            Me.CallbackFunction = CallbackFunction
        End Sub
    End Class

    ''' <summary>Makes temporary bodies (previews): they hold their shape and show nothing.</summary>
    Public Class Modeler
        ''' <summary>
        ''' The cylinder and cone parameters are ignored in this stub, while SolidWorks builds the
        ''' temporary body from them.
        ''' </summary>
        Public Function CreateBodyFromCyl(ByVal CylParams As Object) As Object
            Return New Body2(Nothing, True)
        End Function

        Public Function CreateBodyFromCone(ByVal ConeParams As Object) As Object
            Return New Body2(Nothing, True)
        End Function

    End Class

    ''' <summary>The mouse of a model view (the add-in only holds it).</summary>
    Public Class Mouse
    End Class

    ''' <summary>A definition of attributes: named parameters, registered, then made into instances on entities.</summary>
    Public Class AttributeDef
        Public ReadOnly Property Name As String
        Friend ReadOnly Parameters As New List(Of AttributeParamDef)
        Private registered As Boolean

        Friend Sub New(ByVal Name As String)
            Me.Name = Name
        End Sub

        Public Function AddParameter(ByVal NameIn As String, ByVal Type As Integer, ByVal DefaultValue As Double, ByVal Options As Integer) As Boolean
            For Each p As AttributeParamDef In Parameters
                If String.Equals(p.Name, NameIn, StringComparison.OrdinalIgnoreCase) Then Return False
            Next
            Parameters.Add(New AttributeParamDef With {.Name = NameIn, .Type = Type, .DefaultValue = DefaultValue})
            Return True
        End Function

        Public Function Register() As Boolean
            registered = True
            Return True
        End Function

        ''' <summary>A new instance on OwnerEntity (a feature, face ... or Nothing for the part); Nothing until the definition is registered, or when the name is taken.</summary>
        Public Function CreateInstance5(ByVal OwnerDoc As Object, ByVal OwnerEntity As Object, ByVal NameIn As String, ByVal Options As Integer, ByVal ConfigurationOption As Integer) As Object
            If Not registered Then Return Nothing
            Dim doc As ModelDoc2 = TryCast(OwnerDoc, ModelDoc2)
            If doc Is Nothing Then Return Nothing
            If doc.IsNameUsedInternal(swNameType_e.swAttributeName, NameIn) Then Return Nothing
            Dim a As New Attribute(doc, Me, NameIn, OwnerEntity)
            doc.AddAttribute(a)
            Return a
        End Function
    End Class

    Friend Class AttributeParamDef
        Public Name As String
        Public Type As Integer
        Public DefaultValue As Double
    End Class

    ''' <summary>An attribute instance: its parameters, shown in the tree as a feature of type "Attribute".</summary>
    Public Class Attribute
        Inherits Feature
        Friend ReadOnly Definition As AttributeDef
        Friend ReadOnly Owner As Object
        Friend ReadOnly Params As New List(Of Parameter)

        Friend Sub New(ByVal doc As ModelDoc2, ByVal def As AttributeDef, ByVal Name As String, ByVal Owner As Object)
            MyBase.New(doc, Name, "Attribute")
            Specific = Me
            Definition = def
            Me.Owner = Owner
            For Each p As AttributeParamDef In def.Parameters
                Params.Add(New Parameter(p.Name, p.Type, p.DefaultValue))
            Next
        End Sub

        Public Function GetName() As String
            Return Name
        End Function

        Public Shadows Function GetDefinition() As Object
            Return Definition
        End Function

        Public Function GetParameter(ByVal NameIn As String) As Object
            For Each p As Parameter In Params
                If String.Equals(p.Name, NameIn, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            Return Nothing
        End Function

        ''' <summary>Removes the attribute from its part.</summary>
        Public Function Delete(ByVal RecordUndo As Boolean) As Boolean
            If Doc Is Nothing Then Return False
            Doc.RemoveFeature(Me)
            Return True
        End Function
    End Class

    ''' <summary>A parameter of an attribute: a double or a string value.</summary>
    Public Class Parameter
        Public ReadOnly Property Name As String
        Public ReadOnly Property Type As Integer
        Private dblValue As Double
        Private strValue As String = ""

        Friend Sub New(ByVal Name As String, ByVal Type As Integer, ByVal DefaultValue As Double)
            Me.Name = Name
            Me.Type = Type
            dblValue = DefaultValue
        End Sub

        Public Function GetStringValue() As String
            Return strValue
        End Function

        ''' <summary>
        ''' ConfigurationOption and ConfigurationName are ignored by both setters, so one value
        ''' serves every configuration, unlike SolidWorks.
        ''' </summary>
        Public Function SetStringValue2(ByVal StringValue As String, ByVal ConfigurationOption As Integer, ByVal ConfigurationName As String) As Boolean
            strValue = If(StringValue, "")
            Return True
        End Function

        Public Function GetDoubleValue() As Double
            Return dblValue
        End Function

        Public Function SetDoubleValue2(ByVal Value As Double, ByVal ConfigurationOption As Integer, ByVal ConfigurationName As String) As Boolean
            dblValue = Value
            Return True
        End Function

        Friend Function ValueText() As String
            If strValue <> "" Then Return strValue
            Return dblValue.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
