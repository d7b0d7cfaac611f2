' Parses a Sub declaration line into a VBSub holding its name, the comments collected before it
' and its parameters; it is one of the ISubroutine member kinds that VBParser adds to the current
' container.
Imports System.Text.RegularExpressions
Public Class VBSub
        Implements ISubroutine
        Private mvar_Name As String
        Public Shared Function Parse(ByVal Info As ParseInformation) As VBSub
            Dim newSub As New VBSub
            Dim LineStringTokens() As String = Info.LineString.Split(" "c)
            Dim LineStringLowerTokens() As String = Info.LineString.ToLower.Split(" "c)
            Dim regexParen As New Regex("\((.)*")
            ' The name is the original-case word after the first "sub", with everything from "("
            ' on removed, so "Public Sub Run(ByVal x As Integer)" gives "Run".
            Dim Name As String = LineStringTokens(Array.IndexOf(LineStringLowerTokens, "sub") + 1)
            newSub.Name = regexParen.Replace(Name, "")
            newSub.CommentLines = Info.CommentLines
            ' ParseArguments returns Nothing for "()" or a line with no parentheses, and that
            ' replaces the empty default collection.
            newSub.Arguments = VBParser.ParseArguments(Info.LineString)
            Return newSub
        End Function

        Public Property Arguments() As VBArgumentCollection Implements ISubroutine.Arguments
            Get
                Return mvar_Arguments
            End Get
            Set(ByVal Value As VBArgumentCollection)
                mvar_Arguments = Value
            End Set
        End Property

        Dim mvar_CommentLines As ArrayList
        Public Property CommentLines() As ArrayList Implements ISubroutine.CommentLines
            Get
                Return mvar_CommentLines
            End Get
            Set(ByVal Value As ArrayList)
                mvar_CommentLines = Value
            End Set
        End Property

        Dim mvar_Arguments As New VBArgumentCollection
        Public Property Name() As String Implements ISubroutine.Name
            Get
                Return mvar_Name
            End Get
            Set(ByVal Value As String)
                mvar_Name = Value
            End Set
        End Property
    End Class
