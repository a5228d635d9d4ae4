' Totals the floor area of model zones assigned to a given DHW group, weighting each zone by its
' multiplicity as a member of its system.
Imports TPDx2021

Public Class DHWAreaCalculator

    Public Shared Function CalculateFloorAreaServedByDHW(ByVal model As TPDx2021.Model, ByVal dhwGroup As TPDx2021.DHWGroup) As Double
        If dhwGroup Is Nothing Then Throw New ArgumentNullException("dhwGroup")
        If model Is Nothing Then Throw New ArgumentNullException("model")

        Dim areaServedByDHW As Double = 0.0

        For Each z As TPDx2021.Zone In model.Zones
            Dim zSystem = z.System
            If zSystem IsNot Nothing Then
                Dim systemMember = zSystem.FindMemberByGUID(z.GUID)
                ' The group is matched by reference, and zones without a system are skipped; for
                ' example, a 50 m² zone with member multiplicity 3 adds 150.
                If z.DHWGroup Is dhwGroup Then
                    areaServedByDHW += z.Area * systemMember.Multiplicity
                End If
            End If
        Next

        Return areaServedByDHW
    End Function

End Class
