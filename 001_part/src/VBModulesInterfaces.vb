''' <summary>
''' VBModule and VBInterface are the module and interface counterparts of a parsed class. Each
''' implements ISubroutineContainer with the same name, comment, import and member-collection
''' properties, so code can walk functions, subs, properties, enums and events without knowing which
''' kind of block it holds. Parse on either type reads only the declaration line. The member
''' collections are created empty with the object, and Parse leaves them that way.
''' </summary>
Public Class VBModule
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
    ''' Nothing until Parse or a caller assigns it, unlike the member collections below, which are
    ''' created with the module.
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

    ''' <summary>
    ''' The getter hands out the module's own collection, so adding through it changes the module in
    ''' place, while the setter replaces the collection outright.
    ''' </summary>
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

    ''' <summary>
    ''' Parse sets this from Info; a module built with New and never parsed leaves it Nothing.
    ''' </summary>
    Private mvar_ImportedNamespaces As ArrayList
    Public Property ImportedNamespaces() As ArrayList Implements ISubroutineContainer.ImportedNamespaces
        Get
            ImportedNamespaces = mvar_ImportedNamespaces
        End Get
        Set(ByVal Value As ArrayList)
            mvar_ImportedNamespaces = Value
        End Set
    End Property

    Shared Function Parse(ByVal Info As ParseInformation) As VBModule
        Dim Result As New VBModule

        Dim ModuleLine As String = Info.LineString

        ' The name is the last space-separated word: "Public Module Program" gives "Program", and
        ' "Friend Module Helpers" gives "Helpers".
        Dim Parts() As String = ModuleLine.Split(" ")
        Result.Name = Parts(Parts.Length - 1)

        ' Both lists come from Info as given; Parse does not build or filter them.
        Result.CommentLines = Info.CommentLines
        Result.ImportedNamespaces = Info.ImportedNamespaces

        Return Result
    End Function

    ''' <summary>
    ''' Declared after Parse but, like the other member collections, it starts as an empty
    ''' collection when the module is created.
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

''' <summary>
''' Same shape and parsing as VBModule; the type alone tells an interface apart from a module once
''' both are parsed.
''' </summary>
Public Class VBInterface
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

    Private mvar_CommentLines As ArrayList
    Public Property CommentLines() As ArrayList Implements ISubroutineContainer.CommentLines
        Get
            CommentLines = mvar_CommentLines
        End Get
        Set(ByVal Value As ArrayList)
            mvar_CommentLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Created empty with the interface; it holds only the functions that callers add.
    ''' </summary>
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
    ''' Reads the declaration line only, so "Public Interface IShape" becomes an interface named
    ''' "IShape" with empty member lists.
    ''' </summary>
    Shared Function Parse(ByVal Info As ParseInformation) As VBInterface
        Dim Result As New VBInterface

        Dim Interfaceline As String = Info.LineString

        Dim Parts() As String = Interfaceline.Split(" ")
        Result.Name = Parts(Parts.Length - 1)

        Result.CommentLines = Info.CommentLines
        Result.ImportedNamespaces = Info.ImportedNamespaces

        Return Result
    End Function

    ''' <summary>
    ''' Starts as an empty collection, like the other member collections.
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
