''' <summary>
''' Models a declared event. Parse takes the word after "event" (found ignoring case) as the name,
''' hands the whole line to VBParser.ParseArguments for the argument list, and keeps Info's comment
''' lines. Unlike a function, no return type is read.
''' </summary>
Public Class VBEvent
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

    Private mvar_Arguments As New VBArgumentCollection
    Public Property Arguments() As VBArgumentCollection
        Get
            Arguments = mvar_Arguments
        End Get
        Set(ByVal Value As VBArgumentCollection)
            mvar_Arguments = Value
        End Set
    End Property

    Shared Function Parse(ByVal Info As ParseInformation) As VBEvent
        Dim ret As New VBEvent
        Dim Line As String = Info.LineString

        Dim Parts() As String = Line.Split(" ")
        Dim PartsLower() As String = Info.LineString.ToLower().Split(" ")

        Dim Expr As New System.Text.RegularExpressions.Regex("\((.)*")
        ' Example: "Public Event Changed(ByVal sender As Object)" yields the word "Changed(ByVal",
        ' and the pattern deletes from the first "(" to the end, leaving "Changed".
        Dim Name As String = Parts(Array.IndexOf(PartsLower, "event") + 1)
        Name = Expr.Replace(Name, "")

        ret.Arguments = VBParser.ParseArguments(Info.LineString)
        ret.Name = Name
        ret.CommentLines = Info.CommentLines

        Return ret
    End Function

End Class
