''' <summary>
''' VBEnumMember carries one enum member's name and comment lines, and VBEnumMemberCollection keeps
''' these in insertion order for a VBEnum's Members property. The collection casts stored objects
''' back to VBEnumMember and finds a member by exact name, returning the first match or Nothing. It
''' relies on CollectionBase to reject Nothing on Add, Insert and Remove.
''' </summary>
Public Class VBEnumMember
    Private mvar_Name As String
    Public Property Name() As String
        Get
            Name = mvar_Name
        End Get
        Set(ByVal Value As String)
            mvar_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until assigned; no constructor creates this list.
    ''' </summary>
    Private mvar_CommentLines As ArrayList
    Public Property CommentLines() As ArrayList
        Get
            CommentLines = mvar_CommentLines
        End Get
        Set(ByVal Value As ArrayList)
            mvar_CommentLines = Value
        End Set
    End Property


End Class

Public Class VBEnumMemberCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBEnumMember) As VBEnumMember
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBEnumMember)
        Dim Value As VBEnumMember
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBEnumMember)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBEnumMember)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBEnumMember) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBEnumMember
        Get
            Return CType(Me.List.Item(Index), VBEnumMember)
        End Get
    End Property

    ''' <summary>
    ''' Compares names with plain =. Because VBEnumMember does not override Equals, Contains, Remove
    ''' and IndexOf on this collection match by object identity rather than by name.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String) As VBEnumMember
        Get
            For Each s As VBEnumMember In Me.List
                If s.Name = Name Then
                    Return s
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBEnumMember) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class
