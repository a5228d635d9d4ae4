' Declares the fixed choice lists for buildings, building elements, zone groups, zones, lighting
' and weighted U-value lookups, each stored and compared as a named enum member instead of free
' text. All but the last enum carry XML serialization attributes that place them in the
' GeneratorData schema namespace, so XmlSerializer writes each value as its member name, or as the
' XmlEnum text where one is given. Since no member sets an explicit value, each enum numbers its
' members from zero in declaration order, and the first member is the default of any unset field.
' Inserting or reordering members therefore changes the integer values but not the XML text.
Imports System
Imports System.Xml.Serialization

''' <summary>
''' EnglandandWales is the first member, so an unset BuildingRegType field holds it rather than an
''' empty choice.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum BuildingRegType

  '''<remarks/>
  EnglandandWales

  '''<remarks/>
  Scotland

  '''<remarks/>
  NorthernIreland

  '''<remarks/>
  Ireland
End Enum

''' <summary>
''' Undefined comes first so that a BuildingNCMVersion left unset reads as Undefined, not as a real
''' version.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum BuildingNCMVersion

  '''<remarks/>
  Undefined

  '''<remarks/>
  vNCM3_2

  '''<remarks/>
  vNCM3_3

  '''<remarks/>
  vNCM3_4

  '''<remarks/>
  vNCM3_5

  '''<remarks/>
  vNCM4_1

  '''<remarks/>
  vNCM4_1_4
End Enum

''' <summary>
''' Serialized by member name, so "OfficesandShops" is the exact text expected in the XML.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum BuildingType

  '''<remarks/>
  Residential

  '''<remarks/>
  OfficesandShops

  '''<remarks/>
  Industrial
End Enum

''' <summary>
''' Other is member zero and therefore the default for an unset field.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum BuildingS6BType

  '''<remarks/>
  Other

  '''<remarks/>
  ShellandFitOut

  '''<remarks/>
  Extension
End Enum

''' <summary>
''' Unassigned sits at zero, so a new element's type stays Unassigned until set; appending members
''' keeps existing integer values, inserting shifts the later ones.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum BuildingElementType

  '''<remarks/>
  Unassigned

  '''<remarks/>
  PedestrianDoors

  '''<remarks/>
  VehicleAccessDoors

  '''<remarks/>
  HighUsageEntranceDoors

  '''<remarks/>
  DisplayWindows

  '''<remarks/>
  Roofs

  '''<remarks/>
  Walls

  '''<remarks/>
  Floors

  '''<remarks/>
  Windows

  '''<remarks/>
  RoofWindows

  '''<remarks/>
  Rooflights

  '''<remarks/>
  CurtainWalling

  '''<remarks/>
  InternalWalls

  '''<remarks/>
  InternalWindows

  '''<remarks/>
  InternalFloors

  '''<remarks/>
  SmokeVents
End Enum

''' <summary>
''' Same members in the same order as the first eight of ZoneType, so both enums give a shared name
''' the same integer value.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneGroupType

  '''<remarks/>
  Unassigned

  '''<remarks/>
  UnoccupiedUnheated

  '''<remarks/>
  OccupiedUnheated

  '''<remarks/>
  NaturallyVentilated

  '''<remarks/>
  MechanicallyVentilated

  '''<remarks/>
  FullyAirConditioned

  '''<remarks/>
  ExtractOnly

  '''<remarks/>
  DisplacementVentilation
End Enum

''' <summary>
''' The member list matches ZoneFreshAirTreatment one for one, though the two remain separate types
''' and need conversion by value or name.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneGroupFreshAirTreatment

  '''<remarks/>
  Unassigned

  '''<remarks/>
  NoFreshAir

  '''<remarks/>
  ConditionedFreshAir

  '''<remarks/>
  UnconditionedFreshAir

  '''<remarks/>
  CO2Sensor

  '''<remarks/>
  NoCO2Sensor

  '''<remarks/>
  Innovair
End Enum

''' <summary>
''' Extends the ZoneGroupType list with DesignTreatmentOnly at the end, keeping every shared
''' member's integer value equal.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneType

  '''<remarks/>
  Unassigned

  '''<remarks/>
  UnoccupiedUnheated

  '''<remarks/>
  OccupiedUnheated

  '''<remarks/>
  NaturallyVentilated

  '''<remarks/>
  MechanicallyVentilated

  '''<remarks/>
  FullyAirConditioned

  '''<remarks/>
  ExtractOnly

  '''<remarks/>
  DisplacementVentilation

  '''<remarks/>
  DesignTreatmentOnly
End Enum

''' <summary>
''' Unassigned is member zero, the default for an unset zone's fresh-air setting.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneFreshAirTreatment

  '''<remarks/>
  Unassigned

  '''<remarks/>
  NoFreshAir

  '''<remarks/>
  ConditionedFreshAir

  '''<remarks/>
  UnconditionedFreshAir

  '''<remarks/>
  CO2Sensor

  '''<remarks/>
  NoCO2Sensor

  '''<remarks/>
  Innovair
End Enum
''' <summary>
''' The XmlEnum text holds a slash, which an identifier can't, so PhotocellControlOnOff is read and
''' written as "PhotocellControlOn/Off".
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneDaylightControl

  '''<remarks/>
  NoDaylightControl

  '''<remarks/>
  ManualDaylightControl

  '''<remarks/>
  <System.Xml.Serialization.XmlEnumAttribute("PhotocellControlOn/Off")> PhotocellControlOnOff

  '''<remarks/>
  PhotocellControlDimming
End Enum

''' <summary>
''' Four of the five members map to XML text with a slash; None has no mapping and is written as its
''' own name.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneAPD

  '''<remarks/>
  None

  '''<remarks/>
  <System.Xml.Serialization.XmlEnumAttribute("AutoOn/Dimmed")> AutoOnDimmed

  '''<remarks/>
  <System.Xml.Serialization.XmlEnumAttribute("AutoOn/AutoOff")> AutoOnAutoOff

  '''<remarks/>
  <System.Xml.Serialization.XmlEnumAttribute("ManualOn/Dimmed")> ManualOnDimmed

  '''<remarks/>
  <System.Xml.Serialization.XmlEnumAttribute("ManualOn/AutoOff")> ManualOnAutoOff
End Enum

''' <summary>
''' UserDefined is member zero, so an unset lamp type defaults to it rather than to DontKnow.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.SerializableAttribute()> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True, [Namespace]:="http://www.cydafen.net/GeneratorData.xsd")> _
Public Enum ZoneLampType

  '''<remarks/>
  UserDefined

  '''<remarks/>
  Tungsten

  '''<remarks/>
  FluorCompact

  '''<remarks/>
  T12FluorHaloLow

  '''<remarks/>
  T8FluorHaloLow

  '''<remarks/>
  T8FluorHaloHigh

  '''<remarks/>
  T8FluorTriHigh

  '''<remarks/>
  MetalHalide

  '''<remarks/>
  HPMercury

  '''<remarks/>
  HPSodium

  '''<remarks/>
  T5FluorTriHigh

  '''<remarks/>
  FluorNoDetails

  '''<remarks/>
  DontKnow
End Enum

''' <summary>
''' Unlike the enums above it has no serialization or namespace attributes;
''' WeightedUValueCollection.FindByType uses it as the key compared against each object's Type.
''' </summary>
Public Enum WeightedUValueObjType

  '''<remarks/>
  Wall

  '''<remarks/>
  Floor

  '''<remarks/>
  Roof

  '''<remarks/>
  Windows

  '''<remarks/>
  PedestrianDoors

  '''<remarks/>
  VehicleAccessDoors

  '''<remarks/>
  HighUsageEntranceDoors

  '''<remarks/>
  S6FlatRoof

  '''<remarks/>
  S6PitchedRoof

  '''<remarks/>
  AllElements
End Enum
