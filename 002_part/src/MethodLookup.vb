Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.IO

''' <summary>
''' Builds a namespace/type/member tree by reflection and resolves short names into documentation
''' IDs with N:, T:, M: or P: prefixes.
''' </summary>
Public Class MethodLookup

    ''' <summary>
    ''' Keyed by namespace name; types without a namespace sit under "DEFAULT".
    ''' </summary>
    Private Tree As VBNamespaceCollection
    Private Const Tab As String = vbTab

    Public Sub New()
        Tree = New VBNamespaceCollection
    End Sub

    Enum SplitType
        NamespaceClass
        NamespaceClassMember
    End Enum

    ''' <summary>
    ''' Each call replaces the whole tree. Only the given assembly and its direct references are
    ''' read, each with the types it forwards, not references of references.
    ''' </summary>
    Public Sub CreateTree(ByVal AssemblyFile As String)
        Tree = New VBNamespaceCollection

        Dim Assemblies As New ArrayList
        Dim CurrentAssembly As Assembly
        Dim LoadedPaths As ArrayList

        Dim LoadedAssembly As Assembly = AssemblyUtitlities.LoadAssembly(AssemblyFile)

        'set the directory of the current assembly as a current
        'directory to prevent a FileNotFoundException, if
        'an assembly cannot be found in the GAC
        Dim CurrentDirectory As String
        ' The directory keeps its trailing separator so a reference name can be appended, e.g.
        ' "C:\lib\app.dll" gives "C:\lib\".
        If AssemblyFile.LastIndexOf(Path.DirectorySeparatorChar) <> -1 Then
            CurrentDirectory = AssemblyFile.Substring(0, AssemblyFile.LastIndexOf(Path.DirectorySeparatorChar)) & Path.DirectorySeparatorChar
        Else
            CurrentDirectory = Environment.CurrentDirectory & Path.DirectorySeparatorChar
        End If

        Assemblies.Add(LoadedAssembly)
        ' Must exist before types are read, because types with no namespace are added to
        ' Tree("DEFAULT") below.
        Tree.Add(New VBNamespace("DEFAULT"))

        'read all referenced assemblies
        Console.WriteLine("building reflection tree ...")
        LoadedPaths = New ArrayList

        For Each AssemblyReference As AssemblyName In LoadedAssembly.GetReferencedAssemblies

            ' References are deduplicated by simple name, so each assembly is loaded once.
            If Not LoadedPaths.Contains(AssemblyReference.Name) Then
                'check if the dll reference is in the current directory
                '(special case for msdotnet.dll); otherwise
                'use the default method of loading the assemblies from the
                'the GAC
                If File.Exists(CurrentDirectory & AssemblyReference.Name & ".dll") Then
                    ' A copy beside the main assembly takes precedence over the normal load by
                    ' assembly name.
                    Assemblies.Add(AssemblyUtitlities.LoadAssembly(CurrentDirectory & AssemblyReference.Name & ".dll"))
                Else
                    Assemblies.Add(Assembly.Load(AssemblyReference))
                End If
                LoadedPaths.Add(AssemblyReference.Name)
            End If

        Next

        For Each CurrentAssembly In Assemblies
            Console.WriteLine(Tab & "reading {0}", CurrentAssembly.GetName.Name)

            'build the namespace tree for this assembly
            For Each CurrentType As Type In CurrentAssembly.GetTypes.Concat(CurrentAssembly.GetForwardedTypes)

                'add the namespace if it is not in namespace collection already
                If Not CurrentType.Namespace Is Nothing AndAlso _
                    Not Tree.Contains(CurrentType.Namespace) Then
                    ' Each namespace is added once, before any class is added to it further down.
                    Tree.Add(New VBNamespace(CurrentType.Namespace))
                End If

                'string that will hold the real value of the namesapce
                Dim NamespaceName As String

                'set the namespace name to DEFAULT if the namespace is empty
                If CurrentType.Namespace() Is Nothing Then
                    NamespaceName = "DEFAULT"
                Else
                    NamespaceName = CurrentType.Namespace
                End If

                ' Interfaces, classes and non-primitive structures become VBClass entries; enums
                ' and primitive types are skipped, so their members cannot be resolved.
                Dim ContainerType As ISubroutineContainer

                'get the class information
                If CurrentType.IsInterface Then
                    ContainerType = New VBClass
                ElseIf CurrentType.IsClass Then
                    ContainerType = New VBClass
                ElseIf CurrentType.IsEnum Then
                    Continue For
                ElseIf CurrentType.IsValueType And Not CurrentType.IsPrimitive Then
                    ContainerType = New VBClass
                Else
                    Continue For
                End If

                ' Only the short type name is stored, so the namespace key plus this name forms
                ' the lookup path.
                ContainerType.Name = CurrentType.Name

                'add properties
                For Each CurrentPropertyInfo As PropertyInfo In CurrentType.GetProperties
                    Dim NewProperty As New VBProperty
                    NewProperty.Name = CurrentPropertyInfo.Name
                    NewProperty.Type = CurrentPropertyInfo.PropertyType.ToString
                    ContainerType.Properties.Add(NewProperty)
                Next

                'add Event
                For Each CurrentEventInfo As EventInfo In CurrentType.GetEvents
                    Dim NewEvent As New VBEvent
                    NewEvent.Name = CurrentEventInfo.Name
                    ContainerType.Events.Add(NewEvent)
                Next

                'look for methods
                For Each CurrentMethodInfo As MethodInfo In CurrentType.GetMethods( _
                        BindingFlags.DeclaredOnly Or _
                        BindingFlags.Public Or _
                        BindingFlags.NonPublic Or _
                        BindingFlags.Static Or _
                        BindingFlags.Instance)

                    ' Special names such as property accessors, event accessors and operators are
                    ' excluded, so properties are found only through the Properties list.
                    If Not CurrentMethodInfo.IsSpecialName Then

                        Dim NewSubroutine As ISubroutine

                        ' Void methods become subs and all others functions; subs are searched
                        ' before functions when resolving.
                        If CurrentMethodInfo.ReturnType.ToString = "System.Void" Then
                            NewSubroutine = New VBSub
                        Else
                            NewSubroutine = New VBFunction
                        End If

                        'get the info for the method name
                        NewSubroutine.Name = CurrentMethodInfo.Name

                        'get the info for the method arguments
                        For Each CurrentParameter As ParameterInfo In CurrentMethodInfo.GetParameters
                            ' The parameter type's FullName is what later appears in the method
                            ' signature, e.g. System.String.
                            NewSubroutine.Arguments.Add( _
                                New VBArgument(CurrentParameter.Name, CurrentParameter.ParameterType.FullName))
                        Next

                        If TypeOf NewSubroutine Is VBSub Then
                            ContainerType.Subs.Add(CType(NewSubroutine, VBSub))
                        Else
                            ContainerType.Functions.Add(CType(NewSubroutine, VBFunction))
                        End If

                    End If

                Next

                ' The namespace key exists here because it was added above or is "DEFAULT".
                Tree(NamespaceName).Classes.Add(ContainerType)

            Next
        Next

    End Sub

    ''' <summary>
    ''' Search order is members of the current or named classes, then namespace names, then type
    ''' names; the first hit wins, and Nothing is returned when all fail.
    ''' </summary>
    Public Function SearchForName(ByVal Name As String, _
                                  ByVal ParentClass As String, _
                                  ByVal ParentNamespace As String, _
                                  ByVal ImportedNamespaces As ArrayList) As String

        ' Removes only one trailing "()", so "Foo(x)" is left unchanged.
        Dim FindExp As New Regex("\(\)$")

        'try and locate the name from the CurrentNamespace
        Name = FindExp.Replace(Name, "").ToLower

        Dim Found As String = SearchInClassForName(Name, ParentNamespace, ParentClass, ImportedNamespaces)

        'search in namespaces
        Dim NamespaceSearch As String

        If Not Found Is Nothing Then
            'the referenced was found
            Return Found
        Else
            NamespaceSearch = SearchInNamespaces(Name)
            If Not NamespaceSearch Is Nothing Then
                'search for the namespace
                Return NamespaceSearch
            Else
                'search for the classes
                Dim ClassSearch As String = SearchForClass(Name, ImportedNamespaces, ParentClass, ParentNamespace)

                ' In Visual Basic a string compared with Nothing is compared with "", so an empty
                ' result is also treated as not found.
                If ClassSearch <> Nothing Then
                    Return ClassSearch
                End If
            End If
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' NamespaceClass gives two items, e.g. "a.b.c" gives "a.b" and "c", or "" and "c" without a
    ''' dot. NamespaceClassMember gives up to three, e.g. "a.b.c.d" gives "a.b", "c" and "d".
    ''' </summary>
    Public Function SplitClassPath(ByVal Path As String, ByVal SType As SplitType) As ArrayList
        'splits the path to the namespace or class
        Dim SplitPath As New ArrayList

        Select Case SType

            Case MethodLookup.SplitType.NamespaceClass
                Dim LastIndex As Integer = Path.LastIndexOf(".")

                ' if the position is -1 a namespace is not specified
                If LastIndex = -1 Then
                    SplitPath.Add("")
                    SplitPath.Add(Path)
                Else
                    'at this point a namespace is specified
                    SplitPath.Add(Path.Substring(0, LastIndex))
                    'add the file name 
                    SplitPath.Add(Path.Substring(LastIndex + 1))
                End If


            Case MethodLookup.SplitType.NamespaceClassMember

                'splits the class. A result will be an arraylist with a namespace
                'a class, and a class field
                'For Loop to insures that the most three strings are added
                Dim Count As Integer = 0

                ' The body runs at most twice, so only the last two segments are peeled off and
                ' the rest stays as one namespace.
                Do

                    Dim LastIndex As Integer = Path.LastIndexOf(".")

                    If LastIndex = -1 Then
                        Exit Do
                    Else
                        SplitPath.Insert(0, Path.Substring(LastIndex + 1))
                        'add the file name 
                        Path = Path.Substring(0, LastIndex)
                    End If

                    Count += 1

                Loop While Count <= 1

                'add the whatever is left
                SplitPath.Insert(0, Path)

        End Select

        Return SplitPath

    End Function

    ''' <summary>
    ''' Returns a T: ID, or Nothing when no searched namespace holds the class.
    ''' </summary>
    Private Function SearchForClass(ByVal Name As String, _
                           ByVal ImportedNamespaces As ArrayList, _
                           ByVal ParentClass As String, _
                           ByVal ParentNamespace As String) As String

        'if the class is not in the namespace tree
        Dim SearchNamespaces As ArrayList
        Dim SplitClass As ArrayList = SplitClassPath(Name, MethodLookup.SplitType.NamespaceClass)
        Dim ClassName As String = SplitClass.Item(1)
        Dim TargetNamespace As String

        'check if the Name in the same class
        'this special case
        If Name.ToLower = ParentClass.ToLower Then
            Return "T:" & GetRealNamespaceName(ParentNamespace) & _
                Tree(ParentNamespace).Classes(Name).Name
        End If

        'determine if the current namespace was specifed
        If CType(SplitClass(0), String) = "" Then
            'if the code does not contain a fully qualified namespace
            ' A copy, so the caller's list is left as it was. Imported namespaces are searched
            ' before the parent namespace, and the first match wins.
            SearchNamespaces = New ArrayList(ImportedNamespaces)
            SearchNamespaces.Add(ParentNamespace)
        Else
            'if the code does contain a fully qualified namespace
            SearchNamespaces = New ArrayList
            ' A qualified name is searched only in the namespace it names.
            SearchNamespaces.Add(CType(SplitClass(0), String))
        End If

        'search for classes
        For Each TargetNamespace In SearchNamespaces
            If Tree.Contains(TargetNamespace) Then
                If Tree(TargetNamespace).Classes.Contains(ClassName) Then
                    ' The tree's stored casing is returned, because the incoming name was
                    ' lowercased.
                    Return "T:" & GetRealNamespaceName(Tree(TargetNamespace).Name) & _
                        Tree(TargetNamespace).Classes(ClassName).Name
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' "DEFAULT" maps to "" and "System.IO" maps to "System.IO.", ready to prefix a type name.
    ''' </summary>
    Private Function GetRealNamespaceName(ByVal NamespaceName As String) As String

        'returns the original value of the namespace
        GetRealNamespaceName = ""

        If Not NamespaceName = "DEFAULT" Then
            GetRealNamespaceName &= NamespaceName & "."
        End If

    End Function

    private Function SearchInNamespaces(ByVal Name As String) as string
        If Tree.Contains(Name) Then
            Return "N:" & Tree.Item(Name).Name
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Events are never matched here; only subs, functions and properties are checked.
    ''' </summary>
    Private Function SearchInClassForName(ByVal Name As String, _
                                  ByVal ParentNamespace As String, _
                                  ByVal ParentClass As String, _
                                  ByVal ImportedNamespaces As ArrayList) As String

        ''search in the local class for the name
        Dim SearchClasses As New ArrayList 'arraylist of ClassInformation Objects
        Dim CurrentClass As ClassInformation
        Dim CurrentImportedNamespace As String

        'determine if the name is fully qulaified or not
        Dim SplitClass As ArrayList = SplitClassPath(Name, MethodLookup.SplitType.NamespaceClassMember)

        ' A three-part name whose first two parts name a known namespace and class restricts the
        ' search to that one class.
        If SplitClass.Count = 3 And _
                Tree.Contains(CType(SplitClass(0), String)) AndAlso _
                Tree(CType(SplitClass(0), String)).Classes.Contains(CType(SplitClass(1), String)) Then
            'a fully qualified name was specified
            Dim ClassNamespace As String = _
                Tree(CType(SplitClass(0), String)).Name
            Dim ClassName As String = _
                Tree(ClassNamespace).Classes(CType(SplitClass(1), String)).Name
            'add the class info to the text
            SearchClasses.Add(New ClassInformation(ClassName, ClassNamespace))
            Name = CType(SplitClass(2), String)
        Else
            'add the current class and namsepace
            SearchClasses.Add(New ClassInformation(ParentClass, ParentNamespace))

            'add the class from the imported namespaces
            For Each CurrentImportedNamespace In ImportedNamespaces
                ' An import that is not a known namespace is treated as Namespace.Class, e.g.
                ' "System.Math" adds class Math in System; one without a dot is skipped.
                If Not Tree.Contains(CurrentImportedNamespace) AndAlso CurrentImportedNamespace.Contains(".") Then
                    Dim ImportedNamespace As String = _
                        CurrentImportedNamespace.Substring(0, CurrentImportedNamespace.LastIndexOf("."))
                    Dim ImportedClass As String = _
                        CurrentImportedNamespace.Substring( _
                            CurrentImportedNamespace.LastIndexOf(".") + 1)
                    SearchClasses.Add(New ClassInformation(ImportedClass, ImportedNamespace))
                End If
            Next
        End If

        ' The parent class is searched first, then imported classes in list order, and the first
        ' name match returns, so one overload stands for all.
        For Each CurrentClass In SearchClasses
            If Tree.Contains(CurrentClass.ClassNamespace) Then
                If Tree(CurrentClass.ClassNamespace).Classes.Contains(CurrentClass.Name) Then
                    'search for the subs
                    For Each CurrentSub As VBSub In Tree(CurrentClass.ClassNamespace).Classes(CurrentClass.Name).Subs
                        If CurrentSub.Name.ToLower = Name Then
                            Return "M:" & GetRealNamespaceName(CurrentClass.ClassNamespace) & _
                                    CurrentClass.Name & "." & CurrentSub.Name & _
                                    GetSubroutineSignature(CurrentSub)
                        End If
                    Next
                    'search for the functions
                    For Each CurrentFunction As VBFunction In Tree(CurrentClass.ClassNamespace).Classes(CurrentClass.Name).Functions
                        If CurrentFunction.Name.ToLower = Name Then
                            Return "M:" & GetRealNamespaceName(CurrentClass.ClassNamespace) & _
                                    CurrentClass.Name & "." & CurrentFunction.Name & _
                                    GetSubroutineSignature(CurrentFunction)
                        End If
                    Next
                    'search for the properties
                    For Each CurrentProperty As VBProperty In Tree(CurrentClass.ClassNamespace).Classes(CurrentClass.Name).Properties
                        If CurrentProperty.Name.ToLower = Name Then
                            Return "P:" & GetRealNamespaceName(CurrentClass.ClassNamespace) & _
                                    CurrentClass.Name & "." & CurrentProperty.Name
                        End If
                    Next
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Arguments give "(System.String,System.Int32)" with no spaces; with no arguments the result
    ''' is Nothing, so the ID ends at the method name.
    ''' </summary>
    Private Function GetSubroutineSignature(ByVal Info As ISubroutine) As String
        Dim Arg As VBArgument
        Dim FirstArgument As Boolean = True
        If Info.Arguments.Count > 0 Then
            GetSubroutineSignature = "("
        End If
        For Each Arg In Info.Arguments
            ' Skips the comma before the first argument only.
            If FirstArgument Then
                FirstArgument = False
            Else
                GetSubroutineSignature &= ","
            End If
            GetSubroutineSignature &= Arg.Type
        Next
        If Info.Arguments.Count > 0 Then
            GetSubroutineSignature &= ")"
        End If
    End Function

End Class
