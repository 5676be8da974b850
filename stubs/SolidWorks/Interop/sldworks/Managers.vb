' Stand-in for the CAD host: the managers of a document (extension, features, sketches, selection, views, manipulators, equations).
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

Namespace SolidWorks.Interop.sldworks

    Public Class ModelDocExtension
        Private ReadOnly doc As ModelDoc2
        Private ReadOnly persist As New Dictionary(Of String, Object)

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Public Function GetLastFeatureAdded() As Object
            Return doc.LastFeature
        End Function

        Public Sub StartRecordingUndoObject()
        End Sub

        ''' <summary>
        ''' Nothing is recorded into an undo group here, and each Finish call returns True. In
        ''' SolidWorks, StartRecordingUndoObject and FinishRecordingUndoObject gather the operations
        ''' between them into one named undo step.
        ''' </summary>
        Public Function FinishRecordingUndoObject(ByVal Name As String) As Boolean
            Return True
        End Function

        Public Function FinishRecordingUndoObject2(ByVal Name As String, ByVal Hidden As Boolean) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' This stub always returns False. SolidWorks reports whether the document was saved by a
        ''' newer version of the software.
        ''' </summary>
        Public Function IsFutureVersion() As Boolean
            Return False
        End Function

        ''' <summary>Selects by name and type: "PLANE", "SKETCH", "BODYFEATURE" ... by feature name; "EXTSKETCHSEGMENT"/"EXTSKETCHPOINT" as "Line1@Sketch2"; "DIMENSION" as "D1@Sketch2"; "FACE" at (X, Y, Z).</summary>
        Public Function SelectByID2(ByVal Name As String, ByVal Type As String, ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByVal Append As Boolean, ByVal Mark As Integer, ByVal Callout As Object, ByVal SelectOption As Integer) As Boolean
            Dim obj As Object = Nothing
            Dim parts() As String = If(Name, "").Split("@"c)
            Select Case UCase(Type)
                Case "SKETCHPOINT", "EXTSKETCHPOINT", "SKETCHSEGMENT", "EXTSKETCHSEGMENT"
                    If Name = "" AndAlso UCase(Type).EndsWith("POINT") Then
                        ' the sketch point at (X, Y, Z) in the model
                        For Each f As Feature In doc.AllFeatures()
                            If TypeOf f Is Sketch Then
                                For Each p As SketchPoint In CType(f, Sketch).Points
                                    Dim m() As Double = p.PickPoint()
                                    If Math.Abs(m(0) - X) + Math.Abs(m(1) - Y) + Math.Abs(m(2) - Z) < 0.000001 Then obj = p : Exit For
                                Next
                            End If
                            If obj IsNot Nothing Then Exit For
                        Next
                    ElseIf parts.Length >= 2 Then
                        Dim f As Feature = doc.FindFeature(parts(1))
                        Dim sk As Sketch = If(f Is Nothing, Nothing, TryCast(f.Specific, Sketch))
                        If sk IsNot Nothing Then
                            obj = sk.Segments.FirstOrDefault(Function(s) String.Equals(s.Name, parts(0), StringComparison.OrdinalIgnoreCase))
                            If obj Is Nothing Then obj = sk.Points.FirstOrDefault(Function(p) String.Equals(p.Name, parts(0), StringComparison.OrdinalIgnoreCase))
                        End If
                    End If
                Case "DIMENSION"
                    If parts.Length >= 2 Then
                        Dim f As Feature = doc.FindFeature(parts(1))
                        If f IsNot Nothing Then
                            Dim d As Dimension = CType(f.Parameter(parts(0)), Dimension)
                            If d IsNot Nothing Then obj = d.Display
                        End If
                    End If
                Case "FACE"
                    For Each fc As Face2 In doc.BodyFaces()
                        Dim p() As Double = fc.Project(New Double() {X, Y, Z})
                        If Math.Abs(p(0) - X) + Math.Abs(p(1) - Y) + Math.Abs(p(2) - Z) < 0.000001 Then obj = fc : Exit For
                    Next
                Case Else
                    obj = doc.FindFeature(Name)
            End Select
            If obj Is Nothing Then Return False
            Return doc.SelectEntity(obj, Append, Mark, New Double() {X, Y, Z})
        End Function

        ''' <summary>Selects the first face met by the ray from (X, Y, Z) along (DirX, DirY, DirZ).</summary>
        Public Function SelectByRay(ByVal PointX As Double, ByVal PointY As Double, ByVal PointZ As Double, ByVal DirectionX As Double, ByVal DirectionY As Double, ByVal DirectionZ As Double, ByVal Radius As Double, ByVal TypeWanted As Integer, ByVal Append As Boolean, ByVal Mark As Integer, ByVal Options As Integer) As Boolean
            Return doc.SelectFacesOnLine(New Double() {PointX, PointY, PointZ}, New Double() {DirectionX, DirectionY, DirectionZ}, Append, True, Mark)
        End Function

        ''' <summary>Deletes the selected features (and, with swDelete_Children, the features made from them).</summary>
        Public Function DeleteSelection2(ByVal Options As Integer) As Boolean
            Dim any As Boolean = False
            For Each s As SelectedItem In doc.Selection.ToArray()
                Dim f As Feature = TryCast(s.Obj, Feature)
                If f Is Nothing AndAlso TypeOf s.Obj Is Sketch Then f = CType(s.Obj, Sketch).Feature
                If f Is Nothing AndAlso TypeOf s.Obj Is RefPlane Then f = CType(s.Obj, RefPlane).Feature
                If f IsNot Nothing Then
                    If (Options And swDeleteSelectionOptions_e.swDelete_Children) <> 0 Then
                        Dim children As Object = f.GetChildren()
                        If children IsNot Nothing Then
                            For Each c As Feature In CType(children, Object())
                                doc.RemoveFeature(c)
                            Next
                        End If
                    End If
                    doc.RemoveFeature(f)
                    any = True
                ElseIf TypeOf s.Obj Is Annotation AndAlso TypeOf CType(s.Obj, Annotation).Specific Is Note Then
                    doc.Notes.Remove(CType(CType(s.Obj, Annotation).Specific, Note))
                    any = True
                ElseIf TypeOf s.Obj Is DisplayDimension Then
                    Dim d As Dimension = CType(s.Obj, DisplayDimension).Dimension
                    If d.Owner IsNot Nothing Then d.Owner.Dimensions.Remove(d)
                    any = True
                ElseIf TypeOf s.Obj Is SketchSegment Then
                    Dim seg As SketchSegment = CType(s.Obj, SketchSegment)
                    seg.Sketch.Segments.Remove(seg)
                    any = True
                ElseIf TypeOf s.Obj Is SketchPoint Then
                    Dim p As SketchPoint = CType(s.Obj, SketchPoint)
                    p.Sketch.Points.Remove(p)
                    any = True
                End If
            Next
            doc.Selection.Clear()
            Return any
        End Function

        ''' <summary>
        ''' Any element type other than a countersink gets straight element data here. SolidWorks
        ''' returns a distinct data object for each advanced hole element type.
        ''' </summary>
        Public Function CreateAdvancedHoleElementData(ByVal ElementType As Integer) As Object
            If ElementType = swAdvancedHoleElementTypes_e.swAdvancedHoleElement_Countersink Then Return New CountersinkElementData
            Return New StraightElementData
        End Function

        ''' <summary>A reference that finds the same object again (kept with the document): an array of bytes, which the callers store as its values joined.</summary>
        Public Function GetPersistReference3(ByVal Dispatch As Object) As Object
            For Each kv As KeyValuePair(Of String, Object) In persist
                If kv.Value Is Dispatch Then Return Text.Encoding.ASCII.GetBytes(kv.Key)
            Next
            Dim key As String = "PID" & (persist.Count + 1)
            persist(key) = Dispatch
            Return Text.Encoding.ASCII.GetBytes(key)
        End Function

        Public Function GetObjectByPersistReference3(ByVal PersistId As Object, ByRef ErrorCode As Integer) As Object
            Dim o As Object = Nothing
            If TypeOf PersistId Is Byte() Then PersistId = Text.Encoding.ASCII.GetString(CType(PersistId, Byte()))
            If PersistId IsNot Nothing AndAlso persist.TryGetValue(CStr(PersistId), o) Then
                ErrorCode = 0
                Return o
            End If
            ErrorCode = 1
            Return Nothing
        End Function

        ''' <summary>The notes of the document.</summary>
        Public Function GetAnnotations() As Object
            If doc.Notes.Count = 0 Then Return Nothing
            Return doc.Notes.Select(Function(n) CObj(n.Annotation)).ToArray()
        End Function
    End Class

    Public Class FeatureManager
        Private ReadOnly doc As ModelDoc2
        Public Property EnableFeatureTree As Boolean = True
        Public Property EnableFeatureTreeWindow As Boolean = True

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Public Function IsNameUsed(ByVal Type As Integer, ByVal Name As String) As Boolean
            Return doc.IsNameUsedInternal(Type, Name)
        End Function

        Public ReadOnly Property FeatureStatistics As FeatureStatistics
            Get
                Return New FeatureStatistics(doc)
            End Get
        End Property

        ''' <summary>A revolved cut from the selected (or open) sketch about the selected line (mark 4, else the sketch's first line); Nothing when it misses the block.</summary>
        Public Function FeatureRevolveCut(ByVal Angle As Double, ByVal ReverseDir As Boolean, ByVal Angle2 As Double, ByVal RevType As Integer, ByVal Options As Integer, ByVal UseFeatScope As Boolean, ByVal UseAutoSelect As Boolean) As Object
            Dim sk As Sketch = Nothing
            Dim axis As SketchSegment = Nothing
            For Each s As SelectedItem In doc.Selection
                If sk Is Nothing AndAlso TypeOf s.Obj Is Feature AndAlso TypeOf CType(s.Obj, Feature).Specific Is Sketch Then sk = CType(CType(s.Obj, Feature).Specific, Sketch)
                If sk Is Nothing AndAlso TypeOf s.Obj Is Sketch Then sk = CType(s.Obj, Sketch)
                If TypeOf s.Obj Is SketchSegment AndAlso (axis Is Nothing OrElse s.Mark = 4) Then axis = CType(s.Obj, SketchSegment)
            Next
            If sk Is Nothing Then sk = doc.ActiveSketch
            If sk Is Nothing OrElse sk.Segments.Count = 0 Then Return Nothing
            If axis Is Nothing OrElse axis.Sketch IsNot sk Then axis = sk.Segments.FirstOrDefault(Function(g) TypeOf g Is SketchLine)
            If axis Is Nothing Then Return Nothing
            If doc.ActiveSketch Is sk Then doc.ActiveSketch = Nothing
            Dim a0() As Double = sk.ToModel(axis.StartPoint.X, axis.StartPoint.Y, axis.StartPoint.Z)
            Dim a1() As Double = sk.ToModel(axis.EndPoint.X, axis.EndPoint.Y, axis.EndPoint.Z)
            Dim dir() As Double = MathVector.Norm(New Double() {a1(0) - a0(0), a1(1) - a0(1), a1(2) - a0(2)})
            Dim f As Feature = MakeCut(sk, "Cut-Revolve", "RevCut", RevolveBox(sk, axis), dir, a0)
            If f IsNot Nothing Then f.Tool = Function() {RevolveBox(sk, axis)}
            Return f
        End Function

        ''' <summary>The box a full turn of the sketch about the axis line takes, as the sketch stands: every sketch point and its mirror through the axis (min x, y, z, max x, y, z).</summary>
        Private Shared Function RevolveBox(ByVal sk As Sketch, ByVal axis As SketchSegment) As Double()
            Dim a0() As Double = sk.ToModel(axis.StartPoint.X, axis.StartPoint.Y, axis.StartPoint.Z)
            Dim a1() As Double = sk.ToModel(axis.EndPoint.X, axis.EndPoint.Y, axis.EndPoint.Z)
            Dim dir() As Double = MathVector.Norm(New Double() {a1(0) - a0(0), a1(1) - a0(1), a1(2) - a0(2)})
            Dim box() As Double = {Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MinValue}
            For Each p As SketchPoint In sk.Points
                Dim m() As Double = sk.ToModel(p.X, p.Y, p.Z)
                Dim t As Double = (m(0) - a0(0)) * dir(0) + (m(1) - a0(1)) * dir(1) + (m(2) - a0(2)) * dir(2)
                Dim foot() As Double = {a0(0) + t * dir(0), a0(1) + t * dir(1), a0(2) + t * dir(2)}
                Dim r As Double = Math.Sqrt((m(0) - foot(0)) ^ 2 + (m(1) - foot(1)) ^ 2 + (m(2) - foot(2)) ^ 2)
                For k As Integer = 0 To 2
                    ' a circle of radius r about the axis reaches r * sqrt(1 - dir(k)^2) along axis k
                    Dim reach As Double = r * Math.Sqrt(Math.Max(0, 1 - dir(k) * dir(k)))
                    box(k) = Math.Min(box(k), foot(k) - reach)
                    box(k + 3) = Math.Max(box(k + 3), foot(k) + reach)
                Next
            Next
            Return box
        End Function

        ''' <summary>An extruded cut from the selected (or open) sketch, D1 deep against the sketch's normal (Flip turns it); Nothing when it misses the block.</summary>
        Public Function FeatureCut4(ByVal Sd As Boolean, ByVal Flip As Boolean, ByVal Dir As Boolean, ByVal T1 As Integer, ByVal T2 As Integer, ByVal D1 As Double, ByVal D2 As Double,
                                    ByVal Dchk1 As Boolean, ByVal Dchk2 As Boolean, ByVal Ddir1 As Boolean, ByVal Ddir2 As Boolean, ByVal Dang1 As Double, ByVal Dang2 As Double,
                                    ByVal OffsetReverse1 As Boolean, ByVal OffsetReverse2 As Boolean, ByVal TranslateSurface1 As Boolean, ByVal TranslateSurface2 As Boolean,
                                    ByVal NormalCut As Boolean, ByVal UseFeatScope As Boolean, ByVal UseAutoSelect As Boolean, ByVal AssemblyFeatureScope As Boolean,
                                    ByVal AutoSelectComponents As Boolean, ByVal PropagateFeatureToParts As Boolean, ByVal T0 As Integer, ByVal StartOffset As Double,
                                    ByVal FlipStartOffset As Boolean, ByVal OptimizeGeometry As Boolean) As Object
            Dim sk As Sketch = Nothing
            For Each s As SelectedItem In doc.Selection
                If sk Is Nothing AndAlso TypeOf s.Obj Is Feature AndAlso TypeOf CType(s.Obj, Feature).Specific Is Sketch Then sk = CType(CType(s.Obj, Feature).Specific, Sketch)
            Next
            If sk Is Nothing Then sk = doc.ActiveSketch
            If sk Is Nothing OrElse sk.Segments.Count = 0 Then Return Nothing
            If doc.ActiveSketch Is sk Then doc.ActiveSketch = Nothing
            Dim toModel As MathTransform = CType(sk.ModelToSketch.Inverse(), MathTransform)
            Dim n() As Double = MathVector.Norm(toModel.ApplyVector(New Double() {0, 0, If(Flip, 1, -1)}))
            Dim f As Feature = MakeCut(sk, "Cut-Extrude", "Cut", ExtrudeBox(sk, Flip, D1), n, toModel.ApplyPoint(New Double() {sk.Points(0).X, sk.Points(0).Y, sk.Points(0).Z}))
            If f IsNot Nothing Then
                f.Definition = New ExtrudeFeatureData2 With {.Thickness = D1}
                f.Tool = Function() {ExtrudeBox(sk, Flip, CType(f.Definition, ExtrudeFeatureData2).Thickness)}
            End If
            Return f
        End Function

        ''' <summary>The box the sketch swept Depth against its normal (Flip turns it) takes, as the sketch stands (min x, y, z, max x, y, z).</summary>
        Private Shared Function ExtrudeBox(ByVal sk As Sketch, ByVal Flip As Boolean, ByVal Depth As Double) As Double()
            Dim toModel As MathTransform = CType(sk.ModelToSketch.Inverse(), MathTransform)
            Dim n() As Double = MathVector.Norm(toModel.ApplyVector(New Double() {0, 0, If(Flip, 1, -1)}))
            ' the swept points: every sketch point (an arc's reach its radius) and its copy Depth along n
            Dim pts As New List(Of Double())
            For Each p As SketchPoint In sk.Points
                pts.Add(New Double() {p.X, p.Y, p.Z})
            Next
            For Each a As SketchArc In sk.Segments.OfType(Of SketchArc)()
                Dim r As Double = a.GetRadius()
                pts.AddRange({New Double() {a.CenterPoint.X - r, a.CenterPoint.Y - r, 0}, New Double() {a.CenterPoint.X + r, a.CenterPoint.Y + r, 0}})
            Next
            Dim box() As Double = {Double.MaxValue, Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue, Double.MinValue}
            For Each p() As Double In pts
                Dim m() As Double = toModel.ApplyPoint(p)
                For k As Integer = 0 To 2
                    box(k) = Math.Min(box(k), Math.Min(m(k), m(k) + n(k) * Depth))
                    box(k + 3) = Math.Max(box(k + 3), Math.Max(m(k), m(k) + n(k) * Depth))
                Next
            Next
            Return box
        End Function

        ''' <summary>A cut feature made from a sketch and the box its tool takes (min x, y, z, max x, y, z): the sketch goes under it, and it gets one (curved) face over the box it removes; Nothing when it misses the block.</summary>
        Friend Function MakeCut(ByVal sk As Sketch, ByVal prefix As String, ByVal typeName As String, ByVal tool() As Double, ByVal dir() As Double, ByVal pointOn() As Double) As Feature
            If Not Touches(tool) Then Return Nothing
            Dim mn() As Double = {tool(0), tool(1), tool(2)}, mx() As Double = {tool(3), tool(4), tool(5)}
            ' the face lies where the cut meets the body
            If doc.Bodies.Count > 0 Then
                Dim box() As Double = CType(doc.Bodies(0).GetBodyBox(), Double())
                For k As Integer = 0 To 2
                    mn(k) = Math.Max(mn(k), box(k))
                    mx(k) = Math.Min(mx(k), box(k + 3))
                Next
            End If
            Dim f As New Feature(doc, doc.NextName(prefix), typeName)
            doc.AddFeature(f)
            If sk IsNot Nothing AndAlso sk.Feature IsNot Nothing Then doc.Absorb(sk.Feature, f)
            Dim face As New Face2
            face.Doc = doc
            face.Owner = f
            face.IsPlanar = False
            face.NormalVec = dir.Clone()
            face.PointOn = pointOn.Clone()
            face.BoxMin = mn.Clone()
            face.BoxMax = mx.Clone()
            face.Name = f.Name & " face"
            If doc.Bodies.Count > 0 Then
                face.OwnerBody = doc.Bodies(0)
                doc.Bodies(0).Faces.Add(face)
            End If
            f.Faces.Add(face)
            doc.Selection.Clear()
            Return f
        End Function

        ''' <summary>Whether a tool's box (min x, y, z, max x, y, z) meets the block; a box with a corner that is no number meets nothing.</summary>
        Friend Function Touches(ByVal tool() As Double) As Boolean
            If doc.Bodies.Count = 0 Then Return True
            Dim box() As Double = CType(doc.Bodies(0).GetBodyBox(), Double())
            For k As Integer = 0 To 2
                If Not (tool(k + 3) >= box(k) - 0.000000001 AndAlso tool(k) <= box(k + 3) + 0.000000001) Then Return False
            Next
            Return True
        End Function

        ''' <summary>The box a hole takes from its point on the start face against the face's normal n: as deep as its elements go, as wide as the widest (min x, y, z, max x, y, z).</summary>
        Private Shared Function HoleBox(ByVal at() As Double, ByVal n() As Double, ByVal elements As Object) As Double()
            Dim depth As Double = 0, dia As Double = 0
            For Each e As Object In If(TryCast(elements, Array), New Object() {})
                Dim el As AdvancedHoleElementData = TryCast(e, AdvancedHoleElementData)
                If el Is Nothing Then Continue For
                depth += Math.Max(el.BlindDepth, el.Length)
                dia = Math.Max(dia, el.Diameter)
            Next
            Dim box(5) As Double
            For k As Integer = 0 To 2
                Dim reach As Double = dia / 2 * Math.Sqrt(Math.Max(0, 1 - n(k) * n(k)))
                box(k) = Math.Min(at(k), at(k) - n(k) * depth) - reach
                box(k + 3) = Math.Max(at(k), at(k) - n(k) * depth) + reach
            Next
            Return box
        End Function

        ''' <summary>A hole from its elements (steps), into the selected face or plane at the pick point (or at a selected sketch point).</summary>
        Public Function AdvancedHole(ByVal NearSideElements As Object, ByVal FarSideElements As Object, ByVal UseFarSide As Boolean, ByVal Reverse As Boolean, ByVal Information As Object) As Object
            Dim start As Entity = Nothing
            Dim n() As Double = Nothing
            Dim at() As Double = Nothing
            Dim owner As Feature = Nothing
            For Each s As SelectedItem In doc.Selection
                If start Is Nothing AndAlso TypeOf s.Obj Is Face2 Then
                    start = CType(s.Obj, Face2)
                    n = CType(s.Obj, Face2).NormalVec
                    owner = CType(s.Obj, Face2).Owner
                    If at Is Nothing Then at = s.Point
                ElseIf start Is Nothing AndAlso TypeOf s.Obj Is RefPlane Then
                    start = CType(s.Obj, RefPlane)
                    n = CType(s.Obj, RefPlane).NormalVec
                    owner = CType(s.Obj, RefPlane)
                    If at Is Nothing Then at = s.Point
                End If
                If TypeOf s.Obj Is SketchPoint Then at = CType(s.Obj, SketchPoint).PickPoint()
            Next
            If start Is Nothing OrElse at Is Nothing Then Return Nothing
            Dim dia As Double = 0
            Dim elements As New List(Of Object)
            If TypeOf NearSideElements Is Array Then
                For Each e As Object In CType(NearSideElements, Array)
                    If TypeOf e Is Runtime.InteropServices.DispatchWrapper Then e = CType(e, Runtime.InteropServices.DispatchWrapper).WrappedObject
                    Dim el As AdvancedHoleElementData = TryCast(e, AdvancedHoleElementData)
                    If el IsNot Nothing Then
                        elements.Add(el)
                        dia = Math.Max(dia, el.Diameter)
                    End If
                Next
            End If
            If elements.Count = 0 Then Return Nothing
            ' its position sketch: one point on the face
            Dim sk As New Sketch(doc, doc.NextName("Sketch"), ModelDoc2.SketchTransformOn(start), start)
            Dim skf As Feature = sk
            Dim local() As Double = sk.ModelToSketch.ApplyPoint(at)
            sk.NewPoint(local(0), local(1), 0, True)
            doc.AddFeature(skf)
            Dim f As Feature = MakeCut(sk, "Advanced Hole", "AdvHoleWzd", HoleBox(at, n, elements.ToArray()), n, at)
            If f Is Nothing Then
                doc.RemoveFeature(skf)
                Return Nothing
            End If
            Dim data As New AdvancedHoleFeatureData
            data.SetNearSideElements(elements.ToArray())
            f.Definition = data
            ' its tool: the hole at each point of its position sketch, with its elements as they stand
            f.Tool = Function() sk.Points.Where(Function(p) p.Standalone).Select(Function(p) HoleBox(p.PickPoint(), n, CType(f.Definition, AdvancedHoleFeatureData).GetNearSideElements())).ToArray()
            If owner IsNot Nothing Then f.Parents.Add(owner)
            doc.FitHoleFaces(f, sk, dia / 2)
            Return f
        End Function

        ''' <summary>A reference plane on the selected references: through the selected point or plane, normal to the selected line or along the selected plane.</summary>
        Public Function InsertRefPlane(ByVal FirstConstraint As Integer, ByVal FirstConstraintAngleOrDistance As Double, ByVal SecondConstraint As Integer, ByVal SecondConstraintAngleOrDistance As Double, ByVal ThirdConstraint As Integer, ByVal ThirdConstraintAngleOrDistance As Double) As Object
            Dim o() As Double = Nothing, n() As Double = Nothing, parent As Feature = Nothing
            doc.SelectedPlane(o, n, parent)
            Dim lineDir() As Double = Nothing
            Dim lineFeature As Feature = Nothing
            For Each s As SelectedItem In doc.Selection
                If TypeOf s.Obj Is SketchPoint Then
                    o = CType(s.Obj, SketchPoint).PickPoint()
                ElseIf TypeOf s.Obj Is SketchSegment Then
                    Dim seg As SketchSegment = CType(s.Obj, SketchSegment)
                    Dim p0() As Double = seg.Sketch.ToModel(seg.StartPoint.X, seg.StartPoint.Y, seg.StartPoint.Z)
                    Dim p1() As Double = seg.Sketch.ToModel(seg.EndPoint.X, seg.EndPoint.Y, seg.EndPoint.Z)
                    lineDir = MathVector.Norm(New Double() {p1(0) - p0(0), p1(1) - p0(1), p1(2) - p0(2)})
                    lineFeature = seg.Sketch.Feature
                    If o Is Nothing Then o = p0
                End If
            Next
            If lineDir IsNot Nothing AndAlso (FirstConstraint = swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Perpendicular OrElse SecondConstraint = swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Perpendicular OrElse ThirdConstraint = swRefPlaneReferenceConstraints_e.swRefPlaneReferenceConstraint_Perpendicular OrElse n Is Nothing) Then n = lineDir
            If o Is Nothing OrElse n Is Nothing Then Return Nothing
            Dim rp As New RefPlane(doc, doc.NextName("Plane"))
            rp.Origin = o.Clone()
            rp.NormalVec = MathVector.Norm(n)
            rp.XDir = CType(ModelDoc2.SketchTransformOn(rp).Inverse(), MathTransform).ApplyVector(New Double() {1, 0, 0})
            If parent IsNot Nothing Then rp.Parents.Add(parent)
            If lineFeature IsNot Nothing Then rp.Parents.Add(lineFeature)
            doc.AddFeature(rp)
            doc.Selection.Clear()
            Return rp
        End Function
    End Class

    ''' <summary>Counts and names of the features of a document.</summary>
    Public Class FeatureStatistics
        Private ReadOnly names() As String

        Friend Sub New(ByVal doc As ModelDoc2)
            names = doc.AllFeatures().Select(Function(f) f.Name).ToArray()
        End Sub

        Public ReadOnly Property FeatureNames As Object
            Get
                Return names
            End Get
        End Property

    End Class

    Public Class SketchManager
        Private ReadOnly doc As ModelDoc2
        Public Property AddToDB As Boolean

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Public Sub InsertSketch(ByVal UpdateEditRebuild As Boolean)
            doc.InsertSketch2(UpdateEditRebuild)
        End Sub

        Public Function CreatePoint(ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Object
            Return doc.CreatePoint2(X, Y, Z)
        End Function

        ''' <summary>A circle: an arc that closes on itself.</summary>
        Public Function CreateCircleByRadius(ByVal XC As Double, ByVal YC As Double, ByVal Zc As Double, ByVal Radius As Double) As Object
            Return doc.CreateArc2(XC, YC, Zc, XC + Radius, YC, Zc, XC + Radius, YC, Zc, 1)
        End Function

    End Class

    Public Class SelectionMgr
        Private ReadOnly doc As ModelDoc2
        Public Property EnableContourSelection As Boolean

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        Private Function Items(ByVal Mark As Integer) As List(Of SelectedItem)
            If Mark = -1 Then Return doc.Selection
            Return doc.Selection.Where(Function(s) s.Mark = Mark).ToList()
        End Function

        Private Function ItemAt(ByVal Index As Integer, ByVal Mark As Integer) As SelectedItem
            Dim l As List(Of SelectedItem) = Items(Mark)
            If Index < 1 OrElse Index > l.Count Then Return Nothing
            Return l(Index - 1)
        End Function

        Public Function GetSelectedObjectCount() As Integer
            Return doc.Selection.Count
        End Function

        Public Function GetSelectedObjectCount2(ByVal Mark As Integer) As Integer
            Return Items(Mark).Count
        End Function

        Public Function GetSelectedObject5(ByVal Index As Integer) As Object
            Dim s As SelectedItem = ItemAt(Index, -1)
            Return If(s Is Nothing, Nothing, s.Obj)
        End Function

        Public Function GetSelectedObject6(ByVal Index As Integer, ByVal Mark As Integer) As Object
            Dim s As SelectedItem = ItemAt(Index, Mark)
            Return If(s Is Nothing, Nothing, s.Obj)
        End Function

        Public Function GetSelectedObjectType2(ByVal Index As Integer) As Integer
            Dim s As SelectedItem = ItemAt(Index, -1)
            Return If(s Is Nothing, swSelectType_e.swSelNOTHING, s.SelType)
        End Function

        Public Function GetSelectionPoint(ByVal Index As Integer) As Object
            Dim s As SelectedItem = ItemAt(Index, -1)
            If s Is Nothing Then Return Nothing
            Return s.Point.Clone()
        End Function

        Public Function GetSelectionPoint2(ByVal Index As Integer, ByVal Mark As Integer) As Object
            Dim s As SelectedItem = ItemAt(Index, Mark)
            If s Is Nothing Then Return Nothing
            Return s.Point.Clone()
        End Function

        Public Function CreateSelectData() As Object
            Return New SelectData
        End Function

        ''' <summary>Deselects the object at this index (1-based), or at each index of an array.</summary>
        Public Function DeSelect(ByVal AtIndex As Object) As Integer
            Dim idx As New List(Of Integer)
            If TypeOf AtIndex Is Array Then
                For Each i As Object In CType(AtIndex, Array)
                    idx.Add(CInt(i))
                Next
            Else
                idx.Add(CInt(AtIndex))
            End If
            Dim gone As New List(Of SelectedItem)
            For Each i As Integer In idx
                If i >= 1 AndAlso i <= doc.Selection.Count Then gone.Add(doc.Selection(i - 1))
            Next
            For Each g As SelectedItem In gone
                doc.Selection.Remove(g)
            Next
            Return gone.Count
        End Function
    End Class

    Public Class SelectData
        Public Property Mark As Integer
    End Class

    ''' <summary>The graphics view: nothing is drawn.</summary>
    Public Class ModelView
        Public Property EnableGraphicsUpdate As Boolean = True
        Public Property SuppressWaitCursorDuringRedraw As Boolean

        Public Property Orientation3 As MathTransform = New MathTransform()

        ''' <summary>
        ''' The window handle is always 0 here, as nothing is drawn. SolidWorks returns the real
        ''' window handle of the view.
        ''' </summary>
        Public Function GetViewHWnd() As Integer
            Return 0
        End Function

        ''' <summary>
        ''' This stub returns a fixed 800 by 600 box. SolidWorks returns the view's visible screen
        ''' area.
        ''' </summary>
        Public Function GetVisibleBox() As Object
            Return New Integer() {0, 0, 800, 600}
        End Function

        ''' <summary>
        ''' Nothing is redrawn here. SolidWorks repaints the view's graphics.
        ''' </summary>
        Public Sub GraphicsRedraw(ByVal RectangleToRedraw As Object)
        End Sub

    End Class

    Public Class ModelViewManager
        Private ReadOnly doc As ModelDoc2
        ''' <summary>The manipulators made in this document and not removed (where a user would drag them).</summary>
        Public ReadOnly Manipulators As New List(Of Manipulator)

        Friend Sub New(ByVal doc As ModelDoc2)
            Me.doc = doc
        End Sub

        ''' <summary>A manipulator (a triad) whose handler is called back when the user drags it.</summary>
        Public Function CreateManipulator(ByVal Type As Integer, ByVal Handler As Object) As Object
            Dim m As New Manipulator(Me, Type, Handler)
            Manipulators.Add(m)
            Return m
        End Function

        ''' <summary>
        ''' This stub always returns Nothing. SolidWorks returns the FeatureManager design tree tabs
        ''' of the view.
        ''' </summary>
        Public Function GetFeatureManagerTabs() As Object
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' A manipulator: shown or not; a drag calls the handler back. It is its own specific triad
    ''' (the handler is handed the manipulator and takes it as its triad).
    ''' </summary>
    Public Class Manipulator
        Inherits TriadManipulator
        Private ReadOnly manager As ModelViewManager
        Friend ReadOnly ManipulatorType As Integer
        Friend ReadOnly Handler As Object
        Friend Shown As Boolean
        Public Property Visible As Boolean = True

        Friend Sub New(ByVal manager As ModelViewManager, ByVal type As Integer, ByVal handler As Object)
            Me.manager = manager
            ManipulatorType = type
            Me.Handler = handler
        End Sub

        Public Function GetSpecificManipulator() As Object
            Return Me
        End Function

        Public Function Show(ByVal ModelDoc As Object) As Boolean
            Shown = True
            Return True
        End Function

        Public Shadows Sub DoNotShow(ByVal Value As Boolean)
            Shown = Not Value
        End Sub

        Public Sub Remove()
            Shown = False
            manager.Manipulators.Remove(Me)
        End Sub

        ''' <summary>
        ''' Returns True without moving anything. SolidWorks refreshes the manipulator's displayed
        ''' position.
        ''' </summary>
        Public Function UpdatePosition() As Boolean
            Return True
        End Function

        ''' <summary>What the host does when the user drags a handle to NewPosition and lets go: OnUpdateDrag, then OnEndDrag.</summary>
        Public Sub Drag(ByVal HandleIndex As Integer, ByVal NewPosition As MathPoint)
            If TypeOf Handler Is ISwManipulatorHandler2 Then
                Dim h As ISwManipulatorHandler2 = CType(Handler, ISwManipulatorHandler2)
                h.OnHandleSelected(Me, HandleIndex)
                h.OnUpdateDrag(Me, HandleIndex, NewPosition)
                h.OnEndDrag(Me, HandleIndex)
            ElseIf TypeOf Handler Is ISwManipulatorHandler Then
                Dim h As ISwManipulatorHandler = CType(Handler, ISwManipulatorHandler)
                h.OnHandleSelected(Me, HandleIndex)
                h.OnUpdateDrag(Me, HandleIndex, NewPosition)
                h.OnEndDrag(Me)
            End If
        End Sub
    End Class

    ''' <summary>A triad: origin and axes, and what it shows.</summary>
    Public Class TriadManipulator
        Public Property Origin As Object
        Public Property XAxis As Object
        Public Property YAxis As Object
        Public Property ZAxis As Object
        Public Property Cursor As Integer
        Public Property DoNotShow As Integer
        Public Property Transform As Object
    End Class

    ''' <summary>The equations of a document, in order.</summary>
    Public Class EquationMgr
        Friend ReadOnly equations As New List(Of String)

        ''' <summary>Adds an equation at Index (-1 at the end); returns where it went.</summary>
        Public Function Add2(ByVal Index As Integer, ByVal Equation As String, ByVal Solve As Boolean) As Integer
            If Index < 0 OrElse Index > equations.Count Then Index = equations.Count
            equations.Insert(Index, Equation)
            Return Index
        End Function

        Public Function Delete(ByVal Index As Integer) As Integer
            If Index < 0 OrElse Index >= equations.Count Then Return -1
            equations.RemoveAt(Index)
            Return 0
        End Function

    End Class

End Namespace
