' Builds a model of namespaces and their declarations from Visual Basic source by pulling keyword
' tokens from Lexer and dispatching on each token's type. ParseFile tracks the current namespace,
' class, module, interface, structure and enum in fields. Opening keywords set these fields and
' End keywords reset them. GetCurrentSubroutineContainer uses them to choose where a Sub,
' Function, Property, Event or Enum goes. Each declaration's Parse method receives a
' ParseInformation with the token's source line, the comments collected before it, the Imports
' seen so far and the root namespace.
Imports System
Imports System.Text.RegularExpressions
Imports System.Collections
Public Class VBParser
        ''' <summary>
        ''' Namespace that new declarations go into; "DEFAULT" stands for code outside any Namespace
        ''' block when no root namespace is set.
        ''' </summary>
        Private CurrentNamespace As String = "DEFAULT"
        ''' <summary>
        ''' An empty string in any of these name fields means no container of that kind is open.
        ''' </summary>
        Private CurrentClass As String
        ' The names of the classes around CurrentClass, the innermost on top.
        Private OuterClasses As New Stack
        Private CurrentModule As String
        Private CurrentStructure As String
        Private CurrentInterface As String
        ''' <summary>
        ''' Enum whose body is being read; End Enum fills its members from the raw lines since the
        ''' Enum keyword.
        ''' </summary>
        Private CurrentEnum As VBEnum
        Public Event TestEvent(ByVal a As String)
        Private Namespaces As New VBNamespaceCollection
        Public Sub New(ByVal strText As String)
            mvar_Text = strText
        End Sub
        Private mvar_Text As String
        Public Property Text() As String
            Get
                Return mvar_Text
            End Get
            Set(ByVal Value As String)
                mvar_Text = Value
            End Set
        End Property

        ''' <summary>
        ''' Prefix for every parsed Namespace name and the name of the outermost namespace; when
        ''' empty, "DEFAULT" is used instead.
        ''' </summary>
        Private mvar_RootNamespace As String
        Public Property RootNamespace() As String
            Get
                Return mvar_RootNamespace
            End Get
            Set(ByVal Value As String)
                mvar_RootNamespace = Value
            End Set
        End Property

        ''' <summary>
        ''' Uses only the first parenthesised group, matched non-greedily, that is not a type
        ''' parameter list "(Of T)". "Sub F(ByVal x As Integer, y)" gives x of type Integer and y of
        ''' type Object. Returns Nothing when there are no parentheses or they are empty, since .+?
        ''' needs at least one character. Optional, ParamArray, ByVal and ByRef before the name are
        ''' skipped.
        ''' </summary>
        Public Shared Function ParseArguments(ByVal strLineString As String) As VBArgumentCollection

            Dim RegExParse As New Regex("\((?!of )(.+?)\)", RegexOptions.IgnoreCase)
            Dim ParseResult As MatchCollection = RegExParse.Matches(strLineString)
            Dim strArgs As String

            If ParseResult.Count Then
                ' The match includes both parentheses and the two Removes strip them, so "(ByVal x
                ' As Integer)" becomes "ByVal x As Integer".
                strArgs = ParseResult(0).Value
                strArgs = strArgs.Remove(0, 1)
                strArgs = strArgs.Remove(strArgs.Length - 1, 1)
            Else
                Return Nothing
            End If

            Dim ArgumentCollection As New VBArgumentCollection

            Dim strArg As String
            For Each strArg In strArgs.Split(","c)
                Dim strArgTokens() As String = strArg.Trim.Split(" "c)
                Dim Argument As New VBArgument
                Dim NameIndex As Integer = 0
                ' Example: "Optional ByVal n As Integer = 5" skips two modifiers, so NameIndex is
                ' 2, the name is "n" and the type is the word after "As", "Integer".
                While Array.IndexOf(New String() {"optional", "paramarray", "byval", "byref"}, strArgTokens(NameIndex).ToLower) <> -1
                    NameIndex += 1
                End While
                Argument.Name = strArgTokens(NameIndex)
                If strArgTokens.Length > 1 Then
                    Argument.Type = strArgTokens(Array.IndexOf(strArgTokens, "As") + 1)
                Else
                    Argument.Type = "Object"
                End If
                ArgumentCollection.Add(Argument)
            Next
            Return ArgumentCollection
        End Function
        ''' <summary>
        ''' Picks a container by fixed priority: class, then interface, module, structure. With none
        ''' open the function reaches its end and returns Nothing, which the Enum case checks for.
        ''' </summary>
        Private Function GetCurrentSubroutineContainer() As ISubroutineContainer
            If CurrentClass <> "" Then
                Return Namespaces.Item(CurrentNamespace).Classes.Item(CurrentClass)
            ElseIf CurrentInterface <> "" Then
                Return Namespaces.Item(CurrentNamespace).Interfaces.Item(CurrentInterface)
            ElseIf CurrentModule <> "" Then
                Return Namespaces.Item(CurrentNamespace).Modules.Item(CurrentModule)
            ElseIf CurrentStructure <> "" Then
                Return Namespaces.Item(CurrentNamespace).Structures.Item(CurrentStructure)
            End If
        End Function
        ''' <summary>
        ''' Resets all parse state and builds a new collection, so one parser can be run again after
        ''' Text or RootNamespace change.
        ''' </summary>
        Public Function ParseFile() As VBNamespaceCollection
            Dim l As New Lexer(mvar_Text)
            Dim ImportedNamespaces As New ArrayList

            If mvar_RootNamespace = "" Then
                CurrentNamespace = "DEFAULT"
            Else
                CurrentNamespace = RootNamespace
            End If
            CurrentClass = String.Empty
            OuterClasses.Clear()
            CurrentModule = String.Empty
            CurrentInterface = String.Empty
            CurrentStructure = String.Empty
            CurrentEnum = Nothing

            Namespaces = New VBNamespaceCollection

            ' The outer namespace is registered first so declarations outside any Namespace block
            ' have somewhere to go.
            Dim newNamespace As New VBNamespace
            newNamespace.Name = CurrentNamespace
            Namespaces.Add(newNamespace)

            Dim CurrentToken As Token
            Do



                CurrentToken = l.NextToken

                If CurrentToken.Type = Token.TokenType.EOF Then
                    Exit Do
                End If


                Dim Info As ParseInformation
                ' GetComments returns a copy, so each declaration keeps its own comment list.
                Info.CommentLines = l.GetComments
                Info.ImportedNamespaces = ImportedNamespaces
                Info.LineString = CurrentToken.LineString
                Info.RootNamespace = RootNamespace

                Select Case CurrentToken.Type

                    Case Token.TokenType.Class_

                        ' The enclosing class name, empty at top level, is saved so End Class can
                        ' return to it; nested classes are still added to the namespace's class
                        ' list, not inside the outer class.
                        Dim newClass As VBClass = VBClass.Parse(Info)
                        OuterClasses.Push(CurrentClass)
                        CurrentClass = newClass.Name
                        Namespaces.Item(CurrentNamespace).Classes.Add(newClass)

                    Case Token.TokenType.Module_

                        Dim newModule As VBModule = VBModule.Parse(Info)
                        CurrentModule = newModule.Name
                        Namespaces.Item(CurrentNamespace).Modules.Add(newModule)

                    Case Token.TokenType.Interface_

                        Dim newInterface As VBInterface = VBInterface.Parse(Info)
                        CurrentInterface = newInterface.Name
                        Namespaces.Item(CurrentNamespace).Interfaces.Add(newInterface)

                    Case Token.TokenType.Structure_

                        Dim newStructure As VBStructure = VBStructure.Parse(Info)
                        CurrentStructure = newStructure.Name
                        Namespaces.Item(CurrentNamespace).Structures.Add(newStructure)

                    Case Token.TokenType.Namespace_
                        Dim newNewNamespace As VBNamespace = VBNamespace.Parse(Info)
                        ' Nothing means the line was not a plain two-word Namespace line, and the
                        ' current namespace stays as it was.
                        If Not newNewNamespace Is Nothing Then
                            CurrentNamespace = newNewNamespace.Name
                            Namespaces.Add(newNewNamespace)
                        End If
                    Case Token.TokenType.Sub_
                        Dim newSub As VBSub
                        ' A member whose line cannot be parsed is skipped; Exit Select leaves this
                        ' case before anything is added.
                        Try
                            newSub = VBSub.Parse(Info)
                        Catch
                            Exit Select
                        End Try
                        GetCurrentSubroutineContainer.Subs.Add(newSub)
                        ' Clearing the collected comments after adding the member keeps them from
                        ' also being given to the next interface member.
                        If TypeOf (GetCurrentSubroutineContainer()) Is VBInterface Then

                            l.ClearComments()
                        End If


                    Case Token.TokenType.Property_

                        Dim newProperty As VBProperty
                        Try
                            newProperty = VBProperty.Parse(Info)
                        Catch
                            Exit Select
                        End Try
                        GetCurrentSubroutineContainer().Properties.Add(newProperty)

                        If TypeOf (GetCurrentSubroutineContainer()) Is VBInterface Then
                            l.ClearComments()
                        End If


                    Case Token.TokenType.Function_

                        Dim newFunction As VBFunction
                        Try
                            newFunction = VBFunction.Parse(Info)
                        Catch
                            Exit Select
                        End Try
                        GetCurrentSubroutineContainer().Functions.Add(newFunction)

                        If TypeOf (GetCurrentSubroutineContainer()) Is VBInterface Then
                            l.ClearComments()
                        End If

                    Case Token.TokenType.Event_

                        Dim newEvent As VBEvent = VBEvent.Parse(Info)
                        GetCurrentSubroutineContainer().Events.Add(newEvent)

                        If TypeOf (GetCurrentSubroutineContainer()) Is VBInterface Then
                            l.ClearComments()
                        End If


                    Case Token.TokenType.Enum_

                        Dim newEnum As VBEnum = VBEnum.Parse(Info)
                        ' An enum outside any container has no place in the model and is skipped.
                        If Not GetCurrentSubroutineContainer() Is Nothing Then
                            GetCurrentSubroutineContainer().Enums.Add(newEnum)
                        End If

                        If TypeOf (GetCurrentSubroutineContainer()) Is VBInterface Then
                            l.ClearComments()
                        End If
                        ' Remembered even when it was not added, so End Enum can still fill it.
                        CurrentEnum = newEnum
                    Case Token.TokenType.EndEnum_
                        Dim CurrentComments As New ArrayList
                        ' These are the lines since the Enum line. The last one is the End Enum
                        ' line itself and is removed. The list is the lexer's own, which the lexer
                        ' clears at the next line break because End Enum is a keyword.
                        Dim lines As ArrayList = l.LinesFromLastToken
                        lines.RemoveAt(lines.Count - 1)
                        Dim Line As String
                        ' Comment lines before a member attach to it. Example: the lines "'
                        ' first", "Red = 1", "Green" give Red with one comment and Green with
                        ' none. Comments after the last member are dropped.
                        For Each Line In lines
                            If Line.StartsWith("'") Then
                                CurrentComments.Add(Line)
                            Else
                                Dim NewEnumMember As New VBEnumMember
                                NewEnumMember.Name = Line.Split(" "c)(0)
                                NewEnumMember.CommentLines = CurrentComments
                                CurrentEnum.Members.Add(NewEnumMember)
                                CurrentComments = New ArrayList
                            End If
                        Next
                        CurrentEnum = Nothing
                    Case Token.TokenType.Imports_

                        ' Takes the last space-separated word, so "Imports System.Text" gives
                        ' "System.Text"; the same list object goes into every ParseInformation
                        ' built afterwards.
                        ImportedNamespaces.Add(CurrentToken.LineString.Split(" "c)(CurrentToken.LineString.Split(" "c).Length - 1))

                    ' Namespaces do not nest here: End Namespace goes back to the root namespace,
                    ' not to an outer one.
                    Case Token.TokenType.EndNamespace_
                        If RootNamespace = "" Then
                            CurrentNamespace = "DEFAULT"
                        Else
                            CurrentNamespace = RootNamespace
                        End If
                    ' End tokens clear the name without checking it matches the open container;
                    ' End Class goes back to the enclosing class, if any.
                    Case Token.TokenType.EndClass_
                        ' Example: Class A, Class B, End Class restores A; the next End Class pops
                        ' the empty name pushed for A and clears CurrentClass.
                        If OuterClasses.Count > 0 Then
                            CurrentClass = OuterClasses.Pop()
                        Else
                            CurrentClass = ""
                        End If
                    Case Token.TokenType.EndStructure_
                        CurrentStructure = ""
                    Case Token.TokenType.EndModule_
                        CurrentModule = ""
                    Case Token.TokenType.EndInterface_
                        CurrentInterface = ""
                End Select
            Loop

            Return Namespaces
        End Function
    End Class
