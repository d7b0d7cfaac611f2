Imports System.Collections
''' <summary>
''' Container for a Structure line. It keeps its name, comments and imported namespaces.
''' </summary>
Public Class VBStructure
        Implements ISubroutineContainer
        Private mvar_Name As String
        Dim mvar_Events As New VBEventCollection
        ''' <summary>
        ''' This getter and the Enums, Properties, Functions and Subs getters return a new empty
        ''' collection on every call, and their setters keep nothing. Members added through them are
        ''' not retained.
        ''' </summary>
        Public Property Events() As VBEventCollection Implements ISubroutineContainer.Events
            Get
                Return New VBEventCollection
            End Get
            Set(ByVal Value As VBEventCollection)

            End Set
        End Property

        ''' <summary>
        ''' The name is the last space-separated word, so "Public Structure Point" gives "Point".
        ''' </summary>
        Public Shared Function Parse(ByVal Info As ParseInformation) As VBStructure
            Dim newStructure As New VBStructure
            Dim LineStringTokens() As String = Info.LineString.Split(" "c)
            newStructure.Name = LineStringTokens(LineStringTokens.Length - 1)
            newStructure.CommentLines = Info.CommentLines
            newStructure.ImportedNamespaces = Info.ImportedNamespaces
            Return newStructure
        End Function

        Public Property Enums() As VBEnumCollection Implements ISubroutineContainer.Enums
            Get
                Return New VBEnumCollection
            End Get
            Set(ByVal Value As VBEnumCollection)

            End Set
        End Property

        Public Property Properties() As VBPropertyCollection Implements ISubroutineContainer.Properties
            Get
                Return New VBPropertyCollection
            End Get
            Set(ByVal Value As VBPropertyCollection)

            End Set
        End Property

        Public Property Functions() As VBFunctionCollection Implements ISubroutineContainer.Functions
            Get
                Return New VBFunctionCollection
            End Get
            Set(ByVal Value As VBFunctionCollection)

            End Set
        End Property

        Public Property Subs() As VBSubCollection Implements ISubroutineContainer.Subs
            Get
                Return New VBSubCollection
            End Get
            Set(ByVal Value As VBSubCollection)

            End Set
        End Property

        Dim mvar_CommentLines As ArrayList
        Public Property CommentLines() As ArrayList Implements ISubroutineContainer.CommentLines
            Get
                Return mvar_CommentLines
            End Get
            Set(ByVal Value As ArrayList)
                mvar_CommentLines = Value
            End Set
        End Property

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
                Name = mvar_Name
            End Get
            Set(ByVal Value As String)
                mvar_Name = Value
            End Set
        End Property
    End Class
