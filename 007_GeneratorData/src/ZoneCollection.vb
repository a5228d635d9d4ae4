Imports System.Runtime.InteropServices
Imports System.Collections.Generic

''' <summary>
''' Summary of ZoneCollection.
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class ZoneCollection
  Inherits CollectionBase
  Implements ZoneCollection._ZoneCollection

  ''' <summary>
  ''' Each DispId fixes a member's late-bound COM identity. Existing callers depend on these
  ''' numbers staying unchanged.
  ''' </summary>
  <ComVisible(True)> _
  Public Interface _ZoneCollection

#Region "Access Methods"

    <DispId(2)> Sub Add(ByVal item As Zone)

    <DispId(3)> Sub AddRange(ByVal items() As Zone)

    <DispId(4)> Sub Remove(ByVal item As Zone)

    <DispId(5)> Function IndexOf(ByVal item As Zone) As Integer

    <DispId(6)> Sub Insert(ByVal index As Integer, ByVal item As Zone)

    <DispId(7)> Function FindByID(ByVal GUID As String) As Zone

    <DispId(8)> Function ToArray() As Zone()

    ''' <summary>
    ''' With no declared return type this returns Object, so COM sees the count as a Variant.
    ''' </summary>
    <DispId(9)> Function GetCount()

#End Region

  End Interface


#Region "Implementation"

#Region "Constructors"

  ''' <summary>
  ''' Creates a new Zone Collection
  ''' </summary>
  Sub New()
    MyBase.new()
  End Sub

  ''' <summary>
  ''' Creates a new Zone Collection with
  ''' the supplied array of items.
  ''' </summary>
  Sub New(ByVal arr() As Zone)
    MyBase.new()
    ' ArrayList.AddRange rejects a Nothing array with ArgumentNullException.
    Call AddRange(arr)
  End Sub

  ''' <summary>
  ''' Creates a new Zone Collection with
  ''' the contents of the supplied Collection.
  ''' </summary>
  Sub New(ByVal rhs As ZoneCollection)
    MyBase.new()
    ' Passing Nothing yields an empty collection. Zones are copied by reference only.
    If (Not rhs Is Nothing) Then
      For Each zn As Zone In rhs.InnerList
        Add(zn)
      Next
    End If
  End Sub

#End Region

#Region "Access Methods"

  ''' <summary>
  ''' Returns the item at the specified index.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal index As Integer) As Zone
    Get
      ' Asking for index Count returns Nothing. Every other index outside 0 to Count-1 throws
      ' ArgumentOutOfRangeException.
      If index = InnerList.Count Then
        Return Nothing
      Else
        Return CType(InnerList(index), Zone)
      End If
    End Get
  End Property

  ''' <summary>
  ''' Adds the Zone item to the collection.
  ''' </summary>
  Public Overloads Sub Add(ByVal item As Zone) Implements _ZoneCollection.Add
    ' The CollectionBase OnValidate and OnInsert hooks do not run because InnerList is written
    ' directly. Duplicates and Nothing are kept.
    Call Me.InnerList.Add(item)
  End Sub

  ''' <summary>
  ''' Adds an array of Zone Items to the collection.
  ''' </summary>
  Public Overloads Sub AddRange(ByVal items() As Zone) Implements _ZoneCollection.AddRange
    Call Me.InnerList.AddRange(items)
  End Sub

  ''' <summary>
  ''' Removes the specified item from the collection
  ''' </summary>
  Public Overloads Sub Remove(ByVal item As Zone) Implements _ZoneCollection.Remove
    InnerList.Remove(item)
  End Sub

  ''' <summary>
  ''' Returns the index of the supplied item.  Returns
  ''' minus one if the item is not in the list.
  ''' </summary>
  Public Overloads Function IndexOf(ByVal item As Zone) As Integer Implements _ZoneCollection.IndexOf
    Return Me.InnerList.IndexOf(item)
  End Function

  ''' <summary>
  ''' Inserts the Zone item at the specified location
  '''   within the collection
  ''' </summary>
  Public Overloads Sub Insert(ByVal index As Integer, _
                     ByVal item As Zone) Implements _ZoneCollection.Insert
    ' The index must lie between 0 and Count inclusive, or ArgumentOutOfRangeException is
    ' thrown.
    Me.InnerList.Insert(index, item)
  End Sub
#End Region

#Region "Special Access Methods"

  ''' <summary>
  ''' Returns the requested Item based on the supplied GUID.
  ''' </summary>
  ''' <param name="GUID">The GUID of the requested Item</param>
  ''' <returns>The Zone based on the supplied GUID</returns>
  Public Function FindByID(ByVal GUID As String) As Zone Implements _ZoneCollection.FindByID
    Dim zn As Zone = Nothing
    ' Returns the first Zone with a matching GUID. Nothing entries are skipped. If the scan
    ' throws, the exception is discarded and Nothing is returned.
    Try
      For Each element As Zone In Me.InnerList
        If element IsNot Nothing AndAlso element.GUID = GUID Then
          zn = element
          Exit For
        End If
      Next
    Catch ex As Exception
    End Try
    Return zn
  End Function

#End Region

#Region "Array Methods"

  ''' <summary>
  ''' Returns an Array containing references to all of the Item
  ''' added to the collection.
  ''' </summary>
  ''' <returns>An Array of Zone pointers</returns>
  Public Overloads Function ToArray() As Zone() Implements _ZoneCollection.ToArray
    ' The returned array is new, but its Zone references are shared.
    Return DirectCast(Me.InnerList.ToArray(GetType(Zone)), Zone())
  End Function

#End Region

  Public Function GetCount() Implements _ZoneCollection.GetCount
    Return InnerList.Count
  End Function

#End Region

End Class
