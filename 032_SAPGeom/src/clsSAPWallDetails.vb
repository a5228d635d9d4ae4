' Plain data classes for a property record, its survey settings, the survey's building parts and
' single surface records, shaped for XML serialization with System.Xml.Serialization. The classes
' hold values only. The single piece of logic is the LastModif accessor on DesignSAPProperty,
' which converts between text and a stored Date. The XmlElement attributes control how object
' arrays become elements. For DesignSAPSurvey.BuildingParts and DesignSAPBuildingPart.Items, each
' element name is tied to one concrete group type, so the type of each array item picks its tag,
' and each tag picks the type to create when reading.
Imports System.Xml.Serialization

Public Class DesignSAPProperty
    ''' <summary>
    ''' Backing store for LastModif. It holds a Date, so any text assigned through LastModif must be
    ''' parseable as a date.
    ''' </summary>
    Private LastModifField As Date

    Public Property UserReference As String
    Public Property TypeReference As String
    Public Property HouseName As String
    Public Property HouseNumber As String
    Public Property Street As String
    Public Property Locality As String
    Public Property Town As String
    Public Property County As String
    Public Property Postcode As String
    Public Property Multiplier As Integer
    Public Property Created As Date
    Public Property PropertyID As Integer
    Public Property BlockID As String
    Public Property Region As Integer
    Public Property RegsRegion As Integer
    Public Property ClientID As String
    ''' <summary>
    ''' Exposes a Date as a String. The getter formats with CStr and the setter parses with CDate,
    ''' both using the current culture, so text written under one culture may not read back the same
    ''' under another. Text that CDate cannot read makes the setter throw InvalidCastException.
    ''' DesignSAPSurvey.LastModif, by contrast, is a plain Date.
    ''' </summary>
    Public Property LastModif As String
        Get
            Return CStr(LastModifField)
        End Get
        Set(value As String)
            LastModifField = CDate(value)
        End Set
    End Property
    Public Property Guid As String
    Public Property EpcLanguage As String
    Public Property CfSHVersion As String '(tinyint)
    Public Property ProjectID As Integer
    Public Property Uprn As String
    Public Property AddressLine1 As String
    Public Property AddressLine2 As String
    Public Property AddressLine3 As String
    Public Property ContainsLodgedSurvey As Boolean
    Public Property SiteID As String
    Public Property SurveyCount As Integer
End Class

''' <summary>
''' Code/text pair used as the type of DesignSAPSurvey.Tenure. DesignSAPTransactionType below has
''' the same shape for DesignSAPSurvey.TransactionType.
''' </summary>
Public Class DesignSAPTenure
    Public Property Code As String
    Public Property Text As String
End Class
Public Class DesignSAPTransactionType
    Public Property Code As String
    Public Property Text As String
End Class

''' <summary>
''' Survey-level settings: status, identity, dwelling description, ventilation and lighting counts,
''' air-test values and thermal settings. Each property is an independent value with no checks
''' between related fields.
''' </summary>
Public Class DesignSAPSurvey

    Public Property Status As String
    Public Property SurveyID As Integer
    Public Property SurveyorID As Integer
    Public Property Guid As String
    Public Property LastModif As Date
    Public Property IsPrimary As Boolean
    Public Property Surveyor As String
    Public Property UserReference As Integer
    Public Property DwellingOrientation As String
    Public Property CalculationType As String
    Public Property Tenure As DesignSAPTenure
    Public Property TransactionType As DesignSAPTransactionType
    Public Property SimpleComplianceScotland As Boolean
    Public Property Created As Date
    Public Property AmendmentDate As Date
    Public Property ReportIssueDate As String
    Public Property EpcLodgementDate As String
    Public Property LastMassUpdateChange As String
    Public Property Notes As String
    Public Property PropertyType1 As String
    Public Property PropertyType2 As String
    Public Property PositionOfFlat As String
    Public Property FlatWhichFloor As Integer
    Public Property FlatFloorsAbove As Integer
    Public Property NumberOfStoreys As Integer
    Public Property DateBuilt As Integer
    Public Property ShelteredSides As Integer
    Public Property SunlightShade As String
    Public Property LivingArea As Integer
    Public Property ThermalMass As String
    Public Property ThermalMassSimple As String
    Public Property ThermalMassValue As Integer
    Public Property ThermalBridgesCalculation As String
    Public Property ThermalBridgesYvalue As Single
    Public Property ThermalBridgesDescription As String
    Public Property CalculateOverheating As Boolean
    Public Property WindowsInHotWeather As String
    Public Property CrossVentilation As Boolean
    Public Property NightVentilation As Boolean
    Public Property AirChangeRate As Integer
    Public Property ChimneysMHS As Integer
    Public Property ChimneysSHS As Integer
    Public Property ChimneysOther As Integer
    Public Property OpenFluesMHS As Integer
    Public Property OpenFluesSHS As Integer
    Public Property OpenFluesOther As Integer
    Public Property IntermittentFans As Integer
    Public Property PassiveVents As Integer
    Public Property FluelessGasFires As Integer
    Public Property LightFittings As Integer
    Public Property LELFittings As Integer
    Public Property ExternalLightsFitted As Boolean
    Public Property ExternalLELsFitted As Boolean
    Public Property ElectricityTariff As String
    Public Property SolarPanelPresent As Boolean
    Public Property PressureTest As Boolean
    Public Property DesignedQ50 As Integer
    Public Property AsBuiltQ50 As Integer
    Public Property PropertyTested As Boolean
    Public Property SmokeControlArea As String
    Public Property ThermallySeparated As String
    Public Property DraughtProofing As Integer
    Public Property DraughtLobby As Boolean
    Public Property TerrainType As String
    Public Property Floor1AreaCalculated As Boolean
    Public Property PhotovoltaicUnitApportionedEnergy As Integer
    Public Property PhotovoltaicUnitType As String
    ''' <summary>
    ''' Because XmlElement sits on an array without an XmlArray wrapper, each item is written
    ''' directly under the survey element as a BuildingParts element, with no enclosing list
    ''' element. On reading, every BuildingParts element becomes a DesignSAPBuildingPartsGroup. An
    ''' item of any other runtime type makes the serializer throw when writing.
    ''' </summary>
    <XmlElement("BuildingParts", GetType(DesignSAPBuildingPartsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property BuildingParts As Object()

End Class

Public Class DesignSAPBuildingPart
    ''' <summary>
    ''' The nine XmlElement attributes map element names to types. When writing, the serializer
    ''' picks each item's tag from its runtime type. When reading, it picks the type from the tag.
    ''' Items stay in document order, so walls, roofs, ceilings and floors can be interleaved in one
    ''' array. A type not listed here cannot be serialized.
    ''' </summary>
    <XmlElement("ExternalWalls", GetType(DesignSAPExternalWallsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("PartyWalls", GetType(DesignSAPPartyWallsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("InternalWalls", GetType(DesignSAPInternalWallsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("ExternalRoofs", GetType(DesignSAPExternalRoofsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("PartyRoofs", GetType(DesignSAPPartyRoofsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("InternalCeilings", GetType(DesignSAPInternalCeilingsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("HeatlossFloors", GetType(DesignSAPHeatlossFloorsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("PartyFloors", GetType(DesignSAPPartyFloorsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    <XmlElement("InternalFloors", GetType(DesignSAPInternalFloorsGroup), Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
    Public Property Items() As Object()
End Class

''' <summary>
''' One surface record. Area, OpeningsArea and NettArea are stored independently, and nothing here
''' derives NettArea from the other two, so code that changes one must keep the others consistent.
''' </summary>
Public Class DesignSAPWallRec
    Public Property Description As String

    Public Property Type As Integer

    Public Property Construction As String

    ''' <summary>
    ''' Uvalue and UValueCalculated are separate fields. Choosing which one applies is left to the
    ''' code that reads the record.
    ''' </summary>
    Public Property Uvalue As Single

    Public Property UValueCalculationID As Integer

    Public Property UValueCalculated As Single

    Public Property KappaCalculated As Single

    Public Property ShelterFactor As Integer

    Public Property ShelterCode As String

    ''' <summary>
    ''' Kappa is an Integer while KappaCalculated is a Single, so any fractional part is lost when a
    ''' calculated value is stored here.
    ''' </summary>
    Public Property Kappa As Integer

    Public Property AreaCalculationType As String

    Public Property Area As Single

    Public Property OpeningsArea As Single

    Public Property NettArea As Single

End Class
