''' <summary>
''' Represents a parsed class. Parse fills in the name, comment lines and imported namespaces from a
''' single declaration line, and the member collections are created empty with the object to hold
''' whatever members a caller adds. Implementing ISubroutineContainer lets code treat classes,
''' modules and interfaces through the same set of properties.
''' </summary>
Public Class VBClass
    Implements ISubroutineContainer
    Private mvar_Name As String
    Public Property Name() As String Implements ISubroutineContainer.Name
        Get
            Name = mvar_Name
        End Get
        Set(ByVal Value As String)
            mvar_Name = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing until Parse or a caller assigns it; unlike the member collections, no list is
    ''' created up front.
    ''' </summary>
    Private mvar_CommentLines As ArrayList
    Public Property CommentLines() As ArrayList Implements ISubroutineContainer.CommentLines
        Get
            CommentLines = mvar_CommentLines
        End Get
        Set(ByVal Value As ArrayList)
            mvar_CommentLines = Value
        End Set
    End Property

    Private mvar_Functions As New VBFunctionCollection
    Public Property Functions() As VBFunctionCollection Implements ISubroutineContainer.Functions
        Get
            Functions = mvar_Functions
        End Get
        Set(ByVal Value As VBFunctionCollection)
            mvar_Functions = Value
        End Set
    End Property

    Private mvar_Subs As New VBSubCollection
    Public Property Subs() As VBSubCollection Implements ISubroutineContainer.Subs
        Get
            Subs = mvar_Subs
        End Get
        Set(ByVal Value As VBSubCollection)
            mvar_Subs = Value
        End Set
    End Property

    Private mvar_Properties As New VBPropertyCollection
    Public Property Properties() As VBPropertyCollection Implements ISubroutineContainer.Properties
        Get
            Properties = mvar_Properties
        End Get
        Set(ByVal Value As VBPropertyCollection)
            mvar_Properties = Value
        End Set
    End Property

    Private mvar_Enums As New VBEnumCollection
    Public Property Enums() As VBEnumCollection Implements ISubroutineContainer.Enums
        Get
            Enums = mvar_Enums
        End Get
        Set(ByVal Value As VBEnumCollection)
            mvar_Enums = Value
        End Set
    End Property

    Private mvar_ImportedNamespaces As ArrayList
    Public Property ImportedNamespaces() As ArrayList Implements ISubroutineContainer.ImportedNamespaces
        Get
            ImportedNamespaces = mvar_ImportedNamespaces
        End Get
        Set(ByVal Value As ArrayList)
            mvar_ImportedNamespaces = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads only the declaration line, so every member collection of the result is still empty
    ''' when it is returned.
    ''' </summary>
    Shared Function Parse(ByVal Info As ParseInformation) As VBClass
        Dim Result As New VBClass

        Dim ClassLine As String = Info.LineString

        ' The name is the last space-separated word: "Public MustInherit Class Shape" gives
        ' "Shape".
        Dim Parts() As String = ClassLine.Split(" ")
        Result.Name = Parts(Parts.Length - 1)

        ' Comments and imports are whatever lists Info returns; Parse adds nothing to them.
        Result.CommentLines = Info.CommentLines
        Result.ImportedNamespaces = Info.ImportedNamespaces

        Return Result
    End Function

    ''' <summary>
    ''' Part of the same ISubroutineContainer contract as the collections above and, like them,
    ''' starts as an empty collection.
    ''' </summary>
    Private mvar_Events As New VBEventCollection
    Public Property Events() As VBEventCollection Implements ISubroutineContainer.Events
        Get
            Events = mvar_Events
        End Get
        Set(ByVal Value As VBEventCollection)
            mvar_Events = Value
        End Set
    End Property

End Class
