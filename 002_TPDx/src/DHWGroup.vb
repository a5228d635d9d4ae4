' Models a domestic hot water group. Both constructors give it the same defaults: a resource label
' as name, the DHW group type, a BRUKL_DHWCirc regulations object and a design delta T of 50.
' Export adds a DHW group to a TPD plant room, copies the design values onto it, and keeps the
' created object in TPDObject. GetResults reads its annual results from that object, so it depends
' on Export having run first.
Option Explicit On
Option Strict Off

Imports TPD = Interop.TPD


Public Class DHWGroup
    Inherits BaseGroup

    Public Sub New(ByVal pl As Plantroom)
        MyBase.New(pl)
        Name = RM.GetString("LBL_NewDHWGroup")
        TypeField = TypeOfGroups.tpdGrpDHWGroup
        RegsObject = New BRUKL_DHWCirc
        DesignDeltaT = 50
    End Sub

    Public Sub New(ByVal circ As BaseCircuit)
        MyBase.New(circ)
        Name = RM.GetString("LBL_NewDHWGroup")
        TypeField = TypeOfGroups.tpdGrpDHWGroup
        RegsObject = New BRUKL_DHWCirc
        DesignDeltaT = 50
    End Sub

    Public Overrides Function Clone(ByVal pl As Plantroom) As BaseGroup
        Dim newObject As New DHWGroup(pl)
        BaseClone(newObject)

        ' The clone gets a new BRUKLDHWType built from the source's Type value, so the two groups
        ' do not share one DHWType instance.
        With CType(RegsObject, BRUKL_DHWCirc)
            CType(newObject.RegsObject, BRUKL_DHWCirc).DHWType = New BRUKLDHWType(.DHWType.Type)
        End With

        Return newObject

    End Function

    Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object

        ' If the owning circuit is already exported, the stored object is returned and no second
        ' group is added. A group with no circuit is always exported.
        If Circuit IsNot Nothing AndAlso Circuit.AlreadyExported Then Return TPDObject

        Dim itm As TPD.DHWGroup = CType(plnt, TPD.IPlantRoom).AddDHWGroup

        With itm
            .Capacity = Capacity
            .DesignDeltaT = DesignDeltaT
            .DesignPressureDrop = DesignPressureDrop
            .DistributionEfficiency.Value = DistributionEfficiency
            ' Load distribution is always written as unknown, whatever the group holds.
            CType(itm, TPD.IDHWGroup).LoadDistribution = TPD.tpdLoadDistribution.LD_Unknown
            ' MinimumReturnTemp is set only when LCUKBR() returns true; otherwise the TPD value is
            ' left as created.
            If LCUKBR() Then CType(itm, TPD.IDHWGroup).MinimumReturnTemp = -2795
            .Name = Name
            ' The local GUID is overwritten with the TPD item's GUID, so the group matches its
            ' exported object.
            GUID = .GUID
        End With

        TPDObject = itm

        Return itm

    End Function

    Public Overrides Function GetResults() As Object
        Dim v As Array = CType(TPDObject, TPD.DHWGroup).GetResultsData(TPD.tpdResultsPeriod.pdANNUAL, TPD.tpdCombinerType.tpdResults_Sum_, 4, 1, 8760)
        Return New ResultContainer(Me, ResultCategoryType.DHWGroupDemand, Nothing, v)
    End Function

End Class
