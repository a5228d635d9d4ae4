''' <summary>
''' The ToString lookups here never throw. A value without a case gives an empty string, or the
''' placeholder set before the Select, so callers must handle blank text.
''' </summary>
Public Module Functions

    ''' <summary>
    ''' Values start at 1, so a zero-initialised variable of this type matches no member.
    ''' AllElements is the last value, 10.
    ''' </summary>
    Enum WeightedUValueObjType
        ''' <summary>
        ''' Each member has an explicit value, so reordering the lines changes no number. A member
        ''' added without a value takes the previous value plus one. Inserted between Wall and
        ''' Floor, it would get 2 and share that value with Floor.
        ''' </summary>
        Wall = 1
        Floor = 2
        Roof = 3
        Windows = 4
        PedestrianDoors = 5
        VehicleAccessDoors = 6
        HighUsageEntranceDoors = 7
        S6FlatRoof = 8
        S6PitchedRoof = 9
        ''' <summary>
        ''' AllElements is numbered like the single elements, so it is an ordinary value and not a
        ''' flag that combines them. Combining members with Or gives unrelated numbers: Wall Or
        ''' Floor is 1 Or 2 = 3, which is Roof.
        ''' </summary>
        AllElements = 10
    End Enum

    ''' <summary>
    ''' A value with no case keeps the placeholder assigned before the Select.
    ''' </summary>
    Public Function BETypeToString(value As BuildingElementType) As String
        ' Assigning to the function name sets the result but does not return, so execution still
        ' reaches the Select. This first value survives only if no Case below assigns again. Many
        ' functions below work the same way, each with its own starting value.
        BETypeToString = "- Unassigned - "
        Select Case value
            Case BuildingElementType.ExternalWalls
                BETypeToString = "External Walls"
            Case BuildingElementType.CurtainWalling
                BETypeToString = "Curtain Walling"
            Case BuildingElementType.Windows
                BETypeToString = "Windows"
            Case BuildingElementType.ExposedAndGroundFloors
                BETypeToString = "Exposed and Ground Floors"
            Case BuildingElementType.Roof
                BETypeToString = "Roof"
            Case BuildingElementType.Rooflights
                BETypeToString = "Rooflights"
            Case BuildingElementType.RoofWindows
                BETypeToString = "Roof Windows"
            Case BuildingElementType.InternalWalls
                BETypeToString = "Internal Walls"
            Case BuildingElementType.InternalWindows
                BETypeToString = "Internal Windows"
            Case BuildingElementType.InternalFloors
                BETypeToString = "Internal Floors"
            Case BuildingElementType.PedestrianDoors
                BETypeToString = "Pedestrian Doors"
            Case BuildingElementType.DisplayWindows
                BETypeToString = "Display Windows"
            Case BuildingElementType.VehicleAccessDoors
                BETypeToString = "Vehicle Access Doors"
            Case BuildingElementType.HighUsageEntranceDoors
                BETypeToString = "High Usage Entrance Doors"
            ' Unassigned has its own Case, so its label does not depend on the placeholder
            ' assigned before the Select. Editing the placeholder leaves this label unchanged.
            Case BuildingElementType.Unassigned
                BETypeToString = "- Unassigned -"
        End Select
    End Function

    Public Function APDToString(value As APDType) As String
        ' The starting value is the enum's own name, so any member without a Case shows its
        ' identifier. A number that is not a defined member, such as 99, shows as "99". The
        ' fallback is therefore the raw name or number, not a fixed placeholder as in
        ' BETypeToString.
        APDToString = value.ToString()
        Select Case value
            ' The brackets only escape the identifier. The member is None, and this Case compares
            ' its value like any other.
            Case APDType.[None]
                APDToString = "None"
            Case APDType.ManualOn_AutoOff
                APDToString = "Manual On / Auto Off"
            Case APDType.ManualOn_Dimmed
                APDToString = "Manual On / Dimmed"
            Case APDType.AutoOn_AutoOff
                APDToString = "Auto On / Auto Off"
            Case APDType.AutoOn_Dimmed
                APDToString = "Auto On / Dimmed"
        End Select
    End Function

    ''' <summary>
    ''' UserDefined is shown as "User Defined". Its efficacy comes from the zone, not from
    ''' LampTypeEfficacyLookup.
    ''' </summary>
    Public Function ZoneLampTypeToString(value As ZoneLampType) As String
        ' As in APDToString, an unmatched value falls back to its enum name. For listed members
        ' the label can be much longer than the name: T12FluorHaloLow becomes the full
        ' halophosphate and ballast description.
        ZoneLampTypeToString = value.ToString()
        Select Case value
            Case ZoneLampType.UserDefined
                ZoneLampTypeToString = "User Defined"
            Case ZoneLampType.LED
                ZoneLampTypeToString = "LED"
            Case ZoneLampType.Tungsten
                ' The Tungsten member covers halogen lamps as well, as the label shows.
                ZoneLampTypeToString = "Tungsten and Halogen"
            Case ZoneLampType.FluorCompact
                ZoneLampTypeToString = "Fluorescent - compact"
            Case ZoneLampType.T12FluorHaloLow
                ZoneLampTypeToString = "T12 Fluorescent - halophosphate - low frequency ballast"
            Case ZoneLampType.T8FluorHaloLow
                ZoneLampTypeToString = "T8 Fluorescent - halophosphate - low frequency ballast"
            Case ZoneLampType.T8FluorHaloHigh
                ZoneLampTypeToString = "T8 Fluorescent - halophosphate - high frequency ballast"
            Case ZoneLampType.T8FluorTriHigh
                ZoneLampTypeToString = "T8 Fluorescent - triphosphor - high frequency ballast"
            Case ZoneLampType.MetalHalide
                ZoneLampTypeToString = "Metal Halide"
            Case ZoneLampType.HPMercury
                ZoneLampTypeToString = "High Pressure Mercury"
            Case ZoneLampType.HPSodium
                ZoneLampTypeToString = "High Pressure Sodium"
            Case ZoneLampType.T5FluorTriHigh
                ZoneLampTypeToString = "T5 Fluorescent - triphosphor - coated - high frequency ballast"
            ' FluorNoDetails has its own label but shares its efficacy pair with FluorCompact and
            ' HPMercury in LampTypeEfficacyLookup.
            Case ZoneLampType.FluorNoDetails
                ZoneLampTypeToString = "Fluorescent (no details)"
        End Select

    End Function

    Public Function DaylightControlToString(value As DaylightControlType) As String
        ' An unmatched DaylightControlType shows its enum name. Each listed label spells out the
        ' control, so None becomes "No Daylight Control" rather than "None".
        DaylightControlToString = value.ToString()
        Select Case value
            Case DaylightControlType.None
                DaylightControlToString = "No Daylight Control"
            Case DaylightControlType.Manual
                DaylightControlToString = "Manual Daylight Control"
            Case DaylightControlType.PhotocellOnOff
                DaylightControlToString = "Photocell Control On/Off"
            Case DaylightControlType.PhotocellDimming
                DaylightControlToString = "Photocell Control Dimming"
        End Select

    End Function

    ''' <summary>
    ''' Each label names a specific regulation edition, so moving to a new edition means editing
    ''' these strings.
    ''' </summary>
    Public Function BuildingRegulationToString(value As BuildingRegulationType) As String

        ' Unlike CountryToString, an unmatched value gives an empty string here, not the enum
        ' name. Callers that display the result must allow for blank text.
        BuildingRegulationToString = ""
        Select Case value
            Case BuildingRegulationType.EnglandAndWalesBuildingRegulationsPartL
                BuildingRegulationToString = "England and Wales Building Regulations Part L 2010"
            Case BuildingRegulationType.ScottishBuildingRegulations
                BuildingRegulationToString = "Scottish Building Regulations 2010"
            Case BuildingRegulationType.NorthernIrelandBuildingRegulations
                ' The Northern Ireland title names Part F, the same part
                ' CountryToBuildingRegsString returns for NorthernIreland. The England and Wales
                ' title says Part L, where the short form says Part L2.
                BuildingRegulationToString = "Northern Ireland Building Regulations Part F 2012"
            Case BuildingRegulationType.RepublicOfIrelandBuildingRegulations
                BuildingRegulationToString = "Ireland Building Regulations"
        End Select
    End Function

    Public Function CountryToString(value As CountryType) As String
        ' Falls back to the enum name. For the four listed countries the label only adds spaces
        ' and lowercase words, so EnglandAndWales gives "England and Wales".
        CountryToString = value.ToString()
        Select Case value
            Case CountryType.EnglandAndWales
                CountryToString = "England and Wales"
            Case CountryType.Scotland
                CountryToString = "Scotland"
            Case CountryType.NorthernIreland
                CountryToString = "Northern Ireland"
            Case CountryType.RepublicOfIreland
                CountryToString = "Republic of Ireland"
        End Select

    End Function

    ''' <summary>
    ''' These are short regulation part names. BuildingRegulationToString gives the longer titles,
    ''' and the two differ: Republic of Ireland is "Part L" here but "Ireland Building Regulations"
    ''' there.
    ''' </summary>
    Public Function CountryToBuildingRegsString(value As CountryType) As String
        ' Blank default, so a country without a Case gives an empty part name rather than its enum
        ' name.
        CountryToBuildingRegsString = ""
        Select Case value
            Case CountryType.EnglandAndWales
                CountryToBuildingRegsString = "Part L2"
            Case CountryType.Scotland
                CountryToBuildingRegsString = "Section 6"
            Case CountryType.NorthernIreland
                CountryToBuildingRegsString = "Part F"
            Case CountryType.RepublicOfIreland
                CountryToBuildingRegsString = "Part L"
        End Select
    End Function

    ''' <summary>
    ''' A country without a case leaves the result as Nothing, which for an enum is its zero value,
    ''' not an error.
    ''' </summary>
    Public Function CountryToBuildingRegsType(value As CountryType) As BuildingRegulationType
        CountryToBuildingRegsType = Nothing
        Select Case value
            Case CountryType.EnglandAndWales
                ' Each country maps to a member that BuildingRegulationToString labels, so the two
                ' can be chained. For Scotland this gives ScottishBuildingRegulations and then
                ' "Scottish Building Regulations 2010". A country with no Case ends at the zero
                ' value, and BuildingRegulationToString then labels whichever member has that
                ' value, or gives blank if none does.
                CountryToBuildingRegsType = BuildingRegulationType.EnglandAndWalesBuildingRegulationsPartL
            Case CountryType.Scotland
                CountryToBuildingRegsType = BuildingRegulationType.ScottishBuildingRegulations
            Case CountryType.NorthernIreland
                CountryToBuildingRegsType = BuildingRegulationType.NorthernIrelandBuildingRegulations
            Case CountryType.RepublicOfIreland
                CountryToBuildingRegsType = BuildingRegulationType.RepublicOfIrelandBuildingRegulations
        End Select
    End Function

    ''' <summary>
    ''' The Republic of Ireland certificate is labelled "BER"; all three UK countries share "EPC".
    ''' </summary>
    Public Function CountryToEPCString(value As CountryType) As String
        ' Starts blank, so a country without a Case gets no certificate label.
        CountryToEPCString = ""
        Select Case value
            ' A comma list in one Case matches any of its values. Another country that should show
            ' "EPC" only needs to be added to this list.
            Case CountryType.EnglandAndWales, CountryType.Scotland, CountryType.NorthernIreland
                CountryToEPCString = "EPC"
            Case CountryType.RepublicOfIreland
                CountryToEPCString = "BER"
        End Select
    End Function

    Public Function BuildingUseTypeToString(value As BuildingUseType) As String
        ' Blank default. Only the three listed use types have text, and the second joins three
        ' uses into one comma-separated label.
        BuildingUseTypeToString = ""
        Select Case value
            Case BuildingUseType.Residential
                BuildingUseTypeToString = "Residential"
            Case BuildingUseType.PlacesOfAssemblyOfficeShop
                BuildingUseTypeToString = "Places Of Assembly, Office, Shop"
            Case BuildingUseType.IndustrialAndStorage
                BuildingUseTypeToString = "Industrial and Storage"
        End Select
    End Function


    ''' <summary>
    ''' Roof_Lit is shown as "Top Lit". It is the same case that selects TLEfficacy in
    ''' LampTypeEfficacyLookup.
    ''' </summary>
    Public Function LitTypeToString(value As LitType) As String
        ' Blank default. The labels replace the underscore with a space, except that Roof_Lit
        ' reads as Top Lit.
        LitTypeToString = ""
        Select Case value
            Case LitType.No_Lit
                LitTypeToString = "No Lit"
            Case LitType.Side_Lit
                LitTypeToString = "Side Lit"
            Case LitType.Roof_Lit
                LitTypeToString = "Top Lit"
        End Select

    End Function

    Public Function BuildingCategoryTypeToString(value As BuildingCategoryType) As String
        ' Blank default. The labels do not follow the member names: ShellFitOut reads "Shell
        ' buildings", and Extensions becomes the longer insulation-envelope phrase.
        BuildingCategoryTypeToString = ""
        Select Case value
            Case BuildingCategoryType.ShellFitOut
                BuildingCategoryTypeToString = "Shell buildings"
            Case BuildingCategoryType.Extensions
                BuildingCategoryTypeToString = "Extensions to the insulation envelope"
            Case BuildingCategoryType.Other
                BuildingCategoryTypeToString = "Other buildings"
        End Select
    End Function

    ''' <summary>
    ''' Only the two NCM versions listed have labels; any other version gives an empty string.
    ''' </summary>
    Public Function NCMVersionToString(vNCM As NCMVersionNo) As String
        ' The label is built in the local res and copied to the function result once at the end.
        ' That makes the blank starting value what an unlisted version returns.
        Dim res As String = ""
        Select Case vNCM
            Case NCMVersionNo.vNCM4_0
                res = "NCM 4.0"
            Case NCMVersionNo.vNCM4_1
                res = "NCM 4.1"
        End Select

        NCMVersionToString = res
    End Function

    Public Function CIBSEBuildingUseTypeToString(value As CIBSEBuildingUseType) As String
        ' Falls back to the enum name. The office labels add the ventilation or conditioning mode
        ' that the member names leave out; for example, both OfficeType1 and OfficeType2 read
        ' "Naturally Ventilated".
        CIBSEBuildingUseTypeToString = value.ToString()
        Select Case value
            Case CIBSEBuildingUseType.OfficeType1
                CIBSEBuildingUseTypeToString = "Office Type 1 - Naturally Ventilated"
            Case CIBSEBuildingUseType.OfficeType2
                CIBSEBuildingUseTypeToString = "Office Type 2 - Naturally Ventilated"
            Case CIBSEBuildingUseType.OfficeType3
                CIBSEBuildingUseTypeToString = "Office Type 3 - Air Conditioned"
            Case CIBSEBuildingUseType.OfficeType4
                CIBSEBuildingUseTypeToString = "Office Type 4 - Air Conditioned, HQ-type"
            Case CIBSEBuildingUseType.Factory
                CIBSEBuildingUseTypeToString = "Factory"
            Case CIBSEBuildingUseType.School
                CIBSEBuildingUseTypeToString = "School"
            Case CIBSEBuildingUseType.Hospital
                CIBSEBuildingUseTypeToString = "Hospital"
            Case CIBSEBuildingUseType.Hotel
                CIBSEBuildingUseTypeToString = "Hotel"
            Case CIBSEBuildingUseType.Dwelling
                CIBSEBuildingUseTypeToString = "Dwelling"
        End Select
    End Function

    ''' <summary>
    ''' For members named "pfl", the label shows total floor area, which is storeys times the
    ''' per-floor area. Hotel_5Storey_600m2pfl gives 5 × 600 = 3000m². For "lt" members, the upper
    ''' storey count is used: Hospital_lt2Storey_500m2pfl gives 2 × 500 = 1000m².
    ''' </summary>
    Public Function CIBSEBuildingSizeTypeToString(value As CIBSEBuildingSizeType) As String
        ' An unlisted size falls back to its enum name. That name shows the raw figure from the
        ' member name, which for "pfl" members is the per-floor area, not the total.
        CIBSEBuildingSizeTypeToString = value.ToString()
        Select Case value
            ' The same label appears under several building uses. OfficeType1_2Storey_500m2 and
            ' OfficeType2_2Storey_500m2 both give "2 Storeys, 500m²". The text therefore cannot be
            ' mapped back to a single member.
            Case CIBSEBuildingSizeType.OfficeType1_1Storey_250m2
                ' In members without "pfl", the figure in the name is already the total.
                ' OfficeType1_4Storey_2000m2 therefore shows 2000m², not 4 × 2000.
                CIBSEBuildingSizeTypeToString = "1 Storey, 250m²"
            Case CIBSEBuildingSizeType.OfficeType1_2Storey_500m2
                CIBSEBuildingSizeTypeToString = "2 Storeys, 500m²"
            Case CIBSEBuildingSizeType.OfficeType1_4Storey_2000m2
                CIBSEBuildingSizeTypeToString = "4 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType1_6Storey_3000m2
                CIBSEBuildingSizeTypeToString = "6 Storeys, 3000m²"
            Case CIBSEBuildingSizeType.OfficeType2_2Storey_500m2
                CIBSEBuildingSizeTypeToString = "2 Storeys, 500m²"
            Case CIBSEBuildingSizeType.OfficeType2_2Storey_1000m2
                CIBSEBuildingSizeTypeToString = "2 Storeys, 1000m²"
            Case CIBSEBuildingSizeType.OfficeType2_4Storey_2000m2
                CIBSEBuildingSizeTypeToString = "4 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType2_8Storey_4000m2
                CIBSEBuildingSizeTypeToString = "8 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.OfficeType3_2Storey_2000m2
                CIBSEBuildingSizeTypeToString = "2 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType3_4Storey_4000m2
                CIBSEBuildingSizeTypeToString = "4 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.OfficeType3_6Storey_6000m2
                CIBSEBuildingSizeTypeToString = "6 Storeys, 6000m²"
            Case CIBSEBuildingSizeType.OfficeType3_8Storey_8000m2
                CIBSEBuildingSizeTypeToString = "8 Storeys, 8000m²"
            ' Office type 4 sizes are all 1000m² per floor, so each total is the storey bound
            ' times 1000. For example, lt12Storey gives 12000m².
            Case CIBSEBuildingSizeType.OfficeType4_lt2Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "2 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt4Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "4 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt8Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "8 Storeys, 8000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt12Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "12 Storeys, 12000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt16Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "16 Storeys, 16000m²"
            Case CIBSEBuildingSizeType.OfficeType4_lt20Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "20 Storeys, 20000m²"
            ' Factory sizes carry no storey count, so their labels show area alone.
            Case CIBSEBuildingSizeType.Factory_500m2
                CIBSEBuildingSizeTypeToString = "500m²"
            Case CIBSEBuildingSizeType.Factory_1500m2
                CIBSEBuildingSizeTypeToString = "1500m²"
            Case CIBSEBuildingSizeType.Factory_5000m2
                CIBSEBuildingSizeTypeToString = "5000m²"
            Case CIBSEBuildingSizeType.Factory_10000m2
                CIBSEBuildingSizeTypeToString = "10000m²"
            ' School_1Storey_500m2 has no "pfl", so its 500 is the total. The 2- and 3-storey
            ' school members below are per-floor and multiply by 1000, giving 2000m² and 3000m².
            Case CIBSEBuildingSizeType.School_1Storey_500m2
                CIBSEBuildingSizeTypeToString = "1 Storey, 500m²"
            Case CIBSEBuildingSizeType.School_1Storey_1000m2
                CIBSEBuildingSizeTypeToString = "1 Storey, 1000m²"
            Case CIBSEBuildingSizeType.School_2Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "2 Storeys, 2000m²"
            Case CIBSEBuildingSizeType.School_3Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "3 Storeys, 3000m²"
            Case CIBSEBuildingSizeType.Hospital_lt2Storey_500m2pfl
                CIBSEBuildingSizeTypeToString = "2 Storeys, 1000m²"
            Case CIBSEBuildingSizeType.Hospital_lt4Storey_1000m2pfl
                ' From lt4Storey on, the hospital per-floor area is 1000m² instead of 500m². The
                ' totals are the storey bound times 1000: 4000, 8000 and 12000m².
                CIBSEBuildingSizeTypeToString = "4 Storeys, 4000m²"
            Case CIBSEBuildingSizeType.Hospital_lt8Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "8 Storeys, 8000m²"
            Case CIBSEBuildingSizeType.Hospital_lt12Storey_1000m2pfl
                CIBSEBuildingSizeTypeToString = "12 Storeys, 12000m²"
            Case CIBSEBuildingSizeType.Hotel_1Storey_600m2pfl
                ' With one storey, the per-floor and total areas are equal, so 600m² reads the
                ' same either way.
                CIBSEBuildingSizeTypeToString = "1 Storey, 600m²"
            Case CIBSEBuildingSizeType.Hotel_2Storey_600m2pfl
                ' Hotel totals are storeys times 600: 2 storeys give 1200m², and 10 give 6000m².
                CIBSEBuildingSizeTypeToString = "2 Storeys, 1200m²"
            Case CIBSEBuildingSizeType.Hotel_5Storey_600m2pfl
                CIBSEBuildingSizeTypeToString = "5 Storeys, 3000m²"
            Case CIBSEBuildingSizeType.Hotel_10Storey_600m2pfl
                CIBSEBuildingSizeTypeToString = "10 Storeys, 6000m²"
            Case CIBSEBuildingSizeType.Dwelling_1Storey_80m2pfl
                CIBSEBuildingSizeTypeToString = "1 Storey, 80m²"
            Case CIBSEBuildingSizeType.Dwelling_2Storey_80m2pfl
                ' Dwelling_2Storey shows 2 × 80 = 160m², while the 1-storey member shows its
                ' single 80m² floor.
                CIBSEBuildingSizeTypeToString = "2 Storeys, 160m²"
            ' Apartment totals use the top storey of the range at 80m² per floor: 5 × 80 = 400,
            ' and 10 × 80 = 800.
            Case CIBSEBuildingSizeType.Dwelling_AptmtsStoreys1to5_80m2pfl
                CIBSEBuildingSizeTypeToString = "Apartments 1-5 Storeys, 400m²"
            Case CIBSEBuildingSizeType.Dwelling_AptmtsStoreys6to10_80m2pfl
                CIBSEBuildingSizeTypeToString = "Apartments 6-10 Storeys, 800m²"
        End Select
    End Function

    ''' <summary>
    ''' The unit of the result depends on z.bEfficacyLightingFunc: when True it is a lamp efficacy,
    ''' when False it is the zone's LampEfficiencyPer100Lux figure. Callers must read the same flag
    ''' to know which quantity they received.
    ''' </summary>
    Public Function LightingEfficacyEfficiencyLookup(z As Zone) As Double
        ' z must not be Nothing, since every path reads one of its members and would throw a
        ' NullReferenceException. The flag is read on each call, so the same zone can give either
        ' quantity depending on its state at that moment.
        If z.bEfficacyLightingFunc = True Then
            ' This UserDefined check repeats the one in LampTypeEfficacyLookup(z), so both must
            ' change together. For UserDefined lamps the table returns 0, so the zone's own
            ' LampEfficacy is used instead.
            If z.LampType = ZoneLampType.UserDefined Then
                LightingEfficacyEfficiencyLookup = z.LampEfficacy
            Else
                ' Any other lamp type gets its figure from the built-in table. A roof-lit zone
                ' gets the pair's TLEfficacy. A zone whose TopLitSideLit is none of the three
                ' handled lit types gets 0.
                LightingEfficacyEfficiencyLookup = LampTypeEfficacyLookup(z.LampType, z.TopLitSideLit)
            End If
        Else
            ' This branch ignores LampType entirely. Even a UserDefined zone returns
            ' LampEfficiencyPer100Lux, and LampEfficacy is not read.
            LightingEfficacyEfficiencyLookup = z.LampEfficiencyPer100Lux
        End If
    End Function

    ''' <summary>
    ''' Same as the UserDefined branch of LightingEfficacyEfficiencyLookup, but it ignores
    ''' bEfficacyLightingFunc, so it always returns an efficacy.
    ''' </summary>
    Public Function LampTypeEfficacyLookup(z As Zone) As Double
        ' As in the flag-based function, UserDefined skips the table; otherwise the table's zero
        ' pair for that type would be returned.
        If z.LampType = ZoneLampType.UserDefined Then
            LampTypeEfficacyLookup = z.LampEfficacy
        Else
            ' The call passes two arguments, so VB chooses the (ZoneLampType, LitType) overload.
            ' This is not a recursive call to the Zone version.
            LampTypeEfficacyLookup = LampTypeEfficacyLookup(z.LampType, z.TopLitSideLit)
        End If
    End Function

    ''' <summary>
    ''' Returns the built-in efficacy for a lamp type. No-lit and side-lit zones share SLNLEfficacy;
    ''' roof-lit zones take TLEfficacy. For example, LED gives 27.5 when side-lit and 33 when
    ''' roof-lit. An unlisted lamp type, or a lit type outside the three handled, returns 0.
    ''' </summary>
    Public Function LampTypeEfficacyLookup(ByVal LampType As ZoneLampType, ByVal lType As LitType) As Double
        ' Only a matching Case sets ed. If it is still Nothing afterwards, the lamp type has no
        ' entry, and the test below checks for that.
        Dim ed As HelperClasses.EfficacyData = Nothing
        Select Case LampType
            Case ZoneLampType.UserDefined
                ' UserDefined has no built-in figure, so it gets a zero pair. Callers that hold a
                ' Zone use LampEfficacy for this type instead.
                ed = New HelperClasses.EfficacyData(0, 0)
            Case ZoneLampType.LED
                ' Most pairs differ by a factor of 1.2, such as 27.5 and 33, or 35 and 42. Metal
                ' halide (25 and 39) and T8 triphosphor (36.3 and 43.5) do not, so edit each pair
                ' on its own rather than deriving one value from the other.
                ed = New HelperClasses.EfficacyData(27.5, 33)
            ' Each Case builds its own EfficacyData, so changing one lamp type's figures affects
            ' only that type, even where two pairs hold equal numbers.
            Case ZoneLampType.Tungsten
                ed = New HelperClasses.EfficacyData(7.5, 9)
            ' FluorCompact, HPMercury and FluorNoDetails each build the same pair, 22.5 and 27, in
            ' separate Cases. A change meant for all three must be made three times.
            Case ZoneLampType.FluorCompact
                ed = New HelperClasses.EfficacyData(22.5, 27)
            Case ZoneLampType.T12FluorHaloLow
                ed = New HelperClasses.EfficacyData(25, 30)
            Case ZoneLampType.T8FluorHaloLow
                ' T8FluorHaloLow builds the same pair as LED, 27.5 and 33, but in its own Case, so
                ' the two can be changed independently.
                ed = New HelperClasses.EfficacyData(27.5, 33)
            Case ZoneLampType.T8FluorHaloHigh
                ed = New HelperClasses.EfficacyData(32.5, 39)
            Case ZoneLampType.T8FluorTriHigh
                ed = New HelperClasses.EfficacyData(36.3, 43.5)
            Case ZoneLampType.MetalHalide
                ed = New HelperClasses.EfficacyData(25, 39)
            Case ZoneLampType.HPMercury
                ed = New HelperClasses.EfficacyData(22.5, 27)
            Case ZoneLampType.HPSodium
                ed = New HelperClasses.EfficacyData(35, 42)
            Case ZoneLampType.T5FluorTriHigh
                ed = New HelperClasses.EfficacyData(37.5, 45)
            Case ZoneLampType.FluorNoDetails
                ed = New HelperClasses.EfficacyData(22.5, 27)
        End Select
        ' ed stays Nothing only when LampType matches no case above; that gives 0 rather than an
        ' exception.
        If ed IsNot Nothing Then
            ' If lType is none of the three handled values, nothing is assigned. The function then
            ' returns its implicit default for Double, 0.
            Select Case lType
                Case LitType.No_Lit, LitType.Side_Lit
                    ' No_Lit and Side_Lit share one branch through the comma list, so an unlit
                    ' zone gets the same figure as a side-lit one, not a value of its own.
                    LampTypeEfficacyLookup = ed.SLNLEfficacy
                Case LitType.Roof_Lit
                    LampTypeEfficacyLookup = ed.TLEfficacy
            End Select
        Else
            LampTypeEfficacyLookup = 0
        End If
    End Function

    ''' <summary>
    ''' Matching ignores case because the input is lowercased first; "London TRY" and "london try"
    ''' both map to London. Whitespace is not trimmed, so " london try" or a name without the " try"
    ''' suffix gives Unknown.
    ''' </summary>
    Public Function StringToWeatherFile(value As String) As WeatherFileEnum
        ' value is passed ByVal, so lowercasing it here changes only the local copy, not the
        ' caller's variable.
        value = LCase(value)
        ' Unknown is set before matching, so every string that fits no Case, an empty one
        ' included, returns it.
        StringToWeatherFile = WeatherFileEnum.Unknown
        Select Case value
            ' Case strings must be lowercase because the input is already lowercased. A Case
            ' written with a capital letter could never match.
            Case "belfast try"
                StringToWeatherFile = WeatherFileEnum.Belfast
            Case "birmingham try"
                StringToWeatherFile = WeatherFileEnum.Birmingham
            Case "cardiff try"
                StringToWeatherFile = WeatherFileEnum.Cardiff
            Case "edinburgh try"
                StringToWeatherFile = WeatherFileEnum.Edinburgh
            Case "glasgow try"
                StringToWeatherFile = WeatherFileEnum.Glasgow
            Case "leeds try"
                StringToWeatherFile = WeatherFileEnum.Leeds
            Case "london try"
                StringToWeatherFile = WeatherFileEnum.London
            Case "manchester try"
                StringToWeatherFile = WeatherFileEnum.Manchester
            Case "newcastle try"
                StringToWeatherFile = WeatherFileEnum.Newcastle
            Case "norwich try"
                StringToWeatherFile = WeatherFileEnum.Norwich
            Case "nottingham try"
                StringToWeatherFile = WeatherFileEnum.Nottingham
            Case "plymouth try"
                StringToWeatherFile = WeatherFileEnum.Plymouth
            Case "southampton try"
                StringToWeatherFile = WeatherFileEnum.Southampton
            Case "swindon try"
                StringToWeatherFile = WeatherFileEnum.Swindon
        End Select
    End Function

    ''' <summary>
    ''' Produces the three-letter location code used in BRUKL output. Unknown, or any value without
    ''' a case, gives an empty string.
    ''' </summary>
    Public Function WeatherFileEnumToBRUKLString(value As WeatherFileEnum) As String
        ' CInt gives the member's number, and LCase turns that number into its digit text, which
        ' has no letters to change. The assignment converts the text back to the enum, so for
        ' London value ends as London again and the Select sees the original value.
        value = LCase(CInt(value))
        Select Case value
            Case WeatherFileEnum.Belfast
                ' Each code here is the first three letters of the city name in capitals. For
                ' example, Nottingham gives NOT, Norwich gives NOR and Newcastle gives NEW.
                WeatherFileEnumToBRUKLString = "BEL"
            Case WeatherFileEnum.Birmingham
                WeatherFileEnumToBRUKLString = "BIR"
            Case WeatherFileEnum.Cardiff
                WeatherFileEnumToBRUKLString = "CAR"
            Case WeatherFileEnum.Edinburgh
                WeatherFileEnumToBRUKLString = "EDI"
            Case WeatherFileEnum.Glasgow
                WeatherFileEnumToBRUKLString = "GLA"
            Case WeatherFileEnum.Leeds
                WeatherFileEnumToBRUKLString = "LEE"
            Case WeatherFileEnum.London
                WeatherFileEnumToBRUKLString = "LON"
            Case WeatherFileEnum.Manchester
                WeatherFileEnumToBRUKLString = "MAN"
            Case WeatherFileEnum.Newcastle
                WeatherFileEnumToBRUKLString = "NEW"
            Case WeatherFileEnum.Norwich
                WeatherFileEnumToBRUKLString = "NOR"
            Case WeatherFileEnum.Nottingham
                WeatherFileEnumToBRUKLString = "NOT"
            Case WeatherFileEnum.Plymouth
                WeatherFileEnumToBRUKLString = "PLY"
            Case WeatherFileEnum.Southampton
                WeatherFileEnumToBRUKLString = "SOU"
            Case WeatherFileEnum.Swindon
                WeatherFileEnumToBRUKLString = "SWI"
            ' The blank result for an unmatched value is set in Case Else rather than before the
            ' Select, but the effect is the same as the blank defaults elsewhere.
            Case Else
                WeatherFileEnumToBRUKLString = ""
        End Select
    End Function

    Public Function brStageTypeToString(ByVal value As brStageType) As String

        ' Blank default, so a stage other than AsDesigned or AsBuilt gives no text.
        brStageTypeToString = ""
        Select Case value
            Case brStageType.AsDesigned
                brStageTypeToString = "As designed"
            Case brStageType.AsBuilt
                brStageTypeToString = "As built"
        End Select
    End Function

    Public Function TBDZoneGroupTypeToString(value As TBD.ZoneGroupType) As String
        ' Blank default, so any group type without a Case gives no text.
        TBDZoneGroupTypeToString = ""
        Select Case value
            Case TBD.ZoneGroupType.ZoneGroups
                TBDZoneGroupTypeToString = "Zone Groups"
            Case TBD.ZoneGroupType.HVACGroups
                TBDZoneGroupTypeToString = "HVAC Groups"
            Case TBD.ZoneGroupType.Output
                ' The Output member is shown as "Output Groups", to match the wording of the other
                ' group types.
                TBDZoneGroupTypeToString = "Output Groups"
            Case TBD.ZoneGroupType.ZoneSets
                TBDZoneGroupTypeToString = "Zone Sets"
        End Select
    End Function

    ''' <summary>
    ''' Labels are uppercase tokens with hyphens, such as "HOT-WATER" and "FUEL-SWITCHING". Any
    ''' category without a case, including a new one, is reported as "OTHER".
    ''' </summary>
    Public Function RecommendationCategoryToString(recCategory As UKBRData.epcRecommendationType)
        ' The declaration has no As clause, so callers receive the label typed as Object holding a
        ' String. Each Return leaves at once, so only the matching Case runs.
        Select Case recCategory
            Case epcRecommendationType.Heating : Return "HEATING"
            Case epcRecommendationType.Cooling : Return "COOLING"
            Case epcRecommendationType.HotWater : Return "HOT-WATER"
            Case epcRecommendationType.Lighting : Return "LIGHTING"
            Case epcRecommendationType.Renewables : Return "RENEWABLES"
            Case epcRecommendationType.Overheating : Return "OVERHEATING"
            Case epcRecommendationType.Envelope : Return "ENVELOPE"
            Case epcRecommendationType.FuelSwitching : Return "FUEL-SWITCHING"
            Case epcRecommendationType.Auxiliary : Return "AUXILIARY"
            ' With Case Else, every path returns a non-empty token, so this lookup never gives
            ' blank text.
            Case Else : Return "OTHER"
        End Select


    End Function

    ''' <summary>
    ''' Every code listed here must also appear in RecommendationCodeToCodeString, or its text and
    ''' its code will disagree. Codes with no case here, such as user recommendations, return an
    ''' empty string.
    ''' </summary>
    Public Function RecommendationCodeToString(recCode As UKBRData.epcRecommendationCode) As String
        Dim recCodeLookup As New Dictionary(Of UKBRData.epcRecommendationCode, String)

        'COOLING
        Select Case recCode
            ' Each Case returns directly, so the group headings between Cases are only comments
            ' and do not affect the result.
            Case epcRecommendationCode.EPC_C1
                Return "The default chilller efficiency is chosen. It is recommended that the chiller system be investigated to gain an understanding of its efficiency and possible improvements."
            Case epcRecommendationCode.EPC_C2
                Return "Chiller efficiency is low. Consider upgrading chiller plant."
            Case epcRecommendationCode.EPC_C3
                Return "Ductwork leakage is greater than 10%. Inspect and seal ductwork"
                'HOT WATER
            Case epcRecommendationCode.EPC_W1
                Return "Install more efficient water heater"
            Case epcRecommendationCode.EPC_W2
                Return "Consider installing replacing HWS system with point of use system"
            Case epcRecommendationCode.EPC_W3
                Return "Improve insulation on HWS storage"
            Case epcRecommendationCode.EPC_W4
                Return "Add time clock to HWS secondary circulation"
                'ENVELOPE
            Case epcRecommendationCode.EPC_E1
                Return "Some floors are poorly insulated - introduce and/or improve insulation. Add insulation to the exposed surfaces of floors adjacent to underground, unheated spaces or exterior."
            Case epcRecommendationCode.EPC_E2
                Return "Roof is poorly insulated. Install or improve insulation of roof."
            Case epcRecommendationCode.EPC_E3
                Return "Some solid walls are poorly insulated - introduce or improve internal wall insulation."
            Case epcRecommendationCode.EPC_E4
                Return "Some walls have uninsulated cavities - introduce cavity wall insulation."
            Case epcRecommendationCode.EPC_E5
                Return "Some windows have high U-values, consider installing secondary glazing"
            Case epcRecommendationCode.EPC_E6
                Return "Some loft spaces are poorly insulated - install/improve insulation."
            Case epcRecommendationCode.EPC_E7
                Return "Carry out a pressure test, identify and treat identified air leakage. Enter result in EPC calculation"
            Case epcRecommendationCode.EPC_E8
                Return "Some glazing is poorly insulated. Replace/improve glazing and/or frames."
                'FUEL-SWITCHING
            Case epcRecommendationCode.EPC_F1
                Return "Consider switching from oil or LPG to natural gas"
            Case epcRecommendationCode.EPC_F2
                Return "Consider converting the existing boiler from coal to natural gas"
            Case epcRecommendationCode.EPC_F3
                Return "Consider switching from coal to biomass" & vbTab
            Case epcRecommendationCode.EPC_F4
                Return "Consider switching from oil or LPG to biomass"
            Case epcRecommendationCode.EPC_F5
                Return "Consider switching from gas to biomass"
            Case epcRecommendationCode.EPC_F6
                Return "Consider switching from coal to oil"
                'HEATING
            Case epcRecommendationCode.EPC_H1
                Return "Consider replacing heating boiler plant with high efficiency type"
            Case epcRecommendationCode.EPC_H2
                Return "Add time control to heating system"
            Case epcRecommendationCode.EPC_H3
                Return "Consider replacing heating boiler plant with a condensing type"
            Case epcRecommendationCode.EPC_H4
                Return "The default heat generator efficiency is chosen. It is recommended that the heat generator system be investigated to gain an understanding of its efficiency and possible improvements."
            Case epcRecommendationCode.EPC_H5
                Return "Add local time control to heating system"
            Case epcRecommendationCode.EPC_H6
                Return "Add local temperature control to the heating system"
            Case epcRecommendationCode.EPC_H7
                Return "Add optimum start/stop to the heating system"
            Case epcRecommendationCode.EPC_H8
                Return "Add weather compensation controls to heating system"
                'LIGHTING
            Case epcRecommendationCode.EPC_L1
                Return "Replace 38mm diameter (T12) fluorescent tubes on failure with 26mm (T8) tubes"
            Case epcRecommendationCode.EPC_L2
                Return "Replace tungsten GLS lamps with CFLs: Payback period dependent on hours of use"
            Case epcRecommendationCode.EPC_L3
                Return "Replace high-pressure mercury discharge lamps with plug-in SON replacements"
            Case epcRecommendationCode.EPC_L4
                Return "Replace tungsten GLS spotlights with low-voltage tungsten halogen: Payback period dependent on hours of use"
            Case epcRecommendationCode.EPC_L5
                Return "Consider replacing T8 lamps with retrofit T5 conversion kit."
            Case epcRecommendationCode.EPC_L6
                Return "Replace high-pressure mercury discharge lamps with complete new lamp/gear SON (DL)"
            Case epcRecommendationCode.EPC_L7
                Return "Introduce HF (high frequency) ballasts for fluorescent tubes: Reduced number of fittings required"
                'VENTILATION
            Case epcRecommendationCode.EPC_V1
                ' The V1 text comes under a VENTILATION heading, but the string itself describes
                ' overheating from solar gain.
                Return "In some spaces, the solar gain limit in criterion 3 of ADL2A 2010 is exceeded, which might cause overheating. Consider solar control measures such as the application of reflective coating or shading devices to windows."
                'RENEWABLES
            Case epcRecommendationCode.EPC_R1
                Return "Consider installing a ground source heat pump"
            Case epcRecommendationCode.EPC_R2
                Return "Consider installing building mounted wind turbine(s)"
            Case epcRecommendationCode.EPC_R3
                Return "Consider installing solar water heating"
            Case epcRecommendationCode.EPC_R4
                Return "Consider installing PV"
            Case epcRecommendationCode.EPC_R5
                Return "Consider installing an air source heat pump"
                'USER
            Case Else
                ' User recommendations and any other unlisted code give blank text.
                ' RecommendationCodeToCodeString gives "USER" for the same codes, so blank text
                ' alone does not identify the code.
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Code strings are the enum names with the underscore replaced by a hyphen, so EPC_C1 becomes
    ''' "EPC-C1". Any code not listed is reported as "USER", which matches the empty text returned
    ''' by RecommendationCodeToString.
    ''' </summary>
    Public Function RecommendationCodeToCodeString(recCode As UKBRData.epcRecommendationCode) As String
        Dim recCodeLookup As New Dictionary(Of UKBRData.epcRecommendationCode, String)

        'COOLING
        Select Case recCode
            ' This Case list mirrors RecommendationCodeToString entry for entry, under the same
            ' group headings, so a code added to one needs adding to the other.
            Case epcRecommendationCode.EPC_C1
                Return "EPC-C1"
            Case epcRecommendationCode.EPC_C2
                Return "EPC-C2"
            Case epcRecommendationCode.EPC_C3
                Return "EPC-C3"
                'HOT WATER
            Case epcRecommendationCode.EPC_W1
                Return "EPC-W1"
            Case epcRecommendationCode.EPC_W2
                Return "EPC-W2"
            Case epcRecommendationCode.EPC_W3
                Return "EPC-W3"
            Case epcRecommendationCode.EPC_W4
                Return "EPC-W4"
                'ENVELOPE
            Case epcRecommendationCode.EPC_E1
                Return "EPC-E1"
            Case epcRecommendationCode.EPC_E2
                Return "EPC-E2"
            Case epcRecommendationCode.EPC_E3
                Return "EPC-E3"
            Case epcRecommendationCode.EPC_E4
                Return "EPC-E4"
            Case epcRecommendationCode.EPC_E5
                Return "EPC-E5"
            Case epcRecommendationCode.EPC_E6
                Return "EPC-E6"
            Case epcRecommendationCode.EPC_E7
                Return "EPC-E7"
            Case epcRecommendationCode.EPC_E8
                Return "EPC-E8"
                'FUEL-SWITCHING
            Case epcRecommendationCode.EPC_F1
                Return "EPC-F1"
            Case epcRecommendationCode.EPC_F2
                Return "EPC-F2"
            Case epcRecommendationCode.EPC_F3
                Return "EPC-F3"
            Case epcRecommendationCode.EPC_F4
                Return "EPC-F4"
            Case epcRecommendationCode.EPC_F5
                Return "EPC-F5"
            Case epcRecommendationCode.EPC_F6
                Return "EPC-F6"
                'HEATING
            Case epcRecommendationCode.EPC_H1
                Return "EPC-H1"
            Case epcRecommendationCode.EPC_H2
                Return "EPC-H2"
            Case epcRecommendationCode.EPC_H3
                Return "EPC-H3"
            Case epcRecommendationCode.EPC_H4
                Return "EPC-H4"
            Case epcRecommendationCode.EPC_H5
                Return "EPC-H5"
            Case epcRecommendationCode.EPC_H6
                Return "EPC-H6"
            Case epcRecommendationCode.EPC_H7
                Return "EPC-H7"
            Case epcRecommendationCode.EPC_H8
                Return "EPC-H8"
                'LIGHTING
            Case epcRecommendationCode.EPC_L1
                Return "EPC-L1"
            Case epcRecommendationCode.EPC_L2
                Return "EPC-L2"
            Case epcRecommendationCode.EPC_L3
                Return "EPC-L3"
            Case epcRecommendationCode.EPC_L4
                Return "EPC-L4"
            Case epcRecommendationCode.EPC_L5
                Return "EPC-L5"
            Case epcRecommendationCode.EPC_L6
                Return "EPC-L6"
            Case epcRecommendationCode.EPC_L7
                Return "EPC-L7"
                'VENTILATION
            Case epcRecommendationCode.EPC_V1
                Return "EPC-V1"
                'RENEWABLES
            Case epcRecommendationCode.EPC_R1
                Return "EPC-R1"
            Case epcRecommendationCode.EPC_R2
                Return "EPC-R2"
            Case epcRecommendationCode.EPC_R3
                Return "EPC-R3"
            Case epcRecommendationCode.EPC_R4
                Return "EPC-R4"
            Case epcRecommendationCode.EPC_R5
                Return "EPC-R5"
                'USER
            Case Else
                ' The fallback here is non-blank, unlike the text lookup, so every code gets some
                ' token.
                Return "USER"
        End Select
    End Function

    ''' <summary>
    ''' Gives the long description of a source. RecommendationSourceToCodeString gives the matching
    ''' short token, so the two must cover the same members. Values without a case give an empty
    ''' string.
    ''' </summary>
    Public Function RecommendationSourceToString(recSource As UKBRData.epcRecSource) As String
        Select Case recSource
            ' Of the three sources, one is inclusion by the calculation and two are user choices
            ' to include or exclude. The matching short tokens come from
            ' RecommendationSourceToCodeString.
            Case epcRecSource.CALC_IN : Return "Recommendation was included by the calculation"
            Case epcRecSource.USER_IN : Return "Recommendation was included by the user"
            Case epcRecSource.USER_OUT : Return "Recommendation was excluded by the user"
        End Select
        ' Reached only when no Case has returned. With no Case Else, this line supplies the blank
        ' fallback.
        Return ""
    End Function

    ''' <summary>
    ''' The tokens swap the enum's underscore for a hyphen: CALC_IN becomes "CALC-IN".
    ''' </summary>
    Public Function RecommendationSourceToCodeString(recSource As UKBRData.epcRecSource) As String
        Select Case recSource
            Case epcRecSource.CALC_IN : Return "CALC-IN"
            Case epcRecSource.USER_IN : Return "USER-IN"
            Case epcRecSource.USER_OUT : Return "USER-OUT"
        End Select
        ' Same blank fallback as RecommendationSourceToString, so an unlisted source gives empty
        ' text from both.
        Return ""
    End Function

    ''' <summary>
    ''' Values with no case give "UNKNOWN" rather than an empty string, unlike the source and SC
    ''' lookups.
    ''' </summary>
    Public Function RecommendationImpactToString(recImpact As UKBRData.epcImpact) As String
        Select Case recImpact
            ' Each label equals its member name, so HIGH gives "HIGH".
            Case epcImpact.HIGH : Return "HIGH"
            Case epcImpact.MEDIUM : Return "MEDIUM"
            Case epcImpact.LOW : Return "LOW"
            Case Else : Return "UNKNOWN"
        End Select
    End Function

    Public Function RecommendationSCToCodeString(recSC As UKBRData.epcSC) As String
        Select Case recSC
            ' Both tokens equal their member names. There is no Case Else, so the Return after the
            ' Select gives blank for any other value.
            Case epcSC.USER : Return "USER"
            Case epcSC.CALC : Return "CALC"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The enum members carry an "epc" prefix for LONG and SHORT only. The output drops it, so
    ''' every label is a bare word.
    ''' </summary>
    Public Function RecommendationPaybackToString(recPayback As UKBRData.epcPayBack) As String
        Select Case recPayback
            Case epcPayBack.epcLONG : Return "LONG"
            Case epcPayBack.MEDIUM : Return "MEDIUM"
            Case epcPayBack.epcSHORT : Return "SHORT"
            ' An unmatched payback gives UNKNOWN, the same fallback the impact and save lookups
            ' use.
            Case Else : Return "UNKNOWN"
        End Select
    End Function

    Public Function RecommendationSaveToString(recSave As UKBRData.epcSave) As String
        Select Case recSave
            ' Each label equals its member name, and unmatched values reach Case Else and give
            ' UNKNOWN.
            Case epcSave.GOOD : Return "GOOD"
            Case epcSave.FAIR : Return "FAIR"
            Case epcSave.POOR : Return "POOR"
            Case Else : Return "UNKNOWN"
        End Select
    End Function

    ''' <summary>
    ''' Only three reference-object types have labels; all others give an empty string.
    ''' </summary>
    Public Function RecommendationRefObjectToString(recRefObject As UKBRData.epcRefObjectType) As String
        Select Case recRefObject
            ' The tokens swap the enum's underscores for hyphens, as the source tokens do, so
            ' HVAC_SYSTEM becomes "HVAC-SYSTEM".
            Case epcRefObjectType.WHOLE_BUILDING : Return "WHOLE-BUILDING"
            Case epcRefObjectType.HVAC_SYSTEM : Return "HVAC-SYSTEM"
            Case epcRefObjectType.DHW_GENERATOR : Return "DHW-GENERATOR"
            Case Else : Return ""
        End Select
    End Function

    Public Function EPC_LANGUAGEToString(ByVal lang As epcLanguage) As String

        ' Blank default. Only English and Welsh have labels, both in capitals.
        EPC_LANGUAGEToString = ""
        Select Case lang
            Case epcLanguage.ENGLISH
                EPC_LANGUAGEToString = "ENGLISH"
            Case epcLanguage.WELSH
                EPC_LANGUAGEToString = "WELSH"
        End Select
    End Function

    Public Function TRANSACTION_TYPEToString(ByVal type As epcTransactionType) As String

        ' Blank default. The four mandatory labels share the prefix "Mandatory issue", with the
        ' situation in brackets. The two voluntary labels say in brackets why no mandatory issue
        ' applies.
        TRANSACTION_TYPEToString = ""
        Select Case type
            Case epcTransactionType.MandatoryIssueMarketedSale
                TRANSACTION_TYPEToString = "Mandatory issue (Marketed sale)"
            Case epcTransactionType.MandatoryIssueNonMarketedSale
                TRANSACTION_TYPEToString = "Mandatory issue (Non-marketed sale)"
            Case epcTransactionType.MandatoryIssuePropertyOnConstruction
                TRANSACTION_TYPEToString = "Mandatory issue (Property on construction)"
            Case epcTransactionType.MandatoryIssuePropertyToLet
                TRANSACTION_TYPEToString = "Mandatory issue (Property to let)"
            Case epcTransactionType.VoluntaryReIssue
                ' The bracketed note that a valid EPC is already lodged is what separates this
                ' label from the plain Voluntary one below.
                TRANSACTION_TYPEToString = "Voluntary re-issue (A valid EPC is already lodged)"
            Case epcTransactionType.Voluntary
                TRANSACTION_TYPEToString = "Voluntary (No legal requirement for an EPC)"
        End Select
    End Function

    Public Function RESTRICTED_ACCESS_XMLToString(ByVal type As epcRestrictedAccessXml) As String

        ' Blank default for any restriction value other than the two listed.
        RESTRICTED_ACCESS_XMLToString = ""
        Select Case type
            Case epcRestrictedAccessXml.NoRestriction
                RESTRICTED_ACCESS_XMLToString = "No restriction"
            Case epcRestrictedAccessXml.NoAccessAllowed
                RESTRICTED_ACCESS_XMLToString = "No access allowed"
        End Select
    End Function

    Public Function AIR_CON_INSTALLEDToString(ByVal type As epcAirConInstalled) As String

        ' Blank default. The three listed values read in sentence case, unlike the uppercase
        ' member names.
        AIR_CON_INSTALLEDToString = ""
        Select Case type
            Case epcAirConInstalled.NO
                AIR_CON_INSTALLEDToString = "No"
            Case epcAirConInstalled.YES
                AIR_CON_INSTALLEDToString = "Yes"
            Case epcAirConInstalled.UNKNOWN
                AIR_CON_INSTALLEDToString = "Unknown"
        End Select
    End Function

    ''' <summary>
    ''' EXACT is returned as an uppercase token, while the three bands are sentence-case text with
    ''' kW limits.
    ''' </summary>
    Public Function AIR_CON_KWToString(ByVal type As epcAirConKw) As String

        ' Blank default for any band not listed.
        AIR_CON_KWToString = ""
        Select Case type
            Case epcAirConKw.EXACT
                AIR_CON_KWToString = "EXACT"
            Case epcAirConKw.BELOW_12KW
                AIR_CON_KWToString = "Below 12kW"
            Case epcAirConKw.BETWEEN_12KW_AND_250KW
                AIR_CON_KWToString = "Between 12kW and 250kW"
            Case epcAirConKw.GREATER_THAN_250KW
                AIR_CON_KWToString = "Greater than 250kW"
        End Select
    End Function

    Public Function AIR_CON_INSPECTIONToString(ByVal type As epcAirConInspection) As String

        ' Blank default. The labels are sentence-case phrases, not the member names.
        AIR_CON_INSPECTIONToString = ""
        Select Case type
            Case epcAirConInspection.DONT_KNOW
                AIR_CON_INSPECTIONToString = "Don't know"
            Case epcAirConInspection.YES_INSPECTION_COMPLETED
                AIR_CON_INSPECTIONToString = "Yes - inspection completed"
            Case epcAirConInspection.YES_INSPECTION_COMMISSIONED
                AIR_CON_INSPECTIONToString = "Yes - inspection commissioned"
            Case epcAirConInspection.NO_INSPECTION_COMPLETED_OR_COMMISSIONED
                AIR_CON_INSPECTIONToString = "No inspection completed or commissioned"
            Case epcAirConInspection.NOT_RELEVANT
                AIR_CON_INSPECTIONToString = "Not relevant"
        End Select
    End Function


    ''' <summary>
    ''' Keep these labels in step with tpdxFuelTypeToString. OTHER exists only in this enum.
    ''' </summary>
    Public Function MAIN_FUEL_TYPEToString(ByVal type As epcFuelType) As String

        ' Blank default for any fuel not listed. OTHER has its own label, "Other", so it does not
        ' give blank.
        MAIN_FUEL_TYPEToString = ""
        Select Case type
            Case epcFuelType.OTHER
                MAIN_FUEL_TYPEToString = "Other"
            Case epcFuelType.NATURAL_GAS
                MAIN_FUEL_TYPEToString = "Natural Gas"
            Case epcFuelType.LPG
                MAIN_FUEL_TYPEToString = "LPG"
            Case epcFuelType.BIOGAS
                MAIN_FUEL_TYPEToString = "Biogas"
            Case epcFuelType.OIL
                MAIN_FUEL_TYPEToString = "Oil"
            Case epcFuelType.COAL
                MAIN_FUEL_TYPEToString = "Coal"
            Case epcFuelType.ANTHRACITE
                MAIN_FUEL_TYPEToString = "Anthracite"
            Case epcFuelType.SMOKELESS_FUEL
                ' SMOKELESS_FUEL and DUAL_FUEL expand into descriptive labels with details in
                ' brackets. tpdxFuelTypeToString repeats these exact strings, so a wording change
                ' must be made in both places.
                MAIN_FUEL_TYPEToString = "Smokeless Fuel (inc Coke)"
            Case epcFuelType.DUAL_FUEL
                MAIN_FUEL_TYPEToString = "Dual Fuel Appliances (Mineral + Wood)"
            Case epcFuelType.BIOMASS
                MAIN_FUEL_TYPEToString = "Biomass"
            Case epcFuelType.GRID_SUPPLIED_ELEC
                MAIN_FUEL_TYPEToString = "Grid Supplied Electricity"
            Case epcFuelType.GRID_DISPLACED_ELEC
                MAIN_FUEL_TYPEToString = "Grid Displaced Electricity"
            Case epcFuelType.WASTE_HEAT
                MAIN_FUEL_TYPEToString = "Waste Heat"
            Case epcFuelType.DISTRICT_HEATING
                MAIN_FUEL_TYPEToString = "District Heating"
        End Select
    End Function

    ''' <summary>
    ''' The labels here must stay identical to the ones in MAIN_FUEL_TYPEToString, so that a fuel
    ''' reads the same whichever enum it came from.
    ''' </summary>
    Public Function tpdxFuelTypeToString(ByVal type As TPDx.tpdxEnums.FuelType) As String
        ' Need a FuelType enum without gaps rather than a TPD database table
        ' Risk that new fuel types are added and calc numbers are no longer = tpdx values
        tpdxFuelTypeToString = ""
        ' There is no counterpart of epcFuelType.OTHER here, so any fuel type without a case gives
        ' an empty string.
        Select Case type
            ' The TPDx member names differ from the epc ones, so the pairs line up only by label.
            ' FuelOil gives "Oil" like OIL, ManufacturedSmokelessFuel gives the smokeless-fuel
            ' label, and MineralWood gives the dual-fuel label.
            Case TPDx.tpdxEnums.FuelType.NaturalGas : tpdxFuelTypeToString = "Natural Gas"
            Case TPDx.tpdxEnums.FuelType.LPG : tpdxFuelTypeToString = "LPG"
            Case TPDx.tpdxEnums.FuelType.Biogas : tpdxFuelTypeToString = "Biogas"
            Case TPDx.tpdxEnums.FuelType.FuelOil : tpdxFuelTypeToString = "Oil"
            Case TPDx.tpdxEnums.FuelType.Coal : tpdxFuelTypeToString = "Coal"
            Case TPDx.tpdxEnums.FuelType.Anthracite : tpdxFuelTypeToString = "Anthracite"
            Case TPDx.tpdxEnums.FuelType.ManufacturedSmokelessFuel : tpdxFuelTypeToString = "Smokeless Fuel (inc Coke)"
            Case TPDx.tpdxEnums.FuelType.MineralWood : tpdxFuelTypeToString = "Dual Fuel Appliances (Mineral + Wood)"
            Case TPDx.tpdxEnums.FuelType.Biomass : tpdxFuelTypeToString = "Biomass"
            ' The two grid electricity labels differ only in "Supplied" and "Displaced", so only
            ' the exact text tells them apart.
            Case TPDx.tpdxEnums.FuelType.GridSuppliedElectricity : tpdxFuelTypeToString = "Grid Supplied Electricity"
            ' tpdxSE_ELEC is shown with the same label as epcFuelType.GRID_DISPLACED_ELEC.
            Case TPDx.tpdxEnums.FuelType.GridDisplacedElectricity : tpdxFuelTypeToString = "Grid Displaced Electricity"
            Case TPDx.tpdxEnums.FuelType.WasteHeat : tpdxFuelTypeToString = "Waste Heat"
            Case TPDx.tpdxEnums.FuelType.DistrictHeating : tpdxFuelTypeToString = "District Heating"
        End Select
    End Function

    Public Function BUILDING_ENVIRONMENTToString(ByVal type As epcBuildingEnvironment) As String

        ' Blank default. The mixed-mode labels add a hyphen that the member names lack.
        BUILDING_ENVIRONMENTToString = ""
        Select Case type
            Case epcBuildingEnvironment.HeatingandNaturalVentilation
                BUILDING_ENVIRONMENTToString = "Heating and Natural Ventilation"
            Case epcBuildingEnvironment.HeatingandMechanicalVentilation
                BUILDING_ENVIRONMENTToString = "Heating and Mechanical Ventilation"
            Case epcBuildingEnvironment.AirConditioning
                BUILDING_ENVIRONMENTToString = "Air Conditioning"
            Case epcBuildingEnvironment.MixedModewithNaturalVentilation
                BUILDING_ENVIRONMENTToString = "Mixed-mode with Natural Ventilation"
            Case epcBuildingEnvironment.MixedModewithMechanicalVentilation
                BUILDING_ENVIRONMENTToString = "Mixed-mode with Mechanical Ventilation"
            Case epcBuildingEnvironment.Unconditioned
                BUILDING_ENVIRONMENTToString = "Unconditioned"
        End Select
    End Function

    Public Function INDEX_TYPEToString(ByVal type As epcIndexType) As String

        ' Blank default for any index type other than the two ratings.
        INDEX_TYPEToString = ""
        Select Case type
            Case epcIndexType.AssetRating
                INDEX_TYPEToString = "Asset Rating"
            Case epcIndexType.OperationalRating
                INDEX_TYPEToString = "Operational Rating"
        End Select
    End Function

    Public Function CONTEXT_TYPEToString(ByVal type As epcContextType) As String

        ' Blank default. Only the first word of each label is capitalised.
        CONTEXT_TYPEToString = ""
        Select Case type
            Case epcContextType.ParticularBuilding
                CONTEXT_TYPEToString = "Particular building"
            Case epcContextType.RepresentativeUnit
                CONTEXT_TYPEToString = "Representative unit"
        End Select
    End Function

    Public Function NOS_LEVELToString(ByVal type As epcNOSLevel) As String

        ' Blank default. Undefined is a listed member with its own label, so it gives "Undefined",
        ' not blank.
        NOS_LEVELToString = ""
        Select Case type
            Case epcNOSLevel.Undefined
                NOS_LEVELToString = "Undefined"
            Case epcNOSLevel.Level3
                NOS_LEVELToString = "Level 3"
            Case epcNOSLevel.Level4
                NOS_LEVELToString = "Level 4"
            Case epcNOSLevel.Level5
                NOS_LEVELToString = "Level 5"
        End Select
    End Function

    Public Function C_QUALIFICATIONSToString(ByVal type As epcQualifications) As String

        ' Blank default. Each label equals its member name.
        C_QUALIFICATIONSToString = ""
        Select Case type
            Case epcQualifications.NOS3
                C_QUALIFICATIONSToString = "NOS3"
            Case epcQualifications.NOS4
                C_QUALIFICATIONSToString = "NOS4"
            Case epcQualifications.NOS5
                C_QUALIFICATIONSToString = "NOS5"
        End Select
    End Function

    Public Function C_REL_PART_DISCToString(ByVal type As epcRelPartDisc) As String

        ' Blank default. Each label is a full disclosure phrase, and two add an example in
        ' brackets.
        C_REL_PART_DISCToString = ""
        Select Case type
            Case epcRelPartDisc.NOT_RELATED
                C_REL_PART_DISCToString = "Not related to the owner"
            Case epcRelPartDisc.RELATIVE_OF_OWNER
                C_REL_PART_DISCToString = "Relative of the owner"
            Case epcRelPartDisc.RELATIVE_OF_PROFESSIONAL
                C_REL_PART_DISCToString = "Relative of the professional dealing with the property transaction"
            Case epcRelPartDisc.INDIRECT_RELATION
                C_REL_PART_DISCToString = "Indirect relation to the owner (e.g. relative employed/contracted by owner)"
            Case epcRelPartDisc.OCCUPIER
                C_REL_PART_DISCToString = "Occupier of the property"
            Case epcRelPartDisc.OWNER_OR_DIRECTOR
                C_REL_PART_DISCToString = "Owner or Director of the organisation dealing with the property transaction"
            Case epcRelPartDisc.EMPLOYED_BY_ORG
                C_REL_PART_DISCToString = "Employed by the organisation dealing with the property transaction"
            Case epcRelPartDisc.FINANCIAL_INTEREST
                C_REL_PART_DISCToString = "Financial interest in the property"
            Case epcRelPartDisc.EMPLOYED_BY_OWNER
                C_REL_PART_DISCToString = "Employed by the owner"
            Case epcRelPartDisc.CONTRACTED_FOR_ENERGY_ASSESSMENT
                C_REL_PART_DISCToString = "Contracted by the owner to provide other Energy Assessment services"
            Case epcRelPartDisc.CONTRACTED_FOR_OTHER
                C_REL_PART_DISCToString = "Contracted by the owner to provide other (non Energy Assessment) services"
            Case epcRelPartDisc.PREVIOUS_RELATION
                C_REL_PART_DISCToString = "Previous relation to the owner (e.g. employee/contractor)"
        End Select
    End Function

    Public Function RENEWABLE_MAINToString(ByVal type As epcRenewableMain) As String

        ' Blank default for any value other than the two listed.
        RENEWABLE_MAINToString = ""
        Select Case type
            Case epcRenewableMain.FROM_CALC
                RENEWABLE_MAINToString = "From calculation"
            Case epcRenewableMain.OTHER_NON_CALC
                RENEWABLE_MAINToString = "Other non-calculated"
        End Select
    End Function

    ''' <summary>
    ''' There is no Republic of Ireland member, which matches CountryToEPCType leaving that country
    ''' unmapped.
    ''' </summary>
    Public Function EPC_TYPEToString(ByVal type As epcType) As String

        ' Blank default. Here EnglandandWales has a lowercase "and", unlike
        ' CountryType.EnglandAndWales, and Scottish is an adjective rather than a country name.
        EPC_TYPEToString = ""
        Select Case type
            Case epcType.EnglandandWales
                EPC_TYPEToString = "England and Wales"
            Case epcType.Scottish
                EPC_TYPEToString = "Scottish"
            Case epcType.NorthernIreland
                EPC_TYPEToString = "Northern Ireland"
        End Select
    End Function

    ''' <summary>
    ''' Only the three UK countries have an epcType. RepublicOfIreland leaves the result as Nothing,
    ''' the enum's zero value.
    ''' </summary>
    Public Function CountryToEPCType(ByVal value As UKBRData.CountryType) As epcType
        CountryToEPCType = Nothing
        Select Case value
            Case CountryType.EnglandAndWales
                ' The member names differ between the two enums, so each mapping is written out:
                ' Scotland maps to Scottish, and EnglandAndWales maps to EnglandandWales.
                CountryToEPCType = epcType.EnglandandWales
            Case CountryType.Scotland
                CountryToEPCType = epcType.Scottish
            Case CountryType.NorthernIreland
                CountryToEPCType = epcType.NorthernIreland
        End Select
    End Function

    ''' <summary>
    ''' NotApplicable is shown with a space, "NOT APPLICABLE", not as a hyphenated token.
    ''' </summary>
    Public Function STANDARDToString(ByVal type As epcStandard) As String

        ' Blank default. The other three labels are the member names in capitals.
        STANDARDToString = ""
        Select Case type
            Case epcStandard.Good
                STANDARDToString = "GOOD"
            Case epcStandard.Fair
                STANDARDToString = "FAIR"
            Case epcStandard.Poor
                STANDARDToString = "POOR"
            Case epcStandard.NotApplicable
                STANDARDToString = "NOT APPLICABLE"
        End Select
    End Function

    Public Function YESNOToString(ByVal type As epcYesNo) As String

        ' Blank default for any value other than YES and NO.
        YESNOToString = ""
        Select Case type
            Case epcYesNo.YES
                YESNOToString = "YES"
            Case epcYesNo.NO
                YESNOToString = "NO"
        End Select
    End Function

    Public Function ANALYSISToString(ByVal type As epcAnalysis) As String

        ' Blank default. Each label is its member name in capitals.
        ANALYSISToString = ""
        Select Case type
            Case epcAnalysis.ACTUAL
                ANALYSISToString = "ACTUAL"
            Case epcAnalysis.NOTIONAL
                ANALYSISToString = "NOTIONAL"
            Case epcAnalysis.REFERENCE
                ANALYSISToString = "REFERENCE"
            Case epcAnalysis.TYPICAL
                ANALYSISToString = "TYPICAL"
        End Select
    End Function

    Public Sub TasAssert(t As Boolean)
    End Sub

    ''' <summary>
    ''' RepublicOfIreland and any other unmatched country map to tpdxNONE.
    ''' </summary>
    Public Function GetTPDxRegsCountry(value As CountryType) As TPDx.tpdxEnums.RegsType
        ' Each Return leaves at once. Unlike CountryToBuildingRegsType, an unmatched country here
        ' gets a named member, NotRegs, rather than the zero value.
        Select Case value
            Case CountryType.EnglandAndWales : Return TPDx.tpdxEnums.RegsType.EnglandAndWales
            Case CountryType.Scotland : Return TPDx.tpdxEnums.RegsType.Scotland
            ' NorthernIreland maps to NI, the only one of the three shown targets whose name is
            ' shortened in the TPDx enum.
            Case CountryType.NorthernIreland : Return TPDx.tpdxEnums.RegsType.NI
            Case Else : Return TPDx.tpdxEnums.RegsType.NotRegs
        End Select
    End Function

End Module
