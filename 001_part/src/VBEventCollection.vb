''' <summary>
''' Typed CollectionBase wrapper holding a container's VBEvent items in insertion order. Item casts
''' stored objects back to VBEvent, and Add, Insert and Remove go through CollectionBase validation,
''' which rejects Nothing.
''' </summary>
Public Class VBEventCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBEvent) As VBEvent
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBEvent)
        Dim Value As VBEvent
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBEvent)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBEvent)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBEvent) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBEvent
        Get
            Return CType(List.Item(Index), VBEvent)
        End Get
    End Property

    ''' <summary>
    ''' Returns the first event whose name equals Name with plain =, or Nothing. Contains and
    ''' IndexOf match the object itself instead, since VBEvent does not override Equals.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String) As VBEvent
        Get
            For Each s As VBEvent In List
                If s.Name = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBEvent) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class
