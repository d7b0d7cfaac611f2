' Loads an assembly from its file bytes and indexes the instance constructors and declared methods
' of its types by namespace, type name and member name, so callers can fetch a parameter list by
' name and parameter count. The constructor builds the whole index once, and GetArguments only
' reads it. Types without a namespace are filed under "DEFAULT".
Imports System.Reflection
Imports System.IO

Public Class AssemblyUtitlities
    ''' <summary>
    ''' Reads the whole file into a byte buffer and closes the stream before loading, so
    ''' Assembly.Load works from memory rather than from the path.
    ''' </summary>
    Public Shared Function LoadAssembly(ByVal FileName As String) As Assembly

        Dim fs As FileStream = New FileStream(FileName, FileMode.Open, FileAccess.Read)
        Dim arrBuffer(fs.Length) As Byte
        fs.Read(arrBuffer, 0, arrBuffer.Length)
        fs.Close()
        Return Assembly.Load(arrBuffer)
    End Function
End Class

Public Class AssemblyReflector

    ''' <summary>
    ''' Namespace name to a Hashtable of type Name, then to a Hashtable of member name, then to an
    ''' ArrayList of ParameterInfo() arrays, one per overload in the order added.
    ''' </summary>
    Private mvar_Namespaces As New Hashtable

    Public Sub New(ByVal strAssemblyPath As String)

        Dim Assembly As Assembly = AssemblyUtitlities.LoadAssembly(strAssemblyPath)
        Dim aTypes() As Type = Assembly.GetTypes

        Dim Class_ As Type
        For Each Class_ In aTypes
            Dim strNamespace As String
            If Not Class_.Namespace Is Nothing Then
                strNamespace = Class_.Namespace
            Else
                strNamespace = "DEFAULT"
            End If
            Dim constr As ConstructorInfo
            ' Only instance constructors are gathered, under reflection's name ".ctor", which
            ' GetSubroutineSignature passes for a Sub New.
            For Each constr In Class_.GetConstructors(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
                AddMethod(constr, strNamespace, Class_)
            Next
            Dim Method As MethodInfo
            For Each Method In Class_.GetMethods(BindingFlags.Static Or BindingFlags.DeclaredOnly Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public)
                AddMethod(Method, strNamespace, Class_)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Creates each level on first use and then appends this overload's parameters; the fresh
    ''' tables are discarded when a level already exists. Types are keyed by simple Name, so
    ''' same-named types in one namespace share an entry.
    ''' </summary>
    Private Sub AddMethod(ByVal Method As MethodBase, ByVal strNamespace As String, ByVal Class_ As System.Type)
        Dim args() As ParameterInfo = Method.GetParameters

        Dim hsNamespace As New Hashtable
        Dim hsClass As New Hashtable
        Dim aMethods As New ArrayList

        If Not mvar_Namespaces.Contains(strNamespace) Then
            mvar_Namespaces.Add(strNamespace, hsNamespace)
        End If
        If Not DirectCast(mvar_Namespaces(strNamespace), Hashtable).Contains(Class_.Name) Then
            DirectCast(mvar_Namespaces(strNamespace), Hashtable).Add(Class_.Name, hsClass)
        End If
        If Not DirectCast(DirectCast(mvar_Namespaces(strNamespace), Hashtable)(Class_.Name), Hashtable).Contains(Method.Name) Then
            DirectCast(DirectCast(mvar_Namespaces(strNamespace), Hashtable)(Class_.Name), Hashtable).Add(Method.Name, aMethods)
        End If

        DirectCast(DirectCast(DirectCast(mvar_Namespaces(strNamespace), Hashtable)(Class_.Name), Hashtable)(Method.Name), ArrayList).Add(args)
    End Sub

    ''' <summary>
    ''' Returns the first stored overload with exactly intArgcount parameters, or Nothing if none
    ''' has that count. An unknown namespace, type or member makes a lookup yield Nothing, so the
    ''' next index or the For Each throws NullReferenceException, which is rethrown as
    ''' AssemblyMemberNotFoundExeception.
    ''' </summary>
    Public Function GetArguments(ByVal strNameSpace As String, ByVal strClass As String, ByVal strMethod As String, ByVal intArgcount As Integer) As ParameterInfo()
        Try
            For Each argSet As ParameterInfo() In DirectCast(DirectCast(DirectCast(mvar_Namespaces(strNameSpace), Hashtable)(strClass), Hashtable)(strMethod), ArrayList)
                If argSet.Length = intArgcount Then
                    Return argSet
                End If
            Next
        Catch ex As NullReferenceException
            Throw New AssemblyMemberNotFoundExeception("The member with name '" & strMethod & "' in class '" & strClass & "' in namespace '" & strNameSpace & "' with " & intArgcount.ToString & " argument/s can't be found in the assembly")
        End Try
        Return Nothing
    End Function
End Class
