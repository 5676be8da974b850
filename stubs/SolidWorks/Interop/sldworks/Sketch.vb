' Stand-in for the CAD host: sketches with their points, segments, relations and dimensions, and the
' ties between sketches that a rebuild keeps.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    ''' <summary>A sketch on a plane or face: points and segments in sketch coordinates, relations, and the transform from model space.</summary>
    Public Class Sketch
        Inherits Feature

        Friend ModelToSketch As MathTransform
        Friend ReadOnly Points As New List(Of SketchPoint)
        Friend ReadOnly Segments As New List(Of SketchSegment)
        Friend ReadOnly Relations As New List(Of SketchRelation)
        Friend ReferenceEntity As Object
        Private lineCount As Integer, arcCount As Integer, pointCount As Integer, textCount As Integer

        Friend Sub New(ByVal doc As ModelDoc2, ByVal name As String, ByVal modelToSketch As MathTransform, ByVal reference As Object)
            MyBase.New(doc, name, "ProfileFeature")
            Specific = Me
            Me.ModelToSketch = modelToSketch
            ReferenceEntity = reference
        End Sub

        ''' <summary>The sketch is its own feature.</summary>
        Friend ReadOnly Property Feature As Feature
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ModelToSketchTransform As MathTransform
            Get
                Return ModelToSketch
            End Get
        End Property

        Public ReadOnly Property RelationManager As SketchRelationManager
            Get
                Return New SketchRelationManager(Me)
            End Get
        End Property

        Friend Function NewPoint(ByVal x As Double, ByVal y As Double, ByVal z As Double, ByVal standalone As Boolean) As SketchPoint
            Dim p As New SketchPoint(Me, x, y, z)
            If standalone Then
                pointCount += 1
                p.Name = "Point" & pointCount
            End If
            p.Standalone = standalone
            Points.Add(p)
            Return p
        End Function

        Friend Function AddSegment(ByVal s As SketchSegment) As SketchSegment
            Select Case s.SegType
                Case swSketchSegments_e.swSketchARC : arcCount += 1 : s.Name = "Arc" & arcCount
                Case swSketchSegments_e.swSketchTEXT : textCount += 1 : s.Name = "Text" & textCount
                Case Else : lineCount += 1 : s.Name = "Line" & lineCount
            End Select
            Segments.Add(s)
            Return s
        End Function

        ''' <summary>All points of the sketch: end points of segments and standalone points, in the order made.</summary>
        Public Function GetSketchPoints() As Object
            If Points.Count = 0 Then Return Nothing
            Return Points.Cast(Of Object).ToArray()
        End Function

        Public Function GetSketchPoints2() As Object
            Return GetSketchPoints()
        End Function

        Public Function GetSketchSegments() As Object
            If Segments.Count = 0 Then Return Nothing
            Return Segments.Cast(Of Object).ToArray()
        End Function

        Public Shadows Function GetID() As Object
            Return New Integer() {ID, 0}
        End Function

        ''' <summary>The entity the sketch was made on (its plane or face).</summary>
        Public Function GetReferenceEntity(ByRef EntityType As Integer) As Object
            If TypeOf ReferenceEntity Is Entity Then EntityType = CType(ReferenceEntity, Entity).SelType
            Return ReferenceEntity
        End Function

        ''' <summary>0 when the sketch can be used for a feature: it has segments.</summary>
        Public Function CheckFeatureUse(ByVal FeatureType As Integer, ByRef NumberOfOpenSegments As Object, ByRef NumberOfClosedSegments As Object) As Integer
            NumberOfOpenSegments = 0
            NumberOfClosedSegments = 0
            If Segments.Count = 0 Then Return 1
            Return 0
        End Function

        ''' <summary>Under-constrained while the sketch has neither relations nor dimensions; fully constrained once it has some (the stand-in solves nothing).</summary>
        Public Function GetConstrainedStatus() As Integer
            If Relations.Count = 0 AndAlso Dimensions.Count = 0 Then Return swConstrainedStatus_e.swUnderConstrained
            Return swConstrainedStatus_e.swFullyConstrained
        End Function

        Public Sub SetAutomaticSolve(ByVal Solve As Boolean)
        End Sub

        ''' <summary>Moves the sketch in the model by a transform given in its own coordinates: its points keep their sketch coordinates, and what was at p is now where m(p) was.</summary>
        Friend Sub ModifyInModel(ByVal m() As Double)
            Dim sketchToModel As MathTransform = CType(ModelToSketch.Inverse(), MathTransform)
            Dim moved As MathTransform = CType(New MathTransform(m).Multiply(sketchToModel), MathTransform)
            ModelToSketch = CType(moved.Inverse(), MathTransform)
        End Sub

        ''' <summary>A sketch point (in sketch coordinates) in model space.</summary>
        Friend Function ToModel(ByVal x As Double, ByVal y As Double, ByVal z As Double) As Double()
            Return CType(ModelToSketch.Inverse(), MathTransform).ApplyPoint(New Double() {x, y, z})
        End Function

        ''' <summary>
        ''' What a rebuild keeps of the ties between sketches (the stand-in solves nothing else). A
        ''' point of a sketch tied to a point of another sketch follows it: made coincident, it keeps
        ''' the offset it had when that point has moved; dimensioned from it, it is put at the
        ''' dimension's value from it (along the sketch's X or Y for a horizontal or vertical one, on
        ''' the side it was) when that point has moved or the value has changed. A sketch with one
        ''' tied point moves whole with it (what it holds is taken as laid out from that point); a
        ''' hole follows the points of its position sketch. The tied point is the one of the sketch
        ''' that holds the relation or dimension.
        ''' </summary>
        Friend Shared Sub HoldTies(ByVal doc As ModelDoc2)
            Dim sketches As List(Of Sketch) = doc.AllFeatures().OfType(Of Sketch)().ToList()
            For pass As Integer = 0 To sketches.Count
                Dim moved As New List(Of Sketch)
                For Each sk As Sketch In sketches
                    ' where the tied points of this sketch go (sketch coordinates)
                    Dim tied As New List(Of SketchPoint)
                    Dim goes As New Dictionary(Of SketchPoint, Double())
                    For Each r As SketchRelation In sk.Relations
                        Dim i As Integer = FollowerIndex(sk, r.Entities)
                        If i < 0 OrElse r.RelationType <> swConstraintType_e.swConstraintType_COINCIDENT Then Continue For
                        Dim p As SketchPoint = CType(r.Entities(i), SketchPoint), q As SketchPoint = CType(r.Entities(1 - i), SketchPoint)
                        If Not tied.Contains(p) Then tied.Add(p)
                        If Distance(q.PickPoint(), r.HeldAt(1 - i)) > 0.000000001 Then goes(p) = sk.Follow(p, q, r.HeldAt(i), r.HeldAt(1 - i), goes)
                    Next
                    For Each d As Dimension In sk.Dimensions
                        Dim i As Integer = If(d.Between Is Nothing, -1, FollowerIndex(sk, d.Between))
                        If i < 0 Then Continue For
                        Dim p As SketchPoint = d.Between(i), q As SketchPoint = d.Between(1 - i)
                        If Not tied.Contains(p) Then tied.Add(p)
                        If Distance(q.PickPoint(), d.HeldAt(1 - i)) <= 0.000000001 AndAlso Math.Abs(d.SystemValue - d.HeldValue) <= 0.000000001 Then Continue For
                        Dim at() As Double = sk.Follow(p, q, d.HeldAt(i), d.HeldAt(1 - i), goes)
                        Dim lead() As Double = sk.ModelToSketch.ApplyPoint(q.PickPoint())
                        Dim v As Double = Math.Abs(d.SystemValue)
                        If d.Kind = 1 Then
                            at(0) = lead(0) + If(at(0) < lead(0), -v, v)
                        ElseIf d.Kind = 2 Then
                            at(1) = lead(1) + If(at(1) < lead(1), -v, v)
                        Else
                            Dim l As Double = Math.Sqrt((at(0) - lead(0)) ^ 2 + (at(1) - lead(1)) ^ 2)
                            If l > 0 Then at = New Double() {lead(0) + (at(0) - lead(0)) / l * v, lead(1) + (at(1) - lead(1)) / l * v, at(2)}
                        End If
                        goes(p) = at
                    Next
                    If goes.Count > 0 Then
                        If tied.Count = 1 Then
                            Dim p As SketchPoint = tied(0)
                            Dim dx As Double = goes(p)(0) - p.X, dy As Double = goes(p)(1) - p.Y, dz As Double = goes(p)(2) - p.Z
                            For Each o As SketchPoint In sk.Points
                                o.SetCoords(o.X + dx, o.Y + dy, o.Z + dz)
                            Next
                        Else
                            For Each kv As KeyValuePair(Of SketchPoint, Double()) In goes
                                kv.Key.SetCoords(kv.Value(0), kv.Value(1), kv.Value(2))
                            Next
                        End If
                        moved.Add(sk)
                    End If
                    For Each r As SketchRelation In sk.Relations
                        r.Hold()
                    Next
                    For Each d As Dimension In sk.Dimensions
                        d.Hold()
                    Next
                Next
                For Each sk As Sketch In moved
                    If sk.ParentFeature IsNot Nothing AndAlso sk.ParentFeature.TypeName = "AdvHoleWzd" Then doc.FitHoleFaces(sk.ParentFeature, sk, 0)
                Next
                If moved.Count = 0 Then Exit For
            Next
        End Sub

        ''' <summary>
        ''' Where point p of this sketch goes (sketch coordinates) when the point q it is tied to has
        ''' moved: as far from q as it was held (at "was", q at "from", model), unless a tie met
        ''' before has already placed it.
        ''' </summary>
        Private Function Follow(ByVal p As SketchPoint, ByVal q As SketchPoint, ByVal was() As Double, ByVal from() As Double, ByVal goes As Dictionary(Of SketchPoint, Double())) As Double()
            If goes.ContainsKey(p) Then Return CType(goes(p).Clone(), Double())
            Dim lead() As Double = q.PickPoint()
            Return ModelToSketch.ApplyPoint(New Double() {lead(0) + was(0) - from(0), lead(1) + was(1) - from(1), lead(2) + was(2) - from(2)})
        End Function

        ''' <summary>Of two points, the index of the one in this sketch when the other is in another sketch; else -1.</summary>
        Private Shared Function FollowerIndex(ByVal sk As Sketch, ByVal entities As IList) As Integer
            If entities.Count <> 2 OrElse Not TypeOf entities(0) Is SketchPoint OrElse Not TypeOf entities(1) Is SketchPoint Then Return -1
            Dim a As Boolean = CType(entities(0), SketchPoint).Sketch Is sk, b As Boolean = CType(entities(1), SketchPoint).Sketch Is sk
            If a = b Then Return -1
            Return If(a, 0, 1)
        End Function

        Private Shared Function Distance(ByVal a() As Double, ByVal b() As Double) As Double
            Return Math.Sqrt((a(0) - b(0)) ^ 2 + (a(1) - b(1)) ^ 2 + (a(2) - b(2)) ^ 2)
        End Function
    End Class

    ''' <summary>A sketch point (coordinates in its sketch's space).</summary>
    Public Class SketchPoint
        Inherits Entity

        Friend ReadOnly Sketch As Sketch
        Friend Standalone As Boolean
        Friend Name As String = ""
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double

        Friend Sub New(ByVal sketch As Sketch, ByVal x As Double, ByVal y As Double, ByVal z As Double)
            Me.Sketch = sketch
            Me.Doc = sketch.Doc
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Friend Overrides ReadOnly Property SelType As Integer
            Get
                Return swSelectType_e.swSelSKETCHPOINTS
            End Get
        End Property

        Friend Overrides Function PickPoint() As Double()
            Return Sketch.ToModel(X, Y, Z)
        End Function

        Public ReadOnly Property ArrayData As Object
            Get
                Return New Double() {X, Y, Z}
            End Get
        End Property

        Public Function SetCoords(ByVal XIn As Double, ByVal YIn As Double, ByVal ZIn As Double) As Boolean
            X = XIn
            Y = YIn
            Z = ZIn
            Return True
        End Function

        Public Function GetSketch() As Object
            Return Sketch
        End Function

        Public Function GetID() As Object
            Return New Integer() {Sketch.Points.IndexOf(Me) + 1, 0}
        End Function

        Public Function GetRelationsCount() As Integer
            Return RelationsOf().Count
        End Function

        Public Function GetRelations() As Object
            Dim l As List(Of SketchRelation) = RelationsOf()
            If l.Count = 0 Then Return Nothing
            Return l.Cast(Of Object).ToArray()
        End Function

        Private Function RelationsOf() As List(Of SketchRelation)
            Return Sketch.Relations.Where(Function(r) r.Entities.Contains(Me)).ToList()
        End Function
    End Class

    ''' <summary>A segment of a sketch (line, arc, text) with its end points.</summary>
    Public Class SketchSegment
        Inherits Entity

        Friend ReadOnly Sketch As Sketch
        Friend ReadOnly SegType As Integer
        Friend StartPoint As SketchPoint
        Friend EndPoint As SketchPoint
        Friend Name As String = ""
        Public Property ConstructionGeometry As Boolean
        Public Property Color As Integer
        Public Property Text As String = ""
        Friend textFormat As New TextFormat

        Friend Sub New(ByVal sketch As Sketch, ByVal segType As Integer)
            Me.Sketch = sketch
            Me.Doc = sketch.Doc
            Me.SegType = segType
        End Sub

        Friend Overrides ReadOnly Property SelType As Integer
            Get
                Return swSelectType_e.swSelSKETCHSEGS
            End Get
        End Property

        Friend Overrides Function PickPoint() As Double()
            If StartPoint Is Nothing OrElse EndPoint Is Nothing Then Return MyBase.PickPoint()
            Return Sketch.ToModel((StartPoint.X + EndPoint.X) / 2, (StartPoint.Y + EndPoint.Y) / 2, (StartPoint.Z + EndPoint.Z) / 2)
        End Function

        Public Overrides Function [GetType]() As Integer
            Return SegType
        End Function

        Public Function GetName() As String
            Return Name
        End Function

        Public Function GetSketch() As Object
            Return Sketch
        End Function

        Public Function GetStartPoint2() As Object
            Return StartPoint
        End Function

        Public Function GetEndPoint2() As Object
            Return EndPoint
        End Function

        Public Function GetID() As Object
            Return New Integer() {Sketch.Segments.IndexOf(Me) + 1, 0}
        End Function

        Public Function GetLength() As Double
            If StartPoint Is Nothing OrElse EndPoint Is Nothing Then Return 0
            Return Math.Sqrt((EndPoint.X - StartPoint.X) ^ 2 + (EndPoint.Y - StartPoint.Y) ^ 2 + (EndPoint.Z - StartPoint.Z) ^ 2)
        End Function

        Public Function GetRelations() As Object
            Dim l As List(Of SketchRelation) = Sketch.Relations.Where(Function(r) r.Entities.Contains(Me)).ToList()
            If l.Count = 0 Then Return Nothing
            Return l.Cast(Of Object).ToArray()
        End Function

        Public Function GetTextFormat() As Object
            Return textFormat
        End Function
    End Class

    Public Class SketchLine
        Inherits SketchSegment
        Friend Sub New(ByVal sketch As Sketch)
            MyBase.New(sketch, swSketchSegments_e.swSketchLINE)
        End Sub
    End Class

    Public Class SketchArc
        Inherits SketchSegment
        Friend CenterPoint As SketchPoint
        Friend Direction As Integer

        Friend Sub New(ByVal sketch As Sketch)
            MyBase.New(sketch, swSketchSegments_e.swSketchARC)
        End Sub

        Public Function GetCenterPoint2() As Object
            Return CenterPoint
        End Function

        Public Function GetRadius() As Double
            If CenterPoint Is Nothing OrElse StartPoint Is Nothing Then Return 0
            Return Math.Sqrt((StartPoint.X - CenterPoint.X) ^ 2 + (StartPoint.Y - CenterPoint.Y) ^ 2)
        End Function
    End Class

    Public Class SketchText
        Inherits SketchSegment
        Friend Sub New(ByVal sketch As Sketch)
            MyBase.New(sketch, swSketchSegments_e.swSketchTEXT)
        End Sub

        Public Function SetTextFormat(ByVal UseDoc As Boolean, ByVal TextFormat As Object) As Boolean
            If TextFormat Is Nothing Then Return False
            textFormat = CType(TextFormat, TextFormat)
            Return True
        End Function

        ''' <summary>Where the text sits, in sketch coordinates.</summary>
        Public Function GetCoordinates() As Object
            If StartPoint Is Nothing Then Return New Double() {0, 0, 0}
            Return New Double() {StartPoint.X, StartPoint.Y, StartPoint.Z}
        End Function
    End Class

    ''' <summary>A relation between sketch entities (type numbers as the add-in compares them: 9 coincident ...).</summary>
    Public Class SketchRelation
        Friend ReadOnly RelationType As Integer
        Friend ReadOnly Entities As New List(Of Object)
        ''' <summary>Where its points stood in the model when it last held (Nothing for other entities).</summary>
        Friend ReadOnly HeldAt As New List(Of Double())

        Friend Sub New(ByVal relationType As Integer, ByVal entities As IEnumerable(Of Object))
            Me.RelationType = relationType
            Me.Entities.AddRange(entities)
            Hold()
        End Sub

        Friend Sub Hold()
            HeldAt.Clear()
            For Each e As Object In Entities
                HeldAt.Add(If(TypeOf e Is SketchPoint, CType(e, SketchPoint).PickPoint(), Nothing))
            Next
        End Sub

        Public Function GetRelationType() As Integer
            Return RelationType
        End Function

        Public Function GetDefinitionEntities() As Object
            Return Entities.ToArray()
        End Function

    End Class

    Public Class SketchRelationManager
        Private ReadOnly sketch As Sketch

        Friend Sub New(ByVal sketch As Sketch)
            Me.sketch = sketch
        End Sub

        ''' <summary>Adds a relation of type RelationType between the entity or entities given.</summary>
        Public Function AddRelation(ByVal Entities As Object, ByVal RelationType As Integer) As Object
            Dim l As New List(Of Object)
            If TypeOf Entities Is Array Then
                For Each e As Object In CType(Entities, Array)
                    If e IsNot Nothing Then l.Add(e)
                Next
            ElseIf Entities IsNot Nothing Then
                l.Add(Entities)
            End If
            If l.Count = 0 Then Return Nothing
            Dim r As New SketchRelation(RelationType, l)
            sketch.Relations.Add(r)
            ' A point of this sketch made coincident with a point of another sketch (held there) moves onto it.
            If RelationType = swConstraintType_e.swConstraintType_COINCIDENT AndAlso l.Count = 2 AndAlso TypeOf l(0) Is SketchPoint AndAlso TypeOf l(1) Is SketchPoint Then
                Dim p As SketchPoint = CType(l(0), SketchPoint), q As SketchPoint = CType(l(1), SketchPoint)
                If p.Sketch Is sketch AndAlso q.Sketch IsNot sketch Then
                    Dim at() As Double = sketch.ModelToSketch.ApplyPoint(q.PickPoint())
                    p.SetCoords(at(0), at(1), at(2))
                    r.Hold()
                End If
            End If
            Return r
        End Function

    End Class

End Namespace
