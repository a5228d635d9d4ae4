''' <summary>
''' Writes a zone's UK regulations lighting data into its TBD lighting gain profile.
''' </summary>
Public Module LightingDataToTBD

    ''' <summary>
    ''' The profile becomes a function profile scaled by the maximum lighting gain; its function
    ''' text lists the lux band, the minimum gain, the unoccupied gain, the control factors and
    ''' the heated/naturally ventilated flag. No data leaves the profile as it is.
    ''' </summary>
    Public Sub SetupTBDLightingProfileForUKRegs(ByVal profile As TBD.profile, ByVal isHeatedAndNaturallyVentilated As Boolean, ByVal data As TBDLightingData)
        If data Is Nothing Then Return
        Dim inv = Globalization.CultureInfo.InvariantCulture
        profile.type = TBD.ProfileTypes.ticFunctionProfile
        profile.factor = CSng(data.MaxLightingGain)
        profile.Function = String.Join(",", "tlight",
                                       data.LowLuxForLightingGain.ToString(inv), data.HighLuxForLightingGain.ToString(inv),
                                       data.MinLightingGain.ToString(inv), data.UnoccupiedGain.ToString(inv),
                                       data.PIRFactor.ToString(inv), data.ConstantIlluminanceControlFactor.ToString(inv),
                                       data.MaintenanceFactor.ToString(inv), data.TimerClock.ToString(inv),
                                       If(isHeatedAndNaturallyVentilated, "1", "0"))
    End Sub

End Module
