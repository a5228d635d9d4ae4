Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices

''' <summary>
''' Represents a DesignSpace Zone Group Object
''' </summary>
Public Class ZoneGroup
    Implements TPDx.IXmlSerialise, _ZoneGroup

    ''' <summary>Group Name</summary>
    ''' <value>String</value>
    <ComVisible(True)> Public Property Name As String

    ''' <summary>Used to denote Multi/Single storey Zonegroup</summary>
    ''' <value>Integer</value>
    <ComVisible(True)> Public Property ZoneGroupType As Integer

    ''' <summary>Marks group for removal</summary>
    ''' <value>Boolean</value>
    <ComVisible(True)> Public Property bRemove As Boolean

    ''' <summary>Collection of Zones in group</summary>
    ''' <value>Collection(Of Zone)</value>
    <ComVisible(False)> Public Property Zones As Collection(Of Zone) = New Collection(Of Zone)

    ''' <summary>
    ''' Sets a ZoneGroup from a matching Xml Node
    ''' </summary>
    <ComVisible(True)> Public Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise, _ZoneGroup.Serialise
        ' The same call both reads and writes each value. The element names are the keys in the
        ' file, so renaming one stops existing files from loading that field.
        node.Serialise("Name", Name)
        node.Serialise("ZoneGroupType", ZoneGroupType)
        node.Serialise("bRemove", bRemove)

        ' Zones are written through SerialiseIndex against SourceSet.CurrentSavingSourceSet.Zones,
        ' so that set must be assigned before this runs, or its Zones property cannot be read.
        node.SerialiseIndex("Zone", SourceSet.CurrentSavingSourceSet.Zones, Zones)
    End Sub


    ''' <summary>
    ''' This is the COM dispatch interface for ZoneGroup. Late-bound COM callers can bind by DispId
    ''' 5, so changing the id or the signature breaks them.
    ''' </summary>
    <ComVisible(True)> Public Interface _ZoneGroup

        ''' <summary>
        ''' Sets a ZoneGroup from a matching Xml Node
        ''' </summary>
        <DispId(5)> Sub Serialise(node As TPDx.XmlWrapper)

    End Interface

End Class
