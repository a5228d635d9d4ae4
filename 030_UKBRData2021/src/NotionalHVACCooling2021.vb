Imports TPDx2021

''' <summary>
''' Notional cooling plant for England, Scotland and Wales. The nation comes from Project.Country,
''' not from a parameter.
''' </summary>
Public Class NotionalHVACCooling2021
    Implements INotionalHVACCooling

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Determines the cooling SEER from the chiller.
    ''' </summary>
    ''' <param name="isUsedByMixedModeSystem">Pass true if the chiller should be modelled in a mixed mode cooling building, otherwise pass false.</param>
    ''' <returns>Chiller SEER.</returns>
    Public Function GetChillerSEER(isUsedByMixedModeSystem As Boolean) As Double Implements INotionalHVACCooling.GetChillerSEER
        Dim spaceCoolSEER As Double
        Dim spaceCoolSEERMM As Double

        ' Mixed mode gets 2.7 in every nation. The full SEER is 4.4 in England and Wales and 5.1
        ' in Scotland. Any other country throws NotImplementedException.
        Select Case Project.Country
            Case CountryType.England
                spaceCoolSEERMM = 2.7
                spaceCoolSEER = 4.4

            Case CountryType.Scotland
                spaceCoolSEERMM = 2.7
                spaceCoolSEER = 5.1

            Case CountryType.Wales
                spaceCoolSEERMM = 2.7
                spaceCoolSEER = 4.4

            Case Else
                Throw New NotImplementedException
        End Select

        ' Get the SEER.
        Return IIf(isUsedByMixedModeSystem, spaceCoolSEERMM, spaceCoolSEER)


    End Function

    ''' <summary>
    ''' Creates notional building cooling circuit of the specified type.
    ''' </summary>
    ''' <param name="plantRoom">Notional plantroom.</param>
    ''' <param name="coolGroup">Notional cooling group.</param>
    ''' <param name="elecFuelSource">Notional electricity fuel source.</param>
    ''' <param name="isMixedModeSystem">Used with chiller to adjust chiller SEER for mixed mode.</param>
    Public Function CreateCoolingCircuit(plantRoom As Plantroom, ByRef coolGroup As CoolGroup, elecFuelSource As FuelSourceDefaults, isMixedModeSystem As Boolean) As ccircOneChiller Implements INotionalHVACCooling.CreateCoolingCircuit
        ' Validate calling parameters
        If elecFuelSource Is Nothing Then
            Throw New ArgumentNullException(NameOf(elecFuelSource))
        End If
        If coolGroup Is Nothing Then
            Throw New ArgumentNullException(NameOf(coolGroup))
        End If
        If plantRoom Is Nothing Then
            Throw New ArgumentNullException(NameOf(plantRoom))
        End If

        ' Set the flat profile before the fuel loop below. The loop only reaches the profiles that
        ' exist when it runs, so they all end up on electricity.
        Dim result As New ccircOneChiller(plantRoom)
        ' Set chiller profile.
        result.SetFlatEfficiencyProfile(100, GetChillerSEER(isMixedModeSystem))

        ' --this adds circuit to plantroom
        result.CoolGroup = coolGroup

        ' --attach circuit to zone/group
        coolGroup.Circuit = result

        ' Set the fuel source for all chiller and its pump.
        For Each profile In result.Chiller.ChillerProfiles
            profile.FuelSource = elecFuelSource
        Next
        result.Pump.FuelSource = elecFuelSource

        Return result
    End Function

End Class
