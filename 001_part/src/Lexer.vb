' Splits Visual Basic source text into declaration keyword tokens and drops every word that is not
' in the keyword list. Lexer.NextToken drives a character reader and keeps 1-based line and column
' counts. It returns a Token whose value setter derives its TokenType from the keyword text, or an
' EOF token once input runs out. Between tokens it collects comment lines and the raw lines since
' the last keyword, which the caller reads through GetComments and LinesFromLastToken after each
' call. The Keywords list and the Select in Token.value must name the same texts.
Imports System
Imports System.Collections
''' <summary>
''' Carries one keyword hit: its text, its kind, where it began and the whole source line it was
''' found on, which the declaration parsers split to get names and types.
''' </summary>
Public Class Token
        Public Enum TokenType
            Class_
            EndClass_
            Namespace_
            EndNamespace_
            Function_
            EndFunction_
            Sub_
            EndSub_
            Property_
            EndProperty_
            Interface_
            EndInterface_
            Module_
            EndModule_
            Structure_
            EndStructure_
            Enum_
            EndEnum_
            Imports_
            Event_

            EOF
            Unknown
        End Enum

        ''' <summary>
        ''' Set directly only for the end-of-input token. For keyword tokens it is derived in the
        ''' value setter, and a later value assignment overwrites whatever was set here.
        ''' </summary>
        Public Property Type() As TokenType
            Get
                Return mvar_Type
            End Get
            Set(ByVal Value As TokenType)
                mvar_Type = Value
            End Set
        End Property

        Dim mvar_value As String
        Dim mvar_Type As TokenType
        ''' <summary>
        ''' 1-based position of the token's first character, copied from the lexer's counters before
        ''' the word was read.
        ''' </summary>
        Dim mvar_Line As Integer
        Dim mvar_Col As Integer
        Dim mvar_LineString As String
        Public Property value() As String
            Get
                Return mvar_value
            End Get
            Set(ByVal Value As String)
                ' Matching is on the lower-cased text, so "END CLASS" and "End Class" both give
                ' EndClass_. Any text not listed here, including a keyword added only to Keywords,
                ' gives Unknown.
                Select Case Value.ToLower
                    Case "namespace"
                        mvar_Type = TokenType.Namespace_
                    Case "end namespace"
                        mvar_Type = TokenType.EndNamespace_
                    Case "class"
                        mvar_Type = TokenType.Class_
                    Case "end class"
                        mvar_Type = TokenType.EndClass_
                    Case "function"
                        mvar_Type = TokenType.Function_
                    Case "end function"
                        mvar_Type = TokenType.EndFunction_
                    Case "sub"
                        mvar_Type = TokenType.Sub_
                    Case "end sub"
                        mvar_Type = TokenType.EndSub_
                    Case "property"
                        mvar_Type = TokenType.Property_
                    Case "interface"
                        mvar_Type = TokenType.Interface_
                    Case "end interface"
                        mvar_Type = TokenType.EndInterface_
                    Case "module"
                        mvar_Type = TokenType.Module_
                    Case "end module"
                        mvar_Type = TokenType.EndModule_
                    Case "end property"
                        mvar_Type = TokenType.EndProperty_
                    Case "structure"
                        mvar_Type = TokenType.Structure_
                    Case "end structure"
                        mvar_Type = TokenType.EndStructure_
                    Case "enum"
                        mvar_Type = TokenType.Enum_
                    Case "end enum"
                        mvar_Type = TokenType.EndEnum_
                    Case "imports"
                        mvar_Type = TokenType.Imports_
                    Case "event"
                        mvar_Type = TokenType.Event_
                    Case Else
                        mvar_Type = TokenType.Unknown
                End Select
                ' The text is stored with its original casing.
                mvar_value = Value
            End Set
        End Property

        Public Property LineString() As String
            Get
                Return mvar_LineString
            End Get
            Set(ByVal Value As String)
                mvar_LineString = Value
            End Set
        End Property

        Public Property Line() As Integer
            Get
                Return mvar_Line
            End Get
            Set(ByVal Value As Integer)
                mvar_Line = Value
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return mvar_Col
            End Get
            Set(ByVal Value As Integer)
                mvar_Col = Value
            End Set
        End Property
    End Class

Public Class Lexer
        Private col As Integer = 1
        Private line As Integer = 1
        ''' <summary>
        ''' Shared by NextToken and the Read helpers; each helper advances col for every character
        ''' it consumes and pushes back the character that ended its run when needed.
        ''' </summary>
        Private reader As StringReader
        Private KeyWords As New Keywords
        ''' <summary>
        ''' Comment texts gathered since the last clear, each with its leading apostrophe; emptied
        ''' by the line-break logic in NextToken or by ClearComments.
        ''' </summary>
        Private CommentLines As New ArrayList
        ''' <summary>
        ''' Raw source lines since the line after the last keyword token; VBParser reads and edits
        ''' this list directly to recover enum members.
        ''' </summary>
        Private LinesFromLastTokenArray As New ArrayList
        ''' <summary>
        ''' Set when a keyword token is returned, so the next line break starts
        ''' LinesFromLastTokenArray afresh.
        ''' </summary>
        Private DeleteLinesNextTime As Boolean
        ' This flag is kept between calls. After a non-comment line, the next line break clears
        ' the collected comments. Only comments with no code line between them and the keyword
        ' survive.
        Private CheckComments As Boolean
        ''' <summary>
        ''' Whitespace, string literals, comments and non-keyword words are consumed inside the
        ''' loop; only a keyword ends the call early. The comment and line lists reflect the state
        ''' when the token was returned, so read them before calling again.
        ''' </summary>
        Public Function NextToken() As Token
            While (Not reader.Eos)
                Dim found As Boolean = True
                Dim LineString As String = reader.GetLine
                Dim ch As Char = reader.GetNext

                ' Only a carriage return counts as a line break; a following line feed is just
                ' whitespace that advances the column.
                If Char.IsWhiteSpace(ch) Then
                    col = col + 1
                    If ch = ControlChars.Cr Then
                        LineString = reader.GetLine
                        line = line + 1
                        col = 1
                        If CheckComments Then
                            CommentLines.Clear()
                            CheckComments = False
                        End If
                        ' Clearing at the first line break after a keyword means the list then
                        ' starts with the line after the keyword's line.
                        If DeleteLinesNextTime Then
                            DeleteLinesNextTime = False
                            LinesFromLastTokenArray.Clear()
                        End If
                        LinesFromLastTokenArray.Add(LineString)
                        If Not LineString Is Nothing Then
                            ' A line that starts with an apostrophe leaves CheckComments alone, so
                            ' a run of comment lines above a declaration is kept.
                            If Not LineString.StartsWith("'") Then
                                CheckComments = True
                            End If
                        End If
                    End If
                    ' Marks whitespace as handled so it is not examined again below.
                    found = False
                End If
                If found Then
                    ' A literal is consumed up to its closing quote so words inside it, such as
                    ' "Class", never become tokens.
                    If ch = """"c Then
                        ReadString(ch)
                    ElseIf Char.IsLetter(ch) Or ch = "_"c Or ch = "'"c Then

                        ' The start position is saved before the Read helpers advance col, so the
                        ' token reports where its word began.
                        Dim _col As Integer = col
                        Dim _line As Integer = line
                        ' ReadComment stops before the carriage return. ReadIdent then reads only
                        ' that carriage return, pushes it back and returns "'", which is no
                        ' keyword, so nothing in the comment text becomes a token.
                        If ch = "'"c Then
                            CommentLines.Add(ReadComment(ch))
                        End If
                        Dim ident As String = ReadIdent(ch)
                        If KeyWords.IsKeyWord(ident) Then
                            ' The lines gathered so far stay readable until the next line break
                            ' clears them.
                            DeleteLinesNextTime = True
                            Dim token As New Token
                            With token
                                .value = ident
                                .Line = _line
                                .LineString = LineString
                                .Col = _col
                            End With
                            Return token
                        End If
                    End If

                End If
            End While
            ' Input exhausted: EOF is set through Type because no value is assigned, and the token
            ' carries the final line and column.
            Dim eofToken As New Token
            eofToken.Type = Token.TokenType.EOF
            eofToken.Line = line
            eofToken.Col = col
            Return eofToken
        End Function
        Public Sub New(ByVal strText As String)
            reader = New StringReader(strText)
        End Sub

        ''' <summary>
        ''' Reads from after the opening quote through the closing quote or end of input. A doubled
        ''' quote inside a literal just splits it into consecutive literals, so the words inside
        ''' stay consumed.
        ''' </summary>
        Private Function ReadString(ByVal ch As Char) As String
            Dim s As String = ch

            While (Not reader.Eos)
                ch = reader.GetNext()
                col = col + 1
                s = s & ch
                If ch = """"c Then
                    Exit While
                End If
            End While

            Return s

        End Function
        ''' <summary>
        ''' Reads from the apostrophe to the end of the line. The carriage return is appended and
        ''' then pushed back so NextToken still sees it and counts the new line. The returned text
        ''' therefore ends with that character unless input ended first.
        ''' </summary>
        Private Function ReadComment(ByVal ch As Char) As String
            Dim s As String = ch
            While Not reader.Eos
                ch = reader.GetNext
                col = col + 1
                s = s & ch
                'End Of Line
                If ch = ControlChars.Cr Then
                    reader.UnGet()
                    Exit While
                End If
            End While
            Return s
        End Function
        ''' <summary>
        ''' After an ident that starts with "end", spaces are kept. This makes "End Class" one
        ''' ident. Each further space is kept too, so "End  Class" with two spaces matches no
        ''' keyword. Spaces at the end are dropped, so "End Class ' done" still gives "End Class".
        ''' </summary>
        Private Function ReadIdent(ByVal ch As Char) As String
            Dim ident As String = ch.ToString
            col = col + 1
            While (Not reader.Eos)
                ch = reader.GetNext
                If Char.IsLetterOrDigit(ch) Or ch = "_"c Then
                    ident = ident & ch.ToString()
                    col = col + 1
                Else
                    If ch = " "c And (ident.ToLower.StartsWith("end")) Then
                        ident = ident & ch.ToString()
                        col = col + 1
                    Else
                        Exit While
                    End If
                End If
            End While
            ' The character that ended the word is pushed back so NextToken handles it, for
            ' example the carriage return that advances the line count; at end of input nothing
            ' follows, so nothing is pushed back.
            If Not reader.Eos Then
                reader.UnGet()
            End If
            Return ident.TrimEnd(" "c)
        End Function
        ''' <summary>
        ''' Lets the parser drop the collected comments once a declaration has taken them.
        ''' </summary>
        Public Sub ClearComments()
            CommentLines.Clear()
        End Sub
        ''' <summary>
        ''' Returns a copy, so a list handed to a parsed declaration does not change when the lexer
        ''' later clears or adds comments.
        ''' </summary>
        Public Function GetComments() As ArrayList
            Dim Comments As ArrayList = New ArrayList
            Comments.InsertRange(0, CommentLines.ToArray())
            Return Comments
        End Function
        ''' <summary>
        ''' Returns the lexer's own list, not a copy; a caller's edits stay in the lexer until its
        ''' next clear.
        ''' </summary>
        Public ReadOnly Property LinesFromLastToken() As ArrayList
            Get
                Return LinesFromLastTokenArray
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Lower-case keyword texts. Two-word entries can match only because ReadIdent joins an "end"
    ''' word with the following word by one space.
    ''' </summary>
    Public Class Keywords
        Private KeywordStrings As New ArrayList
        Public Sub New()
            KeywordStrings.AddRange(New String() _
                    {"class", _
                    "end class", _
                    "namespace", _
                    "end namespace", _
                    "sub", _
                    "end sub", _
                    "function", _
                    "end function", _
                    "property", _
                    "interface", _
                    "end interface", _
                    "module", _
                    "end module", _
                    "structure", _
                    "end structure", _
                    "end property", _
                    "enum", _
                    "end enum", _
                    "imports", _
                    "event"})
        End Sub
        ''' <summary>
        ''' Case-insensitive exact match done by lower-casing the input, so "End  Class" with two
        ''' spaces and "EndClass" both fail.
        ''' </summary>
        Public Function IsKeyWord(ByVal strKeyWord As String) As Boolean
            Return KeywordStrings.Contains(strKeyWord.ToLower)
        End Function
    End Class
