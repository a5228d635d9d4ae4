''' <summary>
''' Fills the fan figures of a BRUKL check 2 zone row from the zone's actual data.
''' </summary>
Public Module ZoneCheck2Aux

    Public Sub AddFanDataToBRUKLCheck(ByVal z As Zone, ByVal z2 As TPDx2021.Zone, ByVal c22 As BRUKL_CHECK2_ZONE)
        ' Zones with no system in the TPDx model keep the "not given" values.
        If z2 Is Nothing OrElse z2.System Is Nothing Then Return
        c22.VENT_SFP = CSng(z.ActualSystemSFP)
        If z.ActualAdditionalExtractFlowRate > 0 Then c22.EXH_SFP = CSng(z.ActualAdditionalExtractSFP)
    End Sub

End Module
