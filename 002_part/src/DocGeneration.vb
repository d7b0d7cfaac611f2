' Turns parsed Visual Basic source files into an XML documentation file: each class, interface,
' module and structure, with its enums, functions, subs, events and properties, becomes a member
' element named by a prefixed ID and holding its doc comment text. ParseFiles drives everything:
' it opens the writer and hands the assembly file to a MethodLookup, used to resolve cref targets,
' and to an AssemblyReflector, used for parameter types. It then parses each file and walks its
' namespaces. The private Process methods and ConvertComment rely on the Writer, MethodLookUp and
' AssemblyReflector fields, so they only work while ParseFiles is running.
Imports VB.DOCParser
Imports System.Xml
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Text

Public Class DocGeneration

    ''' <summary>
    ''' Raised once per file, after the file is opened and before its text is read and parsed.
    ''' </summary>
    Public Event ParsingFile(ByVal strFileName As String)
    Private Const Tab As String = vbTab

    Private mvar_Destination As String
    Private mvar_AssemblyFile As String
    Private mvar_RootNamespace As String
    ''' <summary>
    ''' Each doc comment line must start with this prefix, and the prefix is stripped from every
    ''' line before the text is written.
    ''' </summary>
    Private mvar_DocPrefix As String = "'"
    Private AssemblyReflector As AssemblyReflector
    Private MethodLookUp As MethodLookup
    Private Writer As XmlTextWriter

    Public Property AssemblyFile() As String
        Get
            Return mvar_AssemblyFile
        End Get
        Set(ByVal Value As String)
            mvar_AssemblyFile = Value
        End Set
    End Property

    Public Property RootNamespace() As String
        Get
            Return mvar_RootNamespace
        End Get
        Set(ByVal Value As String)
            mvar_RootNamespace = Value
        End Set
    End Property

    Public Property Destination() As String
        Get
            Return mvar_Destination
        End Get
        Set(ByVal Value As String)
            mvar_Destination = Value
        End Set
    End Property

    Public Property DocPrefix() As String
        Get
            Return mvar_DocPrefix
        End Get
        Set(ByVal Value As String)
            mvar_DocPrefix = Value
        End Set
    End Property

    ''' <summary>
    ''' Joins the lines, each preceded by vbCrLf, but returns "" as soon as any line lacks DocPrefix
    ''' or has another "'" right after it, so a block is used only when every line qualifies. With
    ''' the default prefix "'", a line "'''x" is rejected because its second character is "'". A
    ''' line that is exactly the prefix makes Substring throw, which each caller turns into its own
    ''' "invalid documentation" exception.
    ''' </summary>
    Private Function ConvertComment(ByVal Code As ArrayList, ByVal Container As ISubroutineContainer, ByVal ParentNamespace As VBNamespace) As String
        Dim strComment As String
        Dim strLine As String
        ' Each pattern captures the cref target in group 1 and the tag text in group 2.
        Dim strPatterns() As String = {"<see cref=""(.*?)"">(.*?)</see>", "<seealso cref=""(.*?)"">(.*?)</seealso>", "<exception cref=""(.*?)"">(.*?)</exception>", "<permission cref=""(.*?)"">(.*?)</permission>"}

        If Code Is Nothing Then
            Return ""
        Else
            For Each strLine In Code
                If Not strLine.StartsWith(DocPrefix) Then
                    Return ""
                Else
                    If strLine.Substring(DocPrefix.Length, 1) = "'" Then
                        Return ""
                    Else
                        strComment &= vbCrLf & strLine
                    End If
                End If
            Next


            ' Reached only with an empty line list, because any accepted line adds at least
            ' vbCrLf.
            If strComment = "" Then
                Return ""
            End If

            ' Multiline makes ^ match after every line break, so the prefix is removed from each
            ' line, not only the first.
            strComment = Regex.Replace(strComment, "^" & DocPrefix, "", RegexOptions.Multiline)

            For Each strPattern As String In strPatterns
                Dim PatternRegex As New Regex(strPattern, RegexOptions.IgnoreCase)
                ' The tag name is the text between "<" and the first space; for example, "<seealso
                ' cref=..." gives "seealso". That space also keeps the see pattern from matching
                ' seealso tags.
                Dim strTag As String = strPattern.Substring(1, strPattern.IndexOf(" ") - 1)
                Dim m As Match
                For Each m In PatternRegex.Matches(strComment)
                    Dim r As New Reference
                    r.ReferenceName = m.Groups.Item(1).Value
                    Dim tagContent As String = m.Groups.Item(2).Value
                    ' Resolution uses MethodLookUp with the current container and namespace as
                    ' context; when it returns Nothing, the tag stays as written.
                    Dim strResolvedName As String = r.ResolveFullName(MethodLookUp, Container, ParentNamespace)
                    If Not strResolvedName Is Nothing Then
                        ' Escape makes dots and other characters in the name and text match
                        ' literally, so a tag with other text keeps its own.
                        Dim TagRegex As New Regex("<" & strTag & " cref=""" & Regex.Escape(r.ReferenceName) & """>" & Regex.Escape(tagContent) & "</" & strTag & ">", RegexOptions.IgnoreCase)
                        ' Every occurrence with the same cref and text is rewritten at once, so
                        ' later matches of that same tag find nothing left to replace.
                        strComment = TagRegex.Replace(strComment, "<" & strTag & " cref=""" & strResolvedName & """>" & tagContent & "</" & strTag & ">")

                    End If
                Next

            Next

            strComment = ReplaceSpecialChars(strComment)

            Return strComment

        End If

    End Function

    ''' <summary>
    ''' Writes the container's own entry as T:Namespace.Name, or just T:Name under "DEFAULT".
    ''' WriteRaw inserts the converted comment unescaped, so its tags become child elements and the
    ''' comment must be a well-formed fragment.
    ''' </summary>
    Private Sub ProcessSubroutineContainer(ByVal Container As ISubroutineContainer, ByVal ParentNamespace As VBNamespace)
        Writer.WriteStartElement("member")

        Dim strName As String
        If ParentNamespace.Name = "DEFAULT" Then
            strName = "T:" & Container.Name
        Else
            strName = "T:" & ParentNamespace.Name & "." & Container.Name
        End If

        Writer.WriteAttributeString("name", strName)
        Try
            Writer.WriteRaw(ConvertComment(Container.CommentLines, Container, ParentNamespace))
        Catch
            Throw New Exception("invalid documentation")
        End Try

        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Events get E: IDs built from namespace, containing type and event name, with no parameter
    ''' list.
    ''' </summary>
    Private Sub ProcessEvent(ByVal Event_ As VBEvent, _
            ByVal ParentClass As ISubroutineContainer, ByVal ParentNamespace As VBNamespace)
        Writer.WriteStartElement("member")
        Dim strName As String
        If ParentNamespace.Name = "DEFAULT" Then
            strName = "E:" & ParentClass.Name & "." & Event_.Name
        Else
            strName = "E:" & ParentNamespace.Name & "." & ParentClass.Name & "." & Event_.Name
        End If
        Writer.WriteAttributeString("name", strName)

        Try
            Writer.WriteRaw(ConvertComment(Event_.CommentLines, ParentClass, ParentNamespace))
        Catch
            Throw New Exception("invalid documentation in event " & Event_.Name)
        End Try

        Writer.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Writes a T: entry for the enum nested under its containing type, then one F: entry per enum
    ''' member; for example, member Red of enum Color in class Paint in namespace App gives
    ''' F:App.Paint.Color.Red.
    ''' </summary>
    Private Sub ProcessEnum(ByVal Enum_ As VBEnum, ByVal ParentClass As ISubroutineContainer, ByVal ParentNamespace As VBNamespace)
        Writer.WriteStartElement("member")
        Dim strName As String
        If ParentNamespace.Name = "DEFAULT" Then
            strName = "T:" & ParentClass.Name & "." & Enum_.Name
        Else
            strName = "T:" & ParentNamespace.Name & "." & ParentClass.Name & "." & Enum_.Name
        End If
        Writer.WriteAttributeString("name", strName)
        Try
            Writer.WriteRaw(ConvertComment(Enum_.CommentLines, ParentClass, ParentNamespace))
        Catch
            Throw New Exception("invalid documentation in enum " & Enum_.Name)
        End Try
        Writer.WriteEndElement()
        Dim member As VBEnumMember
        For Each member In Enum_.Members
            Console.WriteLine(Tab & Tab & Tab & Tab & Tab & member.Name)
            Writer.WriteStartElement("member")
            If ParentNamespace.Name = "DEFAULT" Then
                strName = "F:" & ParentClass.Name & "." & Enum_.Name & "." & member.Name
            Else
                strName = "F:" & ParentNamespace.Name & "." & ParentClass.Name & "." & Enum_.Name & "." & member.Name
            End If
            Writer.WriteAttributeString("name", strName)
            Try
                ' Member comments resolve crefs against the enum's containing type, not the enum
                ' itself.
                Writer.WriteRaw(ConvertComment(member.CommentLines, ParentClass, ParentNamespace))
            Catch
                Throw New Exception("invalid documentation in enum " & Enum_.Name & ", member " & member.Name)
            End Try
            Writer.WriteEndElement()
        Next

    End Sub

    ''' <summary>
    ''' Builds the ID for a sub, function or property from an M: or P: prefix, the dotted path and
    ''' "#ctor" in place of Sub New. For non-properties it then adds the parameter type full names
    ''' taken from the assembly. Overloads are matched only by argument count, so overloads with
    ''' equal counts all get the first stored parameter list.
    ''' </summary>
    Private Function GetSubroutineSignature(ByVal Subroutine As ISubroutine, _
          ByVal ParentClass As ISubroutineContainer, ByVal ParentNamespace As VBNamespace) As String

        Dim strName As String
        Dim strType As String

        ' Any other ISubroutine leaves strType Nothing, which concatenates as an empty prefix.
        If TypeOf Subroutine Is VBSub Or TypeOf Subroutine Is VBFunction Then
            strType = "M:"
        ElseIf TypeOf Subroutine Is VBProperty Then
            strType = "P:"
        End If

        If ParentNamespace.Name = "DEFAULT" Then
            strName = strType & ParentClass.Name & "." & Subroutine.Name
        Else
            strName = strType & ParentNamespace.Name & "." & ParentClass.Name & "." & Subroutine.Name
        End If

        ' The name test ignores case, so "New" and "new" both give the constructor ID.
        If TypeOf Subroutine Is VBSub And Subroutine.Name.ToLower = "new" Then
            If ParentNamespace.Name = "DEFAULT" Then
                strName = strType & ParentClass.Name & ".#ctor"
            Else
                strName = strType & ParentNamespace.Name & "." & ParentClass.Name & ".#ctor"
            End If
        End If

        If Not TypeOf Subroutine Is VBProperty And Not Subroutine.Arguments Is Nothing Then
            Dim args() As ParameterInfo
            ' The reflector stores constructors under ".ctor", so New is looked up by that name. A
            ' name missing from the assembly makes GetArguments throw
            ' AssemblyMemberNotFoundExeception, which ProcessSubroutine does not catch.
            If Subroutine.Name.ToLower <> "new" Then
                args = Me.AssemblyReflector.GetArguments(ParentNamespace.Name, ParentClass.Name, Subroutine.Name, Subroutine.Arguments.Count)
            Else
                args = Me.AssemblyReflector.GetArguments(ParentNamespace.Name, ParentClass.Name, ".ctor", Subroutine.Arguments.Count)
            End If
            Dim blnFirstArgument As Boolean = True
            ' Nothing means no overload with this count was found, so the name stays without
            ' parentheses, as it does for an overload without parameters.
            If Not args Is Nothing AndAlso args.Length > 0 Then
                strName &= "("
                ' For example, Add(x As Integer, s As String) in class Calc, namespace App, gives
                ' M:App.Calc.Add(System.Int32,System.String).
                For i As Integer = 0 To args.Length - 1

                    If blnFirstArgument Then
                        blnFirstArgument = False
                    Else
                        strName &= ","
                    End If
                    strName &= args(i).ParameterType.FullName

                Next
                strName &= ")"
            End If
        End If

        Return strName

    End Function

    ''' <summary>
    ''' Only ConvertComment is guarded here; an exception from building the signature propagates
    ''' unchanged out of ParseFiles.
    ''' </summary>
    Private Sub ProcessSubroutine(ByVal Subroutine As ISubroutine, _
                ByVal ParentClass As ISubroutineContainer, ByVal ParentNamespace As VBNamespace)

        Writer.WriteStartElement("member")

        Writer.WriteAttributeString("name", GetSubroutineSignature(Subroutine, ParentClass, ParentNamespace))
        Try
            Writer.WriteRaw(ConvertComment(Subroutine.CommentLines, ParentClass, ParentNamespace))
        Catch
            Throw New Exception("invalid documentation")
        End Try

        Writer.WriteEndElement()
    End Sub


    ''' <summary>
    ''' AssemblyFile and Destination must be set first, because the writer and both assembly lookups
    ''' use them, and each path in files must be readable source. The output nests members inside
    ''' doc, after the assembly element.
    ''' </summary>
    Public Sub ParseFiles(ByVal files As ArrayList)

        ' Comment text goes in through WriteRaw, which does no escaping, so ReplaceSpecialChars
        ' turns the listed non-ASCII characters into numeric references before they reach this
        ' ASCII-encoded writer.
        Writer = New XmlTextWriter(mvar_Destination, New ASCIIEncoding)

        Writer.Formatting = Formatting.Indented
        Writer.Indentation = 3

        Writer.WriteStartElement("doc")
        ' With no directory separator, LastIndexOf returns -1, so the whole AssemblyFile string is
        ' written.
        Writer.WriteStartElement("assembly")

        ' Only the file name is kept, e.g. "bin/App.dll" becomes "App.dll".
        Writer.WriteString(mvar_AssemblyFile.Substring(mvar_AssemblyFile.LastIndexOf(Path.DirectorySeparatorChar) + 1))

        Writer.WriteEndElement()
        Writer.WriteStartElement("members")


        ' Both lookups must exist before the loop: ConvertComment resolves crefs through
        ' MethodLookUp, and GetSubroutineSignature reads parameter types from AssemblyReflector.
        MethodLookUp = New MethodLookup()
        MethodLookUp.CreateTree(mvar_AssemblyFile)

        AssemblyReflector = New AssemblyReflector(mvar_AssemblyFile)

        Dim strFile As String

        For Each strFile In files

            Dim Class_ As VBClass
            Dim Interface_ As VBInterface
            Dim Module_ As VBModule
            Dim Namespace_ As VBNamespace
            Dim Namespaces As VBNamespaceCollection
            Dim sr As StreamReader
            Dim Structure_ As VBStructure


            Console.WriteLine("parsing " & strFile)
            sr = New StreamReader(strFile)
            RaiseEvent ParsingFile(strFile)
            Dim myParser As New VBParser(sr.ReadToEnd)
            sr.Close()
            ' The parser gets RootNamespace before ParseFile, which returns the namespaces found
            ' in this file's text.
            myParser.RootNamespace = RootNamespace
            Namespaces = myParser.ParseFile()

            ' Within a namespace the output order is classes, interfaces, modules, then
            ' structures.
            For Each Namespace_ In Namespaces
                Console.WriteLine(Tab & Namespace_.Name)

                For Each Class_ In Namespace_.Classes
                    ProcessSubroutineContainerMember(Class_, Namespace_)
                Next
                For Each Interface_ In Namespace_.Interfaces
                    ProcessSubroutineContainerMember(Interface_, Namespace_)
                Next
                For Each Module_ In Namespace_.Modules
                    ProcessSubroutineContainerMember(Module_, Namespace_)
                Next
                For Each Structure_ In Namespace_.Structures
                    ProcessSubroutineContainerMember(Structure_, Namespace_)
                Next

            Next


        Next

        ' Closes members, then doc, before flushing; a failure in Close is only reported on the
        ' console.
        Writer.WriteEndElement()
        Writer.WriteEndElement()
        Writer.Flush()

        Try
            Writer.Close()
        Catch ex As Exception
            Console.WriteLine("an error occured: {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the container's own entry first, then its enums, functions, subs, events and
    ''' properties in that order, printing an indented console outline alongside. Functions, subs
    ''' and properties share ProcessSubroutine and differ only in the ID prefix it picks.
    ''' </summary>
    Private Sub ProcessSubroutineContainerMember(ByVal SubroutineContainer As ISubroutineContainer, _
                                                 ByVal Namespace_ As VBNamespace)
        ProcessSubroutineContainer(SubroutineContainer, Namespace_)

        Dim Sub_ As VBSub
        Dim Function_ As VBFunction
        Dim Event_ As VBEvent
        Dim Enum_ As VBEnum
        Dim Prop As VBProperty

        Console.WriteLine(Tab & Tab & SubroutineContainer.Name)
        Console.WriteLine(Tab & Tab & Tab & "Enumerations:")
        For Each Enum_ In SubroutineContainer.Enums
            Console.WriteLine(Tab & Tab & Tab & Tab & Enum_.Name)
            ProcessEnum(Enum_, SubroutineContainer, Namespace_)
        Next
        Console.WriteLine(Tab & Tab & Tab & "Functions:")
        For Each Function_ In SubroutineContainer.Functions
            ProcessSubroutine(Function_, SubroutineContainer, Namespace_)
            Console.WriteLine(Tab & Tab & Tab & Tab & Function_.Name)
        Next
        Console.WriteLine(Tab & Tab & Tab & "Subs:")
        For Each Sub_ In SubroutineContainer.Subs
            ProcessSubroutine(Sub_, SubroutineContainer, Namespace_)
            Console.WriteLine(Tab & Tab & Tab & Tab & Sub_.Name)
        Next
        Console.WriteLine(Tab & Tab & Tab & "Events:")
        For Each Event_ In SubroutineContainer.Events
            ProcessEvent(Event_, SubroutineContainer, Namespace_)
            Console.WriteLine(Tab & Tab & Tab & Tab & Event_.Name)
        Next
        Console.WriteLine(Tab & Tab & Tab & "Properties:")

        For Each Prop In SubroutineContainer.Properties
            ProcessSubroutine(Prop, SubroutineContainer, Namespace_)
            Console.WriteLine(Tab & Tab & Tab & Tab & Prop.Name)
        Next
    End Sub

    ''' <summary>
    ''' Replaces each listed umlaut, sharp s and euro sign with its decimal character reference, so
    ''' "Größe" becomes "Gr&amp;#246;&amp;#223;e"; all other characters pass through. Hashtable
    ''' order does not matter, because no replacement produces another key.
    ''' </summary>
    Private Function ReplaceSpecialChars(ByVal value As String) As String
        Dim htChars As New Hashtable
        htChars.Add("ä", "&#228;")
        htChars.Add("Ä", "&#196;")
        htChars.Add("ü", "&#252;")
        htChars.Add("Ü", "&#220;")
        htChars.Add("ö", "&#246;")
        htChars.Add("Ö", "&#214;")
        htChars.Add("ß", "&#223;")

        htChars.Add("€", "&#8364;")

        Dim enChars As IDictionaryEnumerator = htChars.GetEnumerator

        While enChars.MoveNext

            Dim entry As DictionaryEntry = enChars.Current

            value = value.Replace(CType(entry.Key, String), CType(htChars(entry.Key), String))

        End While

        Return value

    End Function

End Class
