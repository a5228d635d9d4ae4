' Defers one step that resolves an entry of list by its stored index. DoIt returns False when
' index is past the end of list; otherwise it passes the entry to the action g, or appends it to
' val. list, index and g or val must be assigned before DoIt runs.
Imports System.Collections.ObjectModel

<System.Runtime.InteropServices.ComVisible(False)>
Public MustInherit Class XmlWrapperDelayLoadBase
    Public MustOverride Function DoIt() As Boolean
End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class XmlWrapperDelayLoad(Of T)
    Inherits XmlWrapperDelayLoadBase
    Public list As Collection(Of T)
    Public index As Integer
    Public g As Action(Of T)
    Public Overrides Function DoIt() As Boolean
        ' An index at or beyond Count reports failure without calling g, so the caller can tell an
        ' unresolved position from a resolved one.
        If index >= list.Count Then Return False
        g(list(index))
        Return True
    End Function
End Class

<System.Runtime.InteropServices.ComVisible(False)>
Public Class XmlWrapperDelayLoadList(Of T)
    Inherits XmlWrapperDelayLoadBase
    Public list As Collection(Of T)
    Public val As Collection(Of T)
    Public index As Integer
    Public Overrides Function DoIt() As Boolean
        ' val must already exist, since the entry is added to it rather than to a new collection.
        If index >= list.Count Then Return False
        val.Add(list(index))
        Return True
    End Function
End Class
