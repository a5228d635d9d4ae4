' COM-visible record of a building element's name, GUID, U-value, area, removal flag and type,
' which Serialise writes as six named values into a TPDx2021 XmlWrapper node.
Imports System.Xml.Serialization

<ComClass()>
Public Class BuildingElement
	Implements TPDx2021.IXmlSerialise
    Property Name As String
    Property GUID As String
    Property UValue As Double
    Property Area As Double
    Property bRemove As Boolean
    Property BEType As BuildingElementType = BuildingElementType.Unassigned

    Public ReadOnly Property BETypeString As String
        Get
            ' Derived from BEType on each read and not serialised.
            Return BETypeToString(BEType)
        End Get
    End Property


    Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("Name", Name)
        node.Serialise("GUID", GUID)
        node.Serialise("UValue", UValue)
        node.Serialise("Area", Area)
        node.Serialise("bRemove", bRemove)
        node.SerialiseEnum(Of BuildingElementType)("BEType", BEType)
    End Sub
End Class
