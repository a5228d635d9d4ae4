Imports System.Collections.ObjectModel

''' <summary>
''' The building read from the TBD: its zones, the storeys they are placed on, the glazing elements
''' summed per storey and sector, and the project settings the J2 targets are read from.
''' </summary>
Friend Class clsJ2Building
    Private AllZonesField As New Collection(Of clsJ2Zone)
    Private StoreysField As New Collection(Of clsJ2Storey)
    Private ElementsField As New MySortableBindingList(Of clsJ2GlassBE)

    Public ReadOnly Property AllZones As Collection(Of clsJ2Zone)
        Get
            Return AllZonesField
        End Get
    End Property
    Public ReadOnly Property Storeys As Collection(Of clsJ2Storey)
        Get
            Return StoreysField
        End Get
    End Property
    Public ReadOnly Property Elements As MySortableBindingList(Of clsJ2GlassBE)
        Get
            Return ElementsField
        End Get
    End Property
    Public Property ClimateZone As Integer = modEnums.ClimateZone.NoneSelected
    Public Property EnergyOption As EnergyIndexOption = EnergyIndexOption.NoneSelected
    Public Property BuildingApplication As BuildingApplication = modEnums.BuildingApplication.NoneSelected
End Class
