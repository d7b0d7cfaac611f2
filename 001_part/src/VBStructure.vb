Imports System.Collections
''' <summary>
''' Container for a Structure line. It keeps its name, comments, imported namespaces and members.
''' </summary>
Public Class VBStructure
        Implements ISubroutineContainer
        Private mvar_Name As String
        ''' <summary>
        ''' Each member collection starts as an empty instance, so callers can add to it without a
        ''' null check; the setter swaps in a whole new collection instead.
        ''' </summary>
        Dim mvar_Events As New VBEventCollection
        Public Property Events() As VBEventCollection Implements ISubroutineContainer.Events
            Get
                Return mvar_Events
            End Get
            Set(ByVal Value As VBEventCollection)
                mvar_Events = Value
            End Set
        End Property

        ''' <summary>
        ''' The name is the last space-separated word, so "Public Structure Point" gives "Point".
        ''' </summary>
        Public Shared Function Parse(ByVal Info As ParseInformation) As VBStructure
            Dim newStructure As New VBStructure
            ' Only single spaces separate tokens, so doubled spaces give empty tokens and a tab is
            ' not a separator. Split always returns at least one element, so the index below is
            ' never negative.
            Dim LineStringTokens() As String = Info.LineString.Split(" "c)
            ' With a trailing space, "Structure Point " splits into "Structure", "Point" and an
            ' empty last token, so the name comes out empty.
            newStructure.Name = LineStringTokens(LineStringTokens.Length - 1)
            ' Both lists are stored as Info supplies them; no copy is made here.
            newStructure.CommentLines = Info.CommentLines
            newStructure.ImportedNamespaces = Info.ImportedNamespaces
            Return newStructure
        End Function

        ''' <summary>
        ''' Enums, properties, functions and subs follow the same pattern as Events: they start
        ''' empty and are replaced wholesale by the setter.
        ''' </summary>
        Dim mvar_Enums As New VBEnumCollection
        Public Property Enums() As VBEnumCollection Implements ISubroutineContainer.Enums
            Get
                Return mvar_Enums
            End Get
            Set(ByVal Value As VBEnumCollection)
                mvar_Enums = Value
            End Set
        End Property

        Dim mvar_Properties As New VBPropertyCollection
        Public Property Properties() As VBPropertyCollection Implements ISubroutineContainer.Properties
            Get
                Return mvar_Properties
            End Get
            Set(ByVal Value As VBPropertyCollection)
                mvar_Properties = Value
            End Set
        End Property

        Dim mvar_Functions As New VBFunctionCollection
        Public Property Functions() As VBFunctionCollection Implements ISubroutineContainer.Functions
            Get
                Return mvar_Functions
            End Get
            Set(ByVal Value As VBFunctionCollection)
                mvar_Functions = Value
            End Set
        End Property

        Dim mvar_Subs As New VBSubCollection
        Public Property Subs() As VBSubCollection Implements ISubroutineContainer.Subs
            Get
                Return mvar_Subs
            End Get
            Set(ByVal Value As VBSubCollection)
                mvar_Subs = Value
            End Set
        End Property

        ''' <summary>
        ''' Unlike the member collections, this list has no initializer, so it stays Nothing until
        ''' Parse or the setter assigns it.
        ''' </summary>
        Dim mvar_CommentLines As ArrayList
        Public Property CommentLines() As ArrayList Implements ISubroutineContainer.CommentLines
            Get
                Return mvar_CommentLines
            End Get
            Set(ByVal Value As ArrayList)
                mvar_CommentLines = Value
            End Set
        End Property

        ''' <summary>
        ''' This list also stays Nothing until Parse copies Info.ImportedNamespaces or a caller sets
        ''' it.
        ''' </summary>
        Dim mvar_ImportedNamespaces As ArrayList
        Public Property ImportedNamespaces() As ArrayList Implements ISubroutineContainer.ImportedNamespaces
            Get
                Return mvar_ImportedNamespaces
            End Get
            Set(ByVal Value As ArrayList)
                mvar_ImportedNamespaces = Value
            End Set
        End Property

        Public Property Name() As String Implements ISubroutineContainer.Name
            Get
                ' Assigning to the property name sets the getter's return value, just as Return
                ' would.
                Name = mvar_Name
            End Get
            Set(ByVal Value As String)
                mvar_Name = Value
            End Set
        End Property
    End Class
