''' <summary>
''' Supplies twelve monthly primary energy factors for a chosen fuel type, plus an annual figure
''' derived from them. LookupPrimaryEnergyFactor maps FuelType to one of three things: a constant
''' profile, one of two monthly grid-electricity profiles chosen by forPV, or the instance's custom
''' array. LookupAnnualAveragePrimaryEnergyFactor calls it and collapses the result to a single
''' value. The custom array is per-instance state changed only by the SetCustomPrimaryEnergyFactor
''' overloads, and it is returned only for DistrictHeating, Custom and Imported. Each lookup reads
''' FuelType when called, so the property can be changed freely between calls.
''' </summary>
Public Class PrimaryEnergyFactorLookup
    ''' <summary>
    ''' NaturalGas is also what the parameterless constructor leaves in place, so a default instance
    ''' returns twelve 1.126 values.
    ''' </summary>
    Public Property FuelType As tpdxEnums.FuelType = tpdxEnums.FuelType.NaturalGas
    ''' <summary>
    ''' These are the monthly values returned for DistrictHeating, Custom and Imported until a
    ''' SetCustomPrimaryEnergyFactor overload replaces the array.
    ''' </summary>
    Private _customPEFactor As Double() = {0.85, 0.85, 0.85, 0.85, 0.85, 0.85, 0.85, 0.85, 0.85, 0.85, 0.85, 0.85}
    ''' <summary>
    ''' Returns twelve monthly values for the current FuelType, with January first. forPV changes
    ''' the result only for GridDisplacedElectricity. Any FuelType value without a Case here reaches
    ''' Case Else and throws NotImplementedException.
    ''' </summary>
    Public Function LookupPrimaryEnergyFactor(forPV As Boolean) As Double()
        Select Case FuelType
            ' Anthracite and Coal share one case and so always return the same profile.
            Case tpdxEnums.FuelType.Anthracite,
                  tpdxEnums.FuelType.Coal
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.064)

            Case tpdxEnums.FuelType.Biogas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.286)

            Case tpdxEnums.FuelType.Biomass
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.037)

            Case tpdxEnums.FuelType.DualFuel
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.049)

            Case tpdxEnums.FuelType.FuelOil
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.18)

            Case tpdxEnums.FuelType.GridDisplacedElectricity
                ' forPV picks a separate monthly profile for grid-displaced electricity. With
                ' forPV False, the values equal the GridSuppliedElectricity profile.
                If forPV Then
                    Return {1.715, 1.697, 1.645, 1.567, 1.478, 1.389, 1.33, 1.336, 1.405, 1.513, 1.623, 1.718}
                Else
                    Return {1.602, 1.593, 1.568, 1.53, 1.487, 1.441, 1.41, 1.413, 1.449, 1.504, 1.558, 1.604}
                End If

            Case tpdxEnums.FuelType.GridSuppliedElectricity
                Return {1.602, 1.593, 1.568, 1.53, 1.487, 1.441, 1.41, 1.413, 1.449, 1.504, 1.558, 1.604}

            Case tpdxEnums.FuelType.LPG
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.141)

            Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.261)

            Case tpdxEnums.FuelType.NaturalGas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.126)

            Case tpdxEnums.FuelType.Unassigned
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0)

            Case tpdxEnums.FuelType.WasteHeat
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.063)

            Case tpdxEnums.FuelType.DistrictHeating,
                 tpdxEnums.FuelType.Custom,
                 tpdxEnums.FuelType.Imported
                ' Hands back the stored array itself, not a copy. Writing into the returned array
                ' changes what later lookups and the annual average see.
                Return _customPEFactor

            'DISTRICT HEATING SPECIFIC FACTORS:
            Case tpdxEnums.FuelType.DH21_Blr_B30D
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.09)
            Case tpdxEnums.FuelType.DH21_Blr_Biogas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.286)
            Case tpdxEnums.FuelType.DH21_Blr_Biomass
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.037)
            Case tpdxEnums.FuelType.DH21_Blr_Coal
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.064)
            Case tpdxEnums.FuelType.DH21_Blr_FAME
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.18)
            Case tpdxEnums.FuelType.DH21_Blr_Gas
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.13)
            Case tpdxEnums.FuelType.DH21_Blr_HVO
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.18)
            Case tpdxEnums.FuelType.DH21_Blr_LPG
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.141)
            Case tpdxEnums.FuelType.DH21_Blr_MinOilBiodiesel
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.18)
            Case tpdxEnums.FuelType.DH21_Blr_Oil
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.18)
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Export
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.345)
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Flex
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.369)
            Case tpdxEnums.FuelType.DH21_ElecCHP2015plus_Standard
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.149)
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Export
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.345)
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Flex
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.369)
            Case tpdxEnums.FuelType.DH21_ElecCHPNew_Standard
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.107)
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Export
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.345)
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Flex
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.369)
            Case tpdxEnums.FuelType.DH21_ElecCHPpre2015_Standard
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(2.23)
            Case tpdxEnums.FuelType.DH21_ElecHP
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.501)
            Case tpdxEnums.FuelType.DH21_ElecPumping
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.501)
            Case tpdxEnums.FuelType.DH21_Recover_Geothermal
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.051)
            Case tpdxEnums.FuelType.DH21_Recover_HighGradeProcess
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.051)
            Case tpdxEnums.FuelType.DH21_Recover_LowGradeProcess
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.501)
            Case tpdxEnums.FuelType.DH21_Recover_PowerStation
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.063)
            Case tpdxEnums.FuelType.DH21_Recover_WasteCombust
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(0.063)
            Case tpdxEnums.FuelType.DH21_NotionalNew
                Return ArrayHelpers.Produce12LengthArrayWithSameValue(1.05)
            Case Else
                Throw New NotImplementedException
        End Select
    End Function

    ''' <summary>
    ''' Get the standard annual average primary energy factor for the currently set fuel type
    ''' </summary>
    Public Function LookupAnnualAveragePrimaryEnergyFactor(forPV As Boolean) As Double
        ' The monthly lookup runs before the fuel check, so an unsupported FuelType throws
        ' NotImplementedException here too.
        Dim monthlyValues() As Double = LookupPrimaryEnergyFactor(forPV)
        ' Only the two grid-electricity fuels vary by month among the fixed tables, so only they
        ' are averaged. All other fuels return element 0. That matches the mean for constant
        ' profiles, but for a per-month custom array it gives only the January entry.
        If _
            _FuelType = tpdxEnums.FuelType.GridDisplacedElectricity Or
            _FuelType = tpdxEnums.FuelType.GridSuppliedElectricity Then

            ' No rounding is applied here, unlike the four-decimal rounding in the CO2 lookup. For
            ' example, the GridSuppliedElectricity values sum to 18.159, and dividing by 12
            ' returns 1.51325 unchanged.
            Return monthlyValues.Average
        Else
            Return monthlyValues(0)
        End If
    End Function

    ''' <summary>
    ''' Set the custom primary energy factor to a constant value
    ''' </summary>
    ''' <param name="annualPrimaryEnergyFactor">Annual value to use for all months</param>
    Public Sub SetCustomPrimaryEnergyFactor(annualPrimaryEnergyFactor As Double)
        ' Zero is accepted. The constant only takes effect while FuelType is DistrictHeating,
        ' Custom or Imported.
        If annualPrimaryEnergyFactor < 0 Then Throw New ArgumentException("Primary Energy Factor cannot be negative.")
        _customPEFactor = ArrayHelpers.Produce12LengthArrayWithSameValue(annualPrimaryEnergyFactor)
    End Sub

    ''' <summary>
    ''' Set the custom primary energy factor to a different value for each month.
    ''' </summary>
    ''' <param name="monthlyPrimaryEnergyFactors">Array of 12 values (Jan-Dec)</param>
    Public Sub SetCustomPrimaryEnergyFactor(monthlyPrimaryEnergyFactors As Double())
        ' A Nothing argument fails on this Length read with NullReferenceException before the
        ' length message can be raised.
        If monthlyPrimaryEnergyFactors.Length <> 12 Then
            Throw New ArgumentException("The monthlyPrimaryEnergyFactors array must be of length 12.")
        End If
        ' All twelve entries are validated before the assignment, so a rejected array leaves the
        ' earlier custom factors in place.
        For Each dblValue In monthlyPrimaryEnergyFactors
            If dblValue < 0 Then Throw New ArgumentException("Primary Energy Factor cannot be negative.")
        Next
        ' Stores the caller's array reference without copying, so later changes the caller makes
        ' to that array alter subsequent lookups.
        _customPEFactor = monthlyPrimaryEnergyFactors
    End Sub

    ''' <summary>
    ''' Only sets FuelType; the custom factors stay at their 0.85 defaults until a setter is called.
    ''' </summary>
    Sub New(fuel As tpdxEnums.FuelType)
        Me.FuelType = fuel
    End Sub

    Sub New()

    End Sub

End Class
