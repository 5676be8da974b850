' Written for this project from its callers in VelneNex and TeltaTo980 (the maker's library is missing).
Namespace VESTCavityStructure980

    ''' <summary>
    ''' The cavity structures of a footprint (or any group of cavities), in the order added.
    ''' Indexed from 1 like a VB Collection; an item added with a key can also be fetched by it.
    ''' </summary>
    Public Class CCavityStructs

        Private ReadOnly oItems As New Collection

        ''' <summary>Adds a structure; an empty key adds it without a key.</summary>
        Public Sub Add(ByVal Item As CCavityStructure, Optional ByVal Key As String = "")
            If Key Is Nothing OrElse Key = "" Then
                oItems.Add(Item)
            Else
                oItems.Add(Item, Key)
            End If
        End Sub

        ''' <summary>The structure at a 1-based position, or the one added with this key.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As CCavityStructure
            Get
                If TypeOf Index Is String AndAlso Not IsNumeric(Index) Then
                    Return CType(oItems.Item(CStr(Index)), CCavityStructure)
                End If
                Return CType(oItems.Item(CInt(Index)), CCavityStructure)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Public Sub Remove(ByVal Index As Object)
            If TypeOf Index Is String AndAlso Not IsNumeric(Index) Then
                oItems.Remove(CStr(Index))
            Else
                oItems.Remove(CInt(Index))
            End If
        End Sub

    End Class

End Namespace
