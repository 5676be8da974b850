' Stand-in for the CAD host: entities of a part (features, faces, edges, bodies, planes), dimensions and annotations.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    ''' <summary>Anything that can be selected and carry attributes.</summary>
    Public Class Entity
        Friend Doc As ModelDoc2

        ''' <summary>The selection type of this entity (swSelectType_e).</summary>
        Friend Overridable ReadOnly Property SelType As Integer
            Get
                Return swSelectType_e.swSelNOTHING
            End Get
        End Property

        ''' <summary>Where a pick on this entity lands (used when it is selected without a point).</summary>
        Friend Overridable Function PickPoint() As Double()
            Return New Double() {0, 0, 0}
        End Function

        Public Function Select4(ByVal Append As Boolean, ByVal Data As Object) As Boolean
            If Doc Is Nothing Then Return False
            Dim mark As Integer = 0
            If TypeOf Data Is SelectData Then mark = CType(Data, SelectData).Mark
            Return Doc.SelectEntity(Me, Append, mark, Nothing)
        End Function

        Public Function Select2(ByVal Append As Boolean, ByVal Mark As Integer) As Boolean
            If Doc Is Nothing Then Return False
            Return Doc.SelectEntity(Me, Append, Mark, Nothing)
        End Function

        Public Function [Select](ByVal Append As Boolean) As Boolean
            Return Select2(Append, 0)
        End Function

        Public Function Select3(ByVal Append As Boolean, ByVal Data As Object) As Boolean
            Return Select4(Append, Data)
        End Function

        Public Function DeSelect() As Boolean
            If Doc Is Nothing Then Return False
            Return Doc.DeSelectEntity(Me)
        End Function

        ''' <summary>
        ''' GetSafeEntity gives back this same object, unlike SOLIDWORKS, which returns a separate
        ''' safe entity that stays valid across rebuilds.
        ''' </summary>
        Public Function GetSafeEntity() As Object
            Return Me
        End Function

        ''' <summary>The WhichOne-th (0-based) attribute on this entity whose definition has the name of AttributeDef.</summary>
        Public Function FindAttribute(ByVal AttributeDef As Object, ByVal WhichOne As Integer) As Object
            If Doc Is Nothing OrElse AttributeDef Is Nothing Then Return Nothing
            Dim n As Integer = 0
            For Each a As Attribute In Doc.AllAttributes()
                If String.Equals(a.Definition.Name, CType(AttributeDef, AttributeDef).Name, StringComparison.OrdinalIgnoreCase) AndAlso a.Owner Is Me Then
                    If n = WhichOne Then Return a
                    n += 1
                End If
            Next
            Return Nothing
        End Function

        Public Overridable Shadows Function [GetType]() As Integer
            Return SelType
        End Function
    End Class

    ''' <summary>A feature of the tree: name, type name, suppression, sub-features, dimensions and its specific object.</summary>
    Public Class Feature
        Inherits Entity

        Private featName As String
        Friend TypeName As String
        Friend Suppressed As Boolean
        Friend HiddenInTree As Boolean
        Friend ID As Integer
        Friend ParentFeature As Feature
        Friend ReadOnly SubFeatures As New List(Of Feature)
        Friend ReadOnly Dimensions As New List(Of Dimension)
        Friend ReadOnly Faces As New List(Of Face2)
        Friend ReadOnly Parents As New List(Of Feature)
        Friend Specific As Object
        Friend Definition As Object
        Friend MaterialValues As Object
        ''' <summary>A cut's tool: the boxes it takes as its sketch and definition now stand (min x, y, z, max x, y, z each).</summary>
        Friend Tool As Func(Of Double()())
        ''' <summary>The error a cut reports when its tool misses the body (any code but none: the stand-in knows no other failure).</summary>
        Friend Const ErrorMissesBody As Integer = 1

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String, ByVal typeName As String)
            Me.Doc = doc
            featName = name
            Me.TypeName = typeName
        End Sub

        Friend Overrides ReadOnly Property SelType As Integer
            Get
                Select Case TypeName
                    Case "RefPlane" : Return swSelectType_e.swSelDATUMPLANES
                    Case "ProfileFeature" : Return swSelectType_e.swSelSKETCHES
                    Case "RevCut", "Cut", "Extrusion", "BaseBody", "AdvHoleWzd", "HoleWzd", "ICE" : Return swSelectType_e.swSelBODYFEATURES
                    Case Else : Return swSelectType_e.swSelFEATURES
                End Select
            End Get
        End Property

        Friend Overrides Function PickPoint() As Double()
            If Faces.Count > 0 Then Return Faces(0).PickPoint()
            Return MyBase.PickPoint()
        End Function

        Public Property Name As String
            Get
                Return featName
            End Get
            Set(ByVal value As String)
                ' The faces a cut made are named after it, and keep following its name.
                For Each fc As Face2 In Faces
                    If fc.Name = featName & " face" Then fc.Name = value & " face"
                Next
                featName = value
            End Set
        End Property

        ''' <summary>A dimension of the feature changed: geometry that follows it is moved.</summary>
        Friend Sub DimensionChanged()
            If TypeOf Specific Is PlaneFromOffset Then CType(Specific, PlaneFromOffset).Update()
        End Sub

        Public Function GetTypeName() As String
            Return TypeName
        End Function

        Public Function GetTypeName2() As String
            Return TypeName
        End Function

        Public Function GetID() As Integer
            Return ID
        End Function

        Public Function GetNextFeature() As Object
            If Doc Is Nothing Then Return Nothing
            Dim i As Integer = Doc.Features.IndexOf(Me)
            If i < 0 OrElse i + 1 >= Doc.Features.Count Then Return Nothing
            Return Doc.Features(i + 1)
        End Function

        Public Function GetFirstSubFeature() As Object
            If SubFeatures.Count = 0 Then Return Nothing
            Return SubFeatures(0)
        End Function

        Public Function GetNextSubFeature() As Object
            If ParentFeature Is Nothing Then Return Nothing
            Dim i As Integer = ParentFeature.SubFeatures.IndexOf(Me)
            If i < 0 OrElse i + 1 >= ParentFeature.SubFeatures.Count Then Return Nothing
            Return ParentFeature.SubFeatures(i + 1)
        End Function

        Public Function GetOwnerFeature() As Object
            Return ParentFeature
        End Function

        Public Function GetSpecificFeature2() As Object
            Return Specific
        End Function

        Public Function GetSpecificFeature() As Object
            Return Specific
        End Function

        Public Function GetDefinition() As Object
            Return Definition
        End Function

        ''' <summary>
        ''' Any definition is accepted, TopDoc and Component are ignored, and the result is always
        ''' True; the only thing it changes is a hole's first face. SOLIDWORKS rebuilds the feature
        ''' from the definition and returns False when that fails.
        ''' </summary>
        Public Function ModifyDefinition(ByVal Definition As Object, ByVal TopDoc As Object, ByVal Component As Object) As Boolean
            Me.Definition = Definition
            ' A hole's face follows its new elements.
            If TypeOf Definition Is AdvancedHoleFeatureData AndAlso Faces.Count > 0 Then Faces(0).FitHole(CType(Definition, AdvancedHoleFeatureData).GetNearSideElements())
            Return True
        End Function

        ''' <summary>The dimension of this feature (or of its sketch) named "D1" or "D1@Name".</summary>
        Public Function Parameter(ByVal Name As String) As Object
            Dim n As String = Name
            If n.Contains("@") Then n = n.Substring(0, n.IndexOf("@"c))
            For Each d As Dimension In Dimensions
                If String.Equals(d.Name, n, StringComparison.OrdinalIgnoreCase) Then Return d
            Next
            For Each s As Feature In SubFeatures
                For Each d As Dimension In s.Dimensions
                    If String.Equals(d.Name, n, StringComparison.OrdinalIgnoreCase) Then Return d
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>The dimensions of the feature, then those of the sketches it absorbed.</summary>
        Private Function DisplayedDimensions() As List(Of Dimension)
            Dim l As New List(Of Dimension)(Dimensions)
            For Each s As Feature In SubFeatures
                If TypeOf s Is Sketch Then l.AddRange(s.Dimensions)
            Next
            Return l
        End Function

        Public Function GetFirstDisplayDimension() As Object
            Dim l As List(Of Dimension) = DisplayedDimensions()
            If l.Count = 0 Then Return Nothing
            Return l(0).Display
        End Function

        Public Function GetNextDisplayDimension(ByVal DispDim As Object) As Object
            Dim l As List(Of Dimension) = DisplayedDimensions()
            For i As Integer = 0 To l.Count - 2
                If l(i).Display Is DispDim Then Return l(i + 1).Display
            Next
            Return Nothing
        End Function

        Public Function IsSuppressed() As Boolean
            Return Suppressed
        End Function

        ''' <summary>
        ''' The configuration arguments are ignored and a one-element array comes back, where
        ''' SOLIDWORKS gives one Boolean for each configuration asked for.
        ''' </summary>
        Public Function IsSuppressed2(ByVal Config_opt As Integer, ByVal Config_names As Object) As Object
            Return New Boolean() {Suppressed}
        End Function

        Public Sub SetUIState(ByVal StateType As Integer, ByVal Flag As Boolean)
            If StateType = swUIStates_e.swIsHiddenInFeatureMgr Then HiddenInTree = Flag
        End Sub

        Public Function GetFaces() As Object
            If Faces.Count = 0 Then Return Nothing
            Return Faces.Cast(Of Object).ToArray()
        End Function

        Public Function GetFaceCount() As Integer
            Return Faces.Count
        End Function

        Public Function GetParents() As Object
            If Parents.Count = 0 Then Return Nothing
            Return Parents.Cast(Of Object).ToArray()
        End Function

        Public Function GetChildren(Optional ByVal dummy As Object = Nothing) As Object
            If Doc Is Nothing Then Return Nothing
            Dim l As New List(Of Object)
            For Each f As Feature In Doc.AllFeatures()
                If f.Parents.Contains(Me) Then l.Add(f)
            Next
            If l.Count = 0 Then Return Nothing
            Return l.ToArray()
        End Function

        ''' <summary>An error when the feature is a cut, not suppressed, whose tool misses the body.</summary>
        Public Function GetErrorCode() As Integer
            If Tool Is Nothing OrElse Suppressed OrElse Doc Is Nothing OrElse Tool().All(Function(b) Doc.FeatureManager.Touches(b)) Then Return swFeatureError_e.swFeatureErrorNone
            Return ErrorMissesBody
        End Function

        ''' <summary>
        ''' IsWarning is always set to False here, so no error is ever reported as a warning;
        ''' SOLIDWORKS sets it to True when the feature's problem is only a warning.
        ''' </summary>
        Public Function GetErrorCode2(ByRef IsWarning As Boolean) As Integer
            IsWarning = False
            Return GetErrorCode()
        End Function

        ''' <summary>
        ''' The values are only stored, with both configuration arguments ignored, whereas
        ''' SOLIDWORKS changes the feature's appearance in the configurations named.
        ''' </summary>
        Public Function SetMaterialPropertyValues2(ByVal MaterialPropertyValues As Object, ByVal Config_opt As Integer, ByVal Config_names As Object) As Boolean
            MaterialValues = MaterialPropertyValues
            Return True
        End Function

    End Class

    ''' <summary>A face (the older name; every face made is a Face2).</summary>
    Public Class Face
        Inherits Entity

        Friend NormalVec(2) As Double
        Friend PointOn(2) As Double
        Friend BoxMin(2) As Double
        Friend BoxMax(2) As Double
        Friend IsPlanar As Boolean = True
        Friend Owner As Feature
        Friend OwnerBody As Body2
        Friend ReadOnly Edges As New List(Of Edge)
        Public Property Name As String = ""

        Friend Overrides ReadOnly Property SelType As Integer
            Get
                Return swSelectType_e.swSelFACES
            End Get
        End Property

        ''' <summary>The centre of the face.</summary>
        Friend Overrides Function PickPoint() As Double()
            Return New Double() {(BoxMin(0) + BoxMax(0)) / 2, (BoxMin(1) + BoxMax(1)) / 2, (BoxMin(2) + BoxMax(2)) / 2}
        End Function

        Public ReadOnly Property Normal As Object
            Get
                Return NormalVec.Clone()
            End Get
        End Property

        Public Function GetFeature() As Object
            Return Owner
        End Function

        ''' <summary>A hole's face: from its point on the start face down as deep as its elements go, as wide as the widest, within the body.</summary>
        Friend Sub FitHole(ByVal Elements As Object)
            If Not TypeOf Elements Is Array Then Exit Sub
            Dim depth As Double = 0, dia As Double = 0
            For Each e As Object In CType(Elements, Array)
                Dim el As AdvancedHoleElementData = TryCast(e, AdvancedHoleElementData)
                If el Is Nothing Then Continue For
                depth += Math.Max(el.BlindDepth, el.Length)
                dia = Math.Max(dia, el.Diameter)
            Next
            Dim box() As Double = If(OwnerBody Is Nothing, Nothing, CType(OwnerBody.GetBodyBox(), Double()))
            For k As Integer = 0 To 2
                Dim reach As Double = dia / 2 * Math.Sqrt(Math.Max(0, 1 - NormalVec(k) * NormalVec(k)))
                BoxMin(k) = Math.Min(PointOn(k), PointOn(k) - NormalVec(k) * depth) - reach
                BoxMax(k) = Math.Max(PointOn(k), PointOn(k) - NormalVec(k) * depth) + reach
                If box IsNot Nothing Then
                    BoxMin(k) = Math.Max(BoxMin(k), box(k))
                    BoxMax(k) = Math.Min(BoxMax(k), box(k + 3))
                End If
            Next
        End Sub

        Public Function GetBox() As Object
            Return New Double() {BoxMin(0), BoxMin(1), BoxMin(2), BoxMax(0), BoxMax(1), BoxMax(2)}
        End Function

        Public Function GetSurface() As Object
            Return New Surface(Me)
        End Function

        Public Function GetEdges() As Object
            If Edges.Count = 0 Then Return Nothing
            Return Edges.Cast(Of Object).ToArray()
        End Function

        Public Function GetNextFace() As Object
            If OwnerBody Is Nothing Then Return Nothing
            Dim i As Integer = OwnerBody.Faces.IndexOf(CType(Me, Face2))
            If i < 0 OrElse i + 1 >= OwnerBody.Faces.Count Then Return Nothing
            Return OwnerBody.Faces(i + 1)
        End Function

        ''' <summary>The point of the face's plane nearest to (X, Y, Z), clamped to the face.</summary>
        Public Function GetClosestPointOn(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Dim p() As Double = Project(New Double() {X, Y, Z})
            For i As Integer = 0 To 2
                p(i) = Math.Max(BoxMin(i), Math.Min(BoxMax(i), p(i)))
            Next
            Return New Double() {p(0), p(1), p(2), 0, 0, 0}
        End Function

        ''' <summary>Where the line through Point along Direction meets the face's plane (Nothing when parallel).</summary>
        Public Function GetProjectedPointOn(ByVal Point As Object, ByVal Direction As Object) As Object
            Dim p() As Double = MathUtility.VecOf(Point)
            Dim d() As Double = MathUtility.VecOf(Direction)
            Dim n() As Double = NormalVec
            Dim dn As Double = d(0) * n(0) + d(1) * n(1) + d(2) * n(2)
            If Math.Abs(dn) < 0.000000001 Then Return Nothing
            Dim t As Double = ((PointOn(0) - p(0)) * n(0) + (PointOn(1) - p(1)) * n(1) + (PointOn(2) - p(2)) * n(2)) / dn
            Return New MathPoint(New Double() {p(0) + t * d(0), p(1) + t * d(1), p(2) + t * d(2)})
        End Function

        Friend Function Project(ByVal p() As Double) As Double()
            Dim n() As Double = NormalVec
            Dim dist As Double = (p(0) - PointOn(0)) * n(0) + (p(1) - PointOn(1)) * n(1) + (p(2) - PointOn(2)) * n(2)
            Return New Double() {p(0) - dist * n(0), p(1) - dist * n(1), p(2) - dist * n(2)}
        End Function

        ''' <summary>The face as two triangles (9 numbers each: three corners) spanning its box across its flat axis.</summary>
        Public Function GetTessTriangles(ByVal NoConversion As Boolean) As Object
            Dim flat As Integer = 0
            For k As Integer = 1 To 2
                If Math.Abs(NormalVec(k)) > Math.Abs(NormalVec(flat)) Then flat = k
            Next
            Dim u As Integer = (flat + 1) Mod 3, v As Integer = (flat + 2) Mod 3
            Dim corners(3)() As Double
            Dim uv(,) As Double = {{BoxMin(u), BoxMin(v)}, {BoxMax(u), BoxMin(v)}, {BoxMax(u), BoxMax(v)}, {BoxMin(u), BoxMax(v)}}
            For c As Integer = 0 To 3
                Dim p(2) As Double
                p(flat) = (BoxMin(flat) + BoxMax(flat)) / 2
                p(u) = uv(c, 0)
                p(v) = uv(c, 1)
                corners(c) = p
            Next
            Dim r As New List(Of Double)
            For Each i As Integer In New Integer() {0, 1, 2, 0, 2, 3}
                r.AddRange(corners(i))
            Next
            Return r.ToArray()
        End Function

    End Class

    Public Class Face2
        Inherits Face
    End Class

    ''' <summary>A straight edge between two faces of the block.</summary>
    Public Class Edge
        Inherits Entity

        Friend StartPt(2) As Double
        Friend EndPt(2) As Double
        ''' <summary>For a circle (a hole's rim): centre, axis and radius; Nothing for a line.</summary>
        Friend Circle() As Double
        Friend ReadOnly AdjacentFaces As New List(Of Face2)

        Friend Overrides ReadOnly Property SelType As Integer
            Get
                Return swSelectType_e.swSelEDGES
            End Get
        End Property

        Friend Overrides Function PickPoint() As Double()
            Return New Double() {(StartPt(0) + EndPt(0)) / 2, (StartPt(1) + EndPt(1)) / 2, (StartPt(2) + EndPt(2)) / 2}
        End Function

        Public Function GetCurve() As Object
            Return New Curve(StartPt, EndPt, Circle)
        End Function

        ''' <summary>Start point (0-2), end point (3-5), start and end parameters (6, 7).</summary>
        Public Function GetCurveParams2() As Object
            Dim l As Double = Math.Sqrt((EndPt(0) - StartPt(0)) ^ 2 + (EndPt(1) - StartPt(1)) ^ 2 + (EndPt(2) - StartPt(2)) ^ 2)
            Return New Double() {StartPt(0), StartPt(1), StartPt(2), EndPt(0), EndPt(1), EndPt(2), 0, l, 0, 0, 0}
        End Function

        Public Function GetTwoAdjacentFaces2() As Object
            Return AdjacentFaces.Cast(Of Object).ToArray()
        End Function

        Public Sub IGetTwoAdjacentFaces2(ByRef Face1 As Face2, ByRef Face2 As Face2)
            Face1 = If(AdjacentFaces.Count > 0, AdjacentFaces(0), Nothing)
            Face2 = If(AdjacentFaces.Count > 1, AdjacentFaces(1), Nothing)
        End Sub

        ''' <summary>
        ''' The body is empty, so nothing is drawn, unlike SOLIDWORKS, which shows the edge in the
        ''' graphics area in the given width and colour.
        ''' </summary>
        Public Sub Display(ByVal Width As Integer, ByVal R As Double, ByVal G As Double, ByVal B As Double, ByVal Show As Boolean)
        End Sub
    End Class

    Public Class Vertex
        Inherits Entity
    End Class

    ''' <summary>The curve of an edge: a straight line, or a circle (a hole's rim).</summary>
    Public Class Curve
        Private ReadOnly p0() As Double, p1() As Double, circle() As Double

        Friend Sub New(ByVal p0() As Double, ByVal p1() As Double, Optional ByVal circle() As Double = Nothing)
            Me.p0 = p0
            Me.p1 = p1
            Me.circle = circle
        End Sub

        Public Function IsLine() As Boolean
            Return circle Is Nothing
        End Function

        ''' <summary>A circle's centre (0-2), axis (3-5) and radius (6); Nothing for a line.</summary>
        Public ReadOnly Property CircleParams As Object
            Get
                If circle Is Nothing Then Return Nothing
                Return circle.Clone()
            End Get
        End Property
    End Class

    ''' <summary>The surface of a face: a plane for the block's faces.</summary>
    Public Class Surface
        Private ReadOnly f As Face

        Friend Sub New(ByVal f As Face)
            Me.f = f
        End Sub

        Public Function IsPlane() As Boolean
            Return f.IsPlanar
        End Function

        ''' <summary>Normal (0-2) and a point on the plane (3-5).</summary>
        Public ReadOnly Property PlaneParams As Object
            Get
                Return New Double() {f.NormalVec(0), f.NormalVec(1), f.NormalVec(2), f.PointOn(0), f.PointOn(1), f.PointOn(2)}
            End Get
        End Property
    End Class

    ''' <summary>A solid body: the block and the features that shaped it; temporary (preview) bodies hold nothing.</summary>
    Public Class Body2
        Friend Doc As ModelDoc2
        Friend ReadOnly Faces As New List(Of Face2)
        Friend ReadOnly Temporary As Boolean
        Friend Hidden As Boolean
        Public Property Name As String = ""
        Public Property MaterialPropertyValues2 As Object

        Friend Sub New(ByVal doc As ModelDoc2, ByVal temporary As Boolean)
            Me.Doc = doc
            Me.Temporary = temporary
        End Sub

        Public Function GetFirstFace() As Object
            If Faces.Count = 0 Then Return Nothing
            Return Faces(0)
        End Function

        Public Function GetFaces() As Object
            If Faces.Count = 0 Then Return Nothing
            Return Faces.Cast(Of Object).ToArray()
        End Function

        Public Function GetFaceCount() As Integer
            Return Faces.Count
        End Function

        ''' <summary>The features that make the body, in tree order.</summary>
        Public Function GetFeatures() As Object
            If Doc Is Nothing Then Return Nothing
            Dim l As New List(Of Object)
            For Each f As Feature In Doc.Features
                If f.SelType = swSelectType_e.swSelBODYFEATURES Then l.Add(f)
            Next
            Return l.ToArray()
        End Function

        Public Function GetBodyBox() As Object
            Dim mn() As Double = {Double.MaxValue, Double.MaxValue, Double.MaxValue}
            Dim mx() As Double = {Double.MinValue, Double.MinValue, Double.MinValue}
            If Faces.Count = 0 Then Return New Double() {0, 0, 0, 0, 0, 0}
            For Each f As Face2 In Faces
                For i As Integer = 0 To 2
                    mn(i) = Math.Min(mn(i), f.BoxMin(i))
                    mx(i) = Math.Max(mx(i), f.BoxMax(i))
                Next
            Next
            Return New Double() {mn(0), mn(1), mn(2), mx(0), mx(1), mx(2)}
        End Function

        Public Function IsTemporaryBody() As Boolean
            Return Temporary
        End Function

        ''' <summary>
        ''' This stub always reports a solid body, where SOLIDWORKS also reports sheet and other
        ''' body types.
        ''' </summary>
        Public Shadows Function [GetType]() As Integer
            Return swBodyType_e.swSolidBody
        End Function

        Public Sub Hide(ByVal Part As Object)
            Hidden = True
        End Sub

        Public Sub HideBody(ByVal HideBody As Boolean)
            Hidden = HideBody
        End Sub

        Public Function Display2(ByVal Part As Object, ByVal Color As Integer, ByVal Option1 As Integer) As Integer
            Hidden = False
            Return 0
        End Function

        ''' <summary>A Boolean operation on temporary bodies: the result is another temporary body.</summary>
        Public Function Operations2(ByVal OperationType As Integer, ByVal ToolBody As Object, ByRef ErrorCode As Integer) As Object
            ErrorCode = 0
            Return New Object() {New Body2(Doc, True)}
        End Function

        ''' <summary>
        ''' The result is a new, empty temporary body without this body's faces, whereas SOLIDWORKS
        ''' returns a copy of the body's geometry.
        ''' </summary>
        Public Function Copy() As Object
            Return New Body2(Doc, True)
        End Function
    End Class

    ''' <summary>A reference plane: origin, in-plane X direction and normal; its feature holds it.</summary>
    Public Class RefPlane
        Inherits Feature
        Friend Origin(2) As Double
        Friend XDir(2) As Double
        Friend NormalVec(2) As Double

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String)
            MyBase.New(doc, name, "RefPlane")
            Specific = Me
            Definition = New RefPlaneFeatureData
        End Sub

        ''' <summary>The plane is its own feature.</summary>
        Friend ReadOnly Property Feature As Feature
            Get
                Return Me
            End Get
        End Property

        Friend Overrides Function PickPoint() As Double()
            Return Origin.Clone()
        End Function

        ''' <summary>Origin (0-2), X direction (3-5), normal (6-8).</summary>
        Public Function GetRefPlaneParams() As Object
            Return New Double() {Origin(0), Origin(1), Origin(2), XDir(0), XDir(1), XDir(2), NormalVec(0), NormalVec(1), NormalVec(2)}
        End Function

        ''' <summary>The plane's own transform: its X, Y (normal x X), normal and origin.</summary>
        Public ReadOnly Property Transform As Object
            Get
                Dim y() As Double = CType(New MathVector(NormalVec).Cross(XDir), MathVector).Data
                Return New MathUtility().ComposeTransform(XDir, y, NormalVec, Origin, 1)
            End Get
        End Property
    End Class

    Public Class RefAxis
        Inherits Feature
        Friend P0(2) As Double
        Friend P1(2) As Double

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String)
            MyBase.New(doc, name, "RefAxis")
            Specific = Me
        End Sub

    End Class

    ''' <summary>The definition of a reference plane feature (its references and offset).</summary>
    ''' <summary>The definition of an extruded cut: its depth.</summary>
    Public Class ExtrudeFeatureData2
        Public Property Thickness As Double
    End Class

    Public Class RefPlaneFeatureData
        Friend Selections As Object
        Public Property Thickness As Double
        Public Property Angle As Double

        ''' <summary>
        ''' Nothing is rolled back here and success is always reported; SOLIDWORKS rolls the model
        ''' back so the feature's selections can be read and changed, until ModifyDefinition or
        ''' ReleaseSelectionAccess ends the access.
        ''' </summary>
        Public Function AccessSelections(ByVal TopDoc As Object, ByVal Component As Object) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>A dimension of a feature or sketch: name, value (metres or radians) and its display.</summary>
    Public Class Dimension
        Public Property Name As String
        Friend Owner As Feature
        Friend Display As DisplayDimension
        Private sysValue As Double
        Public Property DimensionLineDirection As Object
        ''' <summary>The two sketch points a sketch dimension measures (else Nothing), its kind (0 aligned, 1 horizontal, 2 vertical), and where they stood and its value when it last held.</summary>
        Friend Between() As SketchPoint
        Friend Kind As Integer
        Friend HeldAt()() As Double
        Friend HeldValue As Double

        Friend Sub New(ByVal owner As Feature, ByVal name As String, ByVal value As Double)
            Me.Owner = owner
            Me.Name = name
            sysValue = value
            Display = New DisplayDimension(Me)
        End Sub

        Friend Sub Hold()
            If Between IsNot Nothing Then HeldAt = {Between(0).PickPoint(), Between(1).PickPoint()}
            HeldValue = sysValue
        End Sub

        Friend ReadOnly Property FullName As String
            Get
                Return Name & "@" & If(Owner Is Nothing, "", Owner.Name)
            End Get
        End Property

        Public Property SystemValue As Double
            Get
                Return sysValue
            End Get
            Set(ByVal value As Double)
                sysValue = value
                If Owner IsNot Nothing Then Owner.DimensionChanged()
            End Set
        End Property

        ''' <summary>The value in the document's units (millimetres for lengths, degrees for angles).</summary>
        Public Property Value As Double
            Get
                If IsAngle Then Return sysValue * 180 / Math.PI
                Return sysValue * 1000
            End Get
            Set(ByVal value As Double)
                SystemValue = If(IsAngle, value * Math.PI / 180, value / 1000)
            End Set
        End Property

        Friend IsAngle As Boolean

        ''' <summary>
        ''' The configuration arguments are ignored and one value comes back, where SOLIDWORKS gives
        ''' one value for each configuration asked for.
        ''' </summary>
        Public Function GetSystemValue3(ByVal WhichConfigurations As Integer, ByVal Config_names As Object) As Object
            Return New Double() {sysValue}
        End Function

        ''' <summary>
        ''' WhichConfigurations and Config_names are ignored, so the single stored value changes
        ''' whatever is asked, and 0 is returned every time; SOLIDWORKS changes only the
        ''' configurations named.
        ''' </summary>
        Public Function SetSystemValue3(ByVal NewValue As Double, ByVal WhichConfigurations As Integer, ByVal Config_names As Object) As Integer
            SystemValue = NewValue
            Return 0
        End Function

    End Class

    Public Class DisplayDimension
        Friend ReadOnly Dimension As Dimension
        Friend ReadOnly Annotation As Annotation

        Friend Sub New(ByVal d As Dimension)
            Dimension = d
            Annotation = New Annotation(Me)
        End Sub

        Public Function GetDimension() As Object
            Return Dimension
        End Function

        Public Function GetAnnotation() As Object
            Return Annotation
        End Function

        ''' <summary>The name used to select it: "D1@Sketch1".</summary>
        Public Function GetNameForSelection() As String
            Return Dimension.FullName
        End Function
    End Class

    ''' <summary>An annotation (a note or a dimension's text): name, position, text formats, layer.</summary>
    Public Class Annotation
        Inherits Entity
        Friend ReadOnly Specific As Object
        Friend Position(2) As Double
        Private ReadOnly formats As New List(Of TextFormat)
        Public Property Layer As String = ""
        Public Property Color As Integer
        Public Property Visible As Integer = 1

        Friend Sub New(ByVal specific As Object)
            Me.Specific = specific
            formats.Add(New TextFormat)
        End Sub

        Public Function GetName() As String
            If TypeOf Specific Is DisplayDimension Then Return CType(Specific, DisplayDimension).Dimension.Name
            If TypeOf Specific Is Note Then Return CType(Specific, Note).Name
            Return ""
        End Function

        Public Overrides Function [GetType]() As Integer
            If TypeOf Specific Is Note Then Return swAnnotationType_e.swNote
            Return 1
        End Function

        Public Function GetSpecificAnnotation() As Object
            Return Specific
        End Function

        Public Function GetTextFormatCount() As Integer
            Return formats.Count
        End Function

        Public Function GetTextFormat(ByVal Index As Integer) As Object
            If formats.Count = 0 Then Return Nothing
            Return formats(Math.Max(0, Math.Min(Index, formats.Count - 1)))
        End Function

        Public Function SetTextFormat(ByVal Index As Integer, ByVal UseDoc As Boolean, ByVal TextFormat As Object) As Boolean
            If TextFormat Is Nothing Then Return False
            formats(Math.Max(0, Math.Min(Index, formats.Count - 1))) = CType(TextFormat, TextFormat)
            Return True
        End Function

        Public Function SetPosition(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Boolean
            Position = New Double() {X, Y, Z}
            Return True
        End Function

        ''' <summary>
        ''' Every argument is ignored and success is reported, so no leader is ever set, unlike
        ''' SOLIDWORKS, which changes the annotation's leader.
        ''' </summary>
        Public Function SetLeader2(ByVal Leader As Boolean, ByVal LeaderSide As Integer, ByVal SmartArrowHeadStyle As Boolean, ByVal Perpendicular As Boolean, ByVal AllAround As Boolean, ByVal MultiJog As Boolean) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>A note: its text and name (tag).</summary>
    Public Class Note
        Friend ReadOnly Annotation As Annotation
        Friend noteText As String
        Public Property TagName As String = ""
        Friend Name As String

        Friend Sub New(ByVal text As String, ByVal name As String)
            noteText = text
            Me.Name = name
            Annotation = New Annotation(Me)
        End Sub

        Public Function GetAnnotation() As Object
            Return Annotation
        End Function

        Public Function SetText(ByVal Text As String) As Boolean
            noteText = Text
            Return True
        End Function

        Public Function GetName() As String
            Return Name
        End Function
    End Class

    Public Class TextFormat
        Public Property CharHeightInPts As Integer = 10
        Public Property CharHeight As Double = 0.0035
        Public Property Bold As Boolean
        Public Property Italic As Boolean
        Public Property Underline As Boolean
        Public Property Strikeout As Boolean
        Public Property TypeFaceName As String = "Arial"
    End Class

    ''' <summary>The custom properties of a document (only named by the add-in).</summary>
    Public Class CustomPropertyManager
    End Class

    Public Class Layer
        Public Property Name As String = ""
        Public Property Visible As Boolean = True
        Public Property Color As Integer
    End Class

    ''' <summary>A drawing view (drawings are not made by the stand-in; the type is only named).</summary>
    Public Class View
        Public Property Name As String = ""

        Public Function GetName2() As String
            Return Name
        End Function

        ''' <summary>
        ''' Views here have no following view and no annotations, so these methods give fixed empty
        ''' results, where SOLIDWORKS walks the drawing's views and each view's annotations.
        ''' </summary>
        Public Function GetNextView() As Object
            Return Nothing
        End Function

        Public Function GetAnnotationCount() As Integer
            Return 0
        End Function

        Public Function GetAnnotations() As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' A new MathTransform is made on each read, whatever the view, whereas SOLIDWORKS maps
        ''' model space to this view's position and scale.
        ''' </summary>
        Public ReadOnly Property ModelToViewTransform As Object
            Get
                Return New MathTransform()
            End Get
        End Property
    End Class

    ''' <summary>The definition of a hole feature: its elements and the face it starts on.</summary>
    Public Class AdvancedHoleFeatureData
        Friend NearSide As Object

        ''' <summary>
        ''' As with the reference plane data, access is only reported, and the model is not rolled
        ''' back.
        ''' </summary>
        Public Function AccessSelections(ByVal TopDoc As Object, ByVal Component As Object) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' The body is empty here; in SOLIDWORKS this ends the selection access and rolls the model
        ''' forward again.
        ''' </summary>
        Public Sub ReleaseSelectionAccess()
        End Sub

        Public Function SetNearSideElements(ByVal Elements As Object) As Boolean
            NearSide = Elements
            Return True
        End Function

        ''' <summary>The elements (steps) of the hole, from its start face down.</summary>
        Public Function GetNearSideElements() As Object
            If Not TypeOf NearSide Is Array Then Return Nothing
            Dim l As New List(Of Object)
            For Each e As Object In CType(NearSide, Array)
                If TypeOf e Is Runtime.InteropServices.DispatchWrapper Then e = CType(e, Runtime.InteropServices.DispatchWrapper).WrappedObject
                l.Add(e)
            Next
            Return l.ToArray()
        End Function

    End Class

    ''' <summary>One element (a step) of a hole: its type, size and depth.</summary>
    Public Class AdvancedHoleElementData
        Friend ElementType As Integer
        Public Property Standard As Integer
        Public Property FastenerType As Integer
        Public Property Size As String = ""
        Public Property Orientation As Integer
        Public Property Diameter As Double
        Public Property DiameterOverride As Boolean
        Public Property BlindDepth As Double
        Public Property EndCondition As Integer
        Public Property Length As Double

        Friend Sub New(ByVal elementType As Integer)
            Me.ElementType = elementType
        End Sub

        Public Shadows Function [GetType]() As Integer
            Return ElementType
        End Function
    End Class

    Public Class StraightElementData
        Inherits AdvancedHoleElementData
        Public Property EndShape As Integer
        Public Property DrillPointAngle As Double
        Public Property DrillPointAngleOverride As Boolean

        Friend Sub New()
            MyBase.New(swAdvancedHoleElementTypes_e.swAdvancedHoleElement_Straight)
        End Sub
    End Class

    Public Class CountersinkElementData
        Inherits AdvancedHoleElementData
        Public Property Angle As Double
        Public Property AngleOverride As Boolean
        Public Property EndConditionOverride As Boolean

        Friend Sub New()
            MyBase.New(swAdvancedHoleElementTypes_e.swAdvancedHoleElement_Countersink)
        End Sub
    End Class

End Namespace
