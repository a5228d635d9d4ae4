''' <summary>
''' Maps an XML assessment document onto plain classes for XmlSerializer, with each public property
''' bound to one unqualified child element and nested classes mirroring the element nesting. A
''' building-parts list holds building parts. Each part carries a few scalar fields and an ordered
''' Items array whose runtime types are chosen by element name from five group classes. Each group
''' in turn wraps an Items array of its own child records. The report header, property and address,
''' ventilation, heating, energy and opening-type classes are further mappings in the same style
''' that the building-part tree does not reach.
''' </summary>
Public Class JPASAPBuildingParts

    ''' <summary>
    ''' Holds every building part, one element each.
    ''' </summary>
    <Xml.Serialization.XmlElement("SAP-Building-Part", GetType(JPASAPBuildingPart), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property SAPBuildingPart As JPASAPBuildingPart()

End Class

''' <summary>
''' One building part: scalar fields first, then Items, which collects the part's child groups in
''' document order.
''' </summary>
Public Class JPASAPBuildingPart

    ''' <summary>
    ''' Integer-typed elements deserialize to 0 when absent, so a missing number cannot be told
    ''' apart from an explicit 0; text that is not a valid integer makes deserialization fail.
    ''' </summary>
    <Xml.Serialization.XmlElement("Building-Part-Number", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property BuildingPartNumber As Integer
    <Xml.Serialization.XmlElement("Identifier", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Identifier As String
    ''' <summary>
    ''' This element name has no hyphen, unlike its neighbours; the string must match the document
    ''' exactly, since element matching is sensitive to case and spelling.
    ''' </summary>
    <Xml.Serialization.XmlElement("ConstructionYear", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ConstructionYear As Integer
    ''' <summary>
    ''' The XML element name differs from the property name: renaming the property is harmless, but
    ''' changing the attribute string changes which element is read and written.
    ''' </summary>
    <Xml.Serialization.XmlElement("Windows-Overshading", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Overshading As Integer

    ''' <summary>
    ''' Each attribute pairs an element name with a type. On reading, XmlSerializer creates the
    ''' listed type for each matching child and keeps mixed groups in document order. On writing, it
    ''' picks the element name from each item's runtime type, so an object of any other type in
    ''' Items makes serialization throw. Example: children SAP-Walls, SAP-Roofs, SAP-Walls yield
    ''' three items typed JPASAPWallsGroup, JPASAPRoofsGroup, JPASAPWallsGroup.
    ''' </summary>
    <Xml.Serialization.XmlElement("SAP-Floor-Dimensions", GetType(JPASAPFloorDimensionsGroup), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    <Xml.Serialization.XmlElement("SAP-Openings", GetType(JPASAPOpenings), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    <Xml.Serialization.XmlElement("SAP-Roofs", GetType(JPASAPRoofsGroup), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    <Xml.Serialization.XmlElement("SAP-Thermal-Bridges", GetType(JPASAPThermalBridges), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    <Xml.Serialization.XmlElement("SAP-Walls", GetType(JPASAPWallsGroup), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()

End Class

''' <summary>
''' Wrapper for the SAP-Walls element, holding one item per SAP-Wall child.
''' </summary>
Public Class JPASAPWallsGroup
    ''' <summary>
    ''' Declared as Object() although only JPASAPWall is listed, so code reading the walls must cast
    ''' each item.
    ''' </summary>
    <Xml.Serialization.XmlElement("SAP-Wall", GetType(JPASAPWall), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()

End Class

Public Class JPASAPWall
    <Xml.Serialization.XmlElement("Name", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Name As String
    <Xml.Serialization.XmlElement("Description", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Description As String
    <Xml.Serialization.XmlElement("Wall-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property WallType As Integer
    ''' <summary>
    ''' Areas, U-values and kappa values are Single, keeping about seven significant digits; the
    ''' text is parsed with XML number rules, which need a decimal point, not a comma.
    ''' </summary>
    <Xml.Serialization.XmlElement("Total-Wall-Area", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property TotalWallArea As Single
    <Xml.Serialization.XmlElement("U-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UValue As Single
    ''' <summary>
    ''' Parsed as an xsd:boolean, so true, false, 1 and 0 are accepted, and an absent element leaves
    ''' False.
    ''' </summary>
    <Xml.Serialization.XmlElement("Is-Curtain-Walling", GetType(Boolean), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IsCurtainWalling As Boolean
    <Xml.Serialization.XmlElement("Kappa-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property KappaValue As Single
End Class

''' <summary>
''' Header data for one report, including a nested property with its address.
''' </summary>
Public Class JPASAPReportHeader
    ''' <summary>
    ''' Read as a Guid: the element text must be a GUID string, or deserialization fails.
    ''' </summary>
    <Xml.Serialization.XmlElement("RRN", GetType(Guid), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RRN As Guid
    ''' <summary>
    ''' Dates stay raw strings, so no format is checked, and any comparison or date arithmetic needs
    ''' the caller to parse them first.
    ''' </summary>
    <Xml.Serialization.XmlElement("Inspection-Date", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property InspectionDate As String
    <Xml.Serialization.XmlElement("Report-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ReportType As Integer
    <Xml.Serialization.XmlElement("Completion-Date", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CompletionDate As String
    <Xml.Serialization.XmlElement("Registration-Date", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RegistrationDate As String
    <Xml.Serialization.XmlElement("Status", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Status As String
    <Xml.Serialization.XmlElement("Language-Code", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property LanguageCode As Integer
    <Xml.Serialization.XmlElement("Tenure", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Tenure As String
    <Xml.Serialization.XmlElement("Transaction-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property TransactionType As Integer
    <Xml.Serialization.XmlElement("Seller-Commission-Report", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property SellerCommissionReport As String
    <Xml.Serialization.XmlElement("Property-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PropertyType As Integer
    ''' <summary>
    ''' Named PropertyProp because Property is a Visual Basic keyword; the XML element is still
    ''' called Property.
    ''' </summary>
    <Xml.Serialization.XmlElement("Property", GetType(JPASAPProperty), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PropertyProp As JPASAPProperty
    <Xml.Serialization.XmlElement("Region-Code", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RegionCode As Integer
    <Xml.Serialization.XmlElement("Country-Code", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property CountryCode As String
End Class

Public Class JPASAPProperty
    <Xml.Serialization.XmlElement("Address", GetType(JPASAPAddress), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Address As JPASAPAddress
    ''' <summary>
    ''' Kept as text, so leading zeros and any non-numeric characters pass through unchanged.
    ''' </summary>
    <Xml.Serialization.XmlElement("UPRN", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UPRN As String
End Class

Public Class JPASAPAddress
    <Xml.Serialization.XmlElement("Address-Line-1", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property AddressLine1 As String
    <Xml.Serialization.XmlElement("Address-Line-2", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property AddressLine2 As String
    <Xml.Serialization.XmlElement("Address-Line-3", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property AddressLine3 As String
    <Xml.Serialization.XmlElement("Post-Town", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PostTown As String
    <Xml.Serialization.XmlElement("Postcode", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Postcode As String
End Class

Public Class JPASAPEnergyAssessment
    <Xml.Serialization.XmlElement("Assessment-Date", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property AssessmentDate As String
End Class

Public Class JPASAPEnergySource
    <Xml.Serialization.XmlElement("Electricity-Tariff", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ElectricityTariff As Integer
End Class

Public Class JPASAPVentilation
    <Xml.Serialization.XmlElement("Closed-Flues-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ClosedFluesCount As Integer
    <Xml.Serialization.XmlElement("Boilers-Flues-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property BoilersFluesCount As Integer
    <Xml.Serialization.XmlElement("Other-Flues-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property OtherFluesCount As Integer
    <Xml.Serialization.XmlElement("Open-Chimneys-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property OpenChimneysCount As Integer
    <Xml.Serialization.XmlElement("Blocked-Chimneys-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property BlockedChimneysCount As Integer
    <Xml.Serialization.XmlElement("Open-Flues-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property OpenFluesCount As Integer
    <Xml.Serialization.XmlElement("Extract-Fans-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ExtractFansCount As Integer
    <Xml.Serialization.XmlElement("PSV-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PSVCount As Integer
    <Xml.Serialization.XmlElement("Flueless-Gas-Fires-Count", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FluelessGasFiresCount As Integer
    <Xml.Serialization.XmlElement("Pressure-Test", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PressureTest As Integer
End Class

''' <summary>
''' A chain of single-valued wrappers: Heating holds Main-Heating-Details, which holds one
''' Main-Heating, so only one main heating entry per details element can be represented.
''' </summary>
Public Class JPASAPHeating
    <Xml.Serialization.XmlElement("Main-Heating-Details", GetType(JPAMainHeatingDetails), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property MainHeatingDetails As JPAMainHeatingDetails
End Class

Public Class JPAMainHeatingDetails
    <Xml.Serialization.XmlElement("Main-Heating", GetType(JPAMainHeating), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property MainHeating As JPAMainHeating
End Class

Public Class JPAMainHeating
    <Xml.Serialization.XmlElement("Main-Heating-Number", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property MainHeatingNumber As Integer
    <Xml.Serialization.XmlElement("Main-Heating-Category", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property MainHeatingCategory As Integer
    ''' <summary>
    ''' The fraction is a Single parsed with XML number rules, so 0.5 is read but 0,5 fails.
    ''' </summary>
    <Xml.Serialization.XmlElement("Main-Heating-Fraction", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property MainHeatingFraction As Single
End Class

Public Class JPASAPThermalBridge
    <Xml.Serialization.XmlElement("Thermal-Bridge-Type", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ThermalBridgeType As String
    <Xml.Serialization.XmlElement("Length", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Length As Single
    <Xml.Serialization.XmlElement("Psi-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PsiValue As Single
    <Xml.Serialization.XmlElement("Psi-Value-Source", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property PsiValueSource As Integer
End Class

Public Class JPASAPThermalBridges
    ''' <summary>
    ''' Backing store for ThermalBridgeCode; the public property is typed Object, but the setter's
    ''' conversion means this field holds an Integer.
    ''' </summary>
    Private ThermalBridgeCodeField As Integer

    ''' <summary>
    ''' The attribute declares Integer, so the serializer reads and writes the element as an integer
    ''' while the property exposes it as Object.
    ''' </summary>
    <Xml.Serialization.XmlElement("Thermal-Bridge-Code", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property ThermalBridgeCode As Object
        Get
            ' Returns the field boxed as an Integer, so callers get an Integer whatever type they
            ' assigned, and 0 when the element was absent.
            Return ThermalBridgeCodeField
        End Get
        Set(value As Object)
            ' CInt converts whatever is assigned: "3" becomes 3, Nothing becomes 0, and 2.5
            ' becomes 2 while 3.5 becomes 4, because halves round to even; non-numeric text throws
            ' InvalidCastException.
            ThermalBridgeCodeField = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' Bridge records sit beside the code in the same parent element, and each SAP-Thermal-Bridge
    ''' child becomes one JPASAPThermalBridge item.
    ''' </summary>
    <Xml.Serialization.XmlElement("SAP-Thermal-Bridge", GetType(JPASAPThermalBridge), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
End Class

''' <summary>
''' Wrapper for SAP-Roofs, following the wall-group pattern with JPASAPRoof items that readers must
''' cast.
''' </summary>
Public Class JPASAPRoofsGroup
    <Xml.Serialization.XmlElement("SAP-Roof", GetType(JPASAPRoof), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
End Class

Public Class JPASAPRoof
    <Xml.Serialization.XmlElement("Name", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Name As String
    <Xml.Serialization.XmlElement("Description", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Description As String
    <Xml.Serialization.XmlElement("Roof-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property RoofType As Integer
    <Xml.Serialization.XmlElement("Total-Roof-Area", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property TotalRoofArea As Single
    <Xml.Serialization.XmlElement("U-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UValue As Single
    <Xml.Serialization.XmlElement("Kappa-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property KappaValue As Single
End Class

''' <summary>
''' Wrapper for SAP-Floor-Dimensions, with one JPASAPFloorDimension item per SAP-Floor-Dimension
''' child.
''' </summary>
Public Class JPASAPFloorDimensionsGroup
    <Xml.Serialization.XmlElement("SAP-Floor-Dimension", GetType(JPASAPFloorDimension), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
End Class

Public Class JPASAPFloorDimension
    ''' <summary>
    ''' Storey is an Integer, so element text such as a fraction or a label fails to deserialize.
    ''' </summary>
    <Xml.Serialization.XmlElement("Storey", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Storey As Integer
    <Xml.Serialization.XmlElement("Description", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Description As String
    <Xml.Serialization.XmlElement("Floor-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FloorType As Integer
    <Xml.Serialization.XmlElement("Total-Floor-Area", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property TotalFloorArea As Single
    <Xml.Serialization.XmlElement("Storey-Height", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property StoreyHeight As Single
    <Xml.Serialization.XmlElement("Heat-Loss-Area", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property HeatLossArea As Single
    <Xml.Serialization.XmlElement("U-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UValue As Single
    <Xml.Serialization.XmlElement("Kappa-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property KappaValue As Single
End Class

''' <summary>
''' Wraps SAP-Opening-Type children; this group is not among the five types a building part's Items
''' accepts.
''' </summary>
Public Class JPASAPOpeningTypes
    <Xml.Serialization.XmlElement("SAP-Opening-Type", GetType(JPASAPOpeningType), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
End Class

Public Class JPASAPOpenings
    <Xml.Serialization.XmlElement("SAP-Opening", GetType(JPASAPOpening), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
End Class

''' <summary>
''' Has no XmlElement attributes, so XmlSerializer uses each property name as its element name
''' (Name, Type, Location and so on), unlike the hyphenated names elsewhere; renaming a property
''' here changes the XML.
''' </summary>
Public Class JPASAPOpening
    Public Property Name As String
    ''' <summary>
    ''' Type is text here, while JPASAPOpeningType.Type is an Integer, so the two cannot be compared
    ''' without a conversion.
    ''' </summary>
    Public Property Type As String
    Public Property Location As String
    Public Property Orientation As Integer
    Public Property Width As Single
    Public Property Height As Single
    ''' <summary>
    ''' Pitch is a String, so its content is carried as text and never parsed as a number.
    ''' </summary>
    Public Property Pitch As String
End Class

''' <summary>
''' One opening type's glazing and frame data, keyed by Name and read from hyphenated elements.
''' </summary>
Public Class JPASAPOpeningType
    <Xml.Serialization.XmlElement("Name", GetType(String), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Name As String
    <Xml.Serialization.XmlElement("Data-Source", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property DataSource As Integer
    <Xml.Serialization.XmlElement("Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Type As Integer
    <Xml.Serialization.XmlElement("Glazing-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property GlazingType As Integer
    <Xml.Serialization.XmlElement("Glazing-Gap", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property GlazingGap As Integer
    ''' <summary>
    ''' Parsed as an xsd:boolean; an absent element leaves False.
    ''' </summary>
    <Xml.Serialization.XmlElement("Is-Argon-Filled", GetType(Boolean), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property IsArgonFilled As Boolean
    <Xml.Serialization.XmlElement("Frame-Type", GetType(Integer), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FrameType As Integer
    ''' <summary>
    ''' Transmittance and frame factor are Single values parsed with XML number rules.
    ''' </summary>
    <Xml.Serialization.XmlElement("Solar-Transmittance", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property SolarTransmittance As Single
    <Xml.Serialization.XmlElement("Frame-Factor", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property FrameFactor As Single
    <Xml.Serialization.XmlElement("U-Value", GetType(Single), Form:=Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property UValue As Single
End Class
