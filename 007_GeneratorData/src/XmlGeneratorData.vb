' Defines XML-mapped data objects for building elements, zones and zone groups, plus two in-memory
' holders for U-value figures and error details. Each class is a set of properties over private
' backing fields, with no validation or computation, and values pass through setters or XML
' deserialization unchanged. Several members live only in memory for the life of the object
' because they are excluded from XML: the bRemove flag on the first three classes, the ZoneGroup
' zone collection, and every member of the two holder classes. Zone and ZoneGroup both hold a
' VentFunctionParams by reference rather than by copy.
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <summary>
''' Each of the three XML-mapped classes carries the same attribute set, which places its elements
''' in the schema namespace given by XmlType so they match VentFunctionParams.
''' </summary>
<Serializable()>
<ComClass()>
<GeneratedCode("xsd", "2.0.50727.42")>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.cydafen.net/GeneratorData.xsd")>
Public Class BuildingElement

    ''' <summary>
    ''' The attribute on this private field has no effect by itself, since the serializer reads
    ''' public members. The XmlIgnore on the bRemove property is what keeps the flag out of the XML,
    ''' so a value read back from XML is always False.
    ''' </summary>
    <XmlIgnoreAttribute()> Private bRemoveField As Boolean

    Private nameField As String

    Private gUIDField As String

    ''' <summary>
    ''' Enum fields start at the enum's zero value. An element created in code without setting Type
    ''' therefore gets that member rather than an unset marker.
    ''' </summary>
    Private typeField As BuildingElementType

    ''' <summary>
    ''' Area and UValue default to 0 and are stored in single precision with no sign or range check.
    ''' </summary>
    Private areaField As Single

    Private uValueField As Single
    <XmlIgnoreAttribute()> Public Overloads Property bRemove() As Boolean
        Get
            Return Me.bRemoveField
        End Get
        Set(ByVal value As Boolean)
            Me.bRemoveField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            Return Me.gUIDField
        End Get
        Set(ByVal value As String)
            Me.gUIDField = value
        End Set
    End Property

    Public Property Type() As BuildingElementType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As BuildingElementType)
            Me.typeField = value
        End Set
    End Property

    Public Property Area() As Single
        Get
            Return Me.areaField
        End Get
        Set(ByVal value As Single)
            Me.areaField = value
        End Set
    End Property

    Public Property UValue() As Single
        Get
            Return Me.uValueField
        End Get
        Set(ByVal value As Single)
            Me.uValueField = value
        End Set
    End Property

End Class


''' <summary>
''' Zone repeats BuildingElement's Name, GUID, Type and bRemove and adds lighting, daylight and
''' fresh-air settings. Several of these start at non-zero defaults, so a zone built in code, or
''' read from XML that lacks those elements, carries those values.
''' </summary>
<Serializable()>
<ComClass()>
<GeneratedCode("xsd", "2.0.50727.42")>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.cydafen.net/GeneratorData.xsd")>
Public Class Zone

    <XmlIgnoreAttribute()> Private bRemoveField As Boolean

    Private nameField As String

    Private gUIDField As String

    Private typeField As ZoneType

    Private aPDField As ZoneAPD

    Private daylightControlField As ZoneDaylightControl

    Private bOfficeStorageSpaceField As Boolean = False

    Private bCorridorCirculationAreaField As Boolean = False

    ''' <summary>
    ''' This flag and the UserDaylightFactor value are stored independently. Nothing in the class
    ''' clears the value when the flag is False or requires one when it is True.
    ''' </summary>
    Private bUserDaylightFactorField As Boolean = False

    Private userDaylightFactorField As Single = 0.0F

    ''' <summary>
    ''' All four daylight factors start at 0, so the stored value alone cannot tell an unset factor
    ''' from a real zero.
    ''' </summary>
    Private designDaylightFactorField As Single = 0.0F

    Private notionalDaylightFactorField As Single = 0.0F

    Private typicalDaylightFactorField As Single = 0.0F

    ''' <summary>
    ''' The non-zero defaults here and below (5.2, 500, 0.3, 30, and True for PhotoCellSensor and
    ''' bLampTypeCom) survive deserialization whenever the matching element is absent, because the
    ''' serializer assigns only what it reads.
    ''' </summary>
    Private lightingEfficiencyField As Single = 5.2F

    Private minPercentofMaxField As Single = 0.0F

    Private targetRoomIlluminanceField As Single = 500.0F

    Private parasiticPowerField As Single = 0.3F

    Private photoCellSensorField As Boolean = True

    ''' <summary>
    ''' Unlike its neighbours this field has no initializer, so it starts at 0.
    ''' </summary>
    Private displayLightingField As Single

    Private mLCAreaCutOffField As Single = 30.0F

    Private freshAirTreatmentField As ZoneFreshAirTreatment

    Private bLampTypeComField As Boolean = True

    Private lampTypeField As ZoneLampType

    Private bExternalField As Boolean

    ''' <summary>
    ''' Starts as Nothing and Zone never creates one, so code reading VentFunctionParams must handle
    ''' Nothing, and the serializer leaves the element out while it is unset. Assigning one instance
    ''' to several zones or groups makes them share it, so a change made through one is seen by all.
    ''' </summary>
    Private ventFunctionParamsField As VentFunctionParams
    <XmlIgnoreAttribute()> Public Overloads Property bRemove() As Boolean
        Get
            Return Me.bRemoveField
        End Get
        Set(ByVal value As Boolean)
            Me.bRemoveField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            Return Me.gUIDField
        End Get
        Set(ByVal value As String)
            Me.gUIDField = value
        End Set
    End Property

    Public Property Type() As ZoneType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As ZoneType)
            Me.typeField = value
        End Set
    End Property

    Public Property APD() As ZoneAPD
        Get
            Return Me.aPDField
        End Get
        Set(ByVal value As ZoneAPD)
            Me.aPDField = value
        End Set
    End Property

    Public Property DaylightControl() As ZoneDaylightControl
        Get
            Return Me.daylightControlField
        End Get
        Set(ByVal value As ZoneDaylightControl)
            Me.daylightControlField = value
        End Set
    End Property

    Public Property bOfficeStorageSpace() As Boolean
        Get
            Return Me.bOfficeStorageSpaceField
        End Get
        Set(ByVal value As Boolean)
            Me.bOfficeStorageSpaceField = value
        End Set
    End Property

    Public Property bCorridorCirculationArea() As Boolean
        Get
            Return Me.bCorridorCirculationAreaField
        End Get
        Set(ByVal value As Boolean)
            Me.bCorridorCirculationAreaField = value
        End Set
    End Property

    Public Property bUserDaylightFactor() As Boolean
        Get
            Return Me.bUserDaylightFactorField
        End Get
        Set(ByVal value As Boolean)
            Me.bUserDaylightFactorField = value
        End Set
    End Property

    Public Property UserDaylightFactor() As Single
        Get
            Return Me.userDaylightFactorField
        End Get
        Set(ByVal value As Single)
            Me.userDaylightFactorField = value
        End Set
    End Property

    Public Property DesignDaylightFactor() As Single
        Get
            Return Me.designDaylightFactorField
        End Get
        Set(ByVal value As Single)
            Me.designDaylightFactorField = value
        End Set
    End Property

    Public Property NotionalDaylightFactor() As Single
        Get
            Return Me.notionalDaylightFactorField
        End Get
        Set(ByVal value As Single)
            Me.notionalDaylightFactorField = value
        End Set
    End Property

    Public Property TypicalDaylightFactor() As Single
        Get
            Return Me.typicalDaylightFactorField
        End Get
        Set(ByVal value As Single)
            Me.typicalDaylightFactorField = value
        End Set
    End Property

    Public Property LightingEfficiency() As Single
        Get
            Return Me.lightingEfficiencyField
        End Get
        Set(ByVal value As Single)
            Me.lightingEfficiencyField = value
        End Set
    End Property

    Public Property MinPercentofMax() As Single
        Get
            Return Me.minPercentofMaxField
        End Get
        Set(ByVal value As Single)
            Me.minPercentofMaxField = value
        End Set
    End Property

    Public Property TargetRoomIlluminance() As Single
        Get
            Return Me.targetRoomIlluminanceField
        End Get
        Set(ByVal value As Single)
            Me.targetRoomIlluminanceField = value
        End Set
    End Property

    Public Property ParasiticPower() As Single
        Get
            Return Me.parasiticPowerField
        End Get
        Set(ByVal value As Single)
            Me.parasiticPowerField = value
        End Set
    End Property

    Public Property PhotoCellSensor() As Boolean
        Get
            Return Me.photoCellSensorField
        End Get
        Set(ByVal value As Boolean)
            Me.photoCellSensorField = value
        End Set
    End Property

    Public Property DisplayLighting() As Single
        Get
            Return Me.displayLightingField
        End Get
        Set(ByVal value As Single)
            Me.displayLightingField = value
        End Set
    End Property

    Public Property MLCAreaCutOff() As Single
        Get
            Return Me.mLCAreaCutOffField
        End Get
        Set(ByVal value As Single)
            Me.mLCAreaCutOffField = value
        End Set
    End Property

    Public Property FreshAirTreatment() As ZoneFreshAirTreatment
        Get
            Return Me.freshAirTreatmentField
        End Get
        Set(ByVal value As ZoneFreshAirTreatment)
            Me.freshAirTreatmentField = value
        End Set
    End Property

    Public Property bLampTypeCom() As Boolean
        Get
            Return Me.bLampTypeComField
        End Get
        Set(ByVal value As Boolean)
            Me.bLampTypeComField = value
        End Set
    End Property

    Public Property LampType() As ZoneLampType
        Get
            Return Me.lampTypeField
        End Get
        Set(ByVal value As ZoneLampType)
            Me.lampTypeField = value
        End Set
    End Property

    Public Property bExternal() As Boolean
        Get
            Return Me.bExternalField
        End Get
        Set(ByVal value As Boolean)
            Me.bExternalField = value
        End Set
    End Property

    Public Property VentFunctionParams() As VentFunctionParams
        Get
            Return Me.ventFunctionParamsField
        End Get
        Set(ByVal value As VentFunctionParams)
            Me.ventFunctionParamsField = value
        End Set
    End Property

End Class


''' <summary>
''' ZoneGroup keeps its member zones in a collection that is excluded from XML. Only the group's own
''' name, type, fresh-air treatment and ventilation settings are written out, and after loading from
''' XML the collection is the empty one made by the constructor.
''' </summary>
<Serializable()>
<ComClass()>
<GeneratedCode("xsd", "2.0.50727.42")>
<DebuggerStepThrough()>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://www.cydafen.net/GeneratorData.xsd")>
Public Class ZoneGroup

    ''' <summary>
    ''' This public field and the ZoneCollection property expose the same reference, so replacing it
    ''' through either is visible through the other.
    ''' </summary>
    <XmlIgnoreAttribute()> Public xmlZoneCollection As ZoneCollection

    <XmlIgnoreAttribute()> Private bRemoveField As Boolean

    Private nameField As String

    Private typeField As ZoneGroupType

    Private freshAirTreatmentField As ZoneGroupFreshAirTreatment

    ''' <summary>
    ''' As in Zone, this starts as Nothing and is shared by reference once assigned.
    ''' </summary>
    Private ventFunctionParamsField As VentFunctionParams

    ''' <summary>
    ''' Creates an empty collection so that a new group, including one built by the XML serializer,
    ''' never starts with Nothing. It can still become Nothing if the setter is given Nothing.
    ''' </summary>
    Public Sub New()
        Me.xmlZoneCollection = New GeneratorData.ZoneCollection()
    End Sub

    ''' <summary>
    ''' The setter replaces the whole collection rather than merging zones into the existing one.
    ''' </summary>
    <XmlIgnoreAttribute>
    Public Overloads Property ZoneCollection As GeneratorData.ZoneCollection
        Get
            Return Me.xmlZoneCollection
        End Get
        Set(ByVal value As GeneratorData.ZoneCollection)
            Me.xmlZoneCollection = value
        End Set
    End Property
    <XmlIgnoreAttribute()> Public Overloads Property bRemove() As Boolean
        Get
            Return Me.bRemoveField
        End Get
        Set(ByVal value As Boolean)
            Me.bRemoveField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Type() As ZoneGroupType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As ZoneGroupType)
            Me.typeField = value
        End Set
    End Property

    Public Property FreshAirTreatment() As ZoneGroupFreshAirTreatment
        Get
            Return Me.freshAirTreatmentField
        End Get
        Set(ByVal value As ZoneGroupFreshAirTreatment)
            Me.freshAirTreatmentField = value
        End Set
    End Property

    Public Property VentFunctionParams() As VentFunctionParams
        Get
            Return Me.ventFunctionParamsField
        End Get
        Set(ByVal value As VentFunctionParams)
            Me.ventFunctionParamsField = value
        End Set
    End Property

End Class


''' <summary>
''' Holds area and U-value figures but computes none of them. TotalArea, TotalWeightedUValue and
''' WeightedUValue are independent fields, so whatever code accumulates them must also keep
''' WeightedUValue consistent with the other two.
''' </summary>
<ComClass()>
Public Class WeightedUValueObj
    ''' <summary>
    ''' Every field here is private and marked XmlIgnore, and the class has no XmlType or
    ''' Serializable attribute, so its contents exist only in memory.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Dim typeField As WeightedUValueObjType
    <Xml.Serialization.XmlIgnore>
    Dim totalAreaField As Double = 0.0
    <Xml.Serialization.XmlIgnore>
    Dim totalWeightedUValueField As Double = 0.0
    <Xml.Serialization.XmlIgnore>
    Dim weightedUValueField As Double = 0.0
    ''' <summary>
    ''' MaxUValue and MaxSurfName are separate fields with nothing tying the name to the value, so
    ''' whoever updates one must update the other.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Dim maxUValueField As Double = 0.0
    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so reading MaxSurfName before anything is
    ''' recorded returns a non-null string.
    ''' </summary>
    <Xml.Serialization.XmlIgnore>
    Dim maxSurfNameField As String = ""
    <Xml.Serialization.XmlIgnore>
    Public Overloads Property Type As WeightedUValueObjType
        Get
            Return Me.typeField
        End Get
        Set(ByVal value As WeightedUValueObjType)
            Me.typeField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Overloads Property TotalArea As Double
        Get
            Return Me.totalAreaField
        End Get
        Set(ByVal value As Double)
            Me.totalAreaField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Overloads Property TotalWeightedUValue As Double
        Get
            Return Me.totalWeightedUValueField
        End Get
        Set(ByVal value As Double)
            Me.totalWeightedUValueField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Overloads Property WeightedUValue As Double
        Get
            Return Me.weightedUValueField
        End Get
        Set(ByVal value As Double)
            Me.weightedUValueField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Overloads Property MaxUValue As Double
        Get
            Return Me.maxUValueField
        End Get
        Set(ByVal value As Double)
            Me.maxUValueField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Overloads Property MaxSurfName As String
        Get
            Return Me.maxSurfNameField
        End Get
        Set(ByVal value As String)
            Me.maxSurfNameField = value
        End Set
    End Property
End Class


''' <summary>
''' Pairs an error number, kept as text, with a message. Both start as Nothing, and, as in
''' WeightedUValueObj, every member is excluded from XML.
''' </summary>
<ComClass()>
Public Class ErrorObject
    <Xml.Serialization.XmlIgnore>
    Dim errorNumberField As String
    <Xml.Serialization.XmlIgnore>
    Dim errorMessageField As String
    <Xml.Serialization.XmlIgnore>
    Public Overloads Property ErrorNumber As String
        Get
            Return Me.errorNumberField
        End Get
        Set(ByVal value As String)
            Me.errorNumberField = value
        End Set
    End Property

    <Xml.Serialization.XmlIgnore>
    Public Overloads Property ErrorMessage As String
        Get
            Return Me.errorMessageField
        End Get
        Set(ByVal value As String)
            Me.errorMessageField = value
        End Set
    End Property
End Class
