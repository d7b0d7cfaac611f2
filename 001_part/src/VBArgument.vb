''' <summary>
''' Holds one parsed argument as a name and a type string; the parameterless constructor leaves both
''' Nothing until the properties are set, while the two-argument one fills them at once.
''' </summary>
Public Class VBArgument
    Public Sub New()
    End Sub

    Public Sub New(ByVal Name As String, ByVal Type As String)
        mvar_Name = Name
        mvar_Type = Type
    End Sub

    Private mvar_Name As String
    Public Property Name() As String
        Get
            Name = mvar_Name
        End Get
        Set(ByVal Value As String)
            mvar_Name = Value
        End Set
    End Property

    Private mvar_Type As String
    Public Property Type() As String
        Get
            Type = mvar_Type
        End Get
        Set(ByVal Value As String)
            mvar_Type = Value
        End Set
    End Property
End Class
