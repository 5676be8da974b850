' Stand-in for the CAD host: sketches with their points, segments, relations and dimensions.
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

        Friend Sub New(ByVal relationType As Integer, ByVal entities As IEnumerable(Of Object))
            Me.RelationType = relationType
            Me.Entities.AddRange(entities)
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
                End If
            End If
            Return r
        End Function

    End Class

End Namespace
