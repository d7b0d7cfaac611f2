''' <summary>
''' Holds type names as plain strings in order, such as the argument types passed to the function
''' and sub overload lookups. Because strings compare by value, Contains, Remove and IndexOf find
''' any equal string, not just the same instance.
''' </summary>
Public Class VBTypeCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As String) As String
        List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As String)
        Dim Value As String
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As String)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As String)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As String) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            Return CType(List.Item(Index), String)
        End Get
    End Property

    ''' <summary>
    ''' Returns a stored string equal to Name, which has the same value as Name, or Nothing when
    ''' absent, so it acts as a membership test.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String) As String
        Get
            For Each s As String In List
                If s = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As String) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class
