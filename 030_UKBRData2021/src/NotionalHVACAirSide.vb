Imports TPDx2021

''' <summary>
''' Maps each actual air-side system type to the notional system built in its place.
''' </summary>
Public Class NotionalHVACAirSide
    Implements INotionalHVACAirSide

    Public Function GenerateNotionalAirSideSystem(actualSystemType As tpdxEnums.SystemType, notModel As Model, exclude As Boolean, multi As Integer) As HVACSystem Implements INotionalHVACAirSide.GenerateNotionalAirSideSystem
        'create an HVACSystem that will be used to populate the notional zone       'can add temperature settings here if required
        If notModel Is Nothing Then Throw New ArgumentNullException(NameOf(notModel))
        ' Multiplicity must be at least 1.
        If multi <= 0 Then Throw New ArgumentException($"{NameOf(multi)} cannot be negative or zero")

        ' Any type not listed below leaves this as Nothing, so setting Name throws a
        ' NullReferenceException.
        Dim theNotionalSystem As HVACSystem = Nothing
        Select Case actualSystemType
            Case tpdxEnums.SystemType.sysOccupiedAndUnheated
                theNotionalSystem = New sysOccupiedUnheated(notModel) 'for heating only zones with unconditoned areas (used for sprinklerpump room type zones)
            Case tpdxEnums.SystemType.sysNatVent
                theNotionalSystem = New sysNatVent(notModel) 'for nat vent zones
            Case tpdxEnums.SystemType.sysMechVent
                theNotionalSystem = New sysMechVent(notModel)

            'tpd has no effect on the system creation
            Case tpdxEnums.SystemType.sysFancoil,
                tpdxEnums.SystemType.sysCAVReheat,
                tpdxEnums.SystemType.sysVRF,
                tpdxEnums.SystemType.sysVAV,
                tpdxEnums.SystemType.sysFancoilGrp
                ' All these central-plant and fan coil types share one notional fan coil system.
                theNotionalSystem = New sysFancoil(notModel)
            Case tpdxEnums.SystemType.sysFancoilHeatingOnly
                theNotionalSystem = New sysFancoilHeatingOnly(notModel)
            Case tpdxEnums.SystemType.sysMixedMode
                theNotionalSystem = New sysMixedMode(notModel)
            Case tpdxEnums.SystemType.sysExtractOnly
                theNotionalSystem = New sysExtractOnly(notModel)

        End Select

        ' Every system is named "Notional", whatever type it came from.
        theNotionalSystem.Name = "Notional"
        theNotionalSystem.ExcludeFromExport = exclude
        theNotionalSystem.Multiplicity = multi

        Return theNotionalSystem 'The system will be replaced for all but the sysCooled and sysVent types - These types are held in the tpd file
        'under the Cooling Energy Summary and Ventilation Energy Summary folders, respectively
    End Function

End Class
