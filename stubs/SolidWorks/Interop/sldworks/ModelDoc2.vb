' Stand-in for the CAD host: documents (a part is a rectangular block) with their feature tree, selection and sketching.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    ''' <summary>The interface name of a document.</summary>
    Public MustInherit Class IModelDoc2
        Public MustOverride Shadows Function [GetType]() As Integer
    End Class

    ''' <summary>A document: its features in order, its bodies, its selection and the sketch being edited.</summary>
    Public Class ModelDoc2
        Inherits IModelDoc2

        Friend ReadOnly App As SldWorks
        Private ReadOnly title As String
        Friend ReadOnly Features As New List(Of Feature)
        Friend ReadOnly Bodies As New List(Of Body2)
        Friend ReadOnly Selection As New List(Of SelectedItem)
        Friend ReadOnly Notes As New List(Of Note)
        Friend ActiveSketch As Sketch
        Friend LastFeature As Feature
        Private ReadOnly nameCounters As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        Private nextId As Integer
        Private ReadOnly theExtension As ModelDocExtension
        Private ReadOnly theFeatureManager As FeatureManager
        Private ReadOnly theSketchManager As SketchManager
        Private ReadOnly theSelectionManager As SelectionMgr
        Private ReadOnly theView As New ModelView
        Private ReadOnly theViewManager As ModelViewManager
        Private ReadOnly theEquations As New EquationMgr

        Friend Sub New(ByVal app As SldWorks, ByVal title As String)
            Me.App = app
            Me.title = title
            theExtension = New ModelDocExtension(Me)
            theFeatureManager = New FeatureManager(Me)
            theSketchManager = New SketchManager(Me)
            theSelectionManager = New SelectionMgr(Me)
            theViewManager = New ModelViewManager(Me)
        End Sub

        Public Overrides Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocNONE
        End Function

        ' ---- the tree ----

        ''' <summary>A new feature name: the prefix and the next free number ("Sketch3", "Plane2" ...).</summary>
        Friend Function NextName(ByVal prefix As String) As String
            Dim n As Integer = 0
            nameCounters.TryGetValue(prefix, n)
            Do
                n += 1
            Loop While FindFeature(prefix & n) IsNot Nothing
            nameCounters(prefix) = n
            Return prefix & n
        End Function

        ''' <summary>Adds a feature at the end of the tree (or under a parent) and makes it the last one added.</summary>
        Friend Function AddFeature(ByVal f As Feature, Optional ByVal parent As Feature = Nothing) As Feature
            nextId += 1
            f.ID = nextId
            f.Doc = Me
            If parent Is Nothing Then
                Features.Add(f)
            Else
                f.ParentFeature = parent
                parent.SubFeatures.Add(f)
            End If
            LastFeature = f
            Return f
        End Function

        ''' <summary>Moves a top-level feature under a parent feature (a sketch consumed by a cut).</summary>
        Friend Sub Absorb(ByVal child As Feature, ByVal parent As Feature)
            Features.Remove(child)
            child.ParentFeature = parent
            parent.SubFeatures.Insert(0, child)
            If Not parent.Parents.Contains(child) Then parent.Parents.Add(child)
        End Sub

        Friend Sub RemoveFeature(ByVal f As Feature)
            For Each s As Feature In f.SubFeatures.ToArray()
                RemoveFeature(s)
            Next
            If f.ParentFeature IsNot Nothing Then
                f.ParentFeature.SubFeatures.Remove(f)
            Else
                Features.Remove(f)
            End If
            ' attributes owned by the feature go with it
            For Each a As Feature In AllFeatures().ToArray()
                If TypeOf a.Specific Is Attribute AndAlso CType(a.Specific, Attribute).Owner Is f Then RemoveFeature(a)
            Next
            For Each other As Feature In AllFeatures()
                other.Parents.Remove(f)
            Next
            Selection.RemoveAll(Function(s) s.Obj Is f)
            If LastFeature Is f Then LastFeature = If(Features.Count > 0, Features(Features.Count - 1), Nothing)
        End Sub

        ''' <summary>Every feature: top level in order, each followed by its sub-features.</summary>
        Friend Function AllFeatures() As List(Of Feature)
            Dim l As New List(Of Feature)
            For Each f As Feature In Features
                AddWithSubs(f, l)
            Next
            Return l
        End Function

        Private Shared Sub AddWithSubs(ByVal f As Feature, ByVal l As List(Of Feature))
            l.Add(f)
            For Each s As Feature In f.SubFeatures
                AddWithSubs(s, l)
            Next
        End Sub

        Friend Function FindFeature(ByVal name As String) As Feature
            For Each f As Feature In AllFeatures()
                If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return Nothing
        End Function

        Friend Function AllAttributes() As List(Of Attribute)
            Dim l As New List(Of Attribute)
            For Each f As Feature In AllFeatures()
                If TypeOf f.Specific Is Attribute Then l.Add(CType(f.Specific, Attribute))
            Next
            Return l
        End Function

        ''' <summary>Shows a new attribute in the tree: under its feature, or at the top for the part and other entities.</summary>
        Friend Sub AddAttribute(ByVal a As Attribute)
            AddFeature(a, TryCast(a.Owner, Feature))
        End Sub

        Friend Function IsNameUsedInternal(ByVal type As Integer, ByVal name As String) As Boolean
            If type = swNameType_e.swAttributeName Then
                Return AllAttributes().Any(Function(a) String.Equals(a.Name, name, StringComparison.OrdinalIgnoreCase))
            End If
            Return FindFeature(name) IsNot Nothing
        End Function

        Friend Function BodyFaces() As List(Of Face2)
            Dim l As New List(Of Face2)
            For Each b As Body2 In Bodies
                l.AddRange(b.Faces)
            Next
            Return l
        End Function

        Public Function FeatureByName(ByVal Name As String) As Object
            Return FindFeature(Name)
        End Function

        Public Function FeatureById(ByVal FeatureId As Integer) As Object
            For Each f As Feature In AllFeatures()
                If f.ID = FeatureId Then Return f
            Next
            Return Nothing
        End Function

        Public Function FirstFeature() As Object
            If Features.Count = 0 Then Return Nothing
            Return Features(0)
        End Function

        ''' <summary>The dimension "D1@Plane3" of the part.</summary>
        Public Function Parameter(ByVal Name As String) As Object
            If Name Is Nothing OrElse Not Name.Contains("@") Then Return Nothing
            Dim parts() As String = Name.Split("@"c)
            Dim f As Feature = FindFeature(parts(1))
            If f Is Nothing Then Return Nothing
            Return f.Parameter(parts(0))
        End Function

        Public Function ReorderFeature(ByVal FeatureToMove As String, ByVal MoveAfterFeature As String) As Boolean
            Dim f As Feature = FindFeature(FeatureToMove)
            Dim target As Feature = FindFeature(MoveAfterFeature)
            If f Is Nothing OrElse target Is Nothing OrElse Not Features.Contains(f) OrElse Not Features.Contains(target) Then Return False
            Features.Remove(f)
            Features.Insert(Features.IndexOf(target) + 1, f)
            Return True
        End Function

        ''' <summary>
        ''' BodyType and BVisibleOnly are ignored in this stub, so every body comes back. SolidWorks
        ''' returns only bodies of the requested type and, when asked, only the visible ones.
        ''' </summary>
        Public Function GetBodies2(ByVal BodyType As Integer, ByVal BVisibleOnly As Boolean) As Object
            If Bodies.Count = 0 Then Return Nothing
            Return Bodies.Cast(Of Object).ToArray()
        End Function

        Public Function GetTitle() As String
            Return title
        End Function

        Public Function GetPathName() As String
            ' Always an empty string in this stub, unlike SolidWorks, which gives the full path of
            ' a document that has been saved.
            Return ""
        End Function

        Public Function GetConfigurationNames() As Object
            ' Always the single name "Default" in this stub, unlike SolidWorks, which lists the
            ' configurations the document actually holds.
            Return New String() {"Default"}
        End Function

        Public Function GetBlockingState() As Integer
            ' Always reports no blocking in this stub, whatever is going on, while SolidWorks
            ' reports the current blocking state of its user interface.
            Return swBlockingStates_e.swNoBlock
        End Function

        Public Function GetEquationMgr() As EquationMgr
            Return theEquations
        End Function

        Public ReadOnly Property Extension As ModelDocExtension
            Get
                Return theExtension
            End Get
        End Property

        Public ReadOnly Property FeatureManager As FeatureManager
            Get
                Return theFeatureManager
            End Get
        End Property

        Public ReadOnly Property SketchManager As SketchManager
            Get
                Return theSketchManager
            End Get
        End Property

        Public ReadOnly Property SelectionManager As SelectionMgr
            Get
                Return theSelectionManager
            End Get
        End Property

        Public ReadOnly Property ActiveView As ModelView
            Get
                Return theView
            End Get
        End Property

        Public ReadOnly Property ModelViewManager As ModelViewManager
            Get
                Return theViewManager
            End Get
        End Property

        ''' <summary>A document's own preferences change nothing the stand-in shows.</summary>
        Public Function SetUserPreferenceToggle(ByVal UserPreferenceValue As Integer, ByVal OnFlag As Boolean) As Boolean
            Return True
        End Function

        ' ---- rebuild, display and undo: nothing to do in the stand-in ----

        ''' <summary>A rebuild keeps the ties between sketches (Sketch.HoldTies); no geometry is made again.</summary>
        Public Function EditRebuild3() As Boolean
            Sketch.HoldTies(Me)
            Return True
        End Function

        Public Sub EditRebuild()
            Sketch.HoldTies(Me)
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, while SolidWorks redraws the graphics area. GraphicsRedraw
        ''' below does nothing as well.
        ''' </summary>
        Public Sub GraphicsRedraw2()
        End Sub

        Public Sub GraphicsRedraw()
        End Sub

        ''' <summary>
        ''' The setting is not stored in this stub. In SolidWorks, True makes new sketch entities go
        ''' straight into the database without snapping or inferencing.
        ''' </summary>
        Public Sub SetAddToDB(ByVal Setting As Boolean)
        End Sub

        ''' <summary>
        ''' Ignored in this stub. In SolidWorks, False keeps newly added entities from being drawn
        ''' on screen until the setting is turned back on.
        ''' </summary>
        Public Sub SetDisplayWhenAdded(ByVal Setting As Boolean)
        End Sub

        Public Sub SetPickMode()
        End Sub

        ''' <summary>
        ''' Lock and UnLock do nothing in this stub. In SolidWorks they block and then allow again
        ''' changes to the document from the user interface.
        ''' </summary>
        Public Sub Lock()
        End Sub

        Public Sub UnLock()
        End Sub

        ''' <summary>
        ''' Does nothing in this stub, unlike SolidWorks, which empties the document's undo list.
        ''' </summary>
        Public Sub ClearUndoList()
        End Sub

        ''' <summary>
        ''' Does nothing in this stub. In SolidWorks it switches automatic solving of sketch
        ''' relations on or off.
        ''' </summary>
        Public Sub AutoSolveToggle()
        End Sub

        Public Sub BlankRefGeom()
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is Feature Then CType(s.Obj, Feature).HiddenInTree = True
            Next
        End Sub

        Public Sub BlankSketch()
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is Feature Then CType(s.Obj, Feature).HiddenInTree = True
            Next
        End Sub

        Public Sub UnblankSketch()
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is Feature Then CType(s.Obj, Feature).HiddenInTree = False
            Next
        End Sub

        ' ---- selection ----

        Friend Function SelectEntity(ByVal obj As Object, ByVal append As Boolean, ByVal mark As Integer, ByVal point() As Double) As Boolean
            If obj Is Nothing Then Return False
            If Not append Then Selection.Clear()
            If Selection.Any(Function(s) s.Obj Is obj) Then Return True
            If point Is Nothing AndAlso TypeOf obj Is Entity Then point = CType(obj, Entity).PickPoint()
            Selection.Add(New SelectedItem(obj, mark, If(point, New Double() {0, 0, 0})))
            Return True
        End Function

        Friend Function DeSelectEntity(ByVal obj As Object) As Boolean
            Return Selection.RemoveAll(Function(s) s.Obj Is obj) > 0
        End Function

        ''' <summary>A pick by the user (a click in the graphics area or on the tree): the selection filters apply and the selection events are raised.</summary>
        Public Function Pick(ByVal name As String, Optional ByVal append As Boolean = True) As Boolean
            Dim obj As Entity = FindPickable(name)
            If obj Is Nothing Then Return False
            If Not App.PassesFilter(obj.SelType) Then Return False
            SelectEntity(obj, append, 0, obj.PickPoint())
            OnUserSelection()
            Return True
        End Function

        ''' <summary>A face ("Face A" ... "Face F") or a feature by its name.</summary>
        Friend Function FindPickable(ByVal name As String) As Entity
            For Each f As Face2 In BodyFaces()
                If String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase) Then Return f
            Next
            Return FindFeature(name)
        End Function

        Friend Overridable Sub OnUserSelection()
        End Sub

        Public Function ClearSelection2(ByVal All As Boolean) As Boolean
            Selection.Clear()
            Return True
        End Function

        Public Sub ClearSelection()
            Selection.Clear()
        End Sub

        ''' <summary>Selects the faces of the block met by the line through Point along the axis whose coordinate is 0 (X, Y or Z).</summary>
        Public Function MultiSelectByRay(ByVal Point As Object, ByVal SelType As Integer, ByVal Append As Boolean) As Boolean
            Dim p() As Double = MathUtility.Vec3(Point)
            Dim axis As Integer = 2
            For i As Integer = 0 To 2
                If p(i) = 0 Then axis = i : Exit For
            Next
            Dim d(2) As Double
            d(axis) = 1
            Return SelectFacesOnLine(p, d, Append, False)
        End Function

        ''' <summary>Selects the first face met by the ray: RayData holds its start (0-2) and direction (3-5).</summary>
        Public Function SelectByRay(ByVal RayData As Object, ByVal SelType As Integer) As Boolean
            Dim a As Array = CType(RayData, Array)
            Dim d(5) As Double
            For i As Integer = 0 To Math.Min(5, a.Length - 1)
                d(i) = CDbl(a.GetValue(a.GetLowerBound(0) + i))
            Next
            Return SelectFacesOnLine(New Double() {d(0), d(1), d(2)}, New Double() {d(3), d(4), d(5)}, True, True)
        End Function

        Friend Function SelectFacesOnLine(ByVal p() As Double, ByVal d() As Double, ByVal append As Boolean, ByVal firstOnly As Boolean, Optional ByVal mark As Integer = 0) As Boolean
            If Not append Then Selection.Clear()
            Dim hits As New List(Of KeyValuePair(Of Double, Face2))
            For Each f As Face2 In BodyFaces()
                If Not f.IsPlanar Then Continue For
                Dim q As Object = f.GetProjectedPointOn(p, d)
                If q Is Nothing Then Continue For
                Dim h() As Double = CType(q, MathPoint).Data
                Dim t As Double = (h(0) - p(0)) * d(0) + (h(1) - p(1)) * d(1) + (h(2) - p(2)) * d(2)
                If firstOnly AndAlso t < -0.000000001 Then Continue For
                Dim inside As Boolean = True
                For i As Integer = 0 To 2
                    If Not (h(i) >= f.BoxMin(i) - 0.000000001 AndAlso h(i) <= f.BoxMax(i) + 0.000000001) Then inside = False
                Next
                If inside Then hits.Add(New KeyValuePair(Of Double, Face2)(t, f))
            Next
            If hits.Count = 0 Then Return False
            hits.Sort(Function(a, b) a.Key.CompareTo(b.Key))
            For Each h As KeyValuePair(Of Double, Face2) In hits
                SelectEntity(h.Value, True, mark, h.Value.Project(p))
                If firstOnly Then Exit For
            Next
            Return True
        End Function

        Public Function EditDelete() As Boolean
            Return Extension.DeleteSelection2(0)
        End Function

        ''' <summary>
        ''' Only the selected feature and its own sub-features are marked. SolidWorks also
        ''' suppresses the features that depend on it, but this stub leaves features that list it
        ''' among their Parents untouched.
        ''' </summary>
        Public Function EditSuppress2() As Boolean
            Return SetSelectedSuppression(True)
        End Function

        Public Function EditUnsuppress2() As Boolean
            Return SetSelectedSuppression(False)
        End Function

        Private Function SetSelectedSuppression(ByVal suppress As Boolean) As Boolean
            Dim any As Boolean = False
            For Each s As SelectedItem In Selection
                Dim f As Feature = TryCast(s.Obj, Feature)
                If f Is Nothing AndAlso TypeOf s.Obj Is Sketch Then f = CType(s.Obj, Sketch).Feature
                If f IsNot Nothing Then
                    f.Suppressed = suppress
                    For Each c As Feature In f.SubFeatures
                        c.Suppressed = suppress
                    Next
                    any = True
                End If
            Next
            Return any
        End Function

        ' ---- sketching ----

        ''' <summary>Opens a sketch on the selected plane or face (or opens the selected sketch), or closes the sketch being edited.</summary>
        Public Sub InsertSketch2(ByVal UpdateEditRebuild As Boolean)
            If ActiveSketch IsNot Nothing Then
                LastFeature = ActiveSketch.Feature
                ' a hole's position sketch closed: the hole is rebuilt at its points
                If ActiveSketch.ParentFeature IsNot Nothing AndAlso ActiveSketch.ParentFeature.TypeName = "AdvHoleWzd" Then FitHoleFaces(ActiveSketch.ParentFeature, ActiveSketch, 0)
                ActiveSketch = Nothing
                Return
            End If
            Dim reference As Object = Nothing
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is Sketch Then
                    ' a selected sketch is opened for editing
                    ActiveSketch = CType(s.Obj, Sketch)
                    Selection.Clear()
                    Return
                End If
                If TypeOf s.Obj Is Face2 OrElse TypeOf s.Obj Is RefPlane Then reference = s.Obj : Exit For
            Next
            If reference Is Nothing Then
                Dim front As Feature = FindFeature("Front Plane")
                If front IsNot Nothing Then reference = front.Specific
            End If
            Dim sk As New Sketch(Me, NextName("Sketch"), SketchTransformOn(reference), reference)
            If TypeOf reference Is RefPlane Then sk.Parents.Add(CType(reference, RefPlane))
            If TypeOf reference Is Face2 AndAlso CType(reference, Face2).Owner IsNot Nothing Then sk.Parents.Add(CType(reference, Face2).Owner)
            AddFeature(sk)
            ActiveSketch = sk
            Selection.Clear()
        End Sub

        ''' <summary>
        ''' A hole's faces follow the points of its position sketch: one face like the first at each
        ''' point, each with its rim (a circle of the radius given, or of the first face's rim).
        ''' </summary>
        Friend Sub FitHoleFaces(ByVal hole As Feature, ByVal sk As Sketch, ByVal radius As Double)
            If hole.Faces.Count = 0 Then Return
            Dim first As Face2 = hole.Faces(0)
            If radius <= 0 AndAlso first.Edges.Count > 0 AndAlso first.Edges(0).Circle IsNot Nothing Then radius = first.Edges(0).Circle(6)
            Dim i As Integer = 0
            For Each pt As SketchPoint In sk.Points.Where(Function(x) x.Standalone).ToList()
                Dim at() As Double = pt.PickPoint()
                Dim fc As Face2
                If i < hole.Faces.Count Then
                    fc = hole.Faces(i)
                Else
                    fc = New Face2 With {.Doc = Me, .Owner = hole, .IsPlanar = False, .NormalVec = first.NormalVec.Clone(), .PointOn = first.PointOn.Clone(),
                                         .BoxMin = first.BoxMin.Clone(), .BoxMax = first.BoxMax.Clone(), .Name = first.Name, .OwnerBody = first.OwnerBody}
                    If fc.OwnerBody IsNot Nothing Then fc.OwnerBody.Faces.Add(fc)
                    hole.Faces.Add(fc)
                End If
                For k As Integer = 0 To 2
                    Dim d As Double = at(k) - fc.PointOn(k)
                    fc.BoxMin(k) += d : fc.BoxMax(k) += d
                Next
                fc.PointOn = at.Clone()
                fc.Edges.Clear()
                If radius > 0 Then
                    Dim rim As New Edge With {.Doc = Me, .Circle = New Double() {at(0), at(1), at(2), fc.NormalVec(0), fc.NormalVec(1), fc.NormalVec(2), radius}}
                    rim.StartPt = at.Clone() : rim.EndPt = at.Clone()
                    rim.AdjacentFaces.Add(fc)
                    fc.Edges.Add(rim)
                End If
                i += 1
            Next
        End Sub

        ''' <summary>The model-to-sketch transform of a sketch on this plane or face: its origin is the model origin projected on it.</summary>
        Friend Shared Function SketchTransformOn(ByVal reference As Object) As MathTransform
            Dim n() As Double = {0, 0, 1}, o() As Double = {0, 0, 0}
            If TypeOf reference Is Face Then
                n = CType(reference, Face).NormalVec
                o = CType(reference, Face).PointOn
            ElseIf TypeOf reference Is RefPlane Then
                n = CType(reference, RefPlane).NormalVec
                o = CType(reference, RefPlane).Origin
            End If
            n = MathVector.Norm(n)
            Dim x(), y() As Double
            If Math.Abs(n(1)) > 0.9 Then
                x = {1, 0, 0}
                y = CType(New MathVector(n).Cross(x), MathVector).Data
            Else
                Dim up() As Double = {0, 1, 0}
                Dim k As Double = n(1)
                y = MathVector.Norm(New Double() {up(0) - k * n(0), up(1) - k * n(1), up(2) - k * n(2)})
                x = CType(New MathVector(y).Cross(n), MathVector).Data
            End If
            Dim dist As Double = o(0) * n(0) + o(1) * n(1) + o(2) * n(2)
            Dim origin() As Double = {dist * n(0), dist * n(1), dist * n(2)}
            Dim sketchToModel As MathTransform = CType(New MathUtility().ComposeTransform(x, y, n, origin, 1), MathTransform)
            Return CType(sketchToModel.Inverse(), MathTransform)
        End Function

        ''' <summary>Opens the selected sketch for editing.</summary>
        Public Sub EditSketch()
            For Each s As SelectedItem In Selection
                Dim sk As Sketch = TryCast(s.Obj, Sketch)
                If sk Is Nothing AndAlso TypeOf s.Obj Is Feature Then sk = TryCast(CType(s.Obj, Feature).Specific, Sketch)
                If sk IsNot Nothing Then
                    ActiveSketch = sk
                    Selection.Clear()
                    Return
                End If
            Next
        End Sub

        Public Function GetActiveSketch2() As Object
            Return ActiveSketch
        End Function

        Public Function CreateLine2(ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double) As Object
            If ActiveSketch Is Nothing Then Return Nothing
            Dim l As New SketchLine(ActiveSketch)
            l.StartPoint = ActiveSketch.NewPoint(X1, Y1, Z1, False)
            l.EndPoint = ActiveSketch.NewPoint(X2, Y2, Z2, False)
            Return ActiveSketch.AddSegment(l)
        End Function

        Public Function CreatePoint2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            If ActiveSketch Is Nothing Then Return Nothing
            Return ActiveSketch.NewPoint(X, Y, Z, True)
        End Function

        Public Function CreateArc2(ByVal XC As Double, ByVal YC As Double, ByVal Zc As Double, ByVal Xp1 As Double, ByVal Yp1 As Double, ByVal Zp1 As Double, ByVal Xp2 As Double, ByVal Yp2 As Double, ByVal Zp2 As Double, ByVal Direction As Integer) As Object
            If ActiveSketch Is Nothing Then Return Nothing
            Dim a As New SketchArc(ActiveSketch)
            a.CenterPoint = ActiveSketch.NewPoint(XC, YC, Zc, False)
            a.StartPoint = ActiveSketch.NewPoint(Xp1, Yp1, Zp1, False)
            a.EndPoint = ActiveSketch.NewPoint(Xp2, Yp2, Zp2, False)
            a.Direction = Direction
            Return ActiveSketch.AddSegment(a)
        End Function

        ''' <summary>A text in the open sketch at (Ptx, Pty) in sketch coordinates.</summary>
        Public Function InsertSketchText(ByVal Ptx As Double, ByVal Pty As Double, ByVal Ptz As Double, ByVal Text As String, ByVal Alignment As Integer, ByVal FlipDirection As Integer,
                                         ByVal HorizontalMirror As Integer, ByVal WidthFactor As Integer, ByVal SpaceBetweenChars As Integer) As Object
            If ActiveSketch Is Nothing Then Return Nothing
            Dim t As New SketchText(ActiveSketch)
            t.StartPoint = ActiveSketch.NewPoint(Ptx, Pty, Ptz, False)
            t.EndPoint = t.StartPoint
            t.Text = Text
            Return ActiveSketch.AddSegment(t)
        End Function

        ''' <summary>The sketch the selection or the open sketch belongs to.</summary>
        Private Function SketchInWork() As Sketch
            If ActiveSketch IsNot Nothing Then Return ActiveSketch
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is Sketch Then Return CType(s.Obj, Sketch)
                If TypeOf s.Obj Is Feature AndAlso TypeOf CType(s.Obj, Feature).Specific Is Sketch Then Return CType(CType(s.Obj, Feature).Specific, Sketch)
            Next
            Return Nothing
        End Function

        ''' <summary>Adds a relation between the selected sketch entities ("sgCOINCIDENT", "sgPARALLEL" ...).</summary>
        Public Sub SketchAddConstraints(ByVal IdStr As String)
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing Then Return
            Dim ents As New List(Of Object)
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is SketchPoint OrElse TypeOf s.Obj Is SketchSegment Then ents.Add(s.Obj)
            Next
            If ents.Count = 0 Then Return
            sk.Relations.Add(New SketchRelation(RelationTypeOf(IdStr), ents))
            ' a point tied to the point of another sketch (standing alone or absorbed in a feature) makes that sketch a parent of this one
            If ents.Count = 2 AndAlso ents.All(Function(e) TypeOf e Is SketchPoint AndAlso CType(e, SketchPoint).Standalone) Then
                For Each e As SketchPoint In ents
                    If e.Sketch IsNot sk AndAlso Not sk.Parents.Contains(e.Sketch) Then sk.Parents.Add(e.Sketch)
                Next
            End If
        End Sub

        Friend Shared Function RelationTypeOf(ByVal idStr As String) As Integer
            Select Case UCase(idStr)
                Case "SGCOINCIDENT" : Return swConstraintType_e.swConstraintType_COINCIDENT
                Case "SGHORIZONTAL", "SGHORIZPOINTS" : Return swConstraintType_e.swConstraintType_HORIZONTAL
                Case "SGVERTICAL", "SGVERTPOINTS" : Return swConstraintType_e.swConstraintType_VERTICAL
                Case "SGPARALLEL" : Return swConstraintType_e.swConstraintType_PARALLEL
                Case "SGPERPENDICULAR" : Return swConstraintType_e.swConstraintType_PERPENDICULAR
                Case "SGCOLINEAR" : Return swConstraintType_e.swConstraintType_COLINEAR
                Case "SGSAMELENGTH" : Return swConstraintType_e.swConstraintType_SAMELENGTH
                Case Else : Return 0
            End Select
        End Function

        Public Sub SketchConstraintsDel(ByVal ConstrainInd As Integer, ByVal IdStr As String)
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing Then Return
            Dim t As Integer = RelationTypeOf(IdStr)
            For Each s As SelectedItem In Selection
                sk.Relations.RemoveAll(Function(r) r.Entities.Contains(s.Obj) AndAlso (t = 0 OrElse r.RelationType = t))
            Next
        End Sub

        Public Sub SketchConstraintsDelAll()
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing Then Return
            For Each s As SelectedItem In Selection
                sk.Relations.RemoveAll(Function(r) r.Entities.Contains(s.Obj))
            Next
        End Sub

        ''' <summary>Rotates the whole sketch (its geometry with its coordinate system) about (BaseX, BaseY) by Angle (radians).</summary>
        Public Sub SketchModifyRotate(ByVal BaseX As Double, ByVal BaseY As Double, ByVal Angle As Double)
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing Then Return
            Dim c As Double = Math.Cos(Angle), s As Double = Math.Sin(Angle)
            ' p -> R (p - b) + b, rows are the images of the unit axes
            sk.ModifyInModel(New Double() {c, s, 0, -s, c, 0, 0, 0, 1, BaseX - (BaseX * c - BaseY * s), BaseY - (BaseX * s + BaseY * c), 0, 1, 0, 0, 0})
        End Sub

        ''' <summary>Moves the whole sketch so that what was at (StartX, StartY) is at (EndX, EndY).</summary>
        Public Sub SketchModifyTranslate(ByVal StartX As Double, ByVal StartY As Double, ByVal EndX As Double, ByVal EndY As Double)
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing Then Return
            sk.ModifyInModel(New Double() {1, 0, 0, 0, 1, 0, 0, 0, 1, EndX - StartX, EndY - StartY, 0, 1, 0, 0, 0})
        End Sub

        ''' <summary>Flips the whole sketch: 1 right to left (x), 2 up to down (y), 3 both.</summary>
        Public Sub SketchModifyFlip(ByVal AxisFlag As Integer)
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing Then Return
            Dim fx As Double = If(AxisFlag = 1 OrElse AxisFlag = 3, -1, 1)
            Dim fy As Double = If(AxisFlag = 2 OrElse AxisFlag = 3, -1, 1)
            sk.ModifyInModel(New Double() {fx, 0, 0, 0, fy, 0, 0, 0, 1, 0, 0, 0, 1, 0, 0, 0})
        End Sub

        ' ---- dimensions ----

        Public Function AddDimension2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Return AddSketchDimension(0, X, Y, Z)
        End Function

        Public Function AddHorizontalDimension2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Return AddSketchDimension(1, X, Y, Z)
        End Function

        Public Function AddVerticalDimension2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Return AddSketchDimension(2, X, Y, Z)
        End Function

        Public Function AddRadialDimension2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Return AddSketchDimension(3, X, Y, Z)
        End Function

        Public Function AddDiameterDimension2(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Return AddSketchDimension(4, X, Y, Z)
        End Function

        ''' <summary>A dimension ("D1", "D2" ... of the sketch) measured on the selected sketch entities: kind 0 aligned, 1 horizontal, 2 vertical, 3 radius, 4 diameter.</summary>
        Private Function AddSketchDimension(ByVal kind As Integer, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Dim sk As Sketch = SketchInWork()
            If sk Is Nothing OrElse sk.Feature Is Nothing Then Return Nothing
            Dim pts As New List(Of Double())
            Dim points As New List(Of SketchPoint)
            Dim arc As SketchArc = Nothing
            Dim lines As New List(Of SketchSegment)
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is SketchPoint Then
                    Dim p As SketchPoint = CType(s.Obj, SketchPoint)
                    ' a point of another sketch is measured where it lies in this one
                    Dim at() As Double = If(p.Sketch Is sk, New Double() {p.X, p.Y}, sk.ModelToSketch.ApplyPoint(p.PickPoint()))
                    pts.Add(New Double() {at(0), at(1)})
                    points.Add(p)
                ElseIf TypeOf s.Obj Is SketchArc Then
                    arc = CType(s.Obj, SketchArc)
                ElseIf TypeOf s.Obj Is SketchSegment Then
                    lines.Add(CType(s.Obj, SketchSegment))
                End If
            Next
            Dim value As Double
            Dim isAngle As Boolean = False
            If kind >= 3 Then
                If arc Is Nothing Then Return Nothing
                value = arc.GetRadius() * If(kind = 4, 2, 1)
            ElseIf lines.Count = 2 AndAlso pts.Count = 0 Then
                Dim a() As Double = Direction2D(lines(0)), b() As Double = Direction2D(lines(1))
                Dim cross As Double = a(0) * b(1) - a(1) * b(0)
                If Math.Abs(cross) > 0.000000001 Then
                    isAngle = True
                    value = Math.Acos(Math.Max(-1, Math.Min(1, Math.Abs(a(0) * b(0) + a(1) * b(1)))))
                Else
                    value = DistancePointLine(New Double() {lines(1).StartPoint.X, lines(1).StartPoint.Y}, lines(0))
                End If
            ElseIf lines.Count = 1 AndAlso pts.Count = 1 Then
                If kind = 0 Then
                    value = DistancePointLine(pts(0), lines(0))
                Else
                    value = Measure(kind, pts(0), New Double() {lines(0).StartPoint.X, lines(0).StartPoint.Y})
                End If
            ElseIf lines.Count = 1 AndAlso pts.Count = 0 Then
                value = Measure(kind, New Double() {lines(0).StartPoint.X, lines(0).StartPoint.Y}, New Double() {lines(0).EndPoint.X, lines(0).EndPoint.Y})
            ElseIf pts.Count >= 2 Then
                value = Measure(kind, pts(0), pts(1))
            Else
                Return Nothing
            End If
            Dim d As New Dimension(sk.Feature, "D" & (sk.Feature.Dimensions.Count + 1), value)
            d.IsAngle = isAngle
            d.Display.Annotation.SetPosition(X, Y, Z)
            ' its line in the model: from the first point to the second (along the sketch's X or Y for
            ' a horizontal or vertical one), else along the first line, else the sketch's X
            Dim dir() As Double = {1, 0, 0}
            If pts.Count >= 2 AndAlso lines.Count = 0 Then
                dir = {If(kind = 2, 0, pts(1)(0) - pts(0)(0)), If(kind = 1, 0, pts(1)(1) - pts(0)(1)), 0}
                If kind < 3 AndAlso points.Count = 2 Then
                    d.Between = points.ToArray()
                    d.Kind = kind
                End If
            ElseIf lines.Count > 0 Then
                dir = {lines(0).EndPoint.X - lines(0).StartPoint.X, lines(0).EndPoint.Y - lines(0).StartPoint.Y, 0}
            End If
            If dir(0) = 0 AndAlso dir(1) = 0 Then dir = {1, 0, 0}
            d.DimensionLineDirection = New MathVector(MathVector.Norm(CType(sk.ModelToSketch.Inverse(), MathTransform).ApplyVector(dir)))
            d.Hold()
            sk.Feature.Dimensions.Add(d)
            Return d.Display
        End Function

        Private Shared Function Measure(ByVal kind As Integer, ByVal a() As Double, ByVal b() As Double) As Double
            Select Case kind
                Case 1 : Return Math.Abs(b(0) - a(0))
                Case 2 : Return Math.Abs(b(1) - a(1))
                Case Else : Return Math.Sqrt((b(0) - a(0)) ^ 2 + (b(1) - a(1)) ^ 2)
            End Select
        End Function

        Private Shared Function Direction2D(ByVal l As SketchSegment) As Double()
            Dim dx As Double = l.EndPoint.X - l.StartPoint.X, dy As Double = l.EndPoint.Y - l.StartPoint.Y
            Dim n As Double = Math.Sqrt(dx * dx + dy * dy)
            If n = 0 Then Return New Double() {1, 0}
            Return New Double() {dx / n, dy / n}
        End Function

        Private Shared Function DistancePointLine(ByVal p() As Double, ByVal l As SketchSegment) As Double
            Dim d() As Double = Direction2D(l)
            Dim vx As Double = p(0) - l.StartPoint.X, vy As Double = p(1) - l.StartPoint.Y
            Return Math.Abs(vx * d(1) - vy * d(0))
        End Function

        ' ---- reference geometry ----

        ''' <summary>A plane at Distance from the selected plane or face (its D1 is the distance).</summary>
        Public Function CreatePlaneAtOffset3(ByVal Val As Double, ByVal FlipDir As Boolean, ByVal IsReverse As Boolean) As Object
            Dim baseO() As Double = Nothing, baseN() As Double = Nothing, parent As Feature = Nothing
            If Not SelectedPlane(baseO, baseN, parent) Then Return Nothing
            Dim rp As New PlaneFromOffset(Me, NextName("Plane"), baseO, baseN, Val, If(FlipDir, -1, 1))
            rp.Definition = New RefPlaneFeatureData With {.Thickness = Val}
            If parent IsNot Nothing Then rp.Parents.Add(parent)
            AddFeature(rp)
            Selection.Clear()
            Return rp
        End Function

        ''' <summary>A plane through the selected line at Angle to the selected plane (its D1 is the angle).</summary>
        Public Function CreatePlaneAtAngle3(ByVal Val As Double, ByVal FlipDir As Boolean, ByVal IsReverse As Boolean) As Object
            Dim baseO() As Double = Nothing, baseN() As Double = Nothing, parent As Feature = Nothing
            If Not SelectedPlane(baseO, baseN, parent) Then Return Nothing
            Dim line As SketchSegment = Nothing
            For Each s As SelectedItem In Selection
                If TypeOf s.Obj Is SketchSegment Then line = CType(s.Obj, SketchSegment) : Exit For
            Next
            If line Is Nothing Then Return Nothing
            Dim p0() As Double = line.Sketch.ToModel(line.StartPoint.X, line.StartPoint.Y, line.StartPoint.Z)
            Dim p1() As Double = line.Sketch.ToModel(line.EndPoint.X, line.EndPoint.Y, line.EndPoint.Z)
            Dim rp As New PlaneAtAngle(Me, NextName("Plane"), p0, p1, baseN, Val, If(FlipDir, -1, 1))
            rp.Definition = New RefPlaneFeatureData With {.Angle = Val}
            If parent IsNot Nothing Then rp.Parents.Add(parent)
            rp.Parents.Add(line.Sketch)
            AddFeature(rp)
            Selection.Clear()
            Return rp
        End Function

        ''' <summary>The first selected plane or planar face: a point on it, its normal and its feature.</summary>
        Friend Function SelectedPlane(ByRef o() As Double, ByRef n() As Double, ByRef parent As Feature) As Boolean
            For Each s As SelectedItem In Selection
                Dim rp As RefPlane = TryCast(s.Obj, RefPlane)
                If rp Is Nothing AndAlso TypeOf s.Obj Is Feature Then rp = TryCast(CType(s.Obj, Feature).Specific, RefPlane)
                If rp IsNot Nothing Then
                    o = rp.Origin.Clone() : n = rp.NormalVec.Clone() : parent = rp.Feature
                    Return True
                End If
                If TypeOf s.Obj Is Face2 Then
                    Dim f As Face2 = CType(s.Obj, Face2)
                    o = f.PointOn.Clone() : n = f.NormalVec.Clone() : parent = f.Owner
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>An axis where the two selected planes meet.</summary>
        Public Function InsertAxis2(ByVal AutoSize As Boolean) As Boolean
            Dim planes As New List(Of RefPlane)
            For Each s As SelectedItem In Selection
                Dim rp As RefPlane = TryCast(s.Obj, RefPlane)
                If rp Is Nothing AndAlso TypeOf s.Obj Is Feature Then rp = TryCast(CType(s.Obj, Feature).Specific, RefPlane)
                If rp IsNot Nothing Then planes.Add(rp)
            Next
            If planes.Count < 2 Then Return False
            Dim dir() As Double = CType(New MathVector(planes(0).NormalVec).Cross(planes(1).NormalVec), MathVector).Data
            If Math.Sqrt(dir(0) ^ 2 + dir(1) ^ 2 + dir(2) ^ 2) < 0.000000001 Then Return False
            Dim ax As New RefAxis(Me, NextName("Axis"))
            ax.P0 = planes(0).Origin.Clone()
            ax.P1 = New Double() {ax.P0(0) + dir(0), ax.P0(1) + dir(1), ax.P0(2) + dir(2)}
            ax.Parents.Add(planes(0))
            ax.Parents.Add(planes(1))
            AddFeature(ax)
            Selection.Clear()
            Return True
        End Function

        ''' <summary>A note with this text.</summary>
        Public Function InsertNote(ByVal Text As String) As Object
            Dim n As New Note(Text, "DetailItem" & (Notes.Count + 1))
            n.Annotation.Doc = Me
            Notes.Add(n)
            Return n
        End Function
    End Class

    ''' <summary>
    ''' A part: a rectangular block 0.2 x 0.15 x 0.1 m made by "Boss-Extrude1", laid as the code
    ''' takes a manifold block to lie: X 0 to length, Y 0 to -height, Z 0 to -width (face A, the
    ''' top, at Y 0; face B, the front, at Z 0; see frmInsetMHnew.CalculateHolePositions).
    ''' </summary>
    Public Class PartDoc
        Inherits ModelDoc2

        Public Const BlockX As Double = 0.2
        Public Const BlockY As Double = 0.15
        Public Const BlockZ As Double = 0.1

        ''' <summary>Raised when the user changes the selection.</summary>
        Public Event NewSelectionNotify As DPartDocEvents_NewSelectionNotifyEventHandler

        Friend Sub New(ByVal app As SldWorks, ByVal title As String)
            MyBase.New(app, title)
            ' A new part here already holds the three planes, the origin, a sketch and
            ' "Boss-Extrude1" with its body. In SolidWorks a new part has only its standard planes
            ' and origin.
            AddStandardPlane("Front Plane", New Double() {0, 0, 1}, New Double() {1, 0, 0})
            AddStandardPlane("Top Plane", New Double() {0, 1, 0}, New Double() {1, 0, 0})
            AddStandardPlane("Right Plane", New Double() {1, 0, 0}, New Double() {0, 0, -1})
            Dim origin As New Feature(Me, "Origin", "OriginProfileFeature")
            AddFeature(origin)
            MakeBlock()
            Selection.Clear()
        End Sub

        Private Sub AddStandardPlane(ByVal name As String, ByVal n() As Double, ByVal x() As Double)
            Dim rp As New RefPlane(Me, name)
            rp.NormalVec = n
            rp.XDir = x
            AddFeature(rp)
        End Sub

        ''' <summary>The block: a sketch on the front plane extruded; six faces A (+Y), B (+Z), C (-Y), D (-X), E (+X), F (-Z) and twelve edges.</summary>
        Private Sub MakeBlock()
            Dim front As Feature = FindFeature("Front Plane")
            Dim sk As New Sketch(Me, NextName("Sketch"), SketchTransformOn(front), front)
            Dim skf As Feature = sk
            Dim corners(,) As Double = {{0, 0}, {BlockX, 0}, {BlockX, -BlockY}, {0, -BlockY}}
            For i As Integer = 0 To 3
                Dim l As New SketchLine(sk)
                l.StartPoint = sk.NewPoint(corners(i, 0), corners(i, 1), 0, False)
                l.EndPoint = sk.NewPoint(corners((i + 1) Mod 4, 0), corners((i + 1) Mod 4, 1), 0, False)
                sk.AddSegment(l)
            Next
            skf.Dimensions.Add(New Dimension(skf, "D1", BlockX))
            skf.Dimensions.Add(New Dimension(skf, "D2", BlockY))
            Dim ext As New Feature(Me, "Boss-Extrude1", "Extrusion")
            ext.Dimensions.Add(New Dimension(ext, "D1", BlockZ))
            ext.Parents.Add(skf)
            ext.Parents.Add(front)
            AddFeature(ext)
            AddFeature(skf, ext)
            Dim body As New Body2(Me, False)
            body.Name = "Boss-Extrude1"
            Bodies.Add(body)
            Dim mn() As Double = {0, -BlockY, -BlockZ}
            Dim mx() As Double = {BlockX, 0, 0}
            Dim spec(,) As Object = {{"A", 1, 1}, {"B", 2, 1}, {"C", 1, -1}, {"D", 0, -1}, {"E", 0, 1}, {"F", 2, -1}}
            For i As Integer = 0 To 5
                Dim axis As Integer = CInt(spec(i, 1)), sign As Integer = CInt(spec(i, 2))
                Dim f As New Face2
                f.Doc = Me
                f.Name = "Face " & CStr(spec(i, 0))
                f.Owner = ext
                f.OwnerBody = body
                f.NormalVec(axis) = sign
                For k As Integer = 0 To 2
                    f.BoxMin(k) = mn(k)
                    f.BoxMax(k) = mx(k)
                Next
                Dim at As Double = If(sign > 0, mx(axis), mn(axis))
                f.BoxMin(axis) = at
                f.BoxMax(axis) = at
                f.PointOn(axis) = at
                body.Faces.Add(f)
                ext.Faces.Add(f)
            Next
            ' an edge where each pair of faces on different axes meets
            For i As Integer = 0 To 5
                For j As Integer = i + 1 To 5
                    Dim a As Face2 = body.Faces(i), b As Face2 = body.Faces(j)
                    Dim ai As Integer = CInt(spec(i, 1)), bi As Integer = CInt(spec(j, 1))
                    If ai = bi Then Continue For
                    Dim e As New Edge
                    e.Doc = Me
                    Dim free As Integer = 3 - ai - bi
                    For k As Integer = 0 To 2
                        e.StartPt(k) = a.BoxMin(k) : e.EndPt(k) = a.BoxMax(k)
                    Next
                    e.StartPt(bi) = b.PointOn(bi) : e.EndPt(bi) = b.PointOn(bi)
                    e.StartPt(free) = mn(free) : e.EndPt(free) = mx(free)
                    e.AdjacentFaces.Add(a)
                    e.AdjacentFaces.Add(b)
                    a.Edges.Add(e)
                    b.Edges.Add(e)
                Next
            Next
        End Sub

        Public Overrides Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocPART
        End Function

        Friend Overrides Sub OnUserSelection()
            RaiseEvent NewSelectionNotify()
        End Sub
    End Class

    Public Delegate Sub DPartDocEvents_NewSelectionNotifyEventHandler()

    ''' <summary>A drawing (the stand-in makes none; the type is named by the add-in).</summary>
    Public Class DrawingDoc
        Inherits ModelDoc2

        Friend Sub New(ByVal app As SldWorks, ByVal title As String)
            MyBase.New(app, title)
        End Sub

        Public Overrides Function [GetType]() As Integer
            Return swDocumentTypes_e.swDocDRAWING
        End Function

        ''' <summary>
        ''' Always Nothing in this stub, while SolidWorks returns the drawing sheet as the first
        ''' view.
        ''' </summary>
        Public Function GetFirstView() As Object
            Return Nothing
        End Function

        ''' <summary>
        ''' Always False in this stub, so no view is ever activated. SolidWorks activates the named
        ''' view and returns True when that view exists.
        ''' </summary>
        Public Function ActivateView(ByVal ViewName As String) As Boolean
            Return False
        End Function
    End Class

    ''' <summary>One selected object with its mark and pick point.</summary>
    Friend Class SelectedItem
        Public ReadOnly Obj As Object
        Public ReadOnly Mark As Integer
        Public ReadOnly Point() As Double

        Public Sub New(ByVal obj As Object, ByVal mark As Integer, ByVal point() As Double)
            Me.Obj = obj
            Me.Mark = mark
            Me.Point = point
        End Sub

        Public ReadOnly Property SelType As Integer
            Get
                If TypeOf Obj Is Entity Then Return CType(Obj, Entity).SelType
                If TypeOf Obj Is Dimension OrElse TypeOf Obj Is DisplayDimension Then Return 14
                Return 0
            End Get
        End Property
    End Class

    ''' <summary>An offset plane: its origin follows its D1 dimension.</summary>
    Friend Class PlaneFromOffset
        Inherits RefPlane
        Private ReadOnly baseO() As Double, dimension As Dimension, sign As Double

        Public Sub New(ByVal doc As ModelDoc2, ByVal name As String, ByVal baseO() As Double, ByVal baseN() As Double, ByVal distance As Double, ByVal sign As Double)
            MyBase.New(doc, name)
            dimension = New Dimension(Me, "D1", distance)
            Dimensions.Add(dimension)
            Me.baseO = baseO
            Me.sign = sign
            NormalVec = MathVector.Norm(baseN)
            XDir = CType(ModelDoc2.SketchTransformOn(Me).Inverse(), MathTransform).ApplyVector(New Double() {1, 0, 0})
            Update()
        End Sub

        Friend Sub Update()
            Dim t As Double = dimension.SystemValue * sign
            Origin = New Double() {baseO(0) + NormalVec(0) * t, baseO(1) + NormalVec(1) * t, baseO(2) + NormalVec(2) * t}
        End Sub
    End Class

    ''' <summary>A plane through a line at an angle (its D1) to a base plane.</summary>
    Friend Class PlaneAtAngle
        Inherits RefPlane

        Public Sub New(ByVal doc As ModelDoc2, ByVal name As String, ByVal p0() As Double, ByVal p1() As Double, ByVal baseN() As Double, ByVal angle As Double, ByVal sign As Double)
            MyBase.New(doc, name)
            Dim dimension As New Dimension(Me, "D1", angle)
            dimension.IsAngle = True
            Dimensions.Add(dimension)
            Dim axis() As Double = MathVector.Norm(New Double() {p1(0) - p0(0), p1(1) - p0(1), p1(2) - p0(2)})
            Dim rot As MathTransform = CType(New MathUtility().CreateTransformRotateAxis(p0, axis, dimension.SystemValue * sign), MathTransform)
            NormalVec = MathVector.Norm(rot.ApplyVector(baseN))
            Origin = p0.Clone()
            XDir = axis
        End Sub
    End Class

End Namespace
