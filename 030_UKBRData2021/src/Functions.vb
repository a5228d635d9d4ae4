' Converts the program's enumerations into the text used for display and EPC output, and maps
' weather locations to and from names and checksum strings. Most functions are independent Select
' Case tables that return an empty string, a fixed word or the enum's default value for anything
' they do not list; a few throw instead. The weather functions share one dictionary, filled once
' by the module's shared constructor before any member is first used. ValidateWeatherIntegrity
' repeats the same checksum pairs as literals. The lamp efficacy lookups read a zone's lighting
' settings and the global Project's modular flag, then pick one of four figures from a per-lamp
' table.
Imports CYDAFEN.ReportGenerator
Imports TPDx2021.tpdxEnums

Public Module Functions

#Region "Weather functions"

    ''' <summary>
    ''' Maps upper-case checksum text to a weather location. GetWeatherFromChecksum reads it by key
    ''' and GetChecksumForWeather searches it by value. The field is public and mutable, so any code
    ''' can add or remove entries after the constructor has filled it, and both readers will see the
    ''' change.
    ''' </summary>
    Public weatherChecksumLookup As New Dictionary(Of String, WeatherFileEnum)

    ''' <summary>
    ''' In a module, Sub New is a shared constructor. It runs once, before the first access to any
    ''' member, so the lookup is populated before either weather reader can use it. Dictionary.Add
    ''' throws ArgumentException on a repeated key, so listing one checksum twice here would make
    ''' the whole module fail to initialise.
    ''' </summary>
    Sub New()
        With weatherChecksumLookup
            ' Keys are written in upper case because GetWeatherFromChecksum upper-cases its
            ' argument before the lookup, so a key added in lower case could never be matched.
            ' Each location appears once, which gives the reverse search in GetChecksumForWeather
            ' a single answer per location. The same pairs appear again as literals in
            ' ValidateWeatherIntegrity, so a change here must be made there too or the two paths
            ' will disagree.
            .Add("2B492F15032571758D92B507F011AB3FB4933145", WeatherFileEnum.BEL)
            .Add("508C8D1FE70D600D13E375039B7E313EB8B3C18B", WeatherFileEnum.BIR)
            .Add("ECEA2CBB4C3DF2C47247E4E4F1D9E69BA72520BF", WeatherFileEnum.CAR)
            .Add("07E16805D85891A000D73A34791CBC901B274D12", WeatherFileEnum.EDI)
            .Add("621C890EBBC02B48E1966AC7F8672D5AB01515C6", WeatherFileEnum.GLA)
            .Add("2CDBE4F20FCBBAB1599FE5185BC2CF4009F43267", WeatherFileEnum.LEE)
            .Add("E18683FFF0E612A2AECC491AB9E1CD8E591D466A", WeatherFileEnum.LON)
            .Add("A8C619287B37403B732A411D870956431B3B5D12", WeatherFileEnum.MAN)
            .Add("452B5331B5AD95BD39E26D53A06F78F200E8B54F", WeatherFileEnum.NEW)
            .Add("E20BB9640F29E9384A014783D49DB10A7AAFF76B", WeatherFileEnum.NOR)
            .Add("0DEBF0462BA8042A033EAC44FE3AEA9820067746", WeatherFileEnum.NOT)
            .Add("897E7522ED5AFB2CDD02BD9A6022F3807057E802", WeatherFileEnum.PLY)
            .Add("4613C02124FB61AD2126099A18B40947E7EFCA05", WeatherFileEnum.SOU)
            .Add("E78DA17DFA2E065770C7617FC5DD92560F2F4B74", WeatherFileEnum.SWI)
        End With
    End Sub

#End Region

#Region "Castings"

    ''' <summary>
    ''' Returns the display label for a building element type by a direct Select Case. The label is
    ''' usually the member name split into words, with "and" in lower case.
    ''' </summary>
    Function BETypeToString(value As BuildingElementType) As String
        ' Any value without a case keeps this starting text. Its spacing differs from the text
        ' assigned for Unassigned below, so code that compares the result as a string sees two
        ' distinct unassigned forms.
        Dim s As String = "- Unassigned - "
        Select Case value
            Case BuildingElementType.ExternalWalls
                s = "External Walls"
            Case BuildingElementType.CurtainWalling
                s = "Curtain Walling"
            Case BuildingElementType.Windows
                s = "Windows"
            Case BuildingElementType.ExposedAndGroundFloors
                s = "Exposed and Ground Floors"
            Case BuildingElementType.PitchedRoof
                s = "Pitched Roof"
            Case BuildingElementType.FlatRoof
                s = "Flat Roof"
            Case BuildingElementType.Rooflights
                s = "Rooflights"
            Case BuildingElementType.RoofWindows
                s = "Roof Windows"
            Case BuildingElementType.InternalWalls
                s = "Internal Walls"
            Case BuildingElementType.InternalWindows
                s = "Internal Windows"
            Case BuildingElementType.InternalFloors
                s = "Internal Floors"
            Case BuildingElementType.PedestrianDoors
                s = "Pedestrian Doors"
            Case BuildingElementType.DisplayWindows
                s = "Display Windows"
            Case BuildingElementType.VehicleAccessDoors
                s = "Vehicle Access Doors"
            Case BuildingElementType.HighUsageEntranceDoors
                s = "High Usage Entrance Doors" 'BER v5.0
            Case BuildingElementType.Unassigned
                s = "- Unassigned -"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Returns the descriptive label for a lamp type, and an empty string for any value not listed.
    ''' Several labels carry more detail than the member name; for example, Tungsten becomes
    ''' "Tungsten and Halogen", and the fluorescent types spell out tube size, phosphor and ballast.
    ''' </summary>
    Function ZoneLampTypeToString(value As ZoneLampType) As String
        Dim s As String = ""
        Select Case value
            Case ZoneLampType.UserDefined
                s = "User Defined"
            Case ZoneLampType.LED
                s = "LED"
            Case ZoneLampType.Tungsten
                s = "Tungsten and Halogen"
            Case ZoneLampType.FluorCompact
                s = "Fluorescent - compact"
            Case ZoneLampType.T12FluorHaloLow
                s = "T12 Fluorescent - halophosphate - low frequency ballast"
            Case ZoneLampType.T8FluorHaloLow
                s = "T8 Fluorescent - halophosphate - low frequency ballast"
            Case ZoneLampType.T8FluorHaloHigh
                s = "T8 Fluorescent - halophosphate - high frequency ballast"
            Case ZoneLampType.T8FluorTriHigh
                s = "T8 Fluorescent - triphosphor - high frequency ballast"
            Case ZoneLampType.MetalHalide
                s = "Metal Halide"
            Case ZoneLampType.HPMercury
                s = "High Pressure Mercury"
            Case ZoneLampType.HPSodium
                s = "High Pressure Sodium"
            Case ZoneLampType.T5FluorTriHigh 'BER v4.89;
                s = "T5 Fluorescent - triphosphor - coated - high frequency ballast"
            Case ZoneLampType.FluorNoDetails
                s = "Fluorescent (no details)"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Gives the full regulation name for each of the five jurisdictions, with the regulation year
    ''' built into the text. Any other value gives an empty string, so a regulation type added later
    ''' shows as blank until it gets a case here.
    ''' </summary>
    Function BuildingRegulationToString(value As BuildingRegulationType) As String
        Dim s As String = ""
        Select Case value
            Case BuildingRegulationType.EnglandBuildingRegulationsPartL
                s = "England Building Regulations Part L 2021"
            Case BuildingRegulationType.ScottishBuildingRegulations
                s = "Scottish Building Regulations 2022"
            Case BuildingRegulationType.NorthernIrelandBuildingRegulations
                s = "Northern Ireland Building Regulations Part F 2012"
            Case BuildingRegulationType.RepublicOfIrelandBuildingRegulations
                s = "Ireland Building Regulations"
            Case BuildingRegulationType.WalesBuildingRegulationsPartL
                s = "Wales Building Regulations Part L 2022"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Plain country name for each of the five supported countries; unlisted values give an empty
    ''' string.
    ''' </summary>
    Function CountryToString(value As CountryType) As String
        Dim s As String = ""
        Select Case value
            Case CountryType.England
                s = "England"
            Case CountryType.Scotland
                s = "Scotland"
            Case CountryType.NorthernIreland
                s = "Northern Ireland"
            Case CountryType.RepublicOfIreland
                s = "Republic of Ireland"
            Case CountryType.Wales
                s = "Wales"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Short label for the part or section of the country's regulations. England and Wales both
    ''' return "Part L2", so this text alone cannot tell those two countries apart; use
    ''' CountryToString or CountryToBuildingRegsType when the country itself matters.
    ''' </summary>
    Function CountryToBuildingRegsString(value As CountryType) As String
        Dim s As String = ""
        Select Case value
            Case CountryType.England
                s = "Part L2" 'L2A 2021
            Case CountryType.Scotland
                s = "Section 6"
            Case CountryType.NorthernIreland
                s = "Part F"
            Case CountryType.RepublicOfIreland
                s = "Part L"
            Case CountryType.Wales
                s = "Part L2" 'L2A 2021
        End Select
        Return s
    End Function

    ''' <summary>
    ''' One-to-one mapping from the five countries to their regulation type. Any other value leaves
    ''' t unassigned, so the function returns the zero value of BuildingRegulationType rather than
    ''' raising an error.
    ''' </summary>
    Function CountryToBuildingRegsType(value As CountryType) As BuildingRegulationType
        Dim t As BuildingRegulationType
        Select Case value
            Case CountryType.England
                t = BuildingRegulationType.EnglandBuildingRegulationsPartL
            Case CountryType.Scotland
                t = BuildingRegulationType.ScottishBuildingRegulations
            Case CountryType.NorthernIreland
                t = BuildingRegulationType.NorthernIrelandBuildingRegulations
            Case CountryType.RepublicOfIreland
                t = BuildingRegulationType.RepublicOfIrelandBuildingRegulations
            Case CountryType.Wales
                t = BuildingRegulationType.WalesBuildingRegulationsPartL
        End Select
        Return t
    End Function

    ''' <summary>
    ''' Only the four UK nations have a case. RepublicOfIreland and any other value return the zero
    ''' value of epcType with no error. CountryToEPCString is the function here that separates
    ''' Ireland, returning "BER" for it.
    ''' </summary>
    Function CountryToEPCType(value As CountryType) As epcType
        Dim e As epcType
        Select Case value
            Case CountryType.England
                e = epcType.England
            Case CountryType.Scotland
                e = epcType.Scottish
            Case CountryType.NorthernIreland
                e = epcType.NorthernIreland
            Case CountryType.Wales
                e = epcType.Wales
        End Select
        Return e
    End Function

    ''' <summary>
    ''' Groups countries by certificate name: the four UK nations share one label and Republic of
    ''' Ireland has its own. Any other value gives an empty string.
    ''' </summary>
    Function CountryToEPCString(value As CountryType) As String
        Dim s As String = ""
        Select Case value
            Case CountryType.England,
                 CountryType.Scotland,
                 CountryType.NorthernIreland,
                 CountryType.Wales
                s = "EPC"
            Case CountryType.RepublicOfIreland
                s = "BER"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Roof_Lit is shown as "Top Lit", the same case that LampTypeEfficacyLookup sends to its TL
    ''' efficacy properties. Unlisted values give an empty string.
    ''' </summary>
    Function LitTypeToString(ByVal value As LitType) As String
        Dim s As String = ""
        Select Case value
            Case LitType.No_Lit
                s = "No Lit"
            Case LitType.Side_Lit
                s = "Side Lit"
            Case LitType.Roof_Lit
                s = "Top Lit"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Label for the building category. Any other value gives an empty string.
    ''' </summary>
    Function BuildingCategoryTypeToString(ByVal value As BuildingCategoryType) As String
        Dim s As String = ""
        Select Case value
            Case BuildingCategoryType.ShellFitOut
                s = "Shell buildings"
            Case BuildingCategoryType.Extensions
                s = "Extensions to the insulation envelope"
            Case BuildingCategoryType.Other
                s = "Other buildings"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Only these four NCM versions have text. Any other member of NCMVersionNo returns an empty
    ''' string, so a new version needs its own case before it can be displayed.
    ''' </summary>
    Function NCMVersionToString(ByVal vNCM As NCMVersionNo) As String
        Dim sVersion As String = ""
        Select Case vNCM
            Case NCMVersionNo.vNCM4_0 : sVersion = "NCM 4.0"
            Case NCMVersionNo.vNCM4_1 : sVersion = "NCM 4.1"
            Case NCMVersionNo.vNCM5_2 : sVersion = "NCM 5.2"
            Case NCMVersionNo.vNCM6_1 : sVersion = "NCM 6.1"
        End Select
        Return sVersion
    End Function

    ''' <summary>
    ''' Building-use label, including the ventilation mode for the four office types. Unlisted
    ''' values give an empty string.
    ''' </summary>
    Function CIBSEBuildingUseTypeToString(ByVal value As CIBSEBuildingUseType) As String
        Dim s As String = ""
        Select Case value
            Case CIBSEBuildingUseType.OfficeType1 : s = "Office Type 1 - Naturally Ventilated"
            Case CIBSEBuildingUseType.OfficeType2 : s = "Office Type 2 - Naturally Ventilated"
            Case CIBSEBuildingUseType.OfficeType3 : s = "Office Type 3 - Air Conditioned"
            Case CIBSEBuildingUseType.OfficeType4 : s = "Office Type 4 - Air Conditioned, HQ-type"
            Case CIBSEBuildingUseType.Factory : s = "Factory"
            Case CIBSEBuildingUseType.School : s = "School"
            Case CIBSEBuildingUseType.Hospital : s = "Hospital"
            Case CIBSEBuildingUseType.Hotel : s = "Hotel"
            Case CIBSEBuildingUseType.Dwelling : s = "Dwelling"

        End Select
        Return s
    End Function

    ''' <summary>
    ''' Labels give the total floor area. Members whose names end in m2pfl show the storey count
    ''' multiplied by the area in the name, for example Hotel_5Storey_600m2pfl gives 5 × 600 = 3000
    ''' m². Different members can share a label, such as OfficeType1_2Storey_500m2 and
    ''' OfficeType2_2Storey_500m2, so the text cannot be mapped back to one member.
    ''' </summary>
    Function CIBSEBuildingSizeTypeToString(ByVal value As CIBSEBuildingSizeType) As String
        Dim s As String = ""
        Select Case value
            '             office 
            Case CIBSEBuildingSizeType.OfficeType1_1Storey_250m2 : s = "1 Storey, 250m²"
            Case CIBSEBuildingSizeType.OfficeType1_2Storey_500m2 : s = "2 Storeys, 500m²"
            Case CIBSEBuildingSizeType.OfficeType1_4Storey_2000m2 : s = "4 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType1_6Storey_3000m2 : s = "6 Storeys, 3000m²"
            Case CIBSEBuildingSizeType.OfficeType2_2Storey_500m2 : s = "2 Storeys, 500m²"
            Case CIBSEBuildingSizeType.OfficeType2_2Storey_1000m2 : s = "2 Storeys, 1000m²"
            Case CIBSEBuildingSizeType.OfficeType2_4Storey_2000m2 : s = "4 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType2_8Storey_4000m2 : s = "8 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.OfficeType3_2Storey_2000m2 : s = "2 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType3_4Storey_4000m2 : s = "4 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.OfficeType3_6Storey_6000m2 : s = "6 Storeys, 6000m²"
            Case CIBSEBuildingSizeType.OfficeType3_8Storey_8000m2 : s = "8 Storeys, 8000m²"
            ' For these office members the label multiplies the storey count in the name by 1000,
            ' so lt12Storey gives 12 × 1000 = 12000 m² and lt20Storey gives 20 × 1000 = 20000 m².
            Case CIBSEBuildingSizeType.OfficeType4_lt2Storey_1000m2pfl : s = "2 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt4Storey_1000m2pfl : s = "4 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt8Storey_1000m2pfl : s = "8 Storeys, 8000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt12Storey_1000m2pfl : s = "12 Storeys, 12000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt16Storey_1000m2pfl : s = "16 Storeys, 16000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt20Storey_1000m2pfl : s = "20 Storeys, 20000m²"
                '             factory
            Case CIBSEBuildingSizeType.Factory_500m2 : s = "500m²"
            Case CIBSEBuildingSizeType.Factory_1500m2 : s = "1500m²"
            Case CIBSEBuildingSizeType.Factory_5000m2 : s = "5000m²"
            Case CIBSEBuildingSizeType.Factory_10000m2 : s = "10000m²"
                '             school
            Case CIBSEBuildingSizeType.School_1Storey_500m2 : s = "1 Storey, 500m²"
            Case CIBSEBuildingSizeType.School_1Storey_1000m2 : s = "1 Storey, 1000m²"
            Case CIBSEBuildingSizeType.School_2Storey_1000m2pfl : s = "2 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.School_3Storey_1000m2pfl : s = "3 Storeys, 3000m²"
                '             hospital
            Case CIBSEBuildingSizeType.Hospital_lt2Storey_500m2pfl : s = "2 Storeys, 1000m²"
            Case CIBSEBuildingSizeType.Hospital_lt4Storey_1000m2pfl : s = "4 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.Hospital_lt8Storey_1000m2pfl : s = "8 Storeys, 8000m²"
            Case CIBSEBuildingSizeType.Hospital_lt12Storey_1000m2pfl : s = "12 Storeys, 12000m²"
                '             hotel
            Case CIBSEBuildingSizeType.Hotel_1Storey_600m2pfl : s = "1 Storey, 600m²"
            Case CIBSEBuildingSizeType.Hotel_2Storey_600m2pfl : s = "2 Storeys, 1200m²"
            Case CIBSEBuildingSizeType.Hotel_5Storey_600m2pfl : s = "5 Storeys, 3000m²"
            Case CIBSEBuildingSizeType.Hotel_10Storey_600m2pfl : s = "10 Storeys, 6000m²"
                '             dwelling
            Case CIBSEBuildingSizeType.Dwelling_1Storey_80m2pfl : s = "1 Storey, 80m²"
            Case CIBSEBuildingSizeType.Dwelling_2Storey_80m2pfl : s = "2 Storeys, 160m²"
            Case CIBSEBuildingSizeType.Dwelling_AptmtsStoreys1to5_80m2pfl : s = "Apartments 1-5 Storeys, 400m²"
            Case CIBSEBuildingSizeType.Dwelling_AptmtsStoreys6to10_80m2pfl : s = "Apartments 6-10 Storeys, 800m²"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Every member has an explicit number from 21 to 32, so each member's integer value stays
    ''' fixed whatever the member order. A member inserted between others needs its own unused
    ''' number.
    ''' </summary>
    Public Enum WeightedUValueObjType
        Walls = 21
        Floors = 22
        PitchedRoofs = 23
        FlatRoofs = 24
        WindowsRoofWindows = 25
        Rooflights = 26
        PersonnelDoors = 27
        VehicleAccessSimilarLargeDoors = 28
        HighUsageEntranceDoors = 29 '---v4.89
        AllRoofs = 30
        JustWindows = 31
        JustRoofWindows = 32
    End Enum

    ''' <summary>
    ''' Efficacy figure for a zone's lights. When bEfficacyLightingFunc is set, it matches
    ''' LampTypeEfficacyLookup(IZone): the user-entered LampEfficacy for UserDefined lamps,
    ''' otherwise the table value for the lamp type, the zone's lit type and the project's modular
    ''' flag. When the flag is clear, the value comes from GetLightingGain on the lights object
    ''' instead, so the result is then not a table efficacy.
    ''' </summary>
    Function LightingEfficacyEfficiencyLookup(z As IZone) As Double
        Dim efficacy As Double
        If z.CurrentLights.bEfficacyLightingFunc Then
            If z.CurrentLights.LampType = ZoneLampType.UserDefined Then
                efficacy = z.CurrentLights.LampEfficacy
            Else
                ' Reads Project.bModular and Project.Country from the global project at call time.
                ' The same zone can therefore return a different figure if the project's modular
                ' setting changes between calls.
                efficacy = LampTypeEfficacyLookup(z.CurrentLights.LampType, z.TopLitSideLit, Project.bModular, Project.Country)
            End If
        Else
            ' This branch skips the lamp table entirely, so the lamp type has no effect on the
            ' result while bEfficacyLightingFunc is False.
            efficacy = z.CurrentLights.GetLightingGain
        End If
        Return efficacy
    End Function

    ''' <summary>
    ''' Passes straight through to the lights object's illuminance. Unlike its neighbours, it takes
    ''' the concrete Zone type rather than IZone.
    ''' </summary>
    Function RoomIlluminanceLookup(z As Zone) As Double
        Return z.CurrentLights.GetActualBuildingZoneIlluminance
    End Function

    ''' <summary>
    ''' Same as the first branch of LightingEfficacyEfficiencyLookup, but it ignores
    ''' bEfficacyLightingFunc. It always gives a lamp-based figure rather than the lighting gain.
    ''' </summary>
    Function LampTypeEfficacyLookup(z As IZone) As Double
        Dim efficacy As Double
        ' UserDefined is handled before the table because the table overload returns 0 for that
        ' lamp type.
        If z.CurrentLights.LampType = ZoneLampType.UserDefined Then
            efficacy = z.CurrentLights.LampEfficacy
        Else
            efficacy = LampTypeEfficacyLookup(z.CurrentLights.LampType, z.TopLitSideLit, Project.bModular, Project.Country)
        End If
        Return efficacy
    End Function

    ''' <summary>
    ''' Builds a record of four efficacy figures for the lamp type, then picks one. bModular chooses
    ''' between the modular and standard properties, and the lit type chooses SLNL for no-lit or
    ''' side-lit zones and TL for roof-lit zones. For example, LED with bModular False and Roof_Lit
    ''' returns TLEfficacy from the LED record.
    ''' </summary>
    Function LampTypeEfficacyLookup(LampType As ZoneLampType, lType As LitType, bModular As Boolean, country As CountryType) As Double
        Dim efficacy As Double
        Dim data As HelperClasses.EfficacyData = Nothing
        Select Case LampType
            Case ZoneLampType.UserDefined
                ' UserDefined gets an all-zero record, so every branch below returns 0. Callers
                ' with a user value must read LampEfficacy themselves, as both IZone overloads do.
                data = New HelperClasses.EfficacyData(0, 0, 0, 0)
            Case ZoneLampType.Tungsten
                ' Which of the four numbers each property returns is set by the EfficacyData
                ' constructor's parameter order. Rows must be edited in that order, not by
                ' guessing from the pairs of similar values.
                data = New HelperClasses.EfficacyData(7.5, 9, 7.5, 9)
            Case ZoneLampType.FluorCompact
                data = New HelperClasses.EfficacyData(22.5, 27, 22.5, 27)
            Case ZoneLampType.T12FluorHaloLow
                data = New HelperClasses.EfficacyData(25, 30, 25, 30)
            Case ZoneLampType.T8FluorHaloLow
                data = New HelperClasses.EfficacyData(27.5, 33, 55, 55)
            Case ZoneLampType.T8FluorHaloHigh
                data = New HelperClasses.EfficacyData(32.5, 39, 55, 58.5)
            Case ZoneLampType.T8FluorTriHigh
                data = New HelperClasses.EfficacyData(36.3, 43.5, 55, 65.3)
            Case ZoneLampType.MetalHalide
                data = New HelperClasses.EfficacyData(25, 39, 25, 39)
            Case ZoneLampType.HPMercury
                data = New HelperClasses.EfficacyData(22.5, 27, 22.5, 27)
            Case ZoneLampType.HPSodium
                data = New HelperClasses.EfficacyData(35, 42, 35, 42)
            Case ZoneLampType.T5FluorTriHigh
                data = New HelperClasses.EfficacyData(37.5, 45, 56.3, 67.5)
            Case ZoneLampType.FluorNoDetails
                data = New HelperClasses.EfficacyData(22.5, 27, 22.5, 27)
            Case ZoneLampType.LED
                data = New HelperClasses.EfficacyData(50, 50, 55, 55)
        End Select
        ' Lamp types without a case leave data as Nothing and return 0, as do lit types outside
        ' the three listed. A result of 0 can therefore mean a UserDefined lamp, an unlisted lamp
        ' type or an unlisted lit type.
        If data IsNot Nothing Then
            ' The modular flag is tested before the lit type, so each lamp row needs valid figures
            ' in all four positions, and either flag setting can be combined with any lit type.
            If bModular Then
                Select Case lType
                    Case LitType.No_Lit, LitType.Side_Lit
                        efficacy = data.ModularSLNLEfficacy
                    Case LitType.Roof_Lit
                        efficacy = data.ModularTLEfficacy
                    Case Else
                        efficacy = 0
                End Select
            Else
                Select Case lType
                    Case LitType.No_Lit, LitType.Side_Lit
                        efficacy = data.SLNLEfficacy
                    Case LitType.Roof_Lit
                        efficacy = data.TLEfficacy
                    Case Else
                        efficacy = 0
                End Select
            End If
        Else
            efficacy = 0
        End If
        Return efficacy
    End Function

    ''' <summary>
    ''' Matching ignores case because the name is lower-cased first, but it is not trimmed. So
    ''' "LONDON" and "London" both give LON, while " london" with a leading space gives Unknown.
    ''' </summary>
    Function StringToWeatherFile(value As String) As WeatherFileEnum
        value = LCase(value)
        Dim weather As WeatherFileEnum
        Select Case value
            Case "belfast" : weather = WeatherFileEnum.BEL
            Case "birmingham" : weather = WeatherFileEnum.BIR
            Case "cardiff" : weather = WeatherFileEnum.CAR
            Case "edinburgh" : weather = WeatherFileEnum.EDI
            Case "glasgow" : weather = WeatherFileEnum.GLA
            Case "leeds" : weather = WeatherFileEnum.LEE
            Case "london" : weather = WeatherFileEnum.LON
            Case "manchester" : weather = WeatherFileEnum.MAN
            Case "newcastle" : weather = WeatherFileEnum.NEW
            Case "norwich" : weather = WeatherFileEnum.NOR
            Case "nottingham" : weather = WeatherFileEnum.NOT
            Case "plymouth" : weather = WeatherFileEnum.PLY
            Case "southampton" : weather = WeatherFileEnum.SOU
            ' Swindon is accepted under two spellings; both map to the same location.
            Case "swindon_brize_norton", "swindon" : weather = WeatherFileEnum.SWI
            ' Any unrecognised name returns Unknown rather than throwing. Callers must test for
            ' Unknown, and ValidateWeatherIntegrity throws if it receives that value.
            Case Else : weather = WeatherFileEnum.Unknown
        End Select
        Return weather
    End Function

    ''' <summary>
    ''' Compares the checksum with the fixed string for the location using String.Equals, which is
    ''' ordinal and case-sensitive. A lower-case copy of a correct checksum therefore returns False,
    ''' unlike GetWeatherFromChecksum, which upper-cases first. A Nothing checksum throws
    ''' NullReferenceException on the Equals call.
    ''' </summary>
    Function ValidateWeatherIntegrity(weather As WeatherFileEnum, checksum As String) As Boolean
        Dim valid As Boolean
        Select Case weather
            Case WeatherFileEnum.BEL : valid = checksum.Equals("2B492F15032571758D92B507F011AB3FB4933145")
            Case WeatherFileEnum.BIR : valid = checksum.Equals("508C8D1FE70D600D13E375039B7E313EB8B3C18B")
            Case WeatherFileEnum.CAR : valid = checksum.Equals("ECEA2CBB4C3DF2C47247E4E4F1D9E69BA72520BF")
            Case WeatherFileEnum.EDI : valid = checksum.Equals("07E16805D85891A000D73A34791CBC901B274D12")
            Case WeatherFileEnum.GLA : valid = checksum.Equals("621C890EBBC02B48E1966AC7F8672D5AB01515C6")
            Case WeatherFileEnum.LEE : valid = checksum.Equals("2CDBE4F20FCBBAB1599FE5185BC2CF4009F43267")
            Case WeatherFileEnum.LON : valid = checksum.Equals("E18683FFF0E612A2AECC491AB9E1CD8E591D466A")
            Case WeatherFileEnum.MAN : valid = checksum.Equals("A8C619287B37403B732A411D870956431B3B5D12")
            Case WeatherFileEnum.NEW : valid = checksum.Equals("452B5331B5AD95BD39E26D53A06F78F200E8B54F")
            Case WeatherFileEnum.NOR : valid = checksum.Equals("E20BB9640F29E9384A014783D49DB10A7AAFF76B")
            Case WeatherFileEnum.NOT : valid = checksum.Equals("0DEBF0462BA8042A033EAC44FE3AEA9820067746")
            Case WeatherFileEnum.PLY : valid = checksum.Equals("897E7522ED5AFB2CDD02BD9A6022F3807057E802")
            Case WeatherFileEnum.SOU : valid = checksum.Equals("4613C02124FB61AD2126099A18B40947E7EFCA05")
            Case WeatherFileEnum.SWI : valid = checksum.Equals("E78DA17DFA2E065770C7617FC5DD92560F2F4B74")
            Case WeatherFileEnum.Unknown
                ' Unknown raises an exception rather than returning False, which keeps an
                ' unresolved location apart from a checksum mismatch. Any other unlisted value
                ' falls through with valid still at its default of False.
                Throw New Exception("Unknown weather")
        End Select
        Return valid
    End Function

    ''' <summary>
    ''' Returns Object, so the WeatherFileEnum comes back boxed and callers must cast it. The input
    ''' is upper-cased before the lookup, so letter case does not matter. An unmatched checksum
    ''' gives Unknown rather than an exception, while a Nothing argument throws at ToUpper.
    ''' </summary>
    Function GetWeatherFromChecksum(checksum As String) As Object
        Dim weather As Object
        If weatherChecksumLookup.ContainsKey(checksum.ToUpper()) Then
            weather = weatherChecksumLookup(checksum.ToUpper())
        Else
            weather = WeatherFileEnum.Unknown
        End If
        Return weather
    End Function

    Function GetChecksumForWeather(weather As WeatherFileEnum) As String
        ' Searches the fourteen dictionary entries for the given location. When none has that
        ' value, FirstOrDefault returns the default KeyValuePair, whose Key is Nothing, so Unknown
        ' and any unlisted value return Nothing rather than an empty string.
        Return weatherChecksumLookup.FirstOrDefault(Function(x) x.Value = weather).Key
    End Function

    ''' <summary>
    ''' Returns the three-letter code that matches each location's member name, for example LON
    ''' gives "LON". Unknown and any other value give an empty string.
    ''' </summary>
    Function WeatherFileEnumToBRUKLString(value As WeatherFileEnum) As String
        value = CType(CInt(LCase(CStr(value))), WeatherFileEnum)
        Dim s As String
        Select Case value
            Case WeatherFileEnum.BEL : s = "BEL"
            Case WeatherFileEnum.BIR : s = "BIR"
            Case WeatherFileEnum.CAR : s = "CAR"
            Case WeatherFileEnum.EDI : s = "EDI"
            Case WeatherFileEnum.GLA : s = "GLA"
            Case WeatherFileEnum.LEE : s = "LEE"
            Case WeatherFileEnum.LON : s = "LON"
            Case WeatherFileEnum.MAN : s = "MAN"
            Case WeatherFileEnum.NEW : s = "NEW"
            Case WeatherFileEnum.NOR : s = "NOR"
            Case WeatherFileEnum.NOT : s = "NOT"
            Case WeatherFileEnum.PLY : s = "PLY"
            Case WeatherFileEnum.SOU : s = "SOU"
            Case WeatherFileEnum.SWI : s = "SWI"
            Case Else : s = ""
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Design-stage label. Any value other than the two listed gives an empty string.
    ''' </summary>
    Function brStageTypeToString(value As brStageType) As String
        Dim s As String = ""
        Select Case value
            Case brStageType.AsDesigned
                s = "As designed"
            Case brStageType.AsBuilt
                s = "As built"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Label for each of the four TBD zone group kinds. Any other value gives an empty string.
    ''' </summary>
    Function TBDZoneGroupTypeToString(value As TBD.ZoneGroupType) As String
        Dim s As String = ""
        Select Case value
            Case TBD.ZoneGroupType.ZoneGroupType_ZoneGroups
                s = "Zone Groups"
            Case TBD.ZoneGroupType.ZoneGroupType_HVACSystemGroups
                s = "HVAC Groups"
            Case TBD.ZoneGroupType.ZoneGroupType_OutputGroups
                s = "Output Groups"
            Case TBD.ZoneGroupType.ZoneGroupType_ZoneSets
                s = "Zone Sets"
        End Select
        Return s
    End Function

#End Region

#Region "EPC"

    ''' <summary>
    ''' Upper-case category keywords, with hyphens in multi-word names such as HOT-WATER and
    ''' FUEL-SWITCHING. Every unlisted value maps to OTHER, so a new category shows as OTHER until
    ''' it gets a case.
    ''' </summary>
    Function RecommendationCategoryToString(ByVal recCategory As epcRecommendationType) As String
        Dim sRecCat As String
        Select Case recCategory
            Case epcRecommendationType.Heating : sRecCat = "HEATING"
            Case epcRecommendationType.Cooling : sRecCat = "COOLING"
            Case epcRecommendationType.HotWater : sRecCat = "HOT-WATER"
            Case epcRecommendationType.Lighting : sRecCat = "LIGHTING"
            Case epcRecommendationType.Renewables : sRecCat = "RENEWABLES"
            Case epcRecommendationType.Overheating : sRecCat = "OVERHEATING"
            Case epcRecommendationType.Envelope : sRecCat = "ENVELOPE"
            Case epcRecommendationType.FuelSwitching : sRecCat = "FUEL-SWITCHING"
            Case epcRecommendationType.Auxiliary : sRecCat = "AUXILIARY"
            Case Else : sRecCat = "OTHER"
        End Select
        Return sRecCat
    End Function

    ''' <summary>
    ''' Advisory sentence for each recommendation code. Any code without a case returns an empty
    ''' string, and RecommendationCodeToCodeString returns "USER" for the same values, so the two
    ''' functions treat unknown codes differently.
    ''' </summary>
    Function RecommendationCodeToString(ByVal recCode As epcRecommendationCode) As String
        Dim sRecommendCodeText As String
        Select Case recCode
            Case epcRecommendationCode.EPC_C1 : sRecommendCodeText = "The default chilller efficiency is chosen. It is recommended that the chiller system be investigated to gain an understanding of its efficiency and possible improvements."
            Case epcRecommendationCode.EPC_C2 : sRecommendCodeText = "Chiller efficiency is low. Consider upgrading chiller plant."
            Case epcRecommendationCode.EPC_C3 : sRecommendCodeText = "Ductwork leakage is greater than 10%. Inspect and seal ductwork"
            Case epcRecommendationCode.EPC_W1 : sRecommendCodeText = "Install more efficient water heater"
            Case epcRecommendationCode.EPC_W2 : sRecommendCodeText = "Consider installing replacing HWS system with point of use system"
            Case epcRecommendationCode.EPC_W3 : sRecommendCodeText = "Improve insulation on HWS storage"
            Case epcRecommendationCode.EPC_W4 : sRecommendCodeText = "Add time clock to HWS secondary circulation"
            Case epcRecommendationCode.EPC_E1 : sRecommendCodeText = "Some floors are poorly insulated - introduce and/or improve insulation. Add insulation to the exposed surfaces of floors adjacent to underground, unheated spaces or exterior."
            Case epcRecommendationCode.EPC_E2 : sRecommendCodeText = "Roof is poorly insulated. Install or improve insulation of roof."
            Case epcRecommendationCode.EPC_E3 : sRecommendCodeText = "Some solid walls are poorly insulated - introduce or improve internal wall insulation."
            Case epcRecommendationCode.EPC_E4 : sRecommendCodeText = "Some walls have uninsulated cavities - introduce cavity wall insulation."
            Case epcRecommendationCode.EPC_E5 : sRecommendCodeText = "Some windows have high U-values, consider installing secondary glazing"
            Case epcRecommendationCode.EPC_E6 : sRecommendCodeText = "Some loft spaces are poorly insulated - install/improve insulation."
            Case epcRecommendationCode.EPC_E7 : sRecommendCodeText = "Carry out a pressure test, identify and treat identified air leakage. Enter result in EPC calculation"
            Case epcRecommendationCode.EPC_E8 : sRecommendCodeText = "Some glazing is poorly insulated. Replace/improve glazing and/or frames."
            Case epcRecommendationCode.EPC_F1 : sRecommendCodeText = "Consider switching from oil or LPG to natural gas"
            Case epcRecommendationCode.EPC_F2 : sRecommendCodeText = "Consider converting the existing boiler from coal to natural gas"
            ' The F3 text has a tab character appended, so its returned string is one character
            ' longer than the sentence. Any exact string comparison against it must include that
            ' tab.
            Case epcRecommendationCode.EPC_F3 : sRecommendCodeText = "Consider switching from coal to biomass" & vbTab
            Case epcRecommendationCode.EPC_F4 : sRecommendCodeText = "Consider switching from oil or LPG to biomass"
            Case epcRecommendationCode.EPC_F5 : sRecommendCodeText = "Consider switching from gas to biomass"
            Case epcRecommendationCode.EPC_F6 : sRecommendCodeText = "Consider switching from coal to oil"
            Case epcRecommendationCode.EPC_H1 : sRecommendCodeText = "Consider replacing heating boiler plant with high efficiency type"
            Case epcRecommendationCode.EPC_H2 : sRecommendCodeText = "Add time control to heating system"
            Case epcRecommendationCode.EPC_H3 : sRecommendCodeText = "Consider replacing heating boiler plant with a condensing type"
            Case epcRecommendationCode.EPC_H4 : sRecommendCodeText = "The default heat generator efficiency is chosen. It is recommended that the heat generator system be investigated to gain an understanding of its efficiency and possible improvements."
            Case epcRecommendationCode.EPC_H5 : sRecommendCodeText = "Add local time control to heating system"
            Case epcRecommendationCode.EPC_H6 : sRecommendCodeText = "Add local temperature control to the heating system"
            Case epcRecommendationCode.EPC_H7 : sRecommendCodeText = "Add optimum start/stop to the heating system"
            Case epcRecommendationCode.EPC_H8 : sRecommendCodeText = "Add weather compensation controls to heating system"
            Case epcRecommendationCode.EPC_L1 : sRecommendCodeText = "Replace 38mm diameter (T12) fluorescent tubes on failure with 26mm (T8) tubes"
            Case epcRecommendationCode.EPC_L2 : sRecommendCodeText = "Replace tungsten GLS lamps with CFLs: Payback period dependent on hours of use"
            Case epcRecommendationCode.EPC_L3 : sRecommendCodeText = "Replace high-pressure mercury discharge lamps with plug-in SON replacements"
            Case epcRecommendationCode.EPC_L4 : sRecommendCodeText = "Replace tungsten GLS spotlights with low-voltage tungsten halogen: Payback period dependent on hours of use"
            Case epcRecommendationCode.EPC_L5 : sRecommendCodeText = "Consider replacing T8 lamps with retrofit T5 conversion kit."
            Case epcRecommendationCode.EPC_L6 : sRecommendCodeText = "Replace high-pressure mercury discharge lamps with complete new lamp/gear SON (DL)"
            Case epcRecommendationCode.EPC_L7 : sRecommendCodeText = "Introduce HF (high frequency) ballasts for fluorescent tubes: Reduced number of fittings required"
            Case epcRecommendationCode.EPC_V1 : sRecommendCodeText = "In some spaces, the solar gain limit in criterion 3 of ADL2A 2010 is exceeded, which might cause overheating. Consider solar control measures such as the application of reflective coating or shading devices to windows."
            Case epcRecommendationCode.EPC_R1 : sRecommendCodeText = "Consider installing a ground source heat pump"
            Case epcRecommendationCode.EPC_R2 : sRecommendCodeText = "Consider installing building mounted wind turbine(s)"
            Case epcRecommendationCode.EPC_R3 : sRecommendCodeText = "Consider installing solar water heating"
            Case epcRecommendationCode.EPC_R4 : sRecommendCodeText = "Consider installing PV"
            Case epcRecommendationCode.EPC_R5 : sRecommendCodeText = "Consider installing an air source heat pump"
            Case Else ' epcRecommendationCode.USER
                sRecommendCodeText = ""
        End Select
        Return sRecommendCodeText
    End Function

    ''' <summary>
    ''' Short code formed from the member name with the underscore replaced by a hyphen, so EPC_C1
    ''' gives "EPC-C1". Every value without a case returns "USER".
    ''' </summary>
    Function RecommendationCodeToCodeString(ByVal recCode As epcRecommendationCode) As String
        Dim sRecCodeText As String
        Select Case recCode
            Case epcRecommendationCode.EPC_C1 : sRecCodeText = "EPC-C1"
            Case epcRecommendationCode.EPC_C2 : sRecCodeText = "EPC-C2"
            Case epcRecommendationCode.EPC_C3 : sRecCodeText = "EPC-C3"
            Case epcRecommendationCode.EPC_W1 : sRecCodeText = "EPC-W1"
            Case epcRecommendationCode.EPC_W2 : sRecCodeText = "EPC-W2"
            Case epcRecommendationCode.EPC_W3 : sRecCodeText = "EPC-W3"
            Case epcRecommendationCode.EPC_W4 : sRecCodeText = "EPC-W4"
            Case epcRecommendationCode.EPC_E1 : sRecCodeText = "EPC-E1"
            Case epcRecommendationCode.EPC_E2 : sRecCodeText = "EPC-E2"
            Case epcRecommendationCode.EPC_E3 : sRecCodeText = "EPC-E3"
            Case epcRecommendationCode.EPC_E4 : sRecCodeText = "EPC-E4"
            Case epcRecommendationCode.EPC_E5 : sRecCodeText = "EPC-E5"
            Case epcRecommendationCode.EPC_E6 : sRecCodeText = "EPC-E6"
            Case epcRecommendationCode.EPC_E7 : sRecCodeText = "EPC-E7"
            Case epcRecommendationCode.EPC_E8 : sRecCodeText = "EPC-E8"
            Case epcRecommendationCode.EPC_F1 : sRecCodeText = "EPC-F1"
            Case epcRecommendationCode.EPC_F2 : sRecCodeText = "EPC-F2"
            Case epcRecommendationCode.EPC_F3 : sRecCodeText = "EPC-F3"
            Case epcRecommendationCode.EPC_F4 : sRecCodeText = "EPC-F4"
            Case epcRecommendationCode.EPC_F5 : sRecCodeText = "EPC-F5"
            Case epcRecommendationCode.EPC_F6 : sRecCodeText = "EPC-F6"
            Case epcRecommendationCode.EPC_H1 : sRecCodeText = "EPC-H1"
            Case epcRecommendationCode.EPC_H2 : sRecCodeText = "EPC-H2"
            Case epcRecommendationCode.EPC_H3 : sRecCodeText = "EPC-H3"
            Case epcRecommendationCode.EPC_H4 : sRecCodeText = "EPC-H4"
            Case epcRecommendationCode.EPC_H5 : sRecCodeText = "EPC-H5"
            Case epcRecommendationCode.EPC_H6 : sRecCodeText = "EPC-H6"
            Case epcRecommendationCode.EPC_H7 : sRecCodeText = "EPC-H7"
            Case epcRecommendationCode.EPC_H8 : sRecCodeText = "EPC-H8"
            Case epcRecommendationCode.EPC_L1 : sRecCodeText = "EPC-L1"
            Case epcRecommendationCode.EPC_L2 : sRecCodeText = "EPC-L2"
            Case epcRecommendationCode.EPC_L3 : sRecCodeText = "EPC-L3"
            Case epcRecommendationCode.EPC_L4 : sRecCodeText = "EPC-L4"
            Case epcRecommendationCode.EPC_L5 : sRecCodeText = "EPC-L5"
            Case epcRecommendationCode.EPC_L6 : sRecCodeText = "EPC-L6"
            Case epcRecommendationCode.EPC_L7 : sRecCodeText = "EPC-L7"
            Case epcRecommendationCode.EPC_V1 : sRecCodeText = "EPC-V1"
            Case epcRecommendationCode.EPC_R1 : sRecCodeText = "EPC-R1"
            Case epcRecommendationCode.EPC_R2 : sRecCodeText = "EPC-R2"
            Case epcRecommendationCode.EPC_R3 : sRecCodeText = "EPC-R3"
            Case epcRecommendationCode.EPC_R4 : sRecCodeText = "EPC-R4"
            Case epcRecommendationCode.EPC_R5 : sRecCodeText = "EPC-R5"
            Case Else ' epcRecommendationCode.USER
                sRecCodeText = "USER"
        End Select
        Return sRecCodeText
    End Function

    ''' <summary>
    ''' Full sentence describing where a recommendation came from. It covers the same three sources
    ''' as RecommendationSourceToCodeString, and unlisted values give an empty string.
    ''' </summary>
    Function RecommendationSourceToString(ByVal recSource As epcRecSource) As String
        Dim sRecSource As String
        Select Case recSource
            Case epcRecSource.CALC_IN : sRecSource = "Recommendation was included by the calculation"
            Case epcRecSource.USER_IN : sRecSource = "Recommendation was included by the user"
            Case epcRecSource.USER_OUT : sRecSource = "Recommendation was excluded by the user"
            Case Else : sRecSource = ""
        End Select
        Return sRecSource
    End Function

    ''' <summary>
    ''' Hyphenated keyword form of the same three sources shown as sentences by
    ''' RecommendationSourceToString. Unlisted values give an empty string.
    ''' </summary>
    Function RecommendationSourceToCodeString(ByVal recSource As epcRecSource) As String
        Dim sRecSource As String
        Select Case recSource
            Case epcRecSource.CALC_IN : sRecSource = "CALC-IN"
            Case epcRecSource.USER_IN : sRecSource = "USER-IN"
            Case epcRecSource.USER_OUT : sRecSource = "USER-OUT"
            Case Else : sRecSource = ""
        End Select
        Return sRecSource
    End Function

    ''' <summary>
    ''' Impact keyword. Unlike the source and reference functions, an unlisted value gives "UNKNOWN"
    ''' rather than an empty string.
    ''' </summary>
    Function RecommendationImpactToString(ByVal recImpact As epcImpact) As String
        Dim sRecSC As String
        Select Case recImpact
            Case epcImpact.HIGH : sRecSC = "HIGH"
            Case epcImpact.MEDIUM : sRecSC = "MEDIUM"
            Case epcImpact.LOW : sRecSC = "LOW"
            Case Else : sRecSC = "UNKNOWN"
        End Select
        Return sRecSC
    End Function

    ''' <summary>
    ''' Keyword for who supplied the recommendation. Values other than USER and CALC give an empty
    ''' string.
    ''' </summary>
    Function RecommendationSCToCodeString(ByVal recSC As epcSC) As String
        Dim sRecSC As String
        Select Case recSC
            Case epcSC.USER : sRecSC = "USER"
            Case epcSC.CALC : sRecSC = "CALC"
            Case Else : sRecSC = ""
        End Select
        Return sRecSC
    End Function

    ''' <summary>
    ''' The LONG and SHORT members carry an "epc" prefix that MEDIUM does not, but the output drops
    ''' it, so each case gives a bare keyword. Unlisted values give "UNKNOWN".
    ''' </summary>
    Function RecommendationPaybackToString(ByVal recPayback As epcPayBack) As String
        Dim sRecPayback As String
        Select Case recPayback
            Case epcPayBack.epcLONG : sRecPayback = "LONG"
            Case epcPayBack.MEDIUM : sRecPayback = "MEDIUM"
            Case epcPayBack.epcSHORT : sRecPayback = "SHORT"
            Case Else : sRecPayback = "UNKNOWN"
        End Select
        Return sRecPayback
    End Function

    ''' <summary>
    ''' Saving keyword. GOOD, FAIR and POOR map directly and anything else gives "UNKNOWN", whereas
    ''' STANDARDToString returns an empty string for values it does not list.
    ''' </summary>
    Function RecommendationSaveToString(ByVal recSave As epcSave) As String
        Dim sRecSave As String
        Select Case recSave
            Case epcSave.GOOD : sRecSave = "GOOD"
            Case epcSave.FAIR : sRecSave = "FAIR"
            Case epcSave.POOR : sRecSave = "POOR"
            Case Else : sRecSave = "UNKNOWN"
        End Select
        Return sRecSave
    End Function

    ''' <summary>
    ''' Hyphenated keyword for the object a recommendation refers to. Unlisted values give an empty
    ''' string.
    ''' </summary>
    Function RecommendationRefObjectToString(ByVal recRefObject As epcRefObjectType) As String
        Dim sRefObject As String
        Select Case recRefObject
            Case epcRefObjectType.WHOLE_BUILDING : sRefObject = "WHOLE-BUILDING"
            Case epcRefObjectType.HVAC_SYSTEM : sRefObject = "HVAC-SYSTEM"
            Case epcRefObjectType.DHW_GENERATOR : sRefObject = "DHW-GENERATOR"
            Case Else : sRefObject = ""
        End Select
        Return sRefObject
    End Function


    ''' <summary>
    ''' Upper-case language keyword for the two supported languages. Any other value gives an empty
    ''' string.
    ''' </summary>
    Function EPC_LANGUAGEToString(lang As epcLanguage) As String
        Dim s As String = ""
        Select Case lang
            Case epcLanguage.ENGLISH
                s = "ENGLISH"
            Case epcLanguage.WELSH
                s = "WELSH"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Transaction description with its reason in brackets. Unlisted values give an empty string.
    ''' </summary>
    Function TRANSACTION_TYPEToString(type As epcTransactionType) As String
        Dim s As String = ""
        Select Case type
            Case epcTransactionType.MandatoryIssueMarketedSale
                s = "Mandatory issue (Marketed sale)"
            Case epcTransactionType.MandatoryIssueNonMarketedSale
                s = "Mandatory issue (Non-marketed sale)"
            Case epcTransactionType.MandatoryIssuePropertyOnConstruction
                s = "Mandatory issue (Property on construction)"
            Case epcTransactionType.MandatoryIssuePropertyToLet
                s = "Mandatory issue (Property to let)"
            Case epcTransactionType.VoluntaryReIssue
                s = "Voluntary re-issue (A valid EPC is already lodged)"
            Case epcTransactionType.Voluntary
                s = "Voluntary (No legal requirement for an EPC)"
            Case epcTransactionType.MandatoryIssueDisplayInPublicBuilding
                s = "Mandatory issue (Display in public building)" '//v4.10;
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Access-restriction label. Any value other than the two listed gives an empty string.
    ''' </summary>
    Function RESTRICTED_ACCESS_XMLToString(type As epcRestrictedAccessXml) As String
        Dim s As String = ""
        Select Case type
            Case epcRestrictedAccessXml.NoRestriction
                s = "No restriction"
            Case epcRestrictedAccessXml.NoAccessAllowed
                s = "No access allowed"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Sentence-case Yes, No or Unknown; other values give an empty string.
    ''' </summary>
    Function AIR_CON_INSTALLEDToString(type As epcAirConInstalled) As String
        Dim s As String = ""
        Select Case type
            Case epcAirConInstalled.NO
                s = "No"
            Case epcAirConInstalled.YES
                s = "Yes"
            Case epcAirConInstalled.UNKNOWN
                s = "Unknown"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' EXACT is returned in upper case while the three band labels are in sentence case. Text built
    ''' from this function therefore mixes both styles, and unlisted values give an empty string.
    ''' </summary>
    Function AIR_CON_KWToString(type As epcAirConKw) As String
        Dim s As String = ""
        Select Case type
            Case epcAirConKw.EXACT
                s = "EXACT"
            Case epcAirConKw.BELOW_12KW
                s = "Below 12kW"
            Case epcAirConKw.BETWEEN_12KW_AND_250KW
                s = "Between 12kW and 250kW"
            Case epcAirConKw.GREATER_THAN_250KW
                s = "Greater than 250kW"
        End Select
        Return s
    End Function



    ''' <summary>
    ''' Inspection status label. Values not listed give an empty string.
    ''' </summary>
    Function AIR_CON_INSPECTIONToString(type As epcAirConInspection) As String
        Dim s As String = ""
        Select Case type
            Case epcAirConInspection.DONT_KNOW
                s = "Don't know"
            Case epcAirConInspection.YES_INSPECTION_COMPLETED
                s = "Yes - inspection completed"
            Case epcAirConInspection.YES_INSPECTION_COMMISSIONED
                s = "Yes - inspection commissioned"
            Case epcAirConInspection.NO_INSPECTION_COMPLETED_OR_COMMISSIONED
                s = "No inspection completed or commissioned"
            Case epcAirConInspection.NOT_RELEVANT
                s = "Not relevant"
        End Select
        Return s
    End Function


    ''' <summary>
    ''' Fuel label for the EPC fuel enum. DISTRICT_HEATING gives the plain "District Heating", the
    ''' same text that tpdxFuelTypeToStringBRUKL uses for all of its district heating fuels.
    ''' Unlisted values give an empty string.
    ''' </summary>
    Function MAIN_FUEL_TYPEToString(type As epcFuelType) As String
        Dim s As String = ""
        Select Case type
            Case epcFuelType.OTHER
                s = "Other"
            Case epcFuelType.NATURAL_GAS
                s = "Natural Gas"
            Case epcFuelType.LPG
                s = "LPG"
            Case epcFuelType.BIOGAS
                s = "Biogas"
            Case epcFuelType.OIL
                s = "Oil"
            Case epcFuelType.COAL
                s = "Coal"
            Case epcFuelType.ANTHRACITE
                s = "Anthracite"
            Case epcFuelType.SMOKELESS_FUEL
                s = "Smokeless Fuel (inc Coke)"
            Case epcFuelType.DUAL_FUEL
                s = "Dual Fuel Appliances (Mineral + Wood)"
            Case epcFuelType.BIOMASS
                s = "Biomass"
            Case epcFuelType.GRID_SUPPLIED_ELEC
                s = "Grid Supplied Electricity"
            Case epcFuelType.GRID_DISPLACED_ELEC
                s = "Grid Displaced Electricity"
            Case epcFuelType.WASTE_HEAT
                s = "Waste Heat"
            Case epcFuelType.DISTRICT_HEATING
                s = "District Heating"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Collapses every fuel for which FuelIsDistrictHeating returns True into the single text
    ''' "District Heating". All other fuels go to tpdxFuelTypeToString, so the exception that
    ''' function throws for unlisted fuels can still come out of here.
    ''' </summary>
    Function tpdxFuelTypeToStringBRUKL(type As FuelType) As String
        Dim s As String
        '//v4.10;
        'convert all the district heating codes to a single 'District Heating' description
        If FuelIsDistrictHeating(type) Then
            s = "District Heating"
        Else
            s = tpdxFuelTypeToString(type)
        End If
        Return s
    End Function


    ''' <summary>
    ''' Unlike most functions in this module, an unlisted value throws NotImplementedException
    ''' rather than returning an empty string. A new FuelType member needs a case here before it can
    ''' be converted, unless it is a district heating fuel converted only through the BRUKL variant.
    ''' </summary>
    Function tpdxFuelTypeToString(ByVal type As FuelType) As String
        Dim s As String = ""
        Select Case type
            Case FuelType.NaturalGas : s = "Natural Gas"
            Case FuelType.LPG : s = "LPG"
            Case FuelType.Biogas : s = "Biogas"
            Case FuelType.FuelOil : s = "Oil"
            Case FuelType.Coal : s = "Coal"
            Case FuelType.Anthracite : s = "Anthracite"
            Case FuelType.ManufacturedSmokelessFuel : s = "Smokeless Fuel (inc Coke)"
            Case FuelType.DualFuel : s = "Dual Fuel Appliances (Mineral + Wood)"
            Case FuelType.Biomass : s = "Biomass"
            Case FuelType.GridSuppliedElectricity : s = "Grid Supplied Electricity"
            Case FuelType.GridDisplacedElectricity : s = "Grid Displaced Electricity"
            Case FuelType.WasteHeat : s = "Waste Heat"
                'district heating
            Case FuelType.DistrictHeating : s = "District Heating: Specified Values"
            Case FuelType.DH21_Blr_B30D : s = "District Heating: Boilers that use B30D"
            Case FuelType.DH21_Blr_Biogas : s = "District Heating: Boilers that use biogas (landfill or sewage gas)"
            Case FuelType.DH21_Blr_Biomass : s = "District Heating: Boilers that use biomass"
            Case FuelType.DH21_Blr_Coal : s = "District Heating: Boilers that use coal"
            Case FuelType.DH21_Blr_FAME : s = "District Heating: Boilers that use FAME from animal/vegetable oils"
            Case FuelType.DH21_Blr_Gas : s = "District Heating: Boilers that use mains gas"
            Case FuelType.DH21_Blr_HVO : s = "District Heating: Boilers that use HVO from used cooking oil"
            Case FuelType.DH21_Blr_LPG : s = "District Heating: Boilers that use LPG"
            Case FuelType.DH21_Blr_MinOilBiodiesel : s = "District Heating: Boilers that can use mineral oil or biodiesel"
            Case FuelType.DH21_Blr_Oil : s = "District Heating: Boilers that use oil (assumes gas oil)"
            Case FuelType.DH21_ElecCHP2015plus_Export : s = "District Heating: Electricity generated by existing CHP (2015+), export only"
            Case FuelType.DH21_ElecCHP2015plus_Flex : s = "District Heating: Electricity generated by existing CHP (2015+), flexible operation"
            Case FuelType.DH21_ElecCHP2015plus_Standard : s = "District Heating: Electricity generated by existing CHP (2015+), standard"
            Case FuelType.DH21_ElecCHPNew_Export : s = "District Heating: Electricity generated by new CHP, export only"
            Case FuelType.DH21_ElecCHPNew_Flex : s = "District Heating: Electricity generated by new CHP, flexible operation"
            Case FuelType.DH21_ElecCHPNew_Standard : s = "District Heating: Electricity generated by new CHP, standard"
            Case FuelType.DH21_ElecCHPpre2015_Export : s = "District Heating: Electricity generated by existing CHP (pre-2015), export only"
            Case FuelType.DH21_ElecCHPpre2015_Flex : s = "District Heating: Electricity generated by existing CHP (pre-2015), flexible operation"
            Case FuelType.DH21_ElecCHPpre2015_Standard : s = "District Heating: Electricity generated by existing CHP (pre-2015), standard"
            Case FuelType.DH21_ElecHP : s = "District Heating: Electric Heat Pump"
            Case FuelType.DH21_ElecPumping : s = "District Heating: Electricity for pumping in distribution network"
            Case FuelType.DH21_Recover_Geothermal : s = "District Heating: Recovered from geothermal or other natural processes"
            Case FuelType.DH21_Recover_HighGradeProcess : s = "District Heating: High grade heat recovered from process"
            Case FuelType.DH21_Recover_LowGradeProcess : s = "District Heating: Low grade heat recovered from process"
            Case FuelType.DH21_Recover_PowerStation : s = "District Heating: Recovered from power stations"
            Case FuelType.DH21_Recover_WasteCombust : s = "District Heating: Recovered from waste combustion"
            ' This case has no statements, so Unassigned leaves s at its initial empty string
            ' instead of reaching the Case Else that throws.
            Case FuelType.Unassigned
            Case Else
                Throw New NotImplementedException()
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Building environment label. Values not listed give an empty string.
    ''' </summary>
    Function BUILDING_ENVIRONMENTToString(type As epcBuildingEnvironment) As String
        Dim s As String = ""
        Select Case type
            Case epcBuildingEnvironment.HeatingandNaturalVentilation
                s = "Heating and Natural Ventilation"
            Case epcBuildingEnvironment.HeatingandMechanicalVentilation
                s = "Heating and Mechanical Ventilation"
            Case epcBuildingEnvironment.AirConditioning
                s = "Air Conditioning"
            Case epcBuildingEnvironment.MixedModewithNaturalVentilation
                s = "Mixed-mode with Natural Ventilation"
            Case epcBuildingEnvironment.MixedModewithMechanicalVentilation
                s = "Mixed-mode with Mechanical Ventilation"
            Case epcBuildingEnvironment.Unconditioned
                s = "Unconditioned"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Rating index label. Any value other than the two listed gives an empty string.
    ''' </summary>
    Function INDEX_TYPEToString(type As epcIndexType) As String
        Dim s As String = ""
        Select Case type
            Case epcIndexType.AssetRating
                s = "Asset Rating"
            Case epcIndexType.OperationalRating
                s = "Operational Rating"
        End Select
        Return s
    End Function


    ''' <summary>
    ''' Context label. Any value other than the two listed gives an empty string.
    ''' </summary>
    Function CONTEXT_TYPEToString(type As epcContextType) As String
        Dim s As String = ""
        Select Case type
            Case epcContextType.ParticularBuilding
                s = "Particular building"
            Case epcContextType.RepresentativeUnit
                s = "Representative unit"
        End Select
        Return s
    End Function


    ''' <summary>
    ''' NOS level label. Undefined has its own text, and unlisted values give an empty string.
    ''' </summary>
    Function NOS_LEVELToString(type As epcNOSLevel) As String
        Dim s As String = ""
        Select Case type
            Case epcNOSLevel.Undefined
                s = "Undefined"
            Case epcNOSLevel.Level3
                s = "Level 3"
            Case epcNOSLevel.Level4
                s = "Level 4"
            Case epcNOSLevel.Level5 '//v4.10;
                s = "Level 5"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Qualification keyword for the three NOS levels. Any other value gives an empty string.
    ''' </summary>
    Function C_QUALIFICATIONSToString(type As epcQualifications) As String
        Dim s As String = ""
        Select Case type
            Case epcQualifications.NOS3
                s = "NOS3"
            Case epcQualifications.NOS4
                s = "NOS4"
            Case epcQualifications.NOS5 '//v4.10;
                s = "NOS5" '//v4.10;
        End Select
        Return s
    End Function


    ''' <summary>
    ''' Disclosure text describing the assessor's relation to the property or its owner. Unlisted
    ''' values give an empty string.
    ''' </summary>
    Function C_REL_PART_DISCToString(type As epcRelPartDisc) As String
        Dim s As String = ""
        Select Case type
            Case epcRelPartDisc.NOT_RELATED
                s = "Not related to the owner"
            Case epcRelPartDisc.RELATIVE_OF_OWNER
                s = "Relative of the owner"
            Case epcRelPartDisc.RELATIVE_OF_PROFESSIONAL
                s = "Relative of the professional dealing with the property transaction"
                'The following paragraphs were added for v4.9
            Case epcRelPartDisc.INDIRECT_RELATION
                s = "Indirect relation to the owner (e.g. relative employed/contracted by owner)"
            Case epcRelPartDisc.OCCUPIER
                s = "Occupier of the property"
            Case epcRelPartDisc.OWNER_OR_DIRECTOR
                s = "Owner or Director of the organisation dealing with the property transaction"
            Case epcRelPartDisc.EMPLOYED_BY_ORG
                s = "Employed by the organisation dealing with the property transaction"
            Case epcRelPartDisc.FINANCIAL_INTEREST
                s = "Financial interest in the property"
            Case epcRelPartDisc.EMPLOYED_BY_OWNER
                s = "Employed by the owner"
            Case epcRelPartDisc.CONTRACTED_FOR_ENERGY_ASSESSMENT
                s = "Contracted by the owner to provide other Energy Assessment services"
            Case epcRelPartDisc.CONTRACTED_FOR_OTHER
                s = "Contracted by the owner to provide other (non Energy Assessment) services"
            Case epcRelPartDisc.PREVIOUS_RELATION
                s = "Previous relation to the owner (e.g. employee/contractor)"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Source label for the main renewable. Any value other than the two listed gives an empty
    ''' string.
    ''' </summary>
    Function RENEWABLE_MAINToString(type As epcRenewableMain) As String
        Dim s As String = ""
        Select Case type
            Case epcRenewableMain.FROM_CALC
                s = "From calculation"
            Case epcRenewableMain.OTHER_NON_CALC
                s = "Other non-calculated"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Reverses CountryToEPCType for the four UK nations. Note that Scottish uses the adjective
    ''' form while the others use country names, and unlisted values give an empty string.
    ''' </summary>
    Function EPC_TYPEToString(type As epcType) As String
        Dim s As String = ""
        Select Case type
            Case epcType.England
                s = "England"
            Case epcType.Scottish
                s = "Scottish"
            Case epcType.NorthernIreland
                s = "Northern Ireland"
            Case epcType.Wales
                s = "Wales"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Upper-case standard keyword, including NOT APPLICABLE. Unlisted values give an empty string,
    ''' not the "UNKNOWN" that RecommendationSaveToString uses.
    ''' </summary>
    Function STANDARDToString(type As epcStandard) As String
        Dim s As String = ""
        Select Case type
            Case epcStandard.Good
                s = "GOOD"
            Case epcStandard.Fair
                s = "FAIR"
            Case epcStandard.Poor
                s = "POOR"
            Case epcStandard.NotApplicable
                s = "NOT APPLICABLE" ' v4.10
        End Select
        Return s
    End Function


    ''' <summary>
    ''' Upper-case YES or NO; any other value gives an empty string.
    ''' </summary>
    Function YESNOToString(ByVal type As epcYesNo) As String
        Dim s As String = ""
        Select Case type
            Case epcYesNo.YES : s = "YES"
            Case epcYesNo.NO : s = "NO"
        End Select
        Return s
    End Function


    ''' <summary>
    ''' Upper-case analysis keyword. An unlisted value throws ArgumentException rather than
    ''' returning an empty string, so every EPCAnalysis member a caller may pass needs a case here.
    ''' </summary>
    Function ANALYSISToString(type As EPCAnalysis) As String
        Dim s As String = ""
        Select Case type
            Case EPCAnalysis.Actual
                s = "ACTUAL"
            Case EPCAnalysis.Notional
                s = "NOTIONAL"
            Case EPCAnalysis.Reference
                s = "REFERENCE"
            Case EPCAnalysis.Typical
                s = "TYPICAL"
            Case EPCAnalysis.Prescriptive 'BER v0.6
                s = "PRESCRIPTIVE"
            Case Else
                Throw New ArgumentException()
        End Select
        Return s
    End Function

#End Region

    Sub TasAssert(t As Boolean)
    End Sub

End Module
