''' <summary>
''' Unit tests for Lexer and VBParser, driven by small CR LF sources and the Shapes sample. The
''' lexer tests check token types, the whole line text and its number, and which comment lines
''' GetComments returns after a keyword. The parser tests parse Shapes under an empty and a "Sample"
''' root namespace and check the namespaces, containers, members, arguments and types that are
''' built. They also cover overload lookup by a list of argument types and unusual declarations such
''' as nested types, Optional parameters and missing As clauses.
''' </summary>
Public Class LexerTests
    <Fact>
    Public Sub ReportsKeywordsWithTheCommentsBeforeThem()
        ' The comment line, the string holding "Sub" and the trailing comment after End Class let
        ' the test see what the lexer leaves out.
        Dim l As New Lexer("Imports System" & vbCrLf & _
            "' <summary>A.</summary>" & vbCrLf & _
            "Public Class A" & vbCrLf & _
            "  Dim s As String = ""Sub in a string""" & vbCrLf & _
            "End Class ' A." & vbCrLf)
        ' Imports comes first, before any class token.
        Assert.Equal(Token.TokenType.Imports_, l.NextToken.Type)
        Dim t As Token = l.NextToken
        Assert.Equal(Token.TokenType.Class_, t.Type)
        Assert.Equal("Public Class A", t.LineString)
        Assert.Equal(3, t.Line)
        ' The comment keeps the CR that ends its line but not the LF, which belongs to the next
        ' line for the reader.
        Assert.Equal(New Object() {"' <summary>A.</summary>" & vbCr}, l.GetComments.ToArray)
        ' The "Sub" inside the string and the comment after End Class give no tokens, so End Class
        ' follows directly.
        Assert.Equal(Token.TokenType.EndClass_, l.NextToken.Type)
        Assert.Equal(Token.TokenType.EOF, l.NextToken.Type)
    End Sub

    <Fact>
    Public Sub ForgetsAContainersCommentAfterItsLine()
        ' Class A's comment should be dropped once its line is passed, leaving only B's comment
        ' for the Sub.
        Dim l As New Lexer("' <summary>A.</summary>" & vbCrLf & _
            "Public Class A" & vbCrLf & _
            "  ' <summary>B.</summary>" & vbCrLf & _
            "  Public Sub B()" & vbCrLf)
        ' Reads the Class_ token for A and discards it.
        l.NextToken()
        Assert.Equal(Token.TokenType.Sub_, l.NextToken.Type)
        Assert.Equal(New Object() {"' <summary>B.</summary>" & vbCr}, l.GetComments.ToArray)
    End Sub
End Class

Public Class VBParserTests
    ''' <summary>
    ''' CrLfSource gives the sample CR LF line ends before it reaches the parser.
    ''' </summary>
    Private Shared Function Parse(ByVal RootNamespace As String) As VBNamespaceCollection
        Dim p As New VBParser(CrLfSource("Shapes.vb"))
        p.RootNamespace = RootNamespace
        Return p.ParseFile()
    End Function

    <Fact>
    Public Sub ParsesNamespacesUnderTheRootNamespace()
        ' With no root namespace, file-level code goes to a namespace named "DEFAULT" at index 0
        ' and the declared Shapes namespace follows at index 1.
        Assert.Equal("DEFAULT", Parse("")(0).Name)
        Assert.Equal("Shapes", Parse("")(1).Name)
        Dim Namespaces As VBNamespaceCollection = Parse("Sample")
        ' With root "Sample", the names get that prefix and there are still just two namespaces.
        Assert.Equal(2, Namespaces.Count)
        Assert.Equal("Sample", Namespaces(0).Name)
        Assert.Equal("Sample.Shapes", Namespaces(1).Name)
    End Sub

    <Fact>
    Public Sub ParsesTheMembersOfEachContainer()
        Dim Shapes As VBNamespace = Parse("Sample")("Sample.Shapes")
        Dim Circle As VBClass = Shapes.Classes("Circle")
        ' The file's Imports line is attached to the class.
        Assert.Equal(New Object() {"System.Text"}, Circle.ImportedNamespaces.ToArray)
        ' Comment lines are kept raw, with the comment mark, markup and trailing CR.
        Assert.Equal("' <summary>A circle, see <see cref=""Area"">its area</see>.</summary>" & vbCr, CStr(Circle.CommentLines(0)))
        ' Subs keep source order, the constructor before Scale; Area and Radius go to Functions
        ' and Properties instead.
        Assert.Equal("New", Circle.Subs.Item(0).Name)
        Dim Scale As VBSub = Circle.Subs.Item(1)
        Assert.Equal("Scale", Scale.Name)
        Assert.Equal("name", Scale.Arguments(1).Name)
        ' The type is kept as written in the source, not as a CLR name.
        Assert.Equal("String", Scale.Arguments(1).Type)
        Assert.Equal("Area", Circle.Functions.Item(0).Name)
        Assert.Equal("Double", Circle.Functions.Item(0).Type)
        Assert.Equal("Double", Circle.Properties.Item("Radius").Type)
        Assert.Equal("NewRadius", Circle.Events.Item("Changed").Arguments(0).Name)
        Dim Colors As VBEnum = Circle.Enums("Colors")
        ' Members keep source order, including Green, which has no explicit value.
        Assert.Equal(New String() {"Red", "Green"}, (From m As VBEnumMember In Colors.Members Select m.Name).ToArray)
        Assert.Equal(1, Colors.Members.Item("Red").CommentLines.Count)
        ' Red's comment is not carried over to Green.
        Assert.Empty(Colors.Members.Item("Green").CommentLines)
        ' A function declared in an interface has no body, yet is still listed.
        Assert.Equal("Sides", Shapes.Interfaces.Item("IShape").Functions.Item(0).Name)
        Assert.Equal("Twice", Shapes.Modules.Item("Helpers").Functions.Item(0).Name)
    End Sub

    <Fact>
    Public Sub FindsAnOverloadByItsArgumentTypes()
        ' Three overloads of F, two of G, and a property whose Get holds Exit Property, with Exit
        ' Function inside the first G.
        Dim p As New VBParser("Public Class C" & vbCrLf & _
            "  Public Sub F()" & vbCrLf & "  End Sub" & vbCrLf & _
            "  Public Sub F(ByVal a As Integer)" & vbCrLf & "  End Sub" & vbCrLf & _
            "  Public Sub F(ByVal a As String, ByVal b As Integer)" & vbCrLf & "  End Sub" & vbCrLf & _
            "  Public Function G(ByVal a As Integer) As Long" & vbCrLf & "    Exit Function" & vbCrLf & "  End Function" & vbCrLf & _
            "  Public ReadOnly Property P() As Long" & vbCrLf & "    Get" & vbCrLf & "      Exit Property" & vbCrLf & "    End Get" & vbCrLf & "  End Property" & vbCrLf & _
            "  Public Function G(ByVal a As Long) As Long" & vbCrLf & "  End Function" & vbCrLf & _
            "End Class" & vbCrLf)
        ' No Namespace block and no root namespace, so C lands in "DEFAULT".
        Dim C As VBClass = p.ParseFile()("DEFAULT").Classes("C")
        Dim Types As New VBTypeCollection
        ' Lower-case names for parameters declared as String and Integer, in parameter order, so
        ' the match ignores case and picks the third F.
        Types.Add("string")
        Types.Add("integer")
        Assert.Same(C.Subs.Item(2), C.Subs.Item("F", Types))
        Types.RemoveAt(1)
        ' Only {"string"} is left, and no F takes a single String.
        Assert.Null(C.Subs.Item("F", Types))
        Types.Clear()
        ' An empty list finds the F without parameters.
        Assert.Same(C.Subs.Item(0), C.Subs.Item("F", Types))
        Types.Add("long")
        ' {"long"} picks the second G, not the first, which takes an Integer.
        Assert.Same(C.Functions.Item(1), C.Functions.Item("G", Types))
        ' Exactly one property, although the Get body holds an Exit Property line.
        Assert.Equal(1, C.Properties.Count)
    End Sub

    <Fact>
    Public Sub ParsesNestedClassesModifiersAndTypes()
        ' An enum directly in a namespace, an enum with an underlying type, a nested class, a
        ' function with no As clause, an Optional parameter with a default, and a property with a
        ' parameter.
        Dim p As New VBParser("Namespace N" & vbCrLf & _
            "  Public Enum Loose" & vbCrLf & "    A" & vbCrLf & "  End Enum" & vbCrLf & _
            "  Public Class Outer" & vbCrLf & _
            "    Public Enum Level As Byte" & vbCrLf & "      Low" & vbCrLf & "    End Enum" & vbCrLf & _
            "    Public Class Inner" & vbCrLf & "    End Class" & vbCrLf & _
            "    Public Function Twice(ByVal a As Integer)" & vbCrLf & "    End Function" & vbCrLf & _
            "    Public Sub Pad(Optional ByVal width As Integer = 0)" & vbCrLf & "    End Sub" & vbCrLf & _
            "    Public ReadOnly Property Pick(ByVal i As Integer) As String" & vbCrLf & "    End Property" & vbCrLf & _
            "  End Class" & vbCrLf & _
            "End Namespace" & vbCrLf)
        Dim Outer As VBClass = p.ParseFile()("N").Classes("Outer")
        ' Level is Outer's first enum, so Loose, outside the class, is not among them.
        Assert.Equal("Level", Outer.Enums(0).Name)
        ' A function without an As clause gets the VB default type Object.
        Assert.Equal("Object", Outer.Functions.Item(0).Type)
        Assert.Equal("width", Outer.Subs.Item(0).Arguments(0).Name)
        ' The property type comes from the As clause after the parameter list, not from the
        ' Integer parameter.
        Assert.Equal("String", Outer.Properties.Item(0).Type)
    End Sub
End Class
