''' <summary>
''' Turns a FuelType value into the display label shown for it, by looking up a resource key through
''' RM.GetString. The single extension function is a flat Select Case with one branch per value it
''' knows. Any value without a branch falls to Case Else and throws NotImplementedException. Adding
''' a member to FuelType therefore needs a new branch here and a matching resource key, or
''' displaying that fuel will fail.
''' </summary>
Public Module EnumExtensions
    <Runtime.CompilerServices.Extension>
    Public Function ToFullString(type As tpdxEnums.FuelType) As String

        Select Case type
            Case tpdxEnums.FuelType.Biomass
                Return RM.GetString("LBL_Biomass")
            Case tpdxEnums.FuelType.Biogas
                Return RM.GetString("LBL_Biogas")
            Case tpdxEnums.FuelType.WasteHeat
                Return RM.GetString("LBL_WasteHeat")
            Case tpdxEnums.FuelType.NaturalGas
                Return RM.GetString("LBL_NaturalGas")
            Case tpdxEnums.FuelType.LPG
                Return RM.GetString("LBL_LPG")
            Case tpdxEnums.FuelType.FuelOil
                Return RM.GetString("LBL_FuelOil")
            Case tpdxEnums.FuelType.Anthracite
                Return RM.GetString("LBL_Anthracite")
            ' The key does not follow the enum name here: DualFuel reads
            ' LBL_DualFuelAppliancesMineralAndWood.
            Case tpdxEnums.FuelType.DualFuel
                Return RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
            ' The key carries the suffix IncCoke, which the enum name lacks.
            Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                Return RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
            Case tpdxEnums.FuelType.Coal
                Return RM.GetString("LBL_Coal")
            Case tpdxEnums.FuelType.GridSuppliedElectricity
                Return RM.GetString("LBL_GridSuppliedElectricity")
            Case tpdxEnums.FuelType.GridDisplacedElectricity
                Return RM.GetString("LBL_GridDisplacedElectricity")
            Case tpdxEnums.FuelType.DistrictHeating
                Return RM.GetString("LBL_DistrictHeating")
            Case tpdxEnums.FuelType.Custom
                Return RM.GetString("LBL_Custom")
            Case tpdxEnums.FuelType.Imported
                Return RM.GetString("LBL_Imported")

            ' Unassigned has its own label instead of reaching Case Else, so a fuel not yet chosen
            ' can still be displayed.
            Case tpdxEnums.FuelType.Unassigned
                Return RM.GetString("LBL_Unassigned")

            ' The DH21_ values map to keys with the prefix LBL_DH_ and without the underscores
            ' between words. The remaining text mostly follows the enum name, with the exceptions
            ' noted below.
            Case tpdxEnums.FuelType.DH21_Blr_B30D
                Return RM.GetString("LBL_DH_BlrB30D")
            ' Unlike the other boiler entries, this key has no Blr: DH21_Blr_Biogas reads
            ' LBL_DH_Biogas.
            Case tpdxEnums.FuelType.DH21_Blr_Biogas
                Return RM.GetString("LBL_DH_Biogas")
            Case tpdxEnums.FuelType.DH21_Blr_Biomass
                Return RM.GetString("LBL_DH_BlrBiomass")
            Case tpdxEnums.FuelType.DH21_Blr_Coal
                Return RM.GetString("LBL_DH_BlrCoal")
            Case tpdxEnums.FuelType.DH21_Blr_FAME
                Return RM.GetString("LBL_DH_BlrFAME")
            Case tpdxEnums.FuelType.DH21_Blr_Gas
                Return RM.GetString("LBL_DH_BlrGas")
            Case tpdxEnums.FuelType.DH21_Blr_HVO
                Return RM.GetString("LBL_DH_BlrHVO")
            Case tpdxEnums.FuelType.DH21_Blr_LPG
                Return RM.GetString("LBL_DH_BlrLPG")
            Case tpdxEnums.FuelType.DH21_Blr_MinOilBiodiesel
                Return RM.GetString("LBL_DH_BlrMinOilBiodiesel")
            Case tpdxEnums.FuelType.DH21_Blr_Oil
                Return RM.GetString("LBL_DH_BlrOil")
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Export
                Return RM.GetString("LBL_DH_ElecCHP2015plusExport")
            ' Flex in the enum name becomes Flexible in the key, and the same happens for the New
            ' and pre2015 variants below.
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Flex
                Return RM.GetString("LBL_DH_ElecCHP2015plusFlexible")
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Standard
                Return RM.GetString("LBL_DH_ElecCHP2015plusStandard")
            ' The word order is swapped: CHPNew in the enum name becomes NewCHP in the key.
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Export
                Return RM.GetString("LBL_DH_ElecNewCHPExport")
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Flex
                Return RM.GetString("LBL_DH_ElecNewCHPFlexible")
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Standard
                Return RM.GetString("LBL_DH_ElecNewCHPStandard")
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Export
                Return RM.GetString("LBL_DH_ElecCHPpre2015Export")
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Flex
                Return RM.GetString("LBL_DH_ElecCHPpre2015Flexible")
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Standard
                Return RM.GetString("LBL_DH_ElecCHPpre2015Standard")
            Case tpdxEnums.FuelType.DH21_ElecHP
                Return RM.GetString("LBL_DH_ElecHP")
            Case tpdxEnums.FuelType.DH21_ElecPumping
                Return RM.GetString("LBL_DH_ElecPumping")
            Case tpdxEnums.FuelType.DH21_Recover_Geothermal
                Return RM.GetString("LBL_DH_RecoverGeothermal")
            Case tpdxEnums.FuelType.DH21_Recover_HighGradeProcess
                Return RM.GetString("LBL_DH_RecoverHighGradeProcess")
            Case tpdxEnums.FuelType.DH21_Recover_LowGradeProcess
                Return RM.GetString("LBL_DH_RecoverLowGradeProcess")
            Case tpdxEnums.FuelType.DH21_Recover_PowerStation
                Return RM.GetString("LBL_DH_RecoverPowerStation")
            ' WasteCombust in the enum name becomes WasteCombustion in the key.
            Case tpdxEnums.FuelType.DH21_Recover_WasteCombust
                Return RM.GetString("LBL_DH_RecoverWasteCombustion")
            Case tpdxEnums.FuelType.DH21_NotionalNew
                Return RM.GetString("LBL_DH_NotionalNew")

            ' Reached by any FuelType member without a branch, and also by an integer cast to
            ' FuelType that matches no named member.
            Case Else
                Throw New NotImplementedException
        End Select

    End Function
End Module
