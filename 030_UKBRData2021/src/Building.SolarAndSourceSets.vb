' Reads a TBD building model through its COM objects to fill in building data, and keeps the
' building's source sets in step with the TBD files on disk. The summary routines copy weighted
' U-value results into BRUKL check data, look up element U-values, and work out each zone's solar
' limit and daylight factor by walking zones and surfaces by index until the model returns
' Nothing. LoadSourceSet is the import path: it opens the source file read-only and validates it,
' then hands it to LoadSourceData. When bSavePostImport is True afterwards, it offers to save and
' refreshes the matching set through FindSourceSet. It then re-checks every set's PCM file with
' checkPCMSourceTBD. Removal works in two steps: SetbRemoveTrue only flags items, and the
' Check*bRemove routines later delete whatever is flagged.
Imports System.Math
Imports TPDx2021
Imports System.Security.Permissions
Imports EDSL.Controls
Imports System.ComponentModel
Imports System.Windows.Forms
Imports SpreadsheetLight




Partial Public Class Building
    Implements TPDx2021.IXmlSerialise



#Region "Functions"
#Region "Updating Stuff"
    ''' <summary>
    ''' Turns the collection into a dictionary keyed on Type, so a duplicate Type makes ToDictionary
    ''' throw, and each of the twelve types looked up below must be present or the lookup throws.
    ''' Values go out as strings formatted "0.##", so 0.256 becomes "0.26" and 1.0 becomes "1".
    ''' </summary>
    Private Sub UpdateBRUKLCheck2(col As Collection(Of HelperClasses.WeightedUValueObj), Optional activeRun As Run = Nothing)

        Dim dict As Dictionary(Of Functions.WeightedUValueObjType, HelperClasses.WeightedUValueObj) = col.ToDictionary(Function(x) x.Type)
        Dim checkData As BRUKL_CHECK2 = Project.BRUKLData.Check2
        ' A supplied run receives the results in place of the project-level check data.
        If activeRun IsNot Nothing Then
            checkData = activeRun.BRUKLData.Check2
        End If
        With checkData
            Dim wuObj As HelperClasses.WeightedUValueObj = dict(Functions.WeightedUValueObjType.Walls)
            .WALL_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .WALL_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .WALL_MAX = wuObj.MaxSurfName
            .WALL_U_MIN = Format(wuObj.MinUValue, "0.##")
            .WALL_MIN = wuObj.MinSurfName


            wuObj = dict(Functions.WeightedUValueObjType.Floors)
            .FLOOR_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .FLOOR_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .FLOOR_MAX = wuObj.MaxSurfName
            .FLOOR_U_MIN = Format(wuObj.MinUValue, "0.##")
            .FLOOR_MIN = wuObj.MinSurfName

            ' Pitched roofs, like flat roofs below, get only an average and a maximum here; their
            ' minimums feed the combined roof minimum further down.
            wuObj = dict(Functions.WeightedUValueObjType.PitchedRoofs)
            .P_ROOF_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .P_ROOF_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .P_ROOF_MAX = wuObj.MaxSurfName

            wuObj = dict(Functions.WeightedUValueObjType.FlatRoofs)
            .F_ROOF_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .F_ROOF_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .F_ROOF_MAX = wuObj.MaxSurfName

            wuObj = dict(Functions.WeightedUValueObjType.AllRoofs) 'All Roofs
            .ROOF_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .ROOF_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .ROOF_MAX = wuObj.MaxSurfName
            ' The combined roof minimum compares the pitched and flat minimums rather than reading
            ' the AllRoofs entry. A tie goes to the Else branch, so with both at 0.18 the flat
            ' roof's surface name is written.
            If dict(Functions.WeightedUValueObjType.PitchedRoofs).MinUValue < dict(Functions.WeightedUValueObjType.FlatRoofs).MinUValue Then
                .ROOF_U_MIN = Format(dict(Functions.WeightedUValueObjType.PitchedRoofs).MinUValue, "0.##")
                .ROOF_MIN = dict(Functions.WeightedUValueObjType.PitchedRoofs).MinSurfName
            Else
                .ROOF_U_MIN = Format(dict(Functions.WeightedUValueObjType.FlatRoofs).MinUValue, "0.##")
                .ROOF_MIN = dict(Functions.WeightedUValueObjType.FlatRoofs).MinSurfName
            End If

            wuObj = dict(Functions.WeightedUValueObjType.WindowsRoofWindows) 'Windows and Roof Windows
            .WINROOF_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .WINROOF_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .WINROOF_MAX = wuObj.MaxSurfName
            .WINROOF_U_MIN = Format(wuObj.MinUValue, "0.##")
            .WINROOF_MIN = wuObj.MinSurfName

            ' Windows alone, roof windows alone and rooflights get only an average and a maximum;
            ' no minimum fields are written for them.
            wuObj = dict(Functions.WeightedUValueObjType.JustWindows)
            .WINDOW_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .WINDOW_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .WINDOW_MAX = wuObj.MaxSurfName

            wuObj = dict(Functions.WeightedUValueObjType.JustRoofWindows)
            .ROOFWINDOW_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .ROOFWINDOW_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .ROOFWINDOW_MAX = wuObj.MaxSurfName

            wuObj = dict(Functions.WeightedUValueObjType.Rooflights)
            .ROOFLIGHT_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .ROOFLIGHT_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .ROOFLIGHT_MAX = wuObj.MaxSurfName

            wuObj = dict(Functions.WeightedUValueObjType.PersonnelDoors)
            .P_DOOR_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .P_DOOR_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .P_DOOR_MAX = wuObj.MaxSurfName
            .P_DOOR_U_MIN = Format(wuObj.MinUValue, "0.##")
            .P_DOOR_MIN = wuObj.MinSurfName

            wuObj = dict(Functions.WeightedUValueObjType.VehicleAccessSimilarLargeDoors) 'Vehicle Access Doors and Similar Large Doors
            .V_DOOR_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .V_DOOR_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .V_DOOR_MAX = wuObj.MaxSurfName
            .V_DOOR_U_MIN = Format(wuObj.MinUValue, "0.##")
            .V_DOOR_MIN = wuObj.MinSurfName

            wuObj = dict(Functions.WeightedUValueObjType.HighUsageEntranceDoors)
            .H_DOOR_U_AVE = Format(wuObj.WeightedUValue, "0.##")
            .H_DOOR_U_MAX = Format(wuObj.MaxUValue, "0.##")
            .H_DOOR_MAX = wuObj.MaxSurfName
            .H_DOOR_U_MIN = Format(wuObj.MinUValue, "0.##")
            .H_DOOR_MIN = wuObj.MinSurfName

        End With

    End Sub
#End Region
#Region "U Value Calcs"
    ''' <summary>
    ''' Searches the collection for the element whose GUID matches myBE and copies that
    ''' construction's U-value onto myBE. The match is then removed, so repeated calls over the same
    ''' collection search fewer items, and a second call for the same GUID finds nothing and leaves
    ''' UValue as it was.
    ''' </summary>
    Private Sub CalcUValueBE(colBE As Collection(Of TBD.buildingElement), flowDir As Integer, myBE As BuildingElement)

        Dim oTBDBE As TBD.buildingElement = Nothing
        Dim tbdConst As TBD.Construction
        Dim arrU As Object

        For Each tbdBE As TBD.buildingElement In colBE
            If myBE.GUID = tbdBE.GUID Then
                oTBDBE = tbdBE
                tbdConst = oTBDBE.GetConstruction()
                ' A failing GetUValue is rethrown as an exception that names both the construction
                ' and the building element it is applied to.
                Try
                    arrU = tbdConst.GetUValue()
                Catch
                    Throw New Exception(String.Format("A U-value could not be calculated for the construction '{0}', as it has not been setup correctly. ", tbdConst.name) & _
                                        String.Format("As this construction is applied to the building element '{0}', you will need to correct this before trying to simulate the studio.", oTBDBE.name))
                End Try

                ' Opaque constructions pick their value by the flowDir index; every other
                ' construction type reads fixed index 7, whatever flowDir is.
                If tbdConst.type = TBD.ConstructionTypes.ctOpaque Then
                    myBE.UValue = arrU(flowDir)
                Else
                    myBE.UValue = arrU(7)
                End If
                Exit For
            End If
        Next

        ' Removal waits until after the loop, because removing from the collection inside For Each
        ' would break its enumerator.
        If oTBDBE IsNot Nothing Then
            colBE.Remove(oTBDBE)
        End If

    End Sub
    ''' <summary>
    ''' Zones whose facadeLength is -1 skip all work and get SolarLimit 0. Other zones have their
    ''' surfaces scanned to get exposed roof area, a blind flag and the altitude span, and these
    ''' then select a solar-limit benchmark. The function returns False only when the weather file
    ''' has no solar data; otherwise it returns True.
    ''' </summary>
    Public Function CalcSolarVars(ByRef myZone As Zone, ByVal tbdZone As TBD.zone) As Boolean
        Dim solarData As HelperClasses.SolarLimitData
        Dim tbdZoneSurf As TBD.zoneSurface
        Dim exposedRoofArea As Double = 0.0
        ' The extreme starting values make sure the first surface's band replaces both the minimum
        ' and the maximum.
        Dim maxAltRange As Single = 0.0
        Dim maxAlt As Single = -999999.0
        Dim minAlt As Single = 999999.0
        ' The flag is never reset between surfaces, so one blind found on any surface marks the
        ' whole zone.
        Dim bExternalBlinds As Boolean = False
        Dim sCount As Long = 0

        If tbdZone.facadeLength <> -1 Then
            tbdZoneSurf = tbdZone.GetSurface(sCount)
            While Not tbdZoneSurf Is Nothing
                If tbdZoneSurf.type = TBD.SurfaceType.tbdExposed Then
                    ' Only surfaces inclined under 70 count as roof area, whether they are exposed
                    ' or link to a zone with facadeLength -1.
                    If tbdZoneSurf.inclination < 70 Then
                        exposedRoofArea += tbdZoneSurf.area
                    End If
                ElseIf tbdZoneSurf.type = TBD.SurfaceType.tbdLink Then
                    Dim linkedZone As TBD.zone = tbdZoneSurf.linkSurface.zone
                    If linkedZone.facadeLength = -1 Then
                        If tbdZoneSurf.inclination < 70 Then
                            exposedRoofArea += tbdZoneSurf.area
                        End If
                    End If
                End If

                Dim bldgElmnt As TBD.buildingElement = tbdZoneSurf.buildingElement
                ' Ghost elements are left out of the blind check but still count towards roof area
                ' and the altitude span.
                If Not bldgElmnt.ghost Then
                    Dim tbdConstruction As TBD.Construction = bldgElmnt.GetConstruction
                    If Not tbdConstruction Is Nothing Then
                        Dim tbdC As TBD.material
                        ' Check if 1st layer of BE construction is a blind material (only allow for 1 material)
                        tbdC = tbdConstruction.materials(1)
                        ' A first layer of material type 3 with a nonzero isBlind sets the flag.
                        If tbdC.type = 3 Then
                            If tbdC.isBlind <> 0 Then
                                bExternalBlinds = True
                            End If
                        End If
                    End If
                    If Not bExternalBlinds Then
                        Dim intBSE As Integer = 0
                        ' Substitute elements are read by index from 0 until one comes back
                        ' Nothing, and the walk stops early once a blind is found.
                        While Not bExternalBlinds
                            If bldgElmnt.GetSubstituteElement(intBSE) Is Nothing Then
                                Exit While
                            End If
                            Dim tbdSubElem As TBD.SubstituteElement = bldgElmnt.GetSubstituteElement(intBSE)
                            If Not tbdSubElem.GetSubstituteElement Is Nothing Then
                                tbdConstruction = tbdSubElem.GetSubstituteElement.GetConstruction
                                If Not tbdConstruction Is Nothing Then
                                    'Check 1st layer of construction for blind material
                                    Dim tbdC As TBD.material = tbdConstruction.materials(1)
                                    If tbdC.type = 3 Then
                                        If tbdC.isBlind <> 0 Then
                                            bExternalBlinds = True
                                        End If
                                    End If
                                End If
                            End If
                            intBSE += 1
                        End While
                    End If
                End If

                ' stuff to do when we choose next surface....
                If tbdZoneSurf.altitude - 0.5 * tbdZoneSurf.altitudeRange < minAlt Then
                    minAlt = tbdZoneSurf.altitude - 0.5 * tbdZoneSurf.altitudeRange
                End If
                If tbdZoneSurf.altitude + 0.5 * tbdZoneSurf.altitudeRange > maxAlt Then
                    maxAlt = tbdZoneSurf.altitude + 0.5 * tbdZoneSurf.altitudeRange
                End If

                sCount += 1
                tbdZoneSurf = tbdZone.GetSurface(sCount)
            End While

            myZone.ExposedRoofArea = exposedRoofArea
            myZone.InternalBlinds = bExternalBlinds
            ' The span covers all surfaces together; bands of 0 to 90 and 20 to 40 give 90.
            maxAltRange = Abs(maxAlt - minAlt)
            myZone.FacadeLength = tbdZone.facadeLength
            myZone.maxAltRange = maxAltRange
            ' CInt(Nothing) is 0, so a WeatherFile value of 0 means no weather data and a zero
            ' solar limit.
            If CInt(WeatherFile) = CInt(Nothing) Then
                myZone.SolarLimit = 0
            Else
                ' When the lookup fails the function returns False. Exposed area, blinds, facade
                ' length and altitude span are already stored on the zone, but SolarLimit keeps
                ' its old value.
                solarData = Project.SolarLimitDataLookup(WeatherFile)
                If solarData Is Nothing Then
                    Return False
                Else
                    ' Side-lit and unlit zones with a facade over 0.1 use benchmark 1 per facade
                    ' length: facade 10 with benchmark 0.5 gives 10 × 0.5 × 1000 = 5000. Any other
                    ' zone here uses the larger of floor area and exposed roof area with benchmark
                    ' 2, or with benchmark 3 for a roof-lit zone whose span is 6 or more. LitType
                    ' values with no Case leave SolarLimit unchanged.
                    Select Case myZone.TopLitSideLit
                        Case LitType.No_Lit, LitType.Side_Lit
                            If tbdZone.facadeLength > 0.1 Then 'the lighting benchmark is as good as the facade length...
                                myZone.SolarLimit = (tbdZone.facadeLength * solarData.Bnchmrk1SolarPerFacadeWidth) * 1000.0
                            Else
                                'should never come into action as if its not lit from side, it should be lit from top...
                                If myZone.Area > myZone.ExposedRoofArea Then
                                    myZone.SolarLimit = (myZone.Area * solarData.Bnchmrk2SolarPerArea) * 1000.0
                                Else
                                    myZone.SolarLimit = (myZone.ExposedRoofArea * solarData.Bnchmrk2SolarPerArea) * 1000.0
                                End If
                            End If
                        Case LitType.Roof_Lit
                            ' If sloping roof less than 6m use bnchmrk 2
                            If maxAltRange < 6 Then
                                ' Equal areas take the Else branch, which gives the same result.
                                If myZone.Area > myZone.ExposedRoofArea Then
                                    myZone.SolarLimit = (myZone.Area * solarData.Bnchmrk2SolarPerArea) * 1000.0
                                Else
                                    myZone.SolarLimit = (myZone.ExposedRoofArea * solarData.Bnchmrk2SolarPerArea) * 1000.0
                                End If
                            Else
                                If myZone.Area > myZone.ExposedRoofArea Then
                                    myZone.SolarLimit = (myZone.Area * solarData.Bnchmrk3SolarPerArea) * 1000.0
                                Else
                                    myZone.SolarLimit = (myZone.ExposedRoofArea * solarData.Bnchmrk3SolarPerArea) * 1000.0
                                End If
                            End If
                    End Select
                    End If
                End If
        Else
            myZone.SolarLimit = 0
        End If
        Return True

    End Function
    ''' <summary>
    ''' zoneSurfaces is read from index 1 until Nothing, unlike GetSurface elsewhere, which starts
    ''' at 0. An element with no surfaces gives 0.
    ''' </summary>
    Private Function CalcBESurfaceArea(ByVal BE As TBD.buildingElement) As Single
        'Function to get the total surface area of a TBD Building Element
        Dim totalArea As Single = 0.0
        Dim svArea As Single
        Dim x As Integer = 1
        While (Not BE.zoneSurfaces(x) Is Nothing)
            svArea = BE.zoneSurfaces(x).area
            totalArea = totalArea + svArea
            x = x + 1
        End While

        Return totalArea

    End Function

#End Region
#Region "Calculate Daylight Factor"
    ''' <summary>
    ''' For each TBD zone that matches a source-set zone by GUID, divides a glazing-weighted sum by
    ''' the total area of all that zone's surfaces. The result goes into the design, notional or
    ''' reference daylight factor, as chosen by tbdType. Duplicate zone GUIDs in the source set make
    ''' ToDictionary throw.
    ''' </summary>
    Public Sub CalcDF(tbdBuilding As TBD.Building, tbdType As BuildFileType, mySourceSet As SourceSet)
        'get zone data from PCM, and convert into array ready for TBD part
        Dim dZoneCol As Dictionary(Of String, Zone) = mySourceSet.Zones.ToDictionary(Function(z) z.GUID)

        Dim tbdZone As TBD.zone, tbdSurf As TBD.zoneSurface, tbdBE As TBD.buildingElement, tbdC As TBD.Construction, myZone As Zone
        Dim sCount As Integer, zCount As Integer, dAreaSum As Double, dDFSUm As Double
        Dim vT As Single, dU As Single, sArea As Single, sVA As Double, sVA2 As Double, sVA3 As Double, bAdd As Boolean
        zCount = 0
        While Not tbdBuilding.GetZone(zCount) Is Nothing

            tbdZone = tbdBuilding.GetZone(zCount)
            dAreaSum = 0.0
            dDFSUm = 0.0
            sCount = 0

            ' zCount must be advanced before Continue While, or the loop would keep fetching the
            ' same zone forever.
            If dZoneCol.ContainsKey(tbdZone.GUID) = False Then
                zCount = zCount + 1
                Continue While
            End If

            myZone = dZoneCol.Item(tbdZone.GUID)

            While Not tbdZone.GetSurface(sCount) Is Nothing
                tbdSurf = tbdZone.GetSurface(sCount)
                ' The denominator counts every surface, including ghost, internal and opaque ones,
                ' while only exposed or externally linked glazing adds to the numerator.
                dAreaSum += tbdSurf.area 'Add so we can weight for total zone
                bAdd = isLinkToExternalZone(tbdSurf)
                If tbdSurf.type = TBD.SurfaceType.tbdExposed Or bAdd = True Then
                    tbdBE = tbdSurf.buildingElement
                    If Not tbdBE.ghost Then  ' if this BE is switched off, don't count it!
                        tbdC = tbdBE.GetConstruction
                        If tbdC.type = TBD.ConstructionTypes.ctGlazing Then
                            vT = tbdC.lightTransmittance

                            sArea = tbdSurf.area
                            dU = tbdSurf.inclination
                            ' Below 90 the weight is 90 minus half the inclination, scaled by
                            ' vT/0.76 and area. At inclination 0 with vT 0.76 and area 2: sVA 0,
                            ' sVA2 90, sVA3 180. At 60 the weight is 60. At 90 and above it is a
                            ' fixed 45, which matches the sloped formula at 90.
                            If tbdSurf.inclination < 90 Then
                                sVA = ((dU / 90.0) * 45.0) 'polyfit degree1, [45  ,0]
                                sVA2 = 90 - sVA
                                sVA3 = (sVA2 * vT / 0.76) * sArea
                                dDFSUm += sVA3
                            Else
                                sVA = 45.0 * vT / 0.76

                                sVA2 = (sVA * sArea)
                                dDFSUm += sVA2
                            End If

                        End If
                    End If

                End If
                sCount += 1
            End While

            If Not myZone Is Nothing Then
                ' A zone with no surfaces gives 0/0 as Doubles, which stores NaN rather than
                ' throwing. A tbdType with no Case leaves all three factors unchanged.
                Select Case CInt(tbdType)
                    Case BuildFileType.Design
                        myZone.CurrentLights.DesignDaylightFactor = dDFSUm / dAreaSum
                    Case BuildFileType.Notional
                        myZone.CurrentLights.NotionalDaylightFactor = dDFSUm / dAreaSum
                    Case BuildFileType.Reference
                        myZone.CurrentLights.ReferenceDaylightFactor = dDFSUm / dAreaSum
                End Select
            End If
            zCount += 1
        End While

    End Sub
    ''' <summary>
    ''' Returns True only for a link surface whose partner surface and partner zone both exist and
    ''' whose zone has facadeLength -1. AndAlso keeps linkSurface from being read on surfaces of any
    ''' other type.
    ''' </summary>
    Public Function isLinkToExternalZone(tbdSurf As TBD.zoneSurface) As Boolean
        Dim returnValue As Boolean = False
        If tbdSurf.type = TBD.SurfaceType.tbdLink _
            AndAlso Not tbdSurf.linkSurface Is Nothing Then
            Dim linkedSurface As TBD.zoneSurface = tbdSurf.linkSurface
            If Not linkedSurface.zone Is Nothing Then
                If linkedSurface.zone.facadeLength = -1 Then
                    returnValue = True
                End If
            End If
        End If

        Return returnValue
    End Function
#End Region
#End Region


    ''' <summary>
    ''' Returns False when the file cannot be opened, when validation or LoadSourceData fails, or
    ''' when the user declines a required save. It also returns False when any set's PCM file cannot
    ''' be opened. That return happens mid-loop, so the remaining sets are not checked. Exceptions
    ''' are caught: they are reported with the step recorded in lastOP, and the function returns
    ''' False.
    ''' </summary>
    Public Function LoadSourceSet(sourceFile As String, bUpdateSS As Boolean, Optional thread As BackgroundWorker = Nothing) As Boolean
        ' Reset before loading so that only a save request raised during this import triggers the
        ' prompt below.
        bSavePostImport = False
        Dim returnValue As Boolean = True
        Dim lastOP As String = ""
        Dim tbdDoc As TBD.TBDDocument = Nothing
        Try
            lastOP = "Opening """ & sourceFile & """"
            If Not thread Is Nothing Then thread.ReportProgress(1, lastOP)
            If FileAccess.TryOpenFile(sourceFile) = False Then Return False
            tbdDoc = Nothing
            ' Creating the COM document goes through Retry.RetryAction with arguments 5 and 100
            ' rather than a single direct construction.
            Retry.RetryAction(Sub() tbdDoc = New TBD.TBDDocument(), 5, 100)
            tbdDoc.openReadOnly(sourceFile)
            Dim tbdBuilding As TBD.Building = tbdDoc.Building

            ' On failure the message in Project.LastError is shown, and the document is closed and
            ' released before returning False.
            If Not isSourceTBDOkay(tbdBuilding, Nothing) Then
                MsgBox(Project.LastError.strMessage, MsgBoxStyle.OkOnly, "Error")
                tbdDoc.close()
                tbdBuilding = Nothing
                FileAccess.ClearCOMObject(tbdDoc)
                tbdDoc = Nothing
                If Not thread Is Nothing Then
                    thread.ReportProgress(0, "")
                End If
                Return False
            End If

            lastOP = "TBD Parsing"
            If Not thread Is Nothing Then
                If bUpdateSS Then
                    thread.ReportProgress(2, "Starting tbd update process...")
                Else
                    thread.ReportProgress(2, "Starting tbd import process...")
                End If
            End If

            lastOP = "Reading Source Data"
            If LoadSourceData(tbdDoc, tbdBuilding, sourceFile, bUpdateSS, thread) = False Then
                returnValue = False
            Else
                If bSavePostImport Then
                    Dim Result As MsgBoxResult = MsgBox("Changes to the source file had to be made." & vbNewLine & _
                                                                            "If these changes are not saved, the studio cannot progress." & vbNewLine & _
                                                                            "Would you like to save?", MsgBoxStyle.YesNo, "Save Required")
                    If Result = MsgBoxResult.Yes Then
                        tbdDoc.save()
                        ' Captures the previous total volume first, because FindSourceSet resets
                        ' TotalVolume to 0 on a matching set; it is restored after the timestamp
                        ' refresh. Paths are compared case-insensitively.
                        Dim prevSS As SourceSet = SourceSets.FirstOrDefault(Function(s) s IsNot Nothing AndAlso s.SourceTBD.FilePath.ToLower = sourceFile.ToLower)
                        Dim prevVolume = If(prevSS Is Nothing, 0, prevSS.TotalVolume)
                        Dim foundSet As SourceSet = FindSourceSet(sourceFile, tbdDoc)
                        foundSet.SourceTBD.LastModified = IO.File.GetLastWriteTime(foundSet.SourceTBD.FilePath)
                        foundSet.TotalVolume = prevVolume

                    Else
                        returnValue = False
                    End If
                End If
            End If
            ' The document is closed before its COM object is released.
            tbdBuilding = Nothing
            tbdDoc.close()
            FileAccess.ClearCOMObject(tbdDoc)
            tbdDoc = Nothing
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            For Each sSet In SourceSets
                If Not sSet.PCMSourceTBD.FilePath = "" Then
                    If FileAccess.TryOpenFile(sSet.PCMSourceTBD.FilePath) = True Then
                        If IO.File.GetLastWriteTime(sSet.PCMSourceTBD.FilePath) <> sSet.PCMSourceTBD.LastModified Then
                            If checkPCMSourceTBD(sSet.PCMSourceTBD.FilePath, sSet) = False Then
                                sSet.PCMSourceTBD.FilePath = ""

                            Else
                                sSet.PCMSourceTBD.UpdateLastModified()
                            End If
                        End If


                    Else
                        Return False
                    End If
                End If
            Next


        Catch ex As Exception
            ' On this path the document is released without being closed.
            returnValue = False
            If tbdDoc IsNot Nothing Then
                FileAccess.ClearCOMObject(tbdDoc)
                tbdDoc = Nothing
            End If
            MsgBox("Failed at step: " & lastOP & ", Error: " & ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try
        Return returnValue
    End Function
#Region "Developing Stuff"

    ''' <summary>
    ''' The PCM file's building GUID must equal the source set's GUID. Zones the set already knows,
    ''' other than external ones, must match on the activity ID of the first internal condition, on
    ''' volume and floor area compared as Single, and must not have a fixed convection coefficient
    ''' of -4. Zones the set does not know make bPCM True when their coefficient is -4. The first
    ''' mismatch shows a message, forces False and stops the scan.
    ''' </summary>
    Public Function checkPCMSourceTBD(strNewPCMpath As String, mySS As SourceSet) As Boolean
        Dim tbdCPCM As TBD.TBDDocument
        Dim lastOP As String = "PCM Source TBD File"
        Dim pcmMSg As Boolean = False
        tbdCPCM = Nothing
        ' Any exception raised after this point is not caught here. It still passes through
        ' Finally, which releases the document.
        Retry.RetryAction(Sub() tbdCPCM = New TBD.TBDDocument(), 5, 100)
        Dim bPCM As Boolean = False
        Try
        tbdCPCM.openReadOnly(strNewPCMpath)
        If tbdCPCM.Building.GUID = mySS.GUID Then

            Dim zCount As Long = 0
            While Not tbdCPCM.Building.GetZone(zCount) Is Nothing
                Dim tbdZone As TBD.zone = tbdCPCM.Building.GetZone(zCount)
                If Not mySS.ZoneByGUID(tbdZone.GUID) Is Nothing Then
                    Dim myZone As Zone = mySS.ZoneByGUID(tbdZone.GUID)
                    If myZone.IsExternal Then
                        zCount += 1
                        Continue While
                    End If
                    If myZone.ActivityID <> tbdZone.GetIC(0).GetInternalGain().activityID Then
                        bPCM = False
                        MsgBox("PCM TBD file has different internal conditions applied to non-PCM zones.", MsgBoxStyle.Exclamation, lastOP)
                        pcmMSg = True
                        Exit While
                    End If
                    ' Both sides are rounded to Single before the exact comparison, so differences
                    ' finer than Single precision are ignored.
                    If CSng(tbdZone.volume) <> CSng(myZone.Volume) Then
                        bPCM = False
                        MsgBox("PCM TBD file has different zone volumes.", MsgBoxStyle.Exclamation, lastOP)
                        pcmMSg = True
                        Exit While
                    End If
                    If CSng(tbdZone.floorArea) <> CSng(myZone.Area) Then
                        bPCM = False
                        MsgBox("PCM TBD file has different zone floor areas.", MsgBoxStyle.Exclamation, lastOP)
                        pcmMSg = True
                        Exit While
                    End If
                    If tbdZone.fixedConvectionCoefficient = -4 Then
                        bPCM = False
                        MsgBox("Source TBD file has PCM zones.", MsgBoxStyle.Exclamation, lastOP)
                        pcmMSg = True
                        Exit While
                    End If
                Else
                    If tbdZone.fixedConvectionCoefficient = -4 Then
                        bPCM = True
                    End If
                End If

                zCount += 1
            End While

            ' This message appears only if no earlier message has been shown.
            If bPCM = False And pcmMSg = False Then
                MsgBox("PCM TBD file contains no PCM zones.", MsgBoxStyle.Exclamation, lastOP)
            End If
        Else
            MsgBox("PCM TBD file has a different building GUID to Source TBD file.", MsgBoxStyle.Exclamation, lastOP)
            bPCM = False
        End If

        Finally
            FileAccess.ClearCOMObject(tbdCPCM)
            tbdCPCM = Nothing
        End Try
        Return bPCM
    End Function

    ''' <summary>
    ''' Paths are matched case-insensitively. A matching set has its path, timestamps, 3D-file path,
    ''' owner and flags refreshed, and its TotalVolume reset to 0. Otherwise a new set is created
    ''' whose source and notional entries both point at the same file, and it is added to
    ''' SourceSets. The declared return type is Object, but every path returns a SourceSet.
    ''' </summary>
    Public Function FindSourceSet(strPath As String, tbddoc As TBD.TBDDocument) As Object
        Dim sSet As SourceSet = Nothing
        For i As Integer = 0 To SourceSets.Count - 1
            sSet = SourceSets.Item(i)
            If Not sSet Is Nothing And sSet.SourceTBD.FilePath.ToLower = strPath.ToLower Then
                sSet.SourceTBD.FilePath = strPath
                sSet.SourceTBD.LastModified = IO.File.GetLastWriteTime(strPath)
                sSet.SourceT3D.FilePath = tbddoc.Building.path3DFile
                ' The 3D timestamp is refreshed only when the building names a 3D file, so an
                ' empty path keeps whatever timestamp was there before.
                If sSet.SourceT3D.FilePath <> "" Then
                    sSet.SourceT3D.LastModified = IO.File.GetLastWriteTime(tbddoc.Building.path3DFile)
                End If
                sSet.Building = Me
                sSet.bRemove = False
                sSet.TotalVolume = 0.0
                Return sSet
            End If
        Next
        sSet = New SourceSet()
        sSet.SourceTBD.FilePath = strPath
        sSet.SourceTBD.LastModified = IO.File.GetLastWriteTime(strPath)
        sSet.NotionalTBD.FilePath = strPath
        sSet.NotionalTBD.LastModified = sSet.SourceTBD.LastModified
        If tbddoc.Building.path3DFile <> "" Then
            sSet.SourceT3D.FilePath = tbddoc.Building.path3DFile
            sSet.SourceT3D.LastModified = IO.File.GetLastWriteTime(tbddoc.Building.path3DFile)
            sSet.NotionalT3D.FilePath = tbddoc.Building.path3DFile
            sSet.NotionalT3D.LastModified = sSet.SourceT3D.LastModified
        End If
        sSet.Building = Me
        sSet.bRemove = False
        sSet.TotalVolume = 0.0
        If Not Me.SourceSets.Contains(sSet) Then
            Me.SourceSets.Add(sSet)
        End If

        Return sSet
    End Function
#Region "Setting bRemove in Deletion Scenario"
    ''' <summary>
    ''' Only flags elements, zones and zone groups; CheckBEbRemove, CheckZonebRemove and
    ''' CheckZGbRemove do the actual removal.
    ''' </summary>
    Public Sub SetbRemoveTrue(ByRef mySourceSet As SourceSet) 'both source and notional files are deleted

        'Remove all Building Elements
        For i = 0 To (mySourceSet.BuildingElements.Count - 1)
            mySourceSet.BuildingElements.Item(i).bRemove = True
        Next


        For i = 0 To (mySourceSet.Zones.Count - 1)
            mySourceSet.Zones.Item(i).bRemove = True
        Next

        For i = 0 To (mySourceSet.ZoneGroups.Count - 1)
            mySourceSet.ZoneGroups.Item(i).bRemove = True
        Next

    End Sub
#End Region
#End Region

    Public Sub CheckBEbRemove(ByRef mySourceSet As SourceSet)
        'Remove All Building Elements
        Dim mySourceBE As BuildingElement = Nothing

        ' Walking backwards means removing item i never shifts the items not yet visited; with
        ' three items, removing index 2 and then index 1 still reaches index 0.
        For i = mySourceSet.BuildingElements().Count - 1 To 0 Step -1
            mySourceBE = mySourceSet.BuildingElements.Item(i)
            If mySourceBE.bRemove = True Then
                mySourceSet.BuildingElements.Remove(mySourceBE)
                mySourceBE = Nothing
            End If
        Next
    End Sub
    Public Sub CheckZonebRemove(ByRef mySourceSet As SourceSet)
        'Remove All Zones
        Dim mySourceZone As Zone = Nothing
        For i = mySourceSet.Zones.Count - 1 To 0 Step -1
            mySourceZone = mySourceSet.Zones.Item(i)
            If mySourceZone.bRemove = True Then
                ' The TPDx zone is looked up in this building's TPDxSource and taken out of its
                ' system. The system is held in tpdSys so it can still be checked after the zone
                ' leaves, and a system left with no zones is removed from Project.Building's
                ' TPDxSource.
                Dim tpdZone As TPDx2021.Zone = TPDxSource.ZoneByGUID(mySourceZone.GUID)
                If Not tpdZone Is Nothing Then
                    If Not tpdZone.System Is Nothing Then
                        Dim tpdSys As TPDx2021.HVACSystem = tpdZone.System
                        tpdZone.System.RemoveZone(tpdZone)
                        If tpdSys.Zones.Count = 0 Then
                            Project.Building.TPDxSource.Systems.Remove(tpdSys)
                        End If
                    End If
                    ' The zone itself is removed through mySourceSet.Building's TPDxSource, a
                    ' different reference path from the lookup above.
                    mySourceSet.Building.TPDxSource.Zones.Remove(tpdZone)
                    tpdZone = Nothing
                End If

                mySourceSet.Zones.Remove(mySourceZone)


                mySourceZone = Nothing
            End If

        Next
    End Sub
    Public Sub CheckZGbRemove(ByRef mySourceSet As SourceSet)
        'Remove All Zone Groups
        Dim myZG As ZoneGroup = Nothing
        ' Runs backwards, like the other removal loops, so that removals do not shift unvisited
        ' items.
        For i = mySourceSet.ZoneGroups.Count - 1 To 0 Step -1
            myZG = mySourceSet.ZoneGroups.Item(i)
            If myZG.bRemove = True Then
                mySourceSet.ZoneGroups.Remove(myZG)
                myZG = Nothing
            End If
        Next

    End Sub


End Class
