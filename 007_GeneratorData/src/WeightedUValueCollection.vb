Imports System.Runtime.InteropServices
Imports System.Collections.Generic

''' <summary>
''' Summary of WeightedUValueCollection.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class WeightedUValueCollection
  Inherits CollectionBase
  Implements WeightedUValueCollection._WeightedUValueCollection

  ''' <summary>
  ''' DispIds are the late-bound COM contract. Here 8 is GetCount, and this interface has no
  ''' ToArray.
  ''' </summary>
  <ComVisible(True)> _
  Public Interface _WeightedUValueCollection

#Region "Access Methods"

    <DispId(2)> Sub Add(ByVal item As WeightedUValueObj)

    <DispId(3)> Sub AddRange(ByVal items() As WeightedUValueObj)

    <DispId(4)> Sub Remove(ByVal item As WeightedUValueObj)

    <DispId(5)> Function IndexOf(ByVal item As WeightedUValueObj) As Integer


    <DispId(6)> Sub Insert(ByVal index As Integer, ByVal item As WeightedUValueObj)

    <DispId(7)> Function FindByType(ByVal elementType As WeightedUValueObjType) As WeightedUValueObj

    ''' <summary>
    ''' There is no declared return type, so this returns Object and COM callers receive a Variant.
    ''' </summary>
    <DispId(8)> Function GetCount()
#End Region

  End Interface


#Region "Implementation"

#Region "Constructors"

  ''' <summary>
  ''' Creates a new WeightedUValueObj Collection
  ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates a new WeightedUValueObj Collection with
    ''' the supplied array of items.
    ''' </summary>
    Sub New(ByVal arr() As WeightedUValueObj)
        MyBase.New()
        ' A Nothing array throws ArgumentNullException from ArrayList.AddRange.
        Call AddRange(arr)
    End Sub

    ''' <summary>
    ''' Creates a new WeightedUValueObj Collection with
    ''' the contents of the supplied Collection.
    ''' </summary>
    Sub New(ByVal rhs As WeightedUValueCollection)
        MyBase.New()
        ' A Nothing source gives an empty collection. The objects are shared by reference, not
        ' cloned.
        If (Not rhs Is Nothing) Then
            For Each uValueObj As WeightedUValueObj In rhs.InnerList
                Add(uValueObj)
            Next
        End If
    End Sub

#End Region

#Region "Access Methods"

  ''' <summary>
  ''' Returns the item at the specified index.
  ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As WeightedUValueObj
        Get
            ' An index equal to Count yields Nothing. Any other out-of-range index throws
            ' ArgumentOutOfRangeException.
            If index = InnerList.Count Then
                Return Nothing
            Else
                Return CType(InnerList(index), WeightedUValueObj)
            End If
        End Get
    End Property

  ''' <summary>
  ''' Adds the WeightedUValueObj item to the collection.
  ''' </summary>
    Public Overloads Sub Add(ByVal item As WeightedUValueObj) Implements _WeightedUValueCollection.Add
        ' InnerList is used directly, so no CollectionBase hook checks the item. Nothing and
        ' several objects of the same Type can coexist.
        Call Me.InnerList.Add(item)
    End Sub

    ''' <summary>
    ''' Adds an array of WeightedUValueObj Items to the collection.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal items() As WeightedUValueObj) Implements _WeightedUValueCollection.AddRange
        Call Me.InnerList.AddRange(items)
  End Sub

  ''' <summary>
  ''' Removes the specified item from the collection
  ''' </summary>
    Public Overloads Sub Remove(ByVal item As WeightedUValueObj) Implements _WeightedUValueCollection.Remove
        InnerList.Remove(item)
    End Sub

    ''' <summary>
    ''' Returns the index of the supplied item.  Returns
    ''' minus one if the item is not in the list.
    ''' </summary>
    Public Overloads Function IndexOf(ByVal item As WeightedUValueObj) As Integer Implements _WeightedUValueCollection.IndexOf
        Return Me.InnerList.IndexOf(item)
    End Function

    ''' <summary>
    ''' Inserts the WeightedUValueObj item at the specified location
    '''   within the collection
    ''' </summary>
    Public Overloads Sub Insert(ByVal index As Integer, _
                       ByVal item As WeightedUValueObj) Implements _WeightedUValueCollection.Insert
        ' Accepted indexes are 0 through Count. Count appends, and any other value throws
        ' ArgumentOutOfRangeException.
        Me.InnerList.Insert(index, item)
    End Sub
#End Region

#Region "Special Access Methods"

  ''' <summary>
  ''' Returns the requested Item based on the supplied type.
  ''' </summary>
  ''' <param name="elementType">The type of the requested Item</param>
  ''' <returns>The WeightedUValueObj of the supplied type</returns>
  Public Function FindByType(ByVal elementType As WeightedUValueObjType) As WeightedUValueObj Implements _WeightedUValueCollection.FindByType
    Dim uValueObj As WeightedUValueObj = Nothing
    ' When more than one object has the requested Type, only the first is returned. Nothing is
    ' returned if none match or if the scan throws. Nothing entries are skipped.
    Try
      For Each element As WeightedUValueObj In Me.InnerList
        If element IsNot Nothing AndAlso element.Type = elementType Then
          uValueObj = element
          Exit For
        End If
      Next
    Catch ex As Exception
    End Try
    Return uValueObj
  End Function

#End Region

#Region "Public Methods"

  Public Function GetCount() Implements _WeightedUValueCollection.GetCount
    Return InnerList.Count
  End Function

#End Region

#End Region

End Class
