''' <summary>
''' Holds one namespace of the parsed model: its name and separate collections of the classes,
''' interfaces, modules and structures declared in it, each starting empty. VBParser creates one per
''' Namespace line through Parse and adds each declaration to the namespace it is currently in.
''' </summary>
Public Class VBNamespace
        Private mvar_Name As String
        Private mvar_Classes As New VBClassCollection
        Private mvar_Interfaces As New VBInterfaceCollection
        Private mvar_Modules As New VBModuleCollection
        Private mvar_Structures As New VBStructureCollection


        Public Sub New()

        End Sub
        Public Sub New(ByVal Name As String)
            mvar_Name = Name

        End Sub

        ''' <summary>
        ''' Accepts only a line of exactly two space-separated words. "Namespace Foo.Bar" works, but
        ''' an indented line or one with a trailing comment gives Nothing, which VBParser ignores.
        ''' With root "App", "Namespace Data" gives "App.Data"; with an empty root the name is just
        ''' "Data".
        ''' </summary>
        Public Shared Function Parse(ByVal Info As ParseInformation) As VBNamespace
            Dim newNamespace As New VBNamespace
            Dim LineStringTokens() As String = Info.LineString.Split(" "c)
            If LineStringTokens.Length <> 2 Then
                Return Nothing
            End If
            If Info.RootNamespace = "" Then
                newNamespace.Name = LineStringTokens(LineStringTokens.Length - 1)
            Else
                newNamespace.Name = Info.RootNamespace & "." & LineStringTokens(LineStringTokens.Length - 1)
            End If

            Return newNamespace
        End Function

        Public Property Classes() As VBClassCollection
            Get
                Return mvar_Classes
            End Get
            Set(ByVal Value As VBClassCollection)
                mvar_Classes = Value
            End Set
        End Property
        Public Property Structures() As VBStructureCollection
            Get
                Return mvar_Structures
            End Get
            Set(ByVal Value As VBStructureCollection)
                mvar_Structures = Value
            End Set
        End Property
        Public Property Modules() As VBModuleCollection
            Get
                Return mvar_Modules
            End Get
            Set(ByVal Value As VBModuleCollection)
                mvar_Modules = Value
            End Set
        End Property
        Public Property Interfaces() As VBInterfaceCollection
            Get
                Return mvar_Interfaces
            End Get
            Set(ByVal Value As VBInterfaceCollection)
                mvar_Interfaces = Value
            End Set
        End Property
        Public Property Name() As String
            Get
                Return mvar_Name
            End Get
            Set(ByVal Value As String)
                mvar_Name = Value
            End Set
        End Property

    End Class
