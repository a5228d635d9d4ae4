' Maps the Design SAP XML onto classes that XmlSerializer reads and writes. The root holds
' Product, Version and its Properties groups, a property record holds Property and Surveys
' elements, and each other group wraps one record kind. No class here has logic, so the names in
' the attributes fix the file's format.
Imports System.Xml.Serialization

' The Design SAP file's document and its groups: each group holds its records in Items, one
' element per record, named after the record kind.

<XmlRoot("DesignSAP", [Namespace]:="", IsNullable:=False)>
Public Class DesignSAP
    ''' <summary>
    ''' Having no XML attribute of their own, Product and Version are written as child elements of
    ''' the same name.
    ''' </summary>
    Public Property Product As String
    Public Property Version As String
    ''' <summary>
    ''' Each Properties element becomes one DesignSAPPropertiesGroup in Items, kept in document
    ''' order.
    ''' </summary>
    <XmlElement("Properties", GetType(DesignSAPPropertiesGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPPropertiesGroup
    ''' <summary>
    ''' Unqualified form means child elements carry no namespace prefix, matching the root's empty
    ''' namespace.
    ''' </summary>
    <XmlElement("PropertyRec", GetType(DesignSAPPropertyRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPPropertyRec
    ''' <summary>
    ''' With two XmlElement attributes, Items can mix Property and Surveys entries: the element name
    ''' picks the type on reading, and the object's type picks the name on writing.
    ''' </summary>
    <XmlElement("Property", GetType(DesignSAPProperty), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("Surveys", GetType(DesignSAPSurveysGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPSurveysGroup
    <XmlElement("Survey", GetType(DesignSAPSurvey), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPBuildingPartsGroup
    <XmlElement("BuildingPart", GetType(DesignSAPBuildingPart), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPExternalWallsGroup
    ''' <summary>
    ''' External, party and internal wall groups all hold the same WallRec type, so only the
    ''' enclosing group tells which kind of wall a record is.
    ''' </summary>
    <XmlElement("WallRec", GetType(DesignSAPWallRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPPartyWallsGroup
    <XmlElement("WallRec", GetType(DesignSAPWallRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPInternalWallsGroup
    <XmlElement("WallRec", GetType(DesignSAPWallRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPExternalRoofsGroup
    ''' <summary>
    ''' Roof groups share RoofRec in the same way.
    ''' </summary>
    <XmlElement("RoofRec", GetType(DesignSAPRoofRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPPartyRoofsGroup
    <XmlElement("RoofRec", GetType(DesignSAPRoofRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPInternalCeilingsGroup
    <XmlElement("RoofRec", GetType(DesignSAPRoofRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPHeatlossFloorsGroup
    ''' <summary>
    ''' Floor groups share FloorRec in the same way.
    ''' </summary>
    <XmlElement("FloorRec", GetType(DesignSAPFloorRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPPartyFloorsGroup
    <XmlElement("FloorRec", GetType(DesignSAPFloorRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class

Public Class DesignSAPInternalFloorsGroup
    <XmlElement("FloorRec", GetType(DesignSAPFloorRec), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items As Object()
End Class
