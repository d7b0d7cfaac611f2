Option Strict On

Imports System

Public Interface ISubroutine
  ''' <summary>
  ''' gets and sets the name of the Sub, Property, Function whom implements this interface
  ''' </summary>
  Property Name() As String 
  ''' <summary>
  ''' Items come back as Object; under Option Strict On callers must cast them.
  ''' </summary>
  Property CommentLines() As ArrayList
  Property Arguments() As VBArgumentCollection
End Interface 'ISubroutine
