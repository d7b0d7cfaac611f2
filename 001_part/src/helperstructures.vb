Option Strict On

Imports System

''' <summary>
''' This struct contains extra information which is used in
''' the parsing process.
''' </summary>
Public Structure ParseInformation
  ''' <summary>
  ''' As a Structure this is copied by value, but both ArrayList fields are references, so every
  ''' copy still shares and mutates the same two lists.
  ''' </summary>
  Public CommentLines As ArrayList
  Public ImportedNamespaces As ArrayList
  Public LineString As String
  Public RootNamespace As String
End Structure 'ParseInformation


''' <summary>
''' provides a statically typed collection of VBEnum elements
''' </summary>
Public Class VBEnumCollection
  Inherits System.Collections.CollectionBase

  ''' <summary>
  ''' instantiates an empty VBEnumCollection
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' adds a VBEnum to the current collection
  ''' </summary>
  ''' <param name="Value">gets the current VBEnum element</param>
  ''' <returns>the added VBEnum</returns> 
  Public Function Add(Value As VBEnum) As VBEnum
    ' Returns the argument itself so a caller can add an element and keep a reference to it in one
    ' step.
    List.Add(Value)
    Return Value
  End Function 'Add

  ''' <summary>
  ''' adds a bunch of VBEnums to the end of the collection
  ''' </summary>
  ''' <param name="Values">gets an array of VBEnums</param>
  Public Sub AddRange(Values As VBEnum())
    Dim e As VBEnum
    ' Values must not be Nothing or For Each throws; elements are appended in array order,
    ' duplicates included.
    For Each e In Values
      List.Add(e)
    Next
  End Sub 'AddRange
 
  ''' <summary>
  ''' removes a VBEnum from the collection
  ''' </summary>
  ''' <param name="Value">gets the VBEnum to be removed</param>
  Public Sub Remove(Value As VBEnum)
    ' CollectionBase throws ArgumentException when the value is absent; only the first equal
    ' occurrence is removed.
    List.Remove(Value)
  End Sub 'Remove

  ''' <summary>
  ''' inserts a VBEnum into the collection at the specified index
  ''' </summary>
  ''' <param name="Index">gets the index where to insert the element</param>
  ''' <param name="value">gets the VBEnum to be inserted</param>
  Public Sub Insert(Index As Integer, [value] As VBEnum)
    ' Index may range from 0 to Count inclusive; Count appends, anything outside throws
    ' ArgumentOutOfRangeException.
    List.Insert(Index, value) 
  End Sub 'Insert

  ''' <summary>
  ''' determines wether the collection contains a certain VBEnum element
  ''' </summary>
  ''' <param name="value">gets the VBEnum to check for</param>
  ''' <returns>"true" if occurrence was found "false" otherwise</returns>
  Public Function Contains(value As VBEnum) As Boolean
    ' Matching goes through Equals, so it is by identity unless VBEnum overrides Equals.
    Return List.Contains(value)
  End Function 'Contains

  ''' <summary>
  ''' this allows array-like access to the collection content
  ''' </summary>
  Public Default ReadOnly Property Item(Index As Integer) As VBEnum
    Get
      Return CType(List(Index), VBEnum)
    End Get 
  End Property 'Item

  ''' <summary>
  ''' this allows hashtable-like access to the collection content
  ''' </summary>
  Public Default ReadOnly Property Item(Name As String) As VBEnum
    Get
      Dim objElement As VBEnum
      For Each objElement In List
        ' Compares with = rather than lowering case as VBClassCollection does; a Nothing name
        ' compares equal to an empty string here. The first match wins, so later elements with the
        ' same name are never returned by name.
        If objElement.Name = Name Then
          Return objElement
        End If
      Next objElement
      ' A missing name yields Nothing, not an exception, so callers must check the result.
      Return Nothing
    End Get 
  End Property 'Item

  ''' <summary>
  ''' gets the index of a certain occurrence in the collection
  ''' </summary>
  ''' <param name="Value">gets the VBEnum to determine the index of</param>
  ''' <returns>the index of the specified VBEnum</returns>
  Public Function IndexOf(Value As VBEnum) As Integer
    ' Returns -1 when the value is not in the collection.
    Return List.IndexOf(Value)
  End Function 'IndexOf
End Class 'VBEnumCollection


''' <summary>
''' provides a statically typed collection of VBClass elements
''' </summary>
Public Class VBClassCollection
  Inherits System.Collections.CollectionBase

  ''' <summary>
  ''' instantiates an empty VBClassCollection
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' adds a VBClass to the current collection
  ''' </summary>
  ''' <param name="Value">gets the current VBClass element</param>
  ''' <returns>the added VBClass</returns> 
  Public Function Add(Value As VBClass) As VBClass
    List.Add(Value)
    Return Value
  End Function 'Add

  ''' <summary>
  ''' adds a bunch of VBClasses to the end of the collection
  ''' </summary>
  ''' <param name="Values">gets an array of VBClasses</param>
  Public Sub AddRange(Values As VBClass())
    Dim class1 As VBClass
    For Each class1 In Values
      List.Add(class1)
    Next class1
  End Sub 'AddRange
 
  ''' <summary>
  ''' removes a VBClass from the collection
  ''' </summary>
  ''' <param name="Value">gets the VBClass to be removed</param>
  Public Sub Remove(Value As VBClass)
    List.Remove(Value)
  End Sub 'Remove

  ''' <summary>
  ''' inserts a VBClass into the collection at the specified index
  ''' </summary>
  ''' <param name="Index">gets the index where to insert the element</param>
  ''' <param name="value">gets the VBClass to be inserted</param>
  Public Sub Insert(Index As Integer, [value] As VBClass)
    List.Insert(Index, value) 
  End Sub 'Insert

  ''' <summary>
  ''' determines wether the collection contains a certain VBClass element
  ''' </summary>
  ''' <param name="value">gets the VBClass to check for</param>
  ''' <returns>"true" if occurrence was found "false" otherwise</returns>
  Public Function Contains(value As VBClass) As Boolean
    Return List.Contains(value)
  End Function 'Contains

  ''' <summary>
  ''' this allows array-like access to the collection content
  ''' </summary>
  Public Default ReadOnly Property Item(Index As Integer) As VBClass
    Get
      Return CType(List(Index), VBClass)
    End Get 
  End Property 'Item

  ''' <summary>
  ''' This overload ignores case, while Contains(VBClass) matches by Equals. A Nothing value, or a
  ''' Nothing Name on any element reached before a match, throws NullReferenceException. ToLower
  ''' uses the current culture.
  ''' </summary>
  Public Function Contains(value As String) As Boolean
    Dim objElement As VBClass
    For Each objElement In List
      If objElement.Name.ToLower() = value.ToLower() Then
        Return True
      End If
    Next objElement
    Return False
  End Function 'Contains

  ''' <summary>
  ''' this allows hashtable-like access to the collection content
  ''' </summary>
  Public Default ReadOnly Property Item(Name As String) As VBClass
    Get
      Dim objElement As VBClass
      For Each objElement In List
        ' Same lowering as Contains(String): "MyClass" and "myclass" return the same first
        ' element, and a Nothing Name on either side throws before any match.
        If objElement.Name.ToLower() = Name.ToLower() Then
          Return objElement
        End If
      Next objElement
      Return Nothing
    End Get 
  End Property 'Item

  ''' <summary>
  ''' gets the index of a certain occurrence in the collection
  ''' </summary>
  ''' <param name="Value">gets the VBClass to determine the index of</param>
  ''' <returns>the index of the specified VBClass</returns>
  Public Function IndexOf(Value As VBClass) As Integer
    Return List.IndexOf(Value)
  End Function 'IndexOf
End Class 'VBClassCollection


''' <summary>
''' provides a statically typed collection of VBArgument elements
''' </summary>
Public Class VBArgumentCollection
  Inherits System.Collections.CollectionBase

  ''' <summary>
  ''' instantiates an empty VBArgumentCollection
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' adds a VBArgument to the current collection
  ''' </summary>
  ''' <param name="Value">gets the current VBArgument element</param>
  ''' <returns>the added VBArgument</returns> 
  Public Function Add(Value As VBArgument) As VBArgument
    List.Add(Value)
    Return Value
  End Function 'Add

  ''' <summary>
  ''' adds a bunch of VBArguments to the end of the collection
  ''' </summary>
  ''' <param name="Values">gets an array of VBArguments</param>
  Public Sub AddRange(Values As VBArgument())
    Dim e As VBArgument
    For Each e In Values
      List.Add(e)
    Next
  End Sub 'AddRange
 
  ''' <summary>
  ''' removes a VBArgument from the collection
  ''' </summary>
  ''' <param name="Value">gets the VBArgument to be removed</param>
  Public Sub Remove(Value As VBArgument)
    List.Remove(Value)
  End Sub 'Remove

  ''' <summary>
  ''' inserts a VBArgument into the collection at the specified index
  ''' </summary>
  ''' <param name="Index">gets the index where to insert the element</param>
  ''' <param name="value">gets the VBArgument to be inserted</param>
  Public Sub Insert(Index As Integer, [value] As VBArgument)
    List.Insert(Index, value) 
  End Sub 'Insert

  ''' <summary>
  ''' determines wether the collection contains a certain VBArgument element
  ''' </summary>
  ''' <param name="value">gets the VBArgument to check for</param>
  ''' <returns>"true" if occurrence was found "false" otherwise</returns>
  Public Function Contains(value As VBArgument) As Boolean
    Return List.Contains(value)
  End Function 'Contains

  ''' <summary>
  ''' this allows array-like access to the collection content
  ''' </summary>
  Public Default ReadOnly Property Item(Index As Integer) As VBArgument
    Get
      Return CType(List(Index), VBArgument)
    End Get 
  End Property 'Item

  ''' <summary>
  ''' this allows hashtable-like access to the collection content
  ''' </summary>
  Public Default ReadOnly Property Item(Name As String) As VBArgument
    Get
      Dim objElement As VBArgument
      For Each objElement In List
        ' Plain = comparison as in VBEnumCollection: the first argument with that name is
        ' returned, Nothing if none matches.
        If objElement.Name = Name Then
          Return objElement
        End If
      Next objElement
      Return Nothing
    End Get 
  End Property 'Item

  ''' <summary>
  ''' gets the index of a certain occurrence in the collection
  ''' </summary>
  ''' <param name="Value">gets the VBArgument to determine the index of</param>
  ''' <returns>the index of the specified VBArgument</returns>
  Public Function IndexOf(Value As VBArgument) As Integer
    Return List.IndexOf(Value)
  End Function 'IndexOf
End Class 'VBArgumentCollection
