Imports System.Text

Namespace Shapes

  ' <summary>Things with sides.</summary>
  Public Interface IShape
    ' <summary>Side count.</summary>
    Function Sides(ByVal n As Integer) As Integer
  End Interface

  ' <summary>A circle, see <see cref="Area">its area</see>.</summary>
  Public Class Circle
    Implements IShape
    ''' <summary>
    ''' Backing field shared by Radius, Area and Scale.
    ''' </summary>
    Private mvar_Radius As Double

    ' <summary>Raised on change.</summary>
    Public Event Changed(ByVal NewRadius As Double)

    ' <summary>Colours.</summary>
    Public Enum Colors
      ' <summary>Red one.</summary>
      Red = 1
      ''' <summary>
      ''' Takes the value 2, one past Red, and has no comment of its own.
      ''' </summary>
      Green
    End Enum

    ' <summary>Makes one.</summary>
    Public Sub New(ByVal r As Double)
      mvar_Radius = r
    End Sub

    ' <summary>The radius.</summary>
    Public Property Radius() As Double
      Get
        Return mvar_Radius
      End Get
      Set(ByVal Value As Double)
        mvar_Radius = Value
        ' Raised after the field is set, so a handler reading Radius sees the new value.
        RaiseEvent Changed(Value)
      End Set
    End Property

    ' <summary>The area.</summary>
    Public Function Area() As Double
      ' A radius of 2 gives about 12.566.
      Return Math.PI * mvar_Radius * mvar_Radius
    End Function

    ' <summary>Scales it.</summary>
    Public Sub Scale(ByVal f As Double, ByVal name As String)
      ' Changes the field directly, so Changed is not raised; the String parameter gives the
      ' signature Scale(System.Double,System.String) that the tests look up.
      mvar_Radius *= f
    End Sub

    ' <summary>Sides.</summary>
    Public Function Sides(ByVal n As Integer) As Integer Implements IShape.Sides
      ' Gives 0 whatever n is.
      Return 0
    End Function
  End Class

  ' <summary>A point.</summary>
  Public Structure Point
    ''' <summary>
    ''' A public field with no comment.
    ''' </summary>
    Public X As Integer
    ' <summary>Shifted.</summary>
    Public Sub Shift(ByVal d As Integer)
      ' A shift of 3 moves X from 2 to 5.
      X += d
    End Sub
  End Structure

  ' <summary>Helpers.</summary>
  Public Module Helpers
    ' <summary>Twice.</summary>
    Public Function Twice(ByVal x As Integer) As Integer
      ' 21 gives 42.
      Return x * 2
    End Function
  End Module

End Namespace
