' Adds boiler profiles to a circuit's boiler, one for each generator fuel entry in the notional
' plant description. For each entry it finds or creates a matching fuel source in the plantroom,
' sets the capacity, the heat-pump flag and a single full-load efficiency point, and then appends
' the profile to the boiler's profile list. The circuit is late-bound, so its Boiler member is
' only resolved at run time.
Imports TPDx2021

Public Class NotionalBoilerGenerator

    Public Shared Sub GenerateNotionalBoilerProfile(notionalPlantroom As Plantroom,
                                            myPlantDesc As NotionalPlantDescription,
                                            ByRef myCircuit As Object)

        Dim myBoiler As compBoiler

        ' Probes the Boiler member once before the loop, so a circuit without it fails with a
        ' descriptive ArgumentException.
        Try
            myBoiler = myCircuit.Boiler

        Catch ex As Exception
            Throw New ArgumentException($"{NameOf(myCircuit)} must inherit from TPDx2021.BaseCircuit and have a Boiler method returning a TPDx2021.compBoiler.")

        End Try


        For Each genfuel In myPlantDesc.NotGeneratorFuelTypeCol
            myBoiler = myCircuit.Boiler
            Dim myBoilerProfile As New compBoilerProfile(myBoiler)
            myBoilerProfile.Parent = myCircuit.Boiler

            'Find Fuel Source
            Dim myFuelSource As IFuelSource = Nothing
            For Each fuelSource In notionalPlantroom.FuelSources
                ' An existing source is reused only when both its type and its CO2 factor match;
                ' the first match wins.
                If fuelSource.Type = genfuel.NotFuelSource.Type And fuelSource.CO2Factor = genfuel.NotFuelSource.CO2Factor Then
                    myFuelSource = fuelSource
                    Exit For
                End If
            Next

            ' If no source matches, a default source carrying the entry's CO2 and PE factors is
            ' added to the plantroom, so later entries with the same type and factor reuse it.
            If myFuelSource Is Nothing Then
                myFuelSource = New FuelSourceDefaults(genfuel.NotFuelSource.Type)
                myFuelSource.SetCustomCO2Factor(genfuel.NotFuelSource.CO2Factor)
                myFuelSource.SetCustomPEFactor(genfuel.NotFuelSource.AnnualPEFactor)
                notionalPlantroom.FuelSources.Add(myFuelSource)

            End If

            'Fuel Source
            myBoilerProfile.FuelSource = myFuelSource

            'Capacity
            myBoilerProfile.Capacity = genfuel.Capacity

            If genfuel.ElectricHeatPump Or genfuel.NonElectricHeatPump Then
                myBoilerProfile.IsHeatPump = True
            Else
                myBoilerProfile.IsHeatPump = False
            End If

            'Full load efficiency
            myBoilerProfile.EfficiencyProfile.Clear()
            ' The profile ends with exactly one efficiency point, at 100, set to the entry's SCoP.
            myBoilerProfile.EfficiencyProfile.Add(New EfficiencyPoint(100, genfuel.NotGeneratorSCoP))
            myCircuit.Boiler.BoilerProfiles.Add(myBoilerProfile)
        Next


    End Sub

End Class
