''' <summary>
''' The start: App [/root:NAME] [/prefix:TEXT] assembly.dll output.xml file.vb [file.vb ...]
''' </summary>
Public Module Program
    ''' <summary>
    ''' Set in Main before the resolve handler is attached, and read by LoadBesideAssembly each time
    ''' the runtime asks for an assembly.
    ''' </summary>
    Private AssemblyFolder As String

    Public Function Main(ByVal args() As String) As Integer
        Dim Generator As New DocGeneration
        Dim Files As New ArrayList
        For Each arg As String In args
            ' The option name is matched after lowering the argument, but the value keeps its case
            ' because it is cut from the original argument; anything else, including an unknown
            ' slash option, counts as a file.
            If arg.ToLower.StartsWith("/root:") Then
                Generator.RootNamespace = arg.Substring(6)
            ElseIf arg.ToLower.StartsWith("/prefix:") Then
                Generator.DocPrefix = arg.Substring(8)
            Else
                Files.Add(arg)
            End If
        Next
        ' An assembly, an output file and at least one source file are needed, so two positional
        ' arguments end in the usage text and exit code 1.
        If Files.Count < 3 Then
            Console.WriteLine("usage: App [/root:NAME] [/prefix:TEXT] <assembly.dll> <output.xml> <file.vb> [<file.vb> ...]")
            Return 1
        End If
        Generator.AssemblyFile = Files(0)
        Generator.Destination = Files(1)
        ' Only the source files remain in Files.
        Files.RemoveRange(0, 2)
        Try
            ' GetFullPath resolves a relative name such as "Sample2.dll" against the current
            ' directory, so that directory becomes the folder searched for dependencies.
            AssemblyFolder = Path.GetDirectoryName(Path.GetFullPath(Generator.AssemblyFile))
            ' Attached before ParseFiles, so any assembly the runtime cannot resolve during
            ' parsing is looked for beside the documented one.
            AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf LoadBesideAssembly
            Generator.ParseFiles(Files)
        Catch ex As Exception
            ' Any failure, such as a missing assembly file, ends with its message and exit code 1.
            Console.WriteLine(ex.Message)
            Return 1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Loads an assembly that the runtime asks for from the folder of the assembly being
    ''' documented, if the DLL is there.
    ''' </summary>
    Private Function LoadBesideAssembly(ByVal sender As Object, ByVal e As ResolveEventArgs) As Assembly
        ' AssemblyName reduces a display name such as "Sample, Culture=neutral" to "Sample",
        ' giving "<folder>\Sample.dll".
        Dim DllFile As String = Path.Combine(AssemblyFolder, New AssemblyName(e.Name).Name & ".dll")
        If File.Exists(DllFile) Then
            Return AssemblyUtitlities.LoadAssembly(DllFile)
        End If
        ' Nothing leaves the load to fail as the runtime normally would.
        Return Nothing
    End Function
End Module
