' Represents a domestic hot water group that is written into a TPD plant room as a DHW group and
' later queried for its hourly demand. The constructors give it a localised name, the DHW group
' type and a new BRUKL_DHWCirc regulation object. Export keeps the TPD object it creates, along
' with that object's GUID. GetResults reads that stored object, so results exist only after Export
' has run.
Imports TPDx.tpdxEnums

Public Class DHWGroup
     Inherits BaseGroup

     Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

     Sub New()
          Name = rm.GetString("LBL_NewDHWGroup")
          TypeField = GroupType.DHW
          RegsObject = New BRUKL_DHWCirc
          ' Only the parameterless constructor sets a design delta T of 50; the circuit overload
          ' keeps whatever MyBase.New(circ) leaves.
          DesignDeltaT = 50
     End Sub
     Sub New(ByVal circ As BaseCircuit)
          MyBase.New(circ)
          Name = rm.GetString("LBL_NewDHWGroup")
          TypeField = GroupType.DHW
          RegsObject = New BRUKL_DHWCirc
     End Sub
     Public Overrides Function Clone() As BaseGroup
          Dim sgrp As BaseGroup
          Dim ngrp As DHWGroup
          Dim nregs As BRUKL_DHWCirc
          Dim oregs As BRUKL_DHWCirc

          ngrp = New DHWGroup
          sgrp = ngrp
          BaseClone(sgrp)
          ngrp = sgrp
          oregs = Me.RegsObject
          nregs = ngrp.RegsObject
          ' Builds a new DHW type from the source's type value, so the clone does not share the
          ' source's DHWType object.
          nregs.DHWType = New BRUKLDHWType(oregs.DHWType.Type)

          Clone = ngrp
     End Function
     Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
          Dim wtr As TPD.DHWGroup
          Dim plntrm As TPD.IPlantRoom

          ' When the owning circuit has already been exported, the TPD object from that earlier
          ' export is returned instead of adding a second group.
          If Circuit IsNot Nothing Then
               If Circuit.AlreadyExported Then
                    Return TPDObject
               End If
          End If
          plntrm = plnt
          wtr = plntrm.AddDHWGroup

          wtr.Capacity = Capacity
          wtr.DesignDeltaT = DesignDeltaT
          wtr.DesignPressureDrop = DesignPressureDrop
          wtr.DistributionEfficiency.Value = DistributionEfficiency
          wtr.LoadDistribution = CType(1, TPD.tpdLoadDistribution)
          If LaunchClient = LaunchClientType.UKBRStudio Then
               wtr.MinimumReturnTemp = -2795
          End If
          wtr.Name = Name

          GUID = wtr.GUID
          TPDObject = wtr
          Export = wtr
     End Function
     Public Overrides Function GetResults() As Object
          Dim tpdres As Array
          Dim wtr As TPD.DHWGroup

          wtr = TPDObject
          ' The range 1 to 8760 spans 365 × 24 hours.
          tpdres = wtr.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
          Return New ResultContainer(Me, ResultCategoryType.DHWGroupDemand, Nothing, tpdres)
     End Function
End Class
