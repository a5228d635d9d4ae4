Imports System.Runtime.InteropServices
Imports System.Collections.Generic

''' <summary>
''' Summary of ErrorCollection.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class ErrorCollection
  Inherits CollectionBase
  Implements ErrorCollection._ErrorCollection

  ''' <summary>
  ''' DispIds fix the late-bound COM identity of each member. Here 7 is ToArray and 8 is GetCount.
  ''' </summary>
  <ComVisible(True)> _
  Public Interface _ErrorCollection

#Region "Access Methods"

    <DispId(2)> Sub Add(ByVal item As ErrorObject)

    <DispId(3)> Sub AddRange(ByVal items() As ErrorObject)

    <DispId(4)> Sub Remove(ByVal item As ErrorObject)

    <DispId(5)> Function IndexOf(ByVal item As ErrorObject) As Integer

    <DispId(6)> Sub Insert(ByVal index As Integer, ByVal item As ErrorObject)

    <DispId(7)> Function ToArray() As ErrorObject()

    ''' <summary>
    ''' Declared without a return type, so it returns Object and reaches COM callers as a Variant.
    ''' </summary>
    <DispId(8)> Function GetCount()

#End Region

  End Interface

#Region "Implementation"

#Region "Constructors"

  ''' <summary>
  ''' Creates a new ErrorObject Collection
  ''' </summary>
     Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates a new ErrorObject Collection with
    ''' the supplied array of items.
    ''' </summary>
     Sub New(ByVal arr() As ErrorObject)
        MyBase.New()
        ' ArrayList.AddRange throws ArgumentNullException if arr is Nothing.
        Call AddRange(arr)
    End Sub

    ''' <summary>
    ''' Creates a new ErrorObject Collection with
    ''' the contents of the supplied Collection.
    ''' </summary>
     Sub New(ByVal rhs As ErrorCollection)
        MyBase.New()
        ' A Nothing source gives an empty collection. Errors are shared by reference.
        If (Not rhs Is Nothing) Then
            For Each errorObj As ErrorObject In rhs.InnerList
                Add(errorObj)
            Next
        End If
    End Sub

#End Region

#Region "Access Methods"

  ''' <summary>
  ''' Returns the item at the specified index.
  ''' </summary>
     Default Public ReadOnly Property Item(ByVal index As Integer) As ErrorObject
        Get
            ' Index Count returns Nothing. Other indexes outside 0 to Count-1 throw
            ' ArgumentOutOfRangeException.
            If index = InnerList.Count Then
                Return Nothing
            Else
                Return CType(InnerList(index), ErrorObject)
            End If
        End Get
    End Property

  ''' <summary>
  ''' Adds the ErrorObject item to the collection.
  ''' </summary>
     Public Overloads Sub Add(ByVal item As ErrorObject) Implements _ErrorCollection.Add
        ' This bypasses the CollectionBase hooks by writing InnerList directly. Repeated errors
        ' and Nothing are stored.
        Call Me.InnerList.Add(item)
    End Sub
    ''' <summary>
    ''' Adds an array of ErrorObject Items to the collection.
    ''' </summary>
     Public Overloads Sub AddRange(ByVal items() As ErrorObject) Implements _ErrorCollection.AddRange
        Call Me.InnerList.AddRange(items)
  End Sub

  ''' <summary>
  ''' Removes the specified item from the collection
  ''' </summary>
     Public Overloads Sub Remove(ByVal item As ErrorObject) Implements _ErrorCollection.Remove
        InnerList.Remove(item)
    End Sub

    ''' <summary>
    ''' Returns the index of the supplied item.  Returns
    ''' minus one if the item is not in the list.
    ''' </summary>
     Public Overloads Function IndexOf(ByVal item As ErrorObject) As Integer Implements _ErrorCollection.IndexOf
        Return Me.InnerList.IndexOf(item)
    End Function

    ''' <summary>
    ''' Inserts the ErrorObject item at the specified location
    '''   within the collection
    ''' </summary>
     Public Overloads Sub Insert(ByVal index As Integer, _
                       ByVal item As ErrorObject) Implements _ErrorCollection.Insert
        ' Valid indexes are 0 through Count. Anything else throws ArgumentOutOfRangeException.
        Me.InnerList.Insert(index, item)
    End Sub
#End Region

#Region "Array Methods"

  ''' <summary>
  ''' Returns an Array containing references to all of the Item
  ''' added to the collection.
  ''' </summary>
  ''' <returns>An Array of ErrorObject pointers</returns>
     Public Overloads Function ToArray() As ErrorObject() Implements _ErrorCollection.ToArray
        ' This is a new array holding the same ErrorObject references.
        Return DirectCast(Me.InnerList.ToArray(GetType(ErrorObject)), ErrorObject())
    End Function

#End Region

  Public Function GetCount() Implements _ErrorCollection.GetCount
    Return InnerList.Count
  End Function

#End Region

End Class
