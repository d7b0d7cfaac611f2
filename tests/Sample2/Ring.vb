' <summary>Uses <see cref="Sample.Shapes.Circle">c</see>.</summary>
Public Class Ring
  Inherits Sample.Shapes.Circle
  ' <summary>Makes it.</summary>
  Public Sub New(ByVal r As Double)
    MyBase.New(r)
  End Sub
End Class
