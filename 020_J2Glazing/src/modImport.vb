Module modImport

    ''' <summary>
    ''' Reads the TBD at myFilePath into a new myJ2Building: one clsJ2Zone per TBD zone with its
    ''' lowest point, its exposed wall area per orientation sector (glazing included), its wall area
    ''' against other zones, and one clsJ2Element per glazed wall surface. Storeys are left to
    ''' InitialiseStoreys.
    ''' </summary>
    Public Sub ImportAll()

        Dim myTBDDoc As New TBD.TBDDocument
        If Not myTBDDoc.openReadOnly(myFilePath) Then
            ErrorAndExit("Failed to open TBD file " & myFilePath)
        End If

        myJ2Building = New clsJ2Building

        Dim iZone As Integer = 0
        While myTBDDoc.Building.GetZone(iZone) IsNot Nothing
            Dim curZone As TBD.zone = myTBDDoc.Building.GetZone(iZone)
            Dim newZone As New clsJ2Zone
            newZone.Name = curZone.name
            newZone.GUID = curZone.GUID
            newZone.LowestZ = 999999.0!

            Dim iSurface As Integer = 0
            While curZone.GetSurface(iSurface) IsNot Nothing
                Dim curSurface As TBD.zoneSurface = curZone.GetSurface(iSurface)
                iSurface += 1

                ' altitude is the centre of the surface and altitudeRange its height
                If curSurface.altitude - curSurface.altitudeRange / 2 < newZone.LowestZ Then
                    newZone.LowestZ = curSurface.altitude - curSurface.altitudeRange / 2
                End If

                ' Walls only: more than 70 degrees from horizontal (inclination 90 is vertical)
                If Math.Abs(curSurface.inclination - 90) >= 20 Then Continue While

                Dim mySector As Integer
                Select Case curSurface.type
                    Case 0  'exposed: eight 45 degree sectors centred on N, NE, E ... NW
                        mySector = CInt(Math.Floor(((((curSurface.orientation + 22.5) Mod 360) + 360) Mod 360) / 45)) Mod 8
                        newZone(mySector) += curSurface.area
                    Case 3  'linked to another zone
                        mySector = OrientationSector.Internal
                        newZone.InternalWallArea += curSurface.area
                    Case Else
                        Continue While
                End Select

                Dim curBE As TBD.buildingElement = curSurface.buildingElement
                If curBE Is Nothing OrElse curBE.GetConstruction() Is Nothing Then Continue While
                If curBE.GetConstruction().type <> TBD.ConstructionTypes.ltCONSTR_GLAZING Then Continue While

                Dim newElement As New clsJ2Element
                newElement.BEName = curBE.name
                newElement.BEGUID = curBE.GUID
                newElement.Sector = mySector
                newElement.Area = curSurface.area
                newElement.Height = curSurface.altitudeRange
                newElement.UValue = curBE.GetConstruction().GetUValue(7)
                newElement.GValue = curBE.GetConstruction().GetGlazingValues(9)
                newZone.GlazingElements.Add(newElement)
            End While

            myJ2Building.AllZones.Add(newZone)
            iZone += 1
        End While

        myTBDDoc.close()

    End Sub

End Module
