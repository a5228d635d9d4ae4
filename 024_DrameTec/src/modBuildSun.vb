' Computes a daylight factor for each building zone from its transparent surfaces and the
' sunscoops linked to it. BuildSunscoops fills the coefficient tables and myRatio first, and the
' transmittance routines read both, so they must not run before it. It then walks the
' zone-to-scoop links and sets each linked scoop's Transmittance. CalcZoneDF then adds scoop area
' times Transmittance to the window light and divides by the zone's surface area.
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Reflection
Imports System.Math
Imports System.Reflection.Assembly

Imports System.Collections.ObjectModel
Imports TasScoopLib
Imports TBD

Module modBuildSun

    ''' <summary>
    ''' Share of diffuse in global radiation, set by GetDiffRatio at the start of BuildSunscoops.
    ''' CalcScoopTrans uses it to weight diffuse transmittance against direct.
    ''' </summary>
    Dim myRatio As Single

    ''' <summary>
    ''' Row 0 is read by CalcDiffuseTrans and row 1 by CalcDirectTrans. The column is the scoop's
    ''' Diameter index, 0 to 5.
    ''' </summary>
    Private getTransFactor_f(1, 5) As Single
    ''' <summary>
    ''' The A and B tables are read as pairs for the same Diameter in A*B/(B+Length)/100. A Diameter
    ''' outside 0 to 5 raises IndexOutOfRangeException.
    ''' </summary>
    Private getDiffCoef_A(5) As Single
    Private getDiffCoef_B(5) As Single
    Private getDirCoef_A(5) As Single
    Private getDirCoef_B(5) As Single

    Public Sub BuildSunscoops()

        ' The tables are refilled on every call, before any transmittance is computed.
        getTransFactor_f(0, 0) = 0.118 : getTransFactor_f(0, 1) = 0.078 : getTransFactor_f(0, 2) = 0.076486
        getTransFactor_f(0, 3) = 0.075 : getTransFactor_f(0, 4) = 0.05 : getTransFactor_f(0, 5) = 0.05
        getTransFactor_f(1, 0) = 0.147 : getTransFactor_f(1, 1) = 0.108 : getTransFactor_f(1, 2) = 0.102952
        getTransFactor_f(1, 3) = 0.098 : getTransFactor_f(1, 4) = 0.07 : getTransFactor_f(1, 5) = 0.07

        getDiffCoef_A(0) = 92.18 : getDiffCoef_A(1) = 90.89 : getDiffCoef_A(2) = 90.37
        getDiffCoef_A(3) = 89.84 : getDiffCoef_A(4) = 89.7 : getDiffCoef_A(5) = 44

        getDiffCoef_B(0) = 1.05 : getDiffCoef_B(1) = 1.51 : getDiffCoef_B(2) = 1.93
        getDiffCoef_B(3) = 2.35 : getDiffCoef_B(4) = 2.85 : getDiffCoef_B(5) = 8.2

        getDirCoef_A(0) = 95.02 : getDirCoef_A(1) = 91.9 : getDirCoef_A(2) = 91.3
        getDirCoef_A(3) = 90.7 : getDirCoef_A(4) = 89.9 : getDirCoef_A(5) = 34

        getDirCoef_B(0) = 0.63 : getDirCoef_B(1) = 1.06 : getDirCoef_B(2) = 1.39
        getDirCoef_B(3) = 1.71 : getDirCoef_B(4) = 2.15 : getDirCoef_B(5) = 8.8

        myRatio = GetDiffRatio()

        ' Generate a collection of zones from the Building
        Dim zoneIndex As Long
        Dim colZones As New Collection
        zoneIndex = 0
        ' GetZone is probed with rising indexes until it returns Nothing. Each zone is keyed by
        ' GUID, so two zones with the same GUID make Collection.Add throw ArgumentException.
        Do While Not myBuilding.GetZone(zoneIndex) Is Nothing
            colZones.Add(myBuilding.GetZone(zoneIndex), myBuilding.GetZone(zoneIndex).GUID)
            zoneIndex += 1
        Loop

        ' Generate scoops and calc Trans for each of them
        For Each zone As TBD.zone In colZones
            Dim MyZoneScoopCol As New Collection(Of Sunscoop)
            ' ZoneSunCol links zone GUIDs to scoop GUIDs. For each link of this zone, only the
            ' first scoop with the linked GUID is processed, because Exit For stops the search.
            For Each z In myScoopDoc.ZoneSunCol
                If z.ZoneGUID = zone.GUID Then
                    For Each s In myScoopDoc.SunscoopCollection
                        If s.SunscoopGUID = z.SunscoopGUID Then
                            ' Get the Scoop Transmittance
                            CalcScoopTrans(s)
                            ' Add scoop to the Zone collection
                            MyZoneScoopCol.Add(s)
                            Exit For
                        End If
                    Next
                End If
            Next
            ' The test counts all links, not this zone's scoops. A zone with no scoops therefore
            ' still gets a daylight factor from its windows alone whenever any link exists.
            If myScoopDoc.ZoneSunCol.Count > 0 Then
                ' Calc the zone DF
                CalcZoneDF(zone, MyZoneScoopCol)
                SunAdded = True
            End If
            MyZoneScoopCol.Clear()
        Next

    End Sub

    Public Function GetDiffRatio() As Single
        ' Define a ratio between diffuse and global radiation

        Dim ratio As Single = 0
        Dim GlobRad As Single = 0
        Dim weatherYear As IWeatherYear
        weatherYear = myBuilding.getWeatherYear
        ' Sums days 1 to 365 and hours 8 to 18, which is 11 hours a day. For example, 400 diffuse
        ' over 1000 global gives 0.4. A zero global sum gives a non-finite Single.
        For dayLoop = 1 To 365
            Dim weatherDay As IWeatherDay = weatherYear.weatherDays(dayLoop)
            For hourLoop = 8 To 18
                GlobRad = GlobRad + weatherDay.globalRadiation(hourLoop)
                ratio = ratio + weatherDay.diffuseRadiation(hourLoop)
            Next
        Next
        GetDiffRatio = ratio / GlobRad
    End Function

    Private Sub CalcScoopTrans(ByRef _InScoop As Sunscoop)

        Dim BendingLoss As Single
        With _InScoop

            ' Worked example: direct 0.5, diffuse 0.4 and myRatio 0.4 give 0.5*0.6 + 0.4*0.4 =
            ' 0.46.
            .Transmittance = CalcDirectTrans(_InScoop) * (1 - myRatio) + CalcDiffuseTrans(_InScoop) * myRatio

            'Fictive tubeLength if single bend
            If .Bends = 1 Then
                ' BendingLoss stays 0 when Bends is not 1 or 2, or when Diameter is 4 or 5, so the
                ' later bend factor is then 1.
                Select Case .Diameter
                    Case 0
                        BendingLoss = 0.145
                    Case 1
                        BendingLoss = 0.08
                    Case 2
                        BendingLoss = 0.06875
                    Case 3
                        BendingLoss = 0.0575
                End Select
            End If

            'Fictive tubeLength if double bend
            If .Bends = 2 Then
                ' The double-bend losses are twice the single-bend ones. The bend factor is 1 -
                ' BendAngle*BendingLoss/30, so a loss of 0.16 at a 30 degree angle leaves 0.84 of
                ' the transmittance.
                Select Case .Diameter
                    Case 0
                        BendingLoss = 0.29
                    Case 1
                        BendingLoss = 0.16
                    Case 2
                        BendingLoss = 0.1375
                    Case 3
                        BendingLoss = 0.115
                End Select
            End If

            ' Scoop equiv Length
            .Transmittance *= (1 - .BendAngle * (BendingLoss / 30))

            ' Effect of cleanliness
            .Transmittance *= _InScoop.CleanlinessFactor

            ' The type 2 factor 0.7569 is 0.87 squared.
            If .TwinDome = 1 Then
                'Additional loss for Twindome type 1
                .Transmittance *= 0.87
            ElseIf .TwinDome = 2 Then
                'Additional loss for Twindome type 2
                .Transmittance *= 0.7569
            End If

        End With

    End Sub

    Private Function CalcDiffuseTrans(ByRef _InScoop As Sunscoop) As Single

        Dim A As Single
        Dim B As Single
        Dim F As Single

        A = getDiffCoef_A(_InScoop.Diameter)
        B = getDiffCoef_B(_InScoop.Diameter)

        ' Transmittance falls hyperbolically with Length: at Length 0 it is A/100. For Diameter 0
        ' and Length 2, the result is 92.18*1.05/3.05/100, about 0.317.
        CalcDiffuseTrans = A * B / (B + _InScoop.Length) / 100.0

        ' High reflectance multiplies the result by 1+f*Length, growing with length. For Diameter
        ' 0 and Length 2 that is 1.236, giving about 0.392.
        If _InScoop.HighReflectance = True Then
            F = 1 + getTransFactor_f(0, _InScoop.Diameter) * _InScoop.Length
            CalcDiffuseTrans *= F
        End If

    End Function

    Private Function CalcDirectTrans(ByRef _InScoop As Sunscoop) As Single

        Dim A As Single
        Dim B As Single
        Dim F As Single

        A = getDirCoef_A(_InScoop.Diameter)
        B = getDirCoef_B(_InScoop.Diameter)

        ' Same form as the diffuse case, but using the direct tables and row 1 of the transfer
        ' factors.
        CalcDirectTrans = A * B / (B + _InScoop.Length) / 100.0

        If _InScoop.HighReflectance = True Then
            F = 1 + getTransFactor_f(1, _InScoop.Diameter) * _InScoop.Length
            CalcDirectTrans *= F
        End If

    End Function

    Private Sub CalcZoneDF(ByRef _TBDzone As TBD.zone, _SunscoopCol As Collection(Of Sunscoop))

        Dim TotRefSusrface As Single = 0.0 'Total reference surface for component
        Dim CandelaLight As Single = 0.0     'Candela
        Dim DFCoefsum As Single
        Dim myGlassArea As Single
        Dim myElement As buildingElement
        Dim mySurface As zoneSurface
        Dim I As Long = 0
        Dim Scoop As Sunscoop
        Dim MyZone As TasScoopLib.Zone = Nothing

        ' Resets the value so a repeated run recomputes it instead of adding to the previous
        ' result.
        _TBDzone.daylightFactor = 0 'Init on existing addition

        ' Keeps the last zone whose GUID matches. If none matches, MyZone stays Nothing and the
        ' next test throws NullReferenceException.
        For Each z In myScoopDoc.ZoneCollection
            If z.ZoneGUID = _TBDzone.GUID Then
                MyZone = z
            End If
        Next

        ' Without an existing DF, transparent surfaces add their light. With one, only the area is
        ' summed here, and the stored ExistingDF is added at the end.
        If MyZone.HasExistingDF = False Then

            Do While (_TBDzone.GetSurface(I) IsNot Nothing)
                mySurface = _TBDzone.GetSurface(I)
                myElement = mySurface.buildingElement
                If Not myElement.ghost Then
                    ' If construction lookup fails, a message is shown and the surface is skipped.
                    ' Its area is then left out of TotRefSusrface too.
                    Try
                        If myElement.GetConstruction().type = ConstructionTypes.tcdTransparentConstruction Then
                            ' Correct angle effect on light transmittance
                            Dim tilt As Single
                            'Check if horizontal surface
                            If mySurface.inclination < 90.0 Then
                                ' An inclination of 0 gives a tilt of 90 and 45 gives 67.5. An
                                ' inclination of 90 or more falls to the else branch and uses 45.
                                tilt = mySurface.inclination / 90.0 * 45.0
                                tilt = 90.0 - tilt
                            Else
                                'Other orientations
                                tilt = 45.0
                            End If
                            myGlassArea = mySurface.area * myElement.GetConstruction().lightTransmittance * tilt
                            CandelaLight = CandelaLight + myGlassArea
                        End If

                        'In / Out light calculation : sum of the surface of the different zone surfaces (opaque and transparent)
                        TotRefSusrface = TotRefSusrface + mySurface.area

                    Catch ex As Exception
                        MsgBox("Invalid construction. Please check construction applied to building element: " & myElement.name & ".", MsgBoxStyle.Exclamation, UtilityName)
                    End Try
                End If
                I = I + 1
            Loop

        Else

            Do While (_TBDzone.GetSurface(I) IsNot Nothing)
                myElement = _TBDzone.GetSurface(I).buildingElement
                If Not myElement.ghost Then
                    mySurface = _TBDzone.GetSurface(I)
                    'In / Out light calculation : sum of the surface of the different zone surfaces (opaque and transparent)
                    TotRefSusrface = TotRefSusrface + mySurface.area
                End If
                I = I + 1
            Loop

        End If

        For Each Scoop In _SunscoopCol
            ' Candella is the Area of a scoop * Scoop transmittance
            Dim myZoneScoopArea As Single
            Dim Radius As Single
            ' Diameters 0 to 3 are circles of 0.25, 0.35, 0.45 and 0.53 across. Diameters 4 and 5
            ' are squares of area 0.885 squared, about 0.783. Diameter 1 gives an area of about
            ' 0.0962, so a Transmittance of 0.46 adds about 4.43.
            Select Case Scoop.Diameter
                Case 0
                    Radius = 0.25 / 2
                    myZoneScoopArea = PI * Radius * Radius
                Case 1
                    Radius = 0.35 / 2
                    myZoneScoopArea = PI * Radius * Radius
                Case 2
                    Radius = 0.45 / 2
                    myZoneScoopArea = PI * Radius * Radius
                Case 3
                    Radius = 0.53 / 2
                    myZoneScoopArea = PI * Radius * Radius
                Case 4, 5
                    myZoneScoopArea = 0.885 * 0.885
            End Select
            CandelaLight = CandelaLight + (Scoop.Transmittance * myZoneScoopArea * 100)
        Next

        ' Sum of component areas * light flux of 1 m² received by room
        DFCoefsum = TotRefSusrface * 0.76
        ' The light sum is divided by 0.76 times the total surface area. For example, 4.43 over
        ' 100 of area gives about 0.058. A zero total area gives a non-finite result.
        _TBDzone.daylightFactor = CandelaLight / DFCoefsum

        ' The stored ExistingDF is added after the division, so it is not scaled by surface area.
        If MyZone.HasExistingDF = True Then
            _TBDzone.daylightFactor += MyZone.ExistingDF
        End If
    End Sub

End Module
