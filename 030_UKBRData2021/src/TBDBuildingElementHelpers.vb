''' <summary>
''' Answers questions about a TBD zone's activity and its TPDx counterpart, and reassigns building
''' elements on surfaces according to surface type. The activity checks read the internal gain of
''' the zone's first internal condition and look its activity ID up in Project.ActivityLookupv2021.
''' They return False when any link is missing or the ID is 0. The replacement routines walk a
''' building element's zoneSurfaces from index 1. The exposed-or-ground routine calls
''' isActivityTopLit to choose between the plain and top-lit replacements.
''' </summary>
Public Class TBDBuildingElementHelpers

    'Functions taken from BRIgETeUKv5 module

    Public Shared Function DoesActivityRequireMetalCladdingSURFACE(theProject As Project, tbdSurface As TBD.zoneSurface) As Boolean
        Dim requiresMetalCladding As Boolean = False
        ' The null-conditional chain yields Nothing if the surface, its zone, internal condition 0
        ' or its gain is missing, so the result stays False.
        If tbdSurface?.zone?.GetIC(0)?.GetInternalGain IsNot Nothing Then
            ' Activity ID 0 is treated as no activity and is never looked up.
            If tbdSurface.zone.GetIC(0).GetInternalGain.activityID <> 0 Then
                ' The lookup goes through Project rather than the theProject argument.
                requiresMetalCladding = Project.ActivityLookupv2021(tbdSurface.zone.GetIC(0).GetInternalGain.activityID).isMetalClad
            End If
        End If
        Return requiresMetalCladding
    End Function

    Public Shared Function DoesActivityRequireMetalCladdingZONE(theProject As Project, tbdZone As TBD.zone) As Boolean
        Dim requiresMetalCladding As Boolean = False
        ' Like the surface version, this also checks that GetInternalGain is not Nothing.
        If tbdZone?.GetIC(0)?.GetInternalGain IsNot Nothing Then
            If tbdZone.GetIC(0).GetInternalGain.activityID <> 0 Then
                requiresMetalCladding = Project.ActivityLookupv2021(tbdZone.GetIC(0).GetInternalGain.activityID).isMetalClad
            End If
        End If
        Return requiresMetalCladding
    End Function

    Public Shared Function IsSurfaceZoneHeatingOnly(theProject As Project, tbdSurface As TBD.zoneSurface) As Boolean
        Dim result As Boolean = False
        If tbdSurface?.zone IsNot Nothing Then
            ' The TBD zone is matched to its TPDx zone by GUID, and the heated-only test is made
            ' on that TPDx zone.
            Dim z As TPDx2021.Zone = theProject.Building.TPDxSource.ZoneByGUID(tbdSurface.zone.GUID)
            result = theProject.IsTPDxZoneHeatedOnly(z)
        End If
        Return result
    End Function

    Public Shared Function isActivityTopLit(theProject As Project, tbdSurface As TBD.zoneSurface) As Boolean
        Dim cc As Boolean = False
        If tbdSurface?.zone?.GetIC(0)?.GetInternalGain IsNot Nothing Then
            If tbdSurface.zone.GetIC(0).GetInternalGain.activityID <> 0 Then
                ' Only Roof_Lit counts as top-lit. Any other lit type returns False.
                If Project.ActivityLookupv2021(tbdSurface.zone.GetIC(0).GetInternalGain.activityID).TopLitSideLit = LitType.Roof_Lit Then
                    cc = True
                End If
            End If
        End If
        Return cc
    End Function

    ''' <summary>
    ''' Replaces a building element assigned to internal surfaces with another building element.
    ''' </summary>
    ''' <param name="tbdBE">The existing building element</param>
    ''' <param name="replacementBE">The replacement building element</param>
    Public Shared Sub ChangeBEAssignedToInternalSurfaces(ByRef tbdBE As TBD.buildingElement, ByRef replacementBE As TBD.buildingElement)
        Dim i As Integer = 1
        ' i advances only when a surface is left unchanged. The loop relies on a reassigned
        ' surface leaving this element's zoneSurfaces, so the next surface moves into slot i. It
        ' ends at the first empty slot.
        Do Until tbdBE.zoneSurfaces(i) Is Nothing
            Dim s As TBD.zoneSurface = tbdBE.zoneSurfaces(i)
            ' Internal bounded, internal adiabatic and constrained surfaces are all reassigned.
            ' Exposed and ground surfaces keep the original element.
            If s.type = TBD.SurfaceType.INTERNAL_BOUNDED Or s.type = TBD.SurfaceType.INTERNAL_ADIABATIC Or s.type = TBD.SurfaceType.CONSTRAINED Then
                s.buildingElement = replacementBE
            Else
                i += 1
            End If
        Loop
    End Sub

    Public Shared Sub ChangeBEAssignedToExposedOrGroundSurfaces(theProject As Project, tbdBE As TBD.buildingElement, replacementExposedFloor As TBD.buildingElement, replacementTopLitExposedFloor As TBD.buildingElement, replacementGroundFloor As TBD.buildingElement, replacementTopLitGroundFloor As TBD.buildingElement)
        Dim i As Integer = 1
        Do Until tbdBE.zoneSurfaces(i) Is Nothing
            Dim s As TBD.zoneSurface = tbdBE.zoneSurfaces(i)
            ' Ground and exposed surfaces each get one of two replacements. The top-lit one is
            ' chosen when the surface's zone activity is Roof_Lit.
            If s.type = TBD.SurfaceType.stGround Then
                If isActivityTopLit(theProject, s) = True Then
                    s.buildingElement = replacementTopLitGroundFloor
                Else
                    s.buildingElement = replacementGroundFloor
                End If
            ElseIf s.type = TBD.SurfaceType.tbdExposed Then
                If isActivityTopLit(theProject, s) = True Then
                    s.buildingElement = replacementTopLitExposedFloor
                Else
                    s.buildingElement = replacementExposedFloor
                End If
            Else
                ' Surfaces of any other type keep tbdBE, and the index moves past them.
                i += 1
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Replaces a building element assigned to EXPOSED surfaces only with another building element.
    ''' </summary>
    ''' <param name="tbdBE">The existing building element</param>
    ''' <param name="replacementBE">The replacement building element</param>
    Public Shared Sub ChangeBEAssignedToExposedSurfaces(tbdBE As TBD.buildingElement, replacementBE As TBD.buildingElement)
        If tbdBE Is Nothing Then Throw New ArgumentNullException(NameOf(tbdBE))
        If replacementBE Is Nothing Then Throw New ArgumentNullException(NameOf(replacementBE))
        Dim i As Integer = 1
        Do Until tbdBE.zoneSurfaces(i) Is Nothing
            Dim s As TBD.zoneSurface = tbdBE.zoneSurfaces(i)
            ' Only exposed surfaces are replaced. This uses the same index-holding walk as the
            ' routines above.
            If s.type = TBD.SurfaceType.tbdExposed Then
                s.buildingElement = replacementBE
            Else
                i += 1
            End If
        Loop
    End Sub
End Class
