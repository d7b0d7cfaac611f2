Imports System.Text.RegularExpressions
Public Class VBProperty
        Implements ISubroutine
        Private mvar_Name As String
        Private mvar_Type As String

        ''' <summary>
        ''' The name is the word after "property", with everything from "(" on removed. The type is
        ''' the word after the first "as" outside the parentheses: "Public Property Name() As
        ''' String" gives "Name" and "String". With no "as" the type is "Object".
        ''' </summary>
        Public Shared Function Parse(ByVal Info As ParseInformation) As VBProperty
            Dim newProperty As New VBProperty
            Dim LineStringTokens() As String = Info.LineString.Split(" "c)
            Dim LineStringLowerTokens() As String = Info.LineString.ToLower.Split(" "c)
            Dim regexParen As New Regex("\((.)*")
            Dim iIndexOfAs As Integer
            Dim Name As String = LineStringTokens(Array.IndexOf(LineStringLowerTokens, "property") + 1)
            iIndexOfAs = Array.IndexOf(LineStringLowerTokens, "as") + 1
            ' An "as" still inside the parameter parentheses types a parameter, so the next one is
            ' taken: "Property Item(ByVal i As Integer) As String" gives "String".
            Dim BeforeType As String = String.Join(" ", LineStringTokens, 0, iIndexOfAs)
            While BeforeType.Split("("c).Length > BeforeType.Split(")"c).Length
                iIndexOfAs = Array.IndexOf(LineStringLowerTokens, "as", iIndexOfAs) + 1
                BeforeType = String.Join(" ", LineStringTokens, 0, iIndexOfAs)
            End While
            newProperty.Name = regexParen.Replace(Name, "")
            ' IndexOf returned -1, plus 1 gives 0. So 0 means no "as" word was found.
            If iIndexOfAs <> 0 Then
                newProperty.Type = LineStringTokens(iIndexOfAs)
            Else
                newProperty.Type = "Object"
            End If
            newProperty.CommentLines = Info.CommentLines
            ' This is Nothing for a property with empty parentheses such as "Name()".
            ' ParseArguments needs at least one character between them.
            newProperty.Arguments = VBParser.ParseArguments(Info.LineString)
            Return newProperty
        End Function

        Dim mvar_Arguments As New VBArgumentCollection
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

        Public Property Name() As String Implements ISubroutine.Name
            Get
                Return mvar_Name
            End Get
            Set(ByVal Value As String)
                mvar_Name = Value
            End Set
        End Property

        Public Property Type() As String
            Get
                Return mvar_Type
            End Get
            Set(ByVal Value As String)
                mvar_Type = Value
            End Set
        End Property
    End Class
