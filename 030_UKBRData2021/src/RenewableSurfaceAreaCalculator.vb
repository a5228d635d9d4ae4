' Computes the area a PV or solar hot water panel covers by summing the model surfaces that carry
' that exact panel object. Both public functions delegate to one shared routine.
Imports TPDx2021

Public Class RenewableSurfaceAreaCalculator


    Public Shared Function GetPVPanelAreaWhenUsingUseZoneSurface(ByVal panel As TPDx2021.PVPanel, ByVal tpdx As TPDx2021.Model) As Double
        Return CalculateArea(panel, tpdx, TPDx2021.tpdxEnums.RenewableType.PV)
    End Function

    Public Shared Function GetSHWPanelAreaWhenUsingUseZoneSurface(ByVal panel As TPDx2021.SHWPanel, ByVal tpdx As TPDx2021.Model) As Double
        Return CalculateArea(panel, tpdx, TPDx2021.tpdxEnums.RenewableType.SHW)
    End Function


    Private Shared Function CalculateArea(ByVal panel As TPDx2021.Renewable, ByVal tpdx As TPDx2021.Model, type As TPDx2021.tpdxEnums.RenewableType) As Double
        Dim area As Double = 0
        For Each s As TPDx2021.Surface In tpdx.Surfaces
            If s.Renewable IsNot Nothing Then
                Dim r = s.Renewable
                ' The panel is matched by identity plus a type check; for example, surfaces of 12
                ' m² and 8 m² give 20, and an unused panel gives 0.
                If r.Type = type AndAlso r Is panel Then
                    area += s.Area
                End If
            End If
        Next
        Return area
    End Function

End Class
