' This is the object model that XmlSerializer maps to and from a SAP-Report XML document. The root
' JPADesigner holds version strings, a report header, an energy assessment and a SAP10-Data
' section. SAP10-Data nests the property details, which in turn nest heating, energy source,
' building parts, opening types and ventilation. Every property takes its hyphenated element name
' and explicit type from its XmlElement attribute, with unqualified form.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Serialization

''' <summary>
''' XmlType names the type SAP-Report, and XmlRoot fixes the root's namespace as empty with
''' IsNullable False. DebuggerStepThrough makes the debugger step over these accessors.
''' </summary>
<Serializable(), XmlType("SAP-Report"), DebuggerStepThrough(), DesignerCategory("code"), XmlRoot([Namespace]:="", IsNullable:=False)>
Public Class JPADesigner
    ''' <summary>
    ''' Unqualified form writes the element without a namespace prefix. GetType pins the serialized
    ''' type rather than leaving it to be inferred.
    ''' </summary>
    <XmlElement("SAP-Version", GetType(String), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPVersion() As String

    <XmlElement("SAP-Data-Version", GetType(String), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPDataVersion() As String

    <XmlElement("Report-Header", GetType(JPASAPReportHeader), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property ReportHeader() As JPASAPReportHeader

    <XmlElement("Energy-Assessment", GetType(JPASAPEnergyAssessment), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property EnergyAssessment() As JPASAPEnergyAssessment

    ''' <summary>
    ''' Holds the SAP10-specific payload, whose detail sits under SAP-Property-Details.
    ''' </summary>
    <XmlElement("SAP10-Data", GetType(JPASAP10Data), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAP10Data() As JPASAP10Data
End Class


Public Class JPASAP10Data
    ''' <summary>
    ''' Data-Type is serialized as a bare integer code.
    ''' </summary>
    <XmlElement("Data-Type", GetType(Integer), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property DataType() As Integer

    <XmlElement("SAP-Property-Details", GetType(JPASAPPropertyDetails), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPPropertyDetails() As JPASAPPropertyDetails

End Class

Public Class JPASAPPropertyDetails
    <XmlElement("Property-Type", GetType(Integer), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property PropertyType() As Integer

    ''' <summary>
    ''' A Single is written as text in invariant format, so a value of 45.5 appears as 45.5 whatever
    ''' the machine's culture.
    ''' </summary>
    <XmlElement("Living-Area", GetType(Single), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property LivingArea() As Single

    ''' <summary>
    ''' Orientation and Windows-Overshading are stored as integer codes, with no conversion applied
    ''' here.
    ''' </summary>
    <XmlElement("Orientation", GetType(Integer), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property Orientation() As Integer

    <XmlElement("Windows-Overshading", GetType(Integer), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property WindowsOvershading() As Integer

    <XmlElement("SAP-Heating", GetType(JPASAPHeating), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPHeating() As JPASAPHeating

    <XmlElement("SAP-Energy-Source", GetType(JPASAPEnergySource), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPEnergySource() As JPASAPEnergySource

    ''' <summary>
    ''' The building parts, opening types and ventilation sections each serialize as one nested
    ''' element.
    ''' </summary>
    <XmlElement("SAP-Building-Parts", GetType(JPASAPBuildingParts), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPBuildingParts() As JPASAPBuildingParts

    <XmlElement("SAP-Opening-Types", GetType(JPASAPOpeningTypes), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPOpeningTypes() As JPASAPOpeningTypes

    <XmlElement("SAP-Ventilation", GetType(JPASAPVentilation), Form:=Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPVentilation() As JPASAPVentilation
End Class
