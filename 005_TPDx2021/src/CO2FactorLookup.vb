''' <summary>
''' Supplies twelve monthly CO2 factors for a chosen fuel type, plus an annual figure derived from
''' them. LookupCO2Factor maps FuelType to one of three things: a constant profile, one of two
''' monthly grid-electricity profiles chosen by forPV, or the instance's custom array.
''' LookupAnnualAverageCO2Factor calls it and reduces the result to one number. The custom array is
''' per-instance state that only the SetCustomCO2Factor overloads change, and it is returned only
''' for DistrictHeating, Custom and Imported, so setting it has no effect while another fuel is
''' selected. Each lookup reads FuelType at call time, so the property can be changed between calls.
''' </summary>
Public Class CO2FactorLookup

    ''' <summary>
    ''' NaturalGas is also what the parameterless constructor leaves in place, so a default instance
    ''' returns twelve 0.21 values.
    ''' </summary>
    Public Property FuelType As tpdxEnums.FuelType = tpdxEnums.FuelType.NaturalGas
    ''' <summary>
    ''' These are the twelve monthly values returned for DistrictHeating, Custom and Imported until
    ''' one of the SetCustomCO2Factor overloads replaces the array.
    ''' </summary>
    Private _customCO2Factor As Double() = {0.19, 0.19, 0.19, 0.19, 0.19, 0.19, 0.19, 0.19, 0.19, 0.19, 0.19, 0.19}
    ''' <summary>
    ''' Returns twelve monthly values for the current FuelType, with January first as the setter's
    ''' documentation describes. forPV matters only for GridDisplacedElectricity. Any FuelType value
    ''' not listed below reaches Case Else and throws NotImplementedException.
    ''' </summary>
    Public Function LookupCO2Factor(forPV As Boolean) As Double()
        Select Case FuelType
            Case tpdxEnums.FuelType.Anthracite
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.395)

            Case tpdxEnums.FuelType.Biogas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.024)

            Case tpdxEnums.FuelType.Biomass
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.029)

            Case tpdxEnums.FuelType.Coal
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.375)

            Case tpdxEnums.FuelType.DualFuel
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.087)

            Case tpdxEnums.FuelType.FuelOil
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.319)

            Case tpdxEnums.FuelType.GridDisplacedElectricity
                ' forPV selects a separate monthly profile for grid-displaced electricity. With
                ' forPV False, the result equals the GridSuppliedElectricity profile.
                If forPV Then
                    Return {0.196, 0.19, 0.175, 0.153, 0.129, 0.106, 0.092, 0.093, 0.11, 0.138, 0.169, 0.197}
                Else
                    Return {0.163, 0.16, 0.153, 0.143, 0.132, 0.12, 0.111, 0.112, 0.122, 0.136, 0.151, 0.163}
                End If
            Case tpdxEnums.FuelType.GridSuppliedElectricity
                Return {0.163, 0.16, 0.153, 0.143, 0.132, 0.12, 0.111, 0.112, 0.122, 0.136, 0.151, 0.163}

            Case tpdxEnums.FuelType.LPG
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.241)

            Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.366)

            Case tpdxEnums.FuelType.NaturalGas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.21)

            Case tpdxEnums.FuelType.Unassigned
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0)

            Case tpdxEnums.FuelType.WasteHeat
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.015)

            Case tpdxEnums.FuelType.DistrictHeating,
                 tpdxEnums.FuelType.Custom,
                 tpdxEnums.FuelType.Imported
                ' Returns the stored array itself, not a copy. A caller that writes into the
                ' result therefore changes what later lookups and LookupAnnualAverageCO2Factor
                ' see.
                Return _customCO2Factor

            'DISTRICT HEATING SPECIFIC FACTORS:
            Case tpdxEnums.FuelType.DH21_Blr_B30D
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.269)
            Case tpdxEnums.FuelType.DH21_Blr_Biogas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.024)
            Case tpdxEnums.FuelType.DH21_Blr_Biomass
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.029)
            Case tpdxEnums.FuelType.DH21_Blr_Coal
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.375)
            Case tpdxEnums.FuelType.DH21_Blr_FAME
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.018)
            Case tpdxEnums.FuelType.DH21_Blr_Gas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.21)
            Case tpdxEnums.FuelType.DH21_Blr_HVO
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.036)
            Case tpdxEnums.FuelType.DH21_Blr_LPG
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.241)
            Case tpdxEnums.FuelType.DH21_Blr_MinOilBiodiesel
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.335)
            Case tpdxEnums.FuelType.DH21_Blr_Oil
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.335)
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Export
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.394)
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Flex
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.42)
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Standard
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.348)
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Export
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.394)
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Flex
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.42)
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Standard
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.348)
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Export
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.394)
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Flex
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.42)
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Standard
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.374)
            Case tpdxEnums.FuelType.DH21_ElecHP
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.136)
            Case tpdxEnums.FuelType.DH21_ElecPumping
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.136)
            Case tpdxEnums.FuelType.DH21_Recover_Geothermal
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.011)
            Case tpdxEnums.FuelType.DH21_Recover_HighGradeProcess
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.011)
            Case tpdxEnums.FuelType.DH21_Recover_LowGradeProcess
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.136)
            Case tpdxEnums.FuelType.DH21_Recover_PowerStation
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.015)
            Case tpdxEnums.FuelType.DH21_Recover_WasteCombust
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.015)
            Case tpdxEnums.FuelType.DH21_NotionalNew
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.23)
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    ''' <summary>
    ''' Get the standard annual average CO2 factor for the currently set fuel type
    ''' </summary>
    Public Function LookupAnnualAverageCO2Factor(forPV As Boolean) As Double
        ' The full monthly lookup runs before the fuel check, so an unsupported FuelType throws
        ' NotImplementedException here as well.
        Dim monthlyValues() As Double = LookupCO2Factor(forPV)
        ' Among the fixed tables, only the two grid-electricity fuels vary by month, so only they
        ' are averaged. Every other fuel returns element 0. That equals the mean for the constant
        ' profiles, but for a per-month custom array it is only the January value.
        If _
            _FuelType = tpdxEnums.FuelType.GridDisplacedElectricity Or
            _FuelType = tpdxEnums.FuelType.GridSuppliedElectricity Then

            ' Rounded to four decimals. For example, the GridSuppliedElectricity values sum to
            ' 1.666, and dividing by 12 gives 0.13883…, which is returned as 0.1388.
            Return Math.Round(monthlyValues.Average, 4)
        Else
            Return monthlyValues(0)
        End If
    End Function

    ''' <summary>
    ''' Set the custom CO2 factor to a constant value
    ''' </summary>
    ''' <param name="annualCO2Factor">Annual value to use for all months</param>
    Public Sub SetCustomCO2Factor(annualCO2Factor As Double)
        ' Zero is accepted. The new constant only affects lookups while FuelType is
        ' DistrictHeating, Custom or Imported.
        If annualCO2Factor < 0 Then Throw New ArgumentException("CO2 Factor cannot be negative.")
        _customCO2Factor = ArrayHelpers.Produce12LengthArrayWithSameValue(annualCO2Factor)
    End Sub

    ''' <summary>
    ''' Set the custom CO2 factor to a different value for each month.
    ''' </summary>
    ''' <param name="monthlyCO2Factors">Array of 12 values (Jan-Dec)</param>
    Public Sub SetCustomCO2Factor(monthlyCO2Factors As Double())
        ' A Nothing argument fails on this Length read with NullReferenceException before any
        ' validation message is produced.
        If monthlyCO2Factors.Length <> 12 Then
            Throw New ArgumentException("The monthlyCO2Factors array must be of length 12.")
        End If
        ' Every entry is checked before the assignment below, so a rejected array leaves the
        ' previous custom factors unchanged.
        For Each dblValue In monthlyCO2Factors
            If dblValue < 0 Then Throw New ArgumentException("CO2 Factor cannot be negative.")
        Next
        ' Keeps the caller's array reference rather than copying it, so later edits the caller
        ' makes to that array change subsequent lookups.
        _customCO2Factor = monthlyCO2Factors
    End Sub

    ''' <summary>
    ''' Only sets FuelType; the custom factors keep their 0.19 defaults until a setter is called.
    ''' </summary>
    Sub New(fuel As tpdxEnums.FuelType)
        Me.FuelType = fuel
    End Sub

    Sub New()

    End Sub
End Class
