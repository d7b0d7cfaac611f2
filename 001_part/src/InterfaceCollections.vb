''' <summary>
''' Typed list wrappers over CollectionBase hold parsed VBStructure, VBProperty, VBNamespace,
''' VBModule and VBInterface items, and cast what they store back to that element type on the way
''' out. All five follow one pattern. Add, AddRange and Insert go through CollectionBase's
''' validating list, while Contains, Remove and IndexOf use the inner list's Equals-based search.
''' The name indexer scans in insertion order and returns the first match or Nothing. Only the
''' namespace collection lowercases both sides when comparing names and marks its indexers Default.
''' </summary>
Public Class VBStructureCollection
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Returns the object passed in, so the result of an add can be used directly; CollectionBase
    ''' rejects Nothing with an ArgumentNullException.
    ''' </summary>
    Public Function Add(ByVal Value As VBStructure) As VBStructure
        Me.List.Add(Value)
        Return Value
    End Function

    ''' <summary>
    ''' Elements are added one at a time, so if one is Nothing the earlier ones stay in the list
    ''' when the exception ends the loop; a Nothing array fails at the For Each itself.
    ''' </summary>
    Public Sub AddRange(ByVal Values() As VBStructure)
        Dim Value As VBStructure
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    ''' <summary>
    ''' CollectionBase throws ArgumentException when the value is not in the list, so check Contains
    ''' first when absence is possible.
    ''' </summary>
    Public Sub Remove(ByVal Value As VBStructure)
        List.Remove(Value)
    End Sub

    ''' <summary>
    ''' Index may run from 0 to Count, where Count appends at the end; anything outside that throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Insert(ByVal Index As Integer, ByVal value As VBStructure)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBStructure) As Boolean
        Return List.Contains(value)
    End Function

    ''' <summary>
    ''' The cast turns the untyped inner list entry back into a VBStructure; an index outside 0 to
    ''' Count - 1 throws.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Index As Integer) As VBStructure
        Get
            Return CType(Me.List.Item(Index), VBStructure)
        End Get
    End Property

    ''' <summary>
    ''' Linear scan comparing names with plain =, so when several structures share a name the
    ''' earliest added wins; Nothing means no match.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String) As VBStructure
        Get
            For Each s As VBStructure In Me.List
                If s.Name = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Gives -1 when the object is not in the list.
    ''' </summary>
    Public Function IndexOf(ByVal Value As VBStructure) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class

Public Class VBPropertyCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBProperty) As VBProperty
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBProperty)
        Dim Value As VBProperty
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBProperty)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBProperty)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBProperty) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBProperty
        Get
            Return CType(Me.List.Item(Index), VBProperty)
        End Get
    End Property

    ''' <summary>
    ''' Property lookup works like the structure one: the first name equal to Name in insertion
    ''' order, else Nothing.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String) As VBProperty
        Get
            For Each s As VBProperty In Me.List
                If s.Name = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBProperty) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class

Public Class VBNamespaceCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBNamespace) As VBNamespace
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBNamespace)
        Dim Value As VBNamespace
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBNamespace)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBNamespace)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBNamespace) As Boolean
        Return List.Contains(value)
    End Function

    ''' <summary>
    ''' Name-based membership test that lowercases both sides, so Contains("System.IO") is True for
    ''' a stored namespace named "system.io"; the overload above looks for the object itself
    ''' instead.
    ''' </summary>
    Public Function Contains(ByVal value As String) As Boolean
        Dim s As VBNamespace
        For Each s In Me.List
            If s.Name.ToLower = value.ToLower Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Default lets callers write coll(0) or coll("System") instead of naming Item.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal Index As Integer) As VBNamespace
        Get
            Return CType(Me.List.Item(Index), VBNamespace)
        End Get
    End Property

    ''' <summary>
    ''' Matches regardless of case, like the string Contains: returns the first namespace whose
    ''' lowercased name equals the lowercased argument, or Nothing.
    ''' </summary>
    Public Default ReadOnly Property Item(ByVal Name As String) As VBNamespace
        Get
            For Each s As VBNamespace In Me.List
                If s.Name.ToLower = Name.ToLower Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBNamespace) As Integer
        Return Me.List.IndexOf(Value)
    End Function

End Class

Public Class VBModuleCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBModule) As VBModule
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBModule)
        Dim Value As VBModule
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBModule)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBModule)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBModule) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBModule
        Get
            Return CType(Me.List.Item(Index), VBModule)
        End Get
    End Property

    ''' <summary>
    ''' Module lookup compares names with plain =, returning the first match in insertion order or
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String) As VBModule
        Get
            For Each s As VBModule In Me.List
                If s.Name = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBModule) As Integer
        Return Me.List.IndexOf(Value)
    End Function

End Class

Public Class VBInterfaceCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBInterface) As VBInterface
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBInterface)
        Dim Value As VBInterface
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBInterface)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBInterface)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBInterface) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBInterface
        Get
            Return CType(Me.List.Item(Index), VBInterface)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal Name As String) As VBInterface
        Get
            For Each s As VBInterface In Me.List
                If s.Name = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBInterface) As Integer
        Return Me.List.IndexOf(Value)
    End Function

End Class
