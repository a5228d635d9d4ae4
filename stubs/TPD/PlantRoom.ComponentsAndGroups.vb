' Stand-in for the host's TPD type library: a plant room (plant components, pipes and air-side systems).
Partial Public Class PlantRoom
    Implements IPlantRoom

    Public Function AddJunction() As PlantJunction
        Return AddChild(New PlantJunction)
    End Function

    ''' <summary>A new pump; its part load comes with one table modifier (empty), which the callers clear and fill.</summary>
    Public Function AddPump() As Pump
        Dim pump = AddChild(New Pump)
        pump.PartLoad.AddModifierTable()
        Return pump
    End Function

    Public Function AddTank() As Tank
        Return AddChild(New Tank)
    End Function

    Public Function AddCoolingTower() As CoolingTower
        Return AddChild(New CoolingTower)
    End Function

    Public Function AddPVPanel() As PVPanel
        Return AddChild(New PVPanel)
    End Function

    Public Function AddSolarPanel() As SolarPanel
        Return AddChild(New SolarPanel)
    End Function

    Public Function AddWindTurbine() As WindTurbine
        Return AddChild(New WindTurbine)
    End Function

    Public Function AddAbsorptionChiller() As AbsorptionChiller
        Return AddChild(New AbsorptionChiller)
    End Function

    Public Function AddMultiChiller() As MultiChiller
        Return AddChild(New MultiChiller)
    End Function

    Public Function AddMultiBoiler() As MultiBoiler
        Return AddChild(New MultiBoiler)
    End Function

    Public Function AddDryCooler() As DryCooler
        Return AddChild(New DryCooler)
    End Function

    Public Function AddChp() As CHP
        Return AddChild(New CHP)
    End Function

    Public Function AddHeatExchanger() As HeatExchanger
        Return AddChild(New HeatExchanger)
    End Function

    Public Function AddSlinkyCoil() As SlinkyCoil
        Return AddChild(New SlinkyCoil)
    End Function

    Public Function AddHeatPump() As HeatPump
        Return AddChild(New HeatPump)
    End Function

    Public Function AddAirSourceHeatPump() As AirSourceHeatPump
        Return AddChild(New AirSourceHeatPump)
    End Function

    Public Function AddGroundSource() As GroundSource
        Return AddChild(New GroundSource)
    End Function

    Public Function AddWaterSourceChiller() As WaterSourceChiller
        Return AddChild(New WaterSourceChiller)
    End Function

    Public Function AddHeatingGroup() As HeatingGroup
        Return AddChild(New HeatingGroup)
    End Function

    Public Function AddCoolingGroup() As CoolingGroup
        Return AddChild(New CoolingGroup)
    End Function

    Public Function AddRefrigerantGroup() As RefrigerantGroup
        Return AddChild(New RefrigerantGroup)
    End Function

    Public Function AddDHWGroup() As DHWGroup
        Return AddChild(New DHWGroup)
    End Function

    Public Function AddElectricalGroup() As ElectricalGroup
        Return AddChild(New ElectricalGroup)
    End Function

    Public Function AddFuelGroup() As FuelGroup
        Return AddChild(New FuelGroup)
    End Function

    Public Function GetHeatingGroupCount() As Integer
        Return Children.OfType(Of HeatingGroup)().Count()
    End Function

    Public Function GetHeatingGroup(index As Integer) As HeatingGroup
        Return Children.OfType(Of HeatingGroup)().ElementAtOrDefault(index - 1)
    End Function

    Public Function GetCoolingGroupCount() As Integer
        Return Children.OfType(Of CoolingGroup)().Count()
    End Function

    Public Function GetCoolingGroup(index As Integer) As CoolingGroup
        Return Children.OfType(Of CoolingGroup)().ElementAtOrDefault(index - 1)
    End Function

    Public Function GetRefrigerantGroupCount() As Integer
        Return Children.OfType(Of RefrigerantGroup)().Count()
    End Function

    Public Function GetRefrigerantGroup(index As Integer) As RefrigerantGroup
        Return Children.OfType(Of RefrigerantGroup)().ElementAtOrDefault(index - 1)
    End Function

    Public Function GetDHWGroupCount() As Integer
        Return Children.OfType(Of DHWGroup)().Count()
    End Function

    Public Function GetDHWGroup(index As Integer) As DHWGroup
        Return Children.OfType(Of DHWGroup)().ElementAtOrDefault(index - 1)
    End Function

    Public Function GetElectricalGroupCount() As Integer
        Return Children.OfType(Of ElectricalGroup)().Count()
    End Function

    Public Function GetElectricalGroup(index As Integer) As ElectricalGroup
        Return Children.OfType(Of ElectricalGroup)().ElementAtOrDefault(index - 1)
    End Function

    ''' <summary>Deletes the system of that GUID.</summary>
    Public Sub RemoveSystem(guid As String)
        Children.RemoveAll(Function(c) TypeOf c Is System AndAlso String.Equals(c.GUID, guid, StringComparison.OrdinalIgnoreCase))
    End Sub

    ''' <summary>Gives every system of the plant room a generated occupancy schedule ("name - Occupancy Schedule")
    ''' and a generated system schedule ("name - System Schedule"), which becomes the system's schedule.</summary>
    Public Sub GenerateSystemSchedules()
        For Each s In Children.OfType(Of System)().ToList()
            s.GenerateSchedule(-1).Name = s.Name & " - Occupancy Schedule"
            Dim systemSchedule As PlantSchedule = s.GenerateSchedule(-1)
            systemSchedule.Name = s.Name & " - System Schedule"
            s.SetSystemSchedule(systemSchedule)
        Next
    End Sub

    Private Function IPlantRoom_GetEnergyCentre() As EnergyCentre Implements IPlantRoom.GetEnergyCentre
        Return Me.GetEnergyCentre()
    End Function

    Private Function IPlantRoom_AddPipe(upstream As PlantComponent, upstreamPort As Integer, downstream As PlantComponent, downstreamPort As Integer) As Pipe Implements IPlantRoom.AddPipe
        Return Me.AddPipe(upstream, upstreamPort, downstream, downstreamPort)
    End Function

    Private Function IPlantRoom_AddSystem() As System Implements IPlantRoom.AddSystem
        Return Me.AddSystem()
    End Function

    Private Function IPlantRoom_AddTank() As Tank Implements IPlantRoom.AddTank
        Return Me.AddTank()
    End Function

    Private Function IPlantRoom_AddDHWGroup() As DHWGroup Implements IPlantRoom.AddDHWGroup
        Return Me.AddDHWGroup()
    End Function

    Private Function IPlantRoom_AddElectricalGroup() As ElectricalGroup Implements IPlantRoom.AddElectricalGroup
        Return Me.AddElectricalGroup()
    End Function

    Private Function IPlantRoom_AddFuelGroup() As FuelGroup Implements IPlantRoom.AddFuelGroup
        Return Me.AddFuelGroup()
    End Function
End Class
