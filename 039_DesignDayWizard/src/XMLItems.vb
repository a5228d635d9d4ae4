' Define the object shape that XmlSerializer writes and reads for a saved design day. DesignDayXML
' is the root, holding optional heating and cooling sections (each with zone items and one
' WeatherDayForGraphs) plus the chosen ASHRAE conditions.
Imports System.Xml.Serialization
Imports DesignDayWizard.Data.ASHRAE

Public Class HDDXmlItem

    Public Property extDB As Double
    ''' <summary>
    ''' XmlElement makes each zone a repeated HDDZoneItem element placed directly in this item, with
    ''' no wrapping list element.
    ''' </summary>
    <XmlElement("HDDZoneItem")> Public Property xmlHDDZoneData As List(Of pnlHDDZoneSetup.ZoneItem)
    Public Property weatherData As WeatherDayForGraphs

End Class
Public Class CDDXmlItem

    <XmlElement("CDDZoneItem")> Public Property xmlCDDZoneData As List(Of pnlCDDZoneSetup.ZoneItemCDD)
    Public Property weatherData As WeatherDayForGraphs

End Class
Public Class DesignDayXML
    Public VersionNumber As Double

    Public Property CreateHDD As Boolean
    Public Property HDDData As HDDXmlItem
    Public Property CreateCDD As Boolean
    Public Property CDDData As CDDXmlItem
    Public Property ASHRAEData As ASHRAEXMLItem

End Class
Public Class ASHRAEXMLItem

    ''' <summary>
    ''' Creating both lists here keeps them non-null even when the XML holds no entries;
    ''' XmlSerializer also needs this parameterless constructor.
    ''' </summary>
    Public Sub New()
        HeatingDesignConditionList = New List(Of ASHRAEEnums.DesignConditionType)
        CoolingDesignConditionList = New List(Of ASHRAEEnums.DesignConditionType)
    End Sub

    Public Property WeatherStationNumber As Integer
    Public Property HeatingDesignCondition As ASHRAEEnums.DesignConditionType
    Public Property HeatingDesignConditionList As List(Of ASHRAEEnums.DesignConditionType)
    Public Property CoolingDesignCondition As ASHRAEEnums.DesignConditionType
    Public Property CoolingDesignConditionList As List(Of ASHRAEEnums.DesignConditionType)

End Class
