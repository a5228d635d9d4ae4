''' <summary>
''' Creates and edits TBD model objects. It makes new building elements with a construction copied
''' from TCD, strips aperture types from every element, turns internal condition profiles into flat
''' values, and adds day types to a calendar. The three Remove routines all call
''' SetupSimpleValueProfile and differ only in the constant they set.
''' </summary>
Public Class TBDHelpers

    Public Shared Function GenerateNewBE(tbdBuilding As TBD.Building, name As String, rgb As UInteger, beType As TBD.BuildingElementType, tcdCon As TCD.Construction) As TBD.buildingElement
        If tcdCon Is Nothing Then Throw New ArgumentNullException(NameOf(tcdCon))
        If name Is Nothing Then Throw New ArgumentNullException(NameOf(name))
        If tbdBuilding Is Nothing Then Throw New ArgumentNullException(NameOf(tbdBuilding))
        ' The element is added to the building first. Then a new construction is added, filled
        ' from the TCD construction, and only then assigned to the element.
        Dim be As TBD.buildingElement = tbdBuilding.AddBuildingElement
        be.name = name
        be.colour = rgb
        be.BEType = beType
        Dim con As TBD.Construction = tbdBuilding.AddConstruction(Nothing)
        TCDWrapper.CopyConstructionDataFromTCDToTBD(tcdCon, con)
        be.AssignConstruction(con)

        Return be
    End Function

    Public Shared Sub UnassignAllApertures(tbdBuilding As TBD.Building)
        ' A Nothing building is skipped without an error.
        If tbdBuilding IsNot Nothing Then
            Dim b As Integer = 0
            ' Elements are visited from index 0 until GetBuildingElement returns Nothing.
            Do Until tbdBuilding.GetBuildingElement(b) Is Nothing
                Dim be As TBD.buildingElement = tbdBuilding.GetBuildingElement(b)
                ' Index 0 is removed repeatedly, so the list shrinks until no aperture type is
                ' left on the element.
                Do Until be.GetApertureType(0) Is Nothing
                    be.RemoveApertureType(0)
                Loop
                b += 1
            Loop
        End If
    End Sub

    Public Shared Sub RemoveUpperLimitFromIC(ByRef profile As TBD.profile)
        SetupSimpleValueProfile(profile, 150)
    End Sub

    Public Shared Sub RemoveLowerLimitFromIC(ByRef profile As TBD.profile)
        SetupSimpleValueProfile(profile, -50)
    End Sub

    Public Shared Sub RemoveGainFromIC(ByRef profile As TBD.profile)
        SetupSimpleValueProfile(profile, 0)
    End Sub

    ''' <summary>
    ''' Turns the profile into a value profile. The value and the setback value are equal, the
    ''' factor is 1 and the schedule is cleared, so no schedule changes the set value.
    ''' </summary>
    Private Shared Sub SetupSimpleValueProfile(ByRef profile As TBD.profile, value As Double)
        If profile Is Nothing Then Throw New ArgumentNullException(NameOf(profile))
        profile.type = TBD.ProfileTypes.ticValueProfile
        profile.value = value
        profile.factor = 1.0
        profile.schedule = Nothing
        profile.setbackValue = value
    End Sub

    Public Shared Function AddDaytypeToCalendar(ByRef tbdCal As TBD.Calendar, name As String, desc As String, colour As UInteger) As TBD.dayType
        If tbdCal Is Nothing Then Throw New ArgumentNullException(NameOf(tbdCal))

        ' The day type is created on the calendar and then named, described and coloured before
        ' being returned.
        Dim dt As TBD.dayType = tbdCal.AddDayType
        dt.name = name
        dt.description = desc
        dt.color = colour
        Return dt
    End Function
End Class
