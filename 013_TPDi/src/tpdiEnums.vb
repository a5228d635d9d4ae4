''' <summary>
''' Holds the project's enums; ComponentType lists each plant component kind, with unassigned first
''' so that it is the zero default.
''' </summary>
Module tpdiEnums

    Public Enum LaunchClientType
        Systems
    End Enum

    Public Enum ComponentType
        unassigned
        plantRoom
        refrigerantGroup
        dxCoil
        dxCoilUnit
        airSourceHeatPump
        waterSourceHeatPump
        dhwGroup
        singleBoiler
        multiBoiler
        exchanger
        supplyfan
        extractfan
        coolingGroup
        heatingGroup
        chilledbeam
    End Enum

End Module
