Option Strict On

Imports System

''' <summary>
''' This interface is implemented by all object
''' that can have their own properties, funtions, subs.
''' </summary>
Public Interface ISubroutineContainer
  Property Properties() As VBPropertyCollection
  Property Functions() As VBFunctionCollection
  Property Enums() As VBEnumCollection
  Property Events() As VBEventCollection
  Property Subs() As VBSubCollection
  ''' <summary>
  ''' CommentLines and ImportedNamespaces are untyped ArrayLists, unlike the typed collections
  ''' above, so readers must cast each item.
  ''' </summary>
  Property CommentLines() As ArrayList
  Property Name() As String 
  Property ImportedNamespaces() As ArrayList
End Interface
