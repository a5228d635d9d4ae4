Imports System.Runtime.InteropServices
Imports System.Collections.Generic

''' <summary>
''' Summary of BECollection.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class BECollection
  Inherits CollectionBase
  Implements BECollection._BECollection

  ''' <summary>
  ''' Each DispId fixes a member's late-bound COM identity. Renumbering or reusing one breaks
  ''' callers already built against these numbers.
  ''' </summary>
  <ComVisible(True)> _
  Public Interface _BECollection

#Region "Access Methods"

    <DispId(2)> Sub Add(ByVal item As BuildingElement)

    <DispId(3)> Sub AddRange(ByVal items() As BuildingElement)

    <DispId(4)> Sub Remove(ByVal item As BuildingElement)

    <DispId(5)> Function IndexOf(ByVal item As BuildingElement) As Integer

    <DispId(6)> Sub Insert(ByVal index As Integer, ByVal item As BuildingElement)

    <DispId(7)> Function FindByID(ByVal GUID As String) As BuildingElement

    <DispId(8)> Function ToArray() As BuildingElement()

    ''' <summary>
    ''' Declared without a return type, so it returns Object and COM callers receive the count
    ''' inside a Variant.
    ''' </summary>
    <DispId(9)> Function GetCount()

#End Region

  End Interface

#Region "Implementation"

#Region "Constructors"

  ''' <summary>
  ''' Creates a new BuildingElement Collection
  ''' </summary>
  Sub New()
    MyBase.new()
  End Sub

  ''' <summary>
  ''' Creates a new BuildingElement Collection with
  ''' the supplied array of items.
  ''' </summary>
  Sub New(ByVal arr() As BuildingElement)
    MyBase.new()
    ' ArrayList.AddRange throws ArgumentNullException when arr is Nothing, so this constructor
    ' does too.
    Call AddRange(arr)
  End Sub

  ''' <summary>
  ''' Creates a new BuildingElement Collection with
  ''' the contents of the supplied Collection.
  ''' </summary>
  Sub New(ByVal rhs As BECollection)
    MyBase.new()
    ' A Nothing source gives an empty collection. The items are shared references, not copies.
    If (Not rhs Is Nothing) Then
      For Each be As BuildingElement In rhs.InnerList
        Add(be)
      Next
    End If
  End Sub

#End Region

#Region "Access Methods"

  ''' <summary>
  ''' Returns the item at the specified index.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal index As Integer) As BuildingElement
    Get
      ' An index equal to Count returns Nothing. Any other index outside 0 to Count-1, including a
      ' negative one, throws ArgumentOutOfRangeException.
      If index = InnerList.Count Then
        Return Nothing
      Else
        Return CType(InnerList(index), BuildingElement)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Adds the BuildingElement item to the collection.
  ''' </summary>
  Public Overloads Sub Add(ByVal item As BuildingElement) Implements _BECollection.Add
    ' This writes InnerList directly, so the CollectionBase OnValidate and OnInsert hooks never
    ' run. Nothing and duplicates are both accepted.
    Call Me.InnerList.Add(item)
  End Sub

  ''' <summary>
  ''' Adds an array of BuildingElement Items to the collection.
  ''' </summary>
  Public Overloads Sub AddRange(ByVal items() As BuildingElement) Implements _BECollection.AddRange
    Call Me.InnerList.AddRange(items)
  End Sub

  ''' <summary>
  ''' Removes the specified item from the collection
  ''' </summary>
  Public Overloads Sub Remove(ByVal item As BuildingElement) Implements _BECollection.Remove
    InnerList.Remove(item)
  End Sub

  ''' <summary>
  ''' Returns the index of the supplied item.  Returns
  ''' minus one if the item is not in the list.
  ''' </summary>
  Public Overloads Function IndexOf(ByVal item As BuildingElement) As Integer Implements _BECollection.IndexOf
    Return Me.InnerList.IndexOf(item)
  End Function

  ''' <summary>
  ''' Inserts the BuildingElement item at the specified location
  '''   within the collection
  ''' </summary>
  Public Overloads Sub Insert(ByVal index As Integer, _
                     ByVal item As BuildingElement) Implements _BECollection.Insert
    Me.InnerList.Insert(index, item)
  End Sub
#End Region

#Region "Special Access Methods"

  ''' <summary>
  ''' Returns the requested Item based on the supplied GUID.
  ''' </summary>
  ''' <param name="GUID">The GUID of the requested Item</param>
  ''' <returns>The BuildingElement based on the supplied GUID</returns>
  Public Function FindByID(ByVal GUID As String) As BuildingElement Implements _BECollection.FindByID
    Dim be As BuildingElement = Nothing
    ' Returns the first element whose GUID matches, or Nothing. Nothing entries are skipped. Any
    ' other exception during the scan is discarded and Nothing is returned.
    Try
      For Each element As BuildingElement In Me.InnerList
        If element IsNot Nothing AndAlso element.GUID = GUID Then
          be = element
          Exit For
        End If
      Next
    Catch ex As Exception
    End Try
    Return be
  End Function

#End Region

#Region "Array Methods"

  ''' <summary>
  ''' Returns an Array containing references to all of the Item
  ''' added to the collection.
  ''' </summary>
  ''' <returns>An Array of BuildingElement pointers</returns>
  Public Overloads Function ToArray() As BuildingElement() Implements _BECollection.ToArray
    ' The array is new, but it holds the same element references as the collection.
    Return DirectCast(Me.InnerList.ToArray(GetType(BuildingElement)), BuildingElement())
  End Function

#End Region

  Public Function GetCount() Implements _BECollection.GetCount
    Return InnerList.Count
  End Function

#End Region

End Class
