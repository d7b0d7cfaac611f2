''' <summary>
''' VBFunction records a parsed function's name, return type, arguments and comment lines, and
''' VBFunctionCollection holds a container's functions and picks out an overload by name plus
''' argument types. Parse works on the declaration split into words by spaces. It finds the name
''' after "function" and takes the word after the last "as" as the return type, unless that "as"
''' sits inside the argument parentheses. The argument list itself is delegated to
''' VBParser.ParseArguments.
''' </summary>
Public Class VBFunction
    Implements ISubroutine

    Shared Function Parse(ByVal Info As ParseInformation) As VBFunction
        Dim ret As New VBFunction
        Dim Line As String = Info.LineString

        Dim Parts() As String = Line.Split(" ")
        Dim PartsLower() As String = Info.LineString.ToLower().Split(" ")
        ' Example: in "Public Function Sum(ByVal a As Integer, ByVal b As Integer) As Long" the
        ' last "as" is word 10, so TypeIndex is 11 and points at "Long". With no "as" at all,
        ' LastIndexOf gives -1 and TypeIndex becomes 0.
        Dim TypeIndex As Integer = Array.LastIndexOf(PartsLower, "as") + 1
        ' An "as" still inside the argument parentheses types an argument, so there is no return
        ' type: "Function Twice(ByVal a As Integer)" gives "Object".
        Dim BeforeType As String = String.Join(" ", Parts, 0, TypeIndex)
        ' For the Sum example, the words before "Long" hold one "(" and one ")", so both splits
        ' give 2 pieces and TypeIndex stays 11.
        If BeforeType.Split("("c).Length > BeforeType.Split(")"c).Length Then
            TypeIndex = 0
        End If

        Dim Expr As New System.Text.RegularExpressions.Regex("\((.)*")
        ' The word after "function" is cut at its first "(", so "Sum(ByVal" becomes "Sum".
        Dim Name As String = Parts(Array.IndexOf(PartsLower, "function") + 1)
        Name = Expr.Replace(Name, "")

        ret.Arguments = VBParser.ParseArguments(Info.LineString)
        ret.Name = Name
        ' TypeIndex 0 is the single signal for both "no as" and "as only inside the parentheses".
        If TypeIndex <> 0 Then
            ret.Type = Parts(TypeIndex)
        Else
            ret.Type = "Object" 'default type
        End If
        ret.CommentLines = Info.CommentLines

        Return ret
    End Function

    Private mvar_Name As String
    Public Property Name() As String Implements ISubroutine.Name
        Get
            Name = mvar_Name
        End Get
        Set(ByVal Value As String)
            mvar_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Type is not part of ISubroutine, so code holding only the interface cannot read the return
    ''' type.
    ''' </summary>
    Private mvar_Type As String
    Public Property Type() As String
        Get
            Type = mvar_Type
        End Get
        Set(ByVal Value As String)
            mvar_Type = Value
        End Set
    End Property

    Private mvar_CommentLines As ArrayList
    Public Property CommentLines() As ArrayList Implements ISubroutine.CommentLines
        Get
            CommentLines = mvar_CommentLines
        End Get
        Set(ByVal Value As ArrayList)
            mvar_CommentLines = Value
        End Set
    End Property

    Private mvar_Arguments As New VBArgumentCollection
    Public Property Arguments() As VBArgumentCollection Implements ISubroutine.Arguments
        Get
            Arguments = mvar_Arguments
        End Get
        Set(ByVal Value As VBArgumentCollection)
            mvar_Arguments = Value
        End Set
    End Property

End Class


Public Class VBFunctionCollection
    Inherits System.Collections.CollectionBase

    Public Function Add(ByVal Value As VBFunction) As VBFunction
        Me.List.Add(Value)
        Return Value
    End Function

    Public Sub AddRange(ByVal Values() As VBFunction)
        Dim Value As VBFunction
        For Each Value In Values
            List.Add(Value)
        Next
    End Sub

    Public Sub Remove(ByVal Value As VBFunction)
        List.Remove(Value)
    End Sub

    Public Sub Insert(ByVal Index As Integer, ByVal value As VBFunction)
        List.Insert(Index, value)
    End Sub

    Public Function Contains(ByVal value As VBFunction) As Boolean
        Return List.Contains(value)
    End Function

    Public ReadOnly Property Item(ByVal Index As Integer) As VBFunction
        Get
            Return CType(List.Item(Index), VBFunction)
        End Get
    End Property

    ''' <summary>
    ''' Same matching as the sub collection: exact name, equal argument count (none when Arguments
    ''' is Nothing), and types compared ignoring case. The first match wins, and Nothing is
    ''' returned otherwise.
    ''' </summary>
    Public ReadOnly Property Item(ByVal Name As String, ByVal Args As VBTypeCollection) As VBFunction
        Get
            For Each s As VBFunction In List
                If s.Name = Name AndAlso Args.Count = If(s.Arguments Is Nothing, 0, s.Arguments.Count) Then
                    Dim IsCorrectFunction As Boolean = True
                    Dim ArgType As String
                    Dim i As Integer = 0
                    ' Every position is compared even after a mismatch; the flag only records
                    ' whether any position failed. For example, Args ("Integer", "string") matches
                    ' arguments typed "integer" and "String".
                    For Each ArgType In Args
                        If Not ArgType.ToLower = s.Arguments(i).Type.ToLower Then
                            IsCorrectFunction = False
                        End If
                        i += 1
                    Next

                    If IsCorrectFunction Then
                        Return s
                    End If
                End If
            Next
            Return Nothing
        End Get
    End Property

    Public Function IndexOf(ByVal Value As VBFunction) As Integer
        Return Me.List.IndexOf(Value)
    End Function
End Class
