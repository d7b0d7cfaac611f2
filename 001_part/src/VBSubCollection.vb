Public Class VBSubCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBSub) As VBSub
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBSub)
        Dim Value As VBSub
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBSub)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBSub)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBSub) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBSub
        Get
            Return CType(List.Item(Index), VBSub)
        End Get
    End Property

    ''' <summary>
    ''' Finds an overload. The name must match exactly, the argument count must equal Args.Count
    ''' (Arguments Nothing, as for empty parentheses, counts none), and each type must match
    ''' position by position ignoring case. The first such sub is returned, or Nothing if none
    ''' matches.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String, ByVal Args As VBTypeCollection) As VBSub
        Get
            For Each s As VBSub In List
                If s.Name = Name AndAlso Args.Count = If(s.Arguments Is Nothing, 0, s.Arguments.Count) Then
                    Dim IsCorrectSub As Boolean = True
                    Dim ArgType As String
                    Dim i As Integer = 0
                    For Each ArgType In Args
                        If Not ArgType.ToLower = s.Arguments(i).Type.ToLower Then
                            IsCorrectSub = False
                        End If
                        i += 1
                    Next

                    If IsCorrectSub Then
                        Return s
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBSub) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class
