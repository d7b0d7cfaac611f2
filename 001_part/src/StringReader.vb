''' <summary>
''' Hands the text to Lexer one character at a time and can step back. Lines end at a carriage
''' return; a line feed is read as an ordinary character.
''' </summary>
Public Class StringReader
    Private mvar_Text As String
    Private mvar_Position As Integer

    Public Sub New(ByVal strText As String)
        mvar_Text = strText
    End Sub

    ''' <summary>
    ''' True once every character has been read.
    ''' </summary>
    Public ReadOnly Property Eos() As Boolean
        Get
            Return mvar_Position >= mvar_Text.Length
        End Get
    End Property

    Public Function GetNext() As Char
        GetNext = mvar_Text.Chars(mvar_Position)
        mvar_Position += 1
    End Function

    ''' <summary>
    ''' Steps back one character, so stepping back over a carriage return steps back a line too.
    ''' </summary>
    Public Sub UnGet()
        mvar_Position -= 1
    End Sub

    ''' <summary>
    ''' The line that holds the next character to be read, without surrounding white space, or
    ''' Nothing once no line is left.
    ''' </summary>
    Public Function GetLine() As String
        If Eos Then
            Return Nothing
        End If
        Dim LineStart As Integer = 0
        If mvar_Position > 0 Then
            LineStart = mvar_Text.LastIndexOf(ControlChars.Cr, mvar_Position - 1) + 1
        End If
        Dim LineEnd As Integer = mvar_Text.IndexOf(ControlChars.Cr, mvar_Position)
        If LineEnd = -1 Then
            LineEnd = mvar_Text.Length
        End If
        Return mvar_Text.Substring(LineStart, LineEnd - LineStart).Trim
    End Function
End Class
