''' <summary>
''' Models a parsed enum: Parse reads its name and comment lines from the declaration line, and
''' Members holds VBEnumMember items, created empty with the enum and filled by whoever adds to it.
''' </summary>
Public Class VBEnum
    Private mvar_Name As String
    Public Property Name() As String
        Get
            Name = mvar_Name
        End Get
        Set(ByVal Value As String)
            mvar_Name = Value
        End Set
    End Property

    Private mvar_CommentLines As ArrayList
    Public Property CommentLines() As ArrayList
        Get
            CommentLines = mvar_CommentLines
        End Get
        Set(ByVal Value As ArrayList)
            mvar_CommentLines = Value
        End Set
    End Property

    Private mvar_Members As New VBEnumMemberCollection
    Public Property Members() As VBEnumMemberCollection
        Get
            Members = mvar_Members
        End Get
        Set(ByVal Value As VBEnumMemberCollection)
            mvar_Members = Value
        End Set
    End Property


    Shared Function Parse(ByVal Info As ParseInformation) As VBEnum
        Dim Result As New VBEnum

        Dim EnumLine As String = Info.LineString

        ' The name is the word after "enum". For example, "Public Enum Colors As Byte" gives
        ' "Colors".
        Dim Parts() As String = EnumLine.Split(" ")
        ' If "enum" is not among the words, IndexOf returns -1 and the index becomes 0, giving the
        ' line's first word.
        Result.Name = Parts(Array.IndexOf(EnumLine.ToLower.Split(" "), "enum") + 1)

        Result.CommentLines = Info.CommentLines

        Return Result
    End Function

End Class
