Imports System.Runtime.InteropServices
Imports System.Collections.Generic

''' <summary>
''' Summary of ZGCollection.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class ZGCollection
  Inherits CollectionBase
  Implements ZGCollection._ZGCollection

  ''' <summary>
  ''' Each DispId fixes a member's late-bound COM identity. Changing a number breaks callers that
  ''' already use it.
  ''' </summary>
  <ComVisible(True)> _
  Public Interface _ZGCollection

#Region "Access Methods"

    <DispId(2)> Sub Add(ByVal item As ZoneGroup)

    <DispId(3)> Sub AddRange(ByVal items() As ZoneGroup)

    <DispId(4)> Sub Remove(ByVal item As ZoneGroup)

    <DispId(5)> Function IndexOf(ByVal item As ZoneGroup) As Integer

    <DispId(6)> Sub Insert(ByVal index As Integer, ByVal item As ZoneGroup)

    <DispId(7)> Function FindByName(ByVal Name As String) As ZoneGroup

    <DispId(8)> Function ToArray() As ZoneGroup()

    ''' <summary>
    ''' Declared without a return type, so it returns Object and COM callers get the count as a
    ''' Variant.
    ''' </summary>
    <DispId(9)> Function GetCount()

#End Region

  End Interface


#Region "Implementation"

#Region "Constructors"

  ''' <summary>
  ''' Creates a new ZoneGroup Collection
  ''' </summary>
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Creates a new ZoneGroup Collection with
    ''' the supplied array of items.
    ''' </summary>
    Sub New(ByVal arr() As ZoneGroup)
        MyBase.New()
        ' A Nothing array makes ArrayList.AddRange throw ArgumentNullException.
        Call AddRange(arr)
    End Sub

    ''' <summary>
    ''' Creates a new ZoneGroup Collection with
    ''' the contents of the supplied Collection.
    ''' </summary>
    Sub New(ByVal rhs As ZGCollection)
        MyBase.New()
        ' A Nothing source leaves the collection empty. Groups are shared by reference, so a
        ' change to one shows in both collections.
        If (Not rhs Is Nothing) Then
            For Each zgp As ZoneGroup In rhs.InnerList
                Add(zgp)
            Next
        End If
    End Sub

#End Region

#Region "Access Methods"

  ''' <summary>
  ''' Returns the item at the specified index.
  ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As ZoneGroup
        Get
            ' An index equal to Count gives Nothing. Other out-of-range indexes, negative ones
            ' included, throw ArgumentOutOfRangeException.
            If index = InnerList.Count Then
                Return Nothing
            Else
                Return CType(InnerList(index), ZoneGroup)
            End If
        End Get
    End Property

  ''' <summary>
  ''' Adds the ZoneGroup item to the collection.
  ''' </summary>
    Public Overloads Sub Add(ByVal item As ZoneGroup) Implements _ZGCollection.Add
        ' The CollectionBase validation and insert hooks are bypassed because InnerList is used
        ' directly. Nothing and repeated groups are stored as given.
        Call Me.InnerList.Add(item)
    End Sub

    ''' <summary>
    ''' Adds an array of ZoneGroup Items to the collection.
    ''' </summary>
    Public Overloads Sub AddRange(ByVal items() As ZoneGroup) Implements _ZGCollection.AddRange
        Call Me.InnerList.AddRange(items)
  End Sub

  ''' <summary>
  ''' Removes the specified item from the collection
  ''' </summary>
    Public Overloads Sub Remove(ByVal item As ZoneGroup) Implements _ZGCollection.Remove
        InnerList.Remove(item)
    End Sub

    ''' <summary>
    ''' Returns the index of the supplied item.  Returns
    ''' minus one if the item is not in the list.
    ''' </summary>
    Public Overloads Function IndexOf(ByVal item As ZoneGroup) As Integer Implements _ZGCollection.IndexOf
        Return Me.InnerList.IndexOf(item)
    End Function

    ''' <summary>
    ''' Inserts the ZoneGroup item at the specified location
    '''   within the collection
    ''' </summary>
    Public Overloads Sub Insert(ByVal index As Integer, _
                       ByVal item As ZoneGroup) Implements _ZGCollection.Insert
        ' Valid indexes run from 0 to Count. An index of Count appends, and anything else throws
        ' ArgumentOutOfRangeException.
        Me.InnerList.Insert(index, item)
  End Sub
#End Region

#Region "Special Access Methods"

  ''' <summary>
  ''' Returns the requested ZoneGroup Item based on the supplied Name.
  ''' </summary>
  ''' <param name="Name">The name of the requested ZoneGroup Item</param>
  ''' <returns>The ZoneGroup which matches the supplied Name</returns>
    Public Function FindByName(ByVal Name As String) As ZoneGroup Implements _ZGCollection.FindByName
        Dim zg As ZoneGroup = Nothing
        ' When several groups share a name, only the first is returned. Nothing entries are
        ' skipped. Any other exception in the loop is dropped and Nothing comes back.
        Try
            For Each group As ZoneGroup In Me.InnerList
                If group IsNot Nothing AndAlso group.Name = Name Then
                    zg = group
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return zg
    End Function

#End Region

#Region "Array Methods"

  ''' <summary>
  ''' Returns an Array containing references to all of the ZoneGroup Item
  ''' added to the collection.
  ''' </summary>
  ''' <returns>An Array of ZoneGroup pointers</returns>
    Public Overloads Function ToArray() As ZoneGroup() Implements _ZGCollection.ToArray
        ' This is a new array holding the same ZoneGroup references.
        Return DirectCast(Me.InnerList.ToArray(GetType(ZoneGroup)), ZoneGroup())
    End Function

#End Region

  Public Function GetCount() Implements _ZGCollection.GetCount
    Return InnerList.Count
  End Function

#End Region

End Class
