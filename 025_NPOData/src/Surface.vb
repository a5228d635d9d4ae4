''' <summary>
''' Holds one surface of a zone: its number, GUID, classification, owning zone, the zone and surface
''' it links to, building element, source TBD zone surface and area. SurfaceTypeToString maps each
''' listed SurfaceType value to a localized label from the project resources, and returns an empty
''' string for any value the Select does not list.
''' </summary>
Public Class Surface
    Property Number As Integer
    Property GUID As String
    Property SurfaceType As SurfaceType
    Property Zone As Zone
    Property linkZone As Zone
    Property linkSurface As Surface
    Property BuildingElement As BuildingElement

    Shared Function SurfaceTypeToString(st As SurfaceType) As String
        Dim result As String = ""
        Dim rm As Resources.ResourceManager = My.Resources.ResourceManager
        Select Case st
            Case NPOData.SurfaceType.ExteriorNonRes
                result = rm.GetString("LBL_ExtNonRes")
            Case NPOData.SurfaceType.ExteriorRes
                result = rm.GetString("LBL_ExtRes")
            Case NPOData.SurfaceType.SemiExterior
                result = rm.GetString("LBL_SemiExt")
            Case NPOData.SurfaceType.Internal
                result = rm.GetString("LBL_Internal")
            Case NPOData.SurfaceType.Unassigned
                result = rm.GetString("LBL_Unassigned")
        End Select
        Return result
    End Function

    Property tbdSurface As TBD.zoneSurface
    Property area As Double

End Class
