Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form


#Region "Populate"

    ''' <summary>
    ''' Refills the building-type combo with the types offered for the project's code year and
    ''' selects the project's current type. The 2013 list adds HealthCareClinic and uses
    ''' WarehouseAndStorage instead of Warehouse. The 2016 and 2019 list is shared, uses
    ''' LibrarySchoolAndUniversity, and leaves out OfficeCommercialFacility.
    ''' </summary>
    Public Sub PopulateCombo()
        ' Clear resets SelectedIndex to -1. The check after the Select Case relies on that to tell
        ' whether the stored type was found in this year's list.
        cmbBuildingType.Items.Clear()
        Select Case frmMain.myProject.WzdLighting.RegYear
            Case regYear.Y2010
                AddBuildingComboItem(LightingBuildingType.ApartmentHighRiseAndMotel)
                AddBuildingComboItem(LightingBuildingType.ApartmentLowRise)
                AddBuildingComboItem(LightingBuildingType.ConventionCenter)
                AddBuildingComboItem(LightingBuildingType.DwellingOther)
                AddBuildingComboItem(LightingBuildingType.ElementarySecondarySchool)
                AddBuildingComboItem(LightingBuildingType.FullServiceRestaurant)
                AddBuildingComboItem(LightingBuildingType.GymnasiumExerciseCenter)
                AddBuildingComboItem(LightingBuildingType.HealthCareInpatient)
                AddBuildingComboItem(LightingBuildingType.HealthCareOutpatient)
                AddBuildingComboItem(LightingBuildingType.HighRiseResidentialAndDormitory)
                AddBuildingComboItem(LightingBuildingType.Hotel)
                AddBuildingComboItem(LightingBuildingType.LibraryPublic)
                AddBuildingComboItem(LightingBuildingType.LibraryUniversitySchool)
                AddBuildingComboItem(LightingBuildingType.Manufacturing)
                AddBuildingComboItem(LightingBuildingType.OfficeBanking)
                AddBuildingComboItem(LightingBuildingType.OfficeCommercialFacility)
                AddBuildingComboItem(LightingBuildingType.OfficeOther)
                AddBuildingComboItem(LightingBuildingType.ParkingGarage)
                AddBuildingComboItem(LightingBuildingType.PostSecondarySchool)
                AddBuildingComboItem(LightingBuildingType.Retail)
                AddBuildingComboItem(LightingBuildingType.Service)
                AddBuildingComboItem(LightingBuildingType.SportsArena)
                AddBuildingComboItem(LightingBuildingType.TheaterAndOrAudiotorium)
                AddBuildingComboItem(LightingBuildingType.Warehouse)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingOfficeWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingRetailOrServiceWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingWarehouseOrPublicWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingSchoolWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingHealthCareWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingHotelWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingOtherWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.AllOthers)
                AddBuildingComboItem(LightingBuildingType.AllOthersTailoringDisabled)

            ' This list keeps LibraryUniversitySchool and OfficeCommercialFacility, which the 2016
            ' and 2019 list replaces or drops.
            Case regYear.Y2013
                AddBuildingComboItem(LightingBuildingType.ApartmentHighRiseAndMotel)
                AddBuildingComboItem(LightingBuildingType.ApartmentLowRise)
                AddBuildingComboItem(LightingBuildingType.ConventionCenter)
                AddBuildingComboItem(LightingBuildingType.DwellingOther)
                AddBuildingComboItem(LightingBuildingType.ElementarySecondarySchool)
                AddBuildingComboItem(LightingBuildingType.FullServiceRestaurant)
                AddBuildingComboItem(LightingBuildingType.GymnasiumExerciseCenter)
                AddBuildingComboItem(LightingBuildingType.HealthCareInpatient)
                AddBuildingComboItem(LightingBuildingType.HealthCareOutpatient)
                AddBuildingComboItem(LightingBuildingType.HealthCareClinic)
                AddBuildingComboItem(LightingBuildingType.HighRiseResidentialAndDormitory)
                AddBuildingComboItem(LightingBuildingType.Hotel)
                AddBuildingComboItem(LightingBuildingType.LibraryPublic)
                AddBuildingComboItem(LightingBuildingType.LibraryUniversitySchool)
                AddBuildingComboItem(LightingBuildingType.Manufacturing)
                AddBuildingComboItem(LightingBuildingType.OfficeBanking)
                AddBuildingComboItem(LightingBuildingType.OfficeCommercialFacility)
                AddBuildingComboItem(LightingBuildingType.OfficeOther)
                AddBuildingComboItem(LightingBuildingType.ParkingGarage)
                AddBuildingComboItem(LightingBuildingType.PostSecondarySchool)
                AddBuildingComboItem(LightingBuildingType.Retail)
                AddBuildingComboItem(LightingBuildingType.Service)
                AddBuildingComboItem(LightingBuildingType.SportsArena)
                AddBuildingComboItem(LightingBuildingType.TheaterAndOrAudiotorium)
                AddBuildingComboItem(LightingBuildingType.WarehouseAndStorage)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingOfficeWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingRetailOrServiceWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingWarehouseOrPublicWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingSchoolWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingHealthCareWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingHotelWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingOtherWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.AllOthers)
                AddBuildingComboItem(LightingBuildingType.AllOthersTailoringDisabled)

            ' Both years show identical choices, so a change here affects both.
            Case regYear.Y2016, regYear.Y2019
                AddBuildingComboItem(LightingBuildingType.ApartmentHighRiseAndMotel)
                AddBuildingComboItem(LightingBuildingType.ApartmentLowRise)
                AddBuildingComboItem(LightingBuildingType.ConventionCenter)
                AddBuildingComboItem(LightingBuildingType.DwellingOther)
                AddBuildingComboItem(LightingBuildingType.ElementarySecondarySchool)
                AddBuildingComboItem(LightingBuildingType.FullServiceRestaurant)
                AddBuildingComboItem(LightingBuildingType.GymnasiumExerciseCenter)
                AddBuildingComboItem(LightingBuildingType.HealthCareInpatient)
                AddBuildingComboItem(LightingBuildingType.HealthCareOutpatient)
                AddBuildingComboItem(LightingBuildingType.HealthCareClinic)
                AddBuildingComboItem(LightingBuildingType.HighRiseResidentialAndDormitory)
                AddBuildingComboItem(LightingBuildingType.Hotel)
                AddBuildingComboItem(LightingBuildingType.LibraryPublic)
                AddBuildingComboItem(LightingBuildingType.LibrarySchoolAndUniversity)
                AddBuildingComboItem(LightingBuildingType.Manufacturing)
                AddBuildingComboItem(LightingBuildingType.OfficeBanking)
                AddBuildingComboItem(LightingBuildingType.OfficeOther)
                AddBuildingComboItem(LightingBuildingType.ParkingGarage)
                AddBuildingComboItem(LightingBuildingType.PostSecondarySchool)
                AddBuildingComboItem(LightingBuildingType.Retail)
                AddBuildingComboItem(LightingBuildingType.Service)
                AddBuildingComboItem(LightingBuildingType.SportsArena)
                AddBuildingComboItem(LightingBuildingType.TheaterAndOrAudiotorium)
                AddBuildingComboItem(LightingBuildingType.WarehouseAndStorage)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingOfficeWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingRetailOrServiceWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingWarehouseOrPublicWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingSchoolWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingHealthCareWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingHotelWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.WholeBuildingOtherWithFewLightingTypes)
                AddBuildingComboItem(LightingBuildingType.AllOthers)
                AddBuildingComboItem(LightingBuildingType.AllOthersTailoringDisabled)
        End Select

        ' A value of -1 means the project's building type is not offered for this year, for
        ' example OfficeCommercialFacility under 2016 or 2019. In that case the first entry is
        ' chosen.
        If cmbBuildingType.SelectedIndex = -1 Then
            cmbBuildingType.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Adds one building type, stored as an Integer with its display text, and selects it if it
    ''' matches the project's building type. Selecting during the fill finds the match in the same
    ''' pass. It also raises SelectedIndexChanged before the remaining types have been added.
    ''' </summary>
    Private Sub AddBuildingComboItem(ByVal _type As LightingBuildingType)
        Dim idx As Integer = cmbBuildingType.Items.Add(New ComboItem(CInt(_type), LightingEnums.LightingBuildingTypeToString(_type)))
        If frmMain.myProject.WzdLighting.Building.BuildingType = _type Then
            cmbBuildingType.SelectedIndex = idx
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the zone tree from the project's zone groups: one node per non-empty group, with a
    ''' child node per zone. It also refills the two dictionaries that map model objects to their
    ''' nodes.
    ''' </summary>
    Public Sub PopulateTree()

        ' The model, the view and both dictionaries are emptied together so none of them still
        ' refers to nodes from an earlier build.
        zoneModelField.Nodes.Clear()
        tvaZones.Refresh()
        dictZones.Clear()
        dictGroups.Clear()

        Dim g As ZoneNode
        For Each zg As LightingZoneGroup In frmMain.myProject.WzdLighting.ZoneGroups
            ' Groups without zones get no node and no dictGroups entry, so lookups by group must
            ' allow for a missing key.
            If zg.ChildZones.Count = 0 Then
                Continue For
            End If
            g = New ZoneNode(zg.Name, True, zg)
            g.Tag = zg
            g.Image = imgIcons.Images("zonegroup")
            zoneModelField.Nodes.Add(g)
            ' Dictionary.Add throws ArgumentException if the same group object appears twice in
            ' ZoneGroups, so each group must occur only once.
            dictGroups.Add(zg, g)

            For Each lz As LightingZone In zg.ChildZones
                Dim z As New ZoneNode(lz.Name, False, zg, lz)
                ' Lighted holds Yes/No text from the resource file, not a Boolean value.
                If lz.LightedArea = True Then
                    z.Lighted = rm.GetString("LBL_Yes")
                Else
                    z.Lighted = rm.GetString("LBL_No")
                End If
                z.Tag = lz
                z.Image = imgIcons.Images("zone")
                g.Nodes.Add(z)
                ' The same zone object can be a child of more than one group. Each occurrence gets
                ' its own node, and dictZones keeps all of them in the order they were built.
                If Not dictZones.ContainsKey(lz) Then
                    dictZones.Add(lz, New List(Of ZoneNode))
                End If
                dictZones(lz).Add(z)
            Next
            ' Called only after all of this group's zone nodes are in the tree and registered in
            ' dictZones.
            MatchChildNodes(zg)
        Next
        ' The model is attached to the view only after it has been fully built.
        tvaZones.Model = zoneModelField
    End Sub

    ''' <summary>
    ''' Rebuilds the whole space type menu: Unspecified at the top, then a Common and a Specific
    ''' branch, each holding category submenus and loose entries. Entries appear in the order they
    ''' are added, so moving a call moves the entry on screen.
    ''' </summary>
    Public Sub PopulateSpaceTypeMenu()
        ' Clearing first stops repeated calls from stacking a second copy of every branch.
        mnuSpaceType.Items.Clear()
        ' With no menu argument, Unspecified lands on the top level of the context menu.
        AddSpaceTypeMenuItem(LightingSpaceType.Unspecified)

        Dim _mnuCommon As New ToolStripMenuItem(rm.GetString("LBL_Common"))
        ' ToolStrip raises ItemClicked only for its own direct items, so each submenu gets its own
        ' DropDownItemClicked handler. All of them share mnuSpaceType_ItemClicked. A click on a
        ' submenu header such as Office also reaches that handler, and such header items carry no
        ' Tag.
        AddHandler _mnuCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(_mnuCommon)

        Dim _mnuOffice As New ToolStripMenuItem(rm.GetString("LBL_Office"))
        AddHandler _mnuOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuOffice)
        AddSpaceTypeMenuItem(LightingSpaceType.ConferenceOrMeetingOrMultipurpose, _mnuOffice.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Office_DetailedOrPrivateEndOrActivity, _mnuOffice.DropDown)
        ' This entry is passed _mnuCommon.DropDown rather than _mnuOffice.DropDown, so it sits
        ' beside the Office submenu, not inside it. Placement follows the menu argument alone, not
        ' the surrounding block.
        AddSpaceTypeMenuItem(LightingSpaceType.Office_GeneralOrOpenPlan, _mnuCommon.DropDown)

        Dim _mnuClassroom As New ToolStripMenuItem(rm.GetString("LBL_ClassroomLectureTraining"))
        AddHandler _mnuClassroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuClassroom)
        AddSpaceTypeMenuItem(LightingSpaceType.ClassroomLectureTraining_General, _mnuClassroom.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.ClassroomLectureTraining_MultiuseAssemblyOrWithPerformingArtsStage, _mnuClassroom.DropDown)

        Dim _mnuLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby"))
        AddHandler _mnuLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuLobby)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_Hotel, _mnuLobby.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_Performing_Arts_Theater, _mnuLobby.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_Casino, _mnuLobby.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_Convention_Center, _mnuLobby.DropDown)

        Dim _mnuAudience As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea"))
        AddHandler _mnuAudience.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuAudience)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Auditorium, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Bleachers, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_ConvocationHall, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Gymnasium, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_MovieTheater, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Theater, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_IndoorArena, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_House, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Conference, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_AllOthers, _mnuAudience.DropDown)

        Dim _mnuAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium"))
        AddHandler _mnuAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuAtrium)
        AddSpaceTypeMenuItem(LightingSpaceType.AtriumFirstThreeFloors, _mnuAtrium.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AtriumFourthFloorAndAbove, _mnuAtrium.DropDown)

        Dim _mnuLounge As New ToolStripMenuItem(rm.GetString("LBL_LoungeRecreation"))
        AddHandler _mnuLounge.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuLounge)
        AddSpaceTypeMenuItem(LightingSpaceType.LoungeRecreation_HealthFacility, _mnuLounge.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.LoungeRecreation_HotelMotel, _mnuLounge.DropDown)

        Dim _mnuDining As New ToolStripMenuItem(rm.GetString("LBL_DiningArea"))
        AddHandler _mnuDining.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuDining)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_BarCocktail, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_CafeteriaOrFastFood, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_FamilyRestaurant, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_HotelMotel_GuestRoom, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_NationalParks_HistoricalBuildings, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_SeatingArea_GenericAndAllOthers, _mnuDining.DropDown)
        ' These four entries sit directly under Common, after the Dining Area submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.DiningAreaPrivateSpaces, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningAreaBuffetSpaces, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningAreaKitchen, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.FollySeatingCanopyAndTheFront, _mnuCommon.DropDown)

        Dim _mnuCorridor As New ToolStripMenuItem(rm.GetString("LBL_CorridorTransition"))
        AddHandler _mnuCorridor.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuCorridor)
        AddSpaceTypeMenuItem(LightingSpaceType.CorridorOrTransition_EmergencyVehicleFacility, _mnuCorridor.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.CorridorOrTransition_GymnasiumExerciseCenter, _mnuCorridor.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.CorridorOrTransition_CourtHouse, _mnuCorridor.DropDown)
        ' Attached directly to Common, after the Corridor submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.ElectricalOrMechanicalRoom, _mnuCommon.DropDown)

        Dim _mnuStorage As New ToolStripMenuItem(rm.GetString("LBL_Storage"))
        AddHandler _mnuStorage.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuStorage)
        AddSpaceTypeMenuItem(LightingSpaceType.Storage_ClosetOrJanitor, _mnuStorage.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Storage_CorridorAisleOrLowBay, _mnuStorage.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Storage_General_Unconditioned, _mnuStorage.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Storage_HighBay, _mnuStorage.DropDown)
        ' These three entries sit directly under Common, after the Storage submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.Toilet, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Locker_InteriorOrExterior, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.WorkStation_Exterior, _mnuCommon.DropDown)


        ' Specific is the second top-level branch and is built the same way as Common.
        Dim _mnuSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific"))
        AddHandler _mnuSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(_mnuSpecific)

        Dim _mnuGymnasium As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumExerciseCenter"))
        AddHandler _mnuGymnasium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuGymnasium)
        AddSpaceTypeMenuItem(LightingSpaceType.GymnasiumExerciseCenter_GamingArea, _mnuGymnasium.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.GymnasiumExerciseCenter_GamingFloor, _mnuGymnasium.DropDown)

        Dim _mnuCourthouse As New ToolStripMenuItem(rm.GetString("LBL_CourthousePoliceStationPenintentiary"))
        AddHandler _mnuCourthouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuCourthouse)
        AddSpaceTypeMenuItem(LightingSpaceType.Courthouse_House_Legislative, _mnuCourthouse.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Courthouse_PoliceStation, _mnuCourthouse.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Courthouse_Penitentiary, _mnuCourthouse.DropDown)

        Dim _mnuFireStations As New ToolStripMenuItem(rm.GetString("LBL_FireStations"))
        AddHandler _mnuFireStations.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuFireStations)
        AddSpaceTypeMenuItem(LightingSpaceType.FireStation_Quarters, _mnuFireStations.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.FireStation_ApparatusGarage, _mnuFireStations.DropDown)
        ' These two entries are attached directly to Specific, after the Fire Stations submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.HospitalEmergencyVehicleFacility_BaysOrApparatusRoom, _mnuSpecific.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.NaturalHistoryExhibit, _mnuSpecific.DropDown)

        Dim _mnuLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library"))
        AddHandler _mnuLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuLibrary)
        AddSpaceTypeMenuItem(LightingSpaceType.Library_Reading_Alcove_PreschoolChildrens_SeatingArea, _mnuLibrary.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Library_Reading_Audio_Video_Reading_Area, _mnuLibrary.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Library_Stacks, _mnuLibrary.DropDown)

        Dim _mnuHospital As New ToolStripMenuItem(rm.GetString("LBL_Hospital"))
        AddHandler _mnuHospital.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuHospital)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_DomiciliaryCare, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Operating_Room, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Critical_Care_Area, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_NewBorn_CareNursery, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Imaging_MRI_Radiology_CAT, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Endoscopy_and_Recovery, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Nurse_Station, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Central_Physiological_Monitoring_Room, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Exam_Treatment, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_PhysicalTherapy, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Emergency_Trauma_Careroom, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Patient_Room, _mnuHospital.DropDown)
        ' Attached directly to Specific, after the Hospital submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_NurseNotesLoadingUnloading, _mnuSpecific.DropDown)

        Dim _mnuManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing"))
        AddHandler _mnuManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuManufacturing)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_ActiveProductionArea_HighBay, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_ActiveProductionArea_LowBay, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_ActiveProductionArea_SpecificTaskArea, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_Detailed_Precision_Inspection, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_Equipment_Room, _mnuManufacturing.DropDown)
        ' Both entries are attached directly to Specific, after the Manufacturing submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.Restroom, _mnuSpecific.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Laboratory, _mnuSpecific.DropDown)

        Dim _mnuMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum"))
        AddHandler _mnuMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuMuseum)
        AddSpaceTypeMenuItem(LightingSpaceType.Museum_General_ExhibitArea, _mnuMuseum.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Museum_Restoration, _mnuMuseum.DropDown)
        ' Attached directly to Specific, after the Museum submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.MoisturePrecipitationAccumulation, _mnuSpecific.DropDown)

        Dim _mnuReligious As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings"))
        AddHandler _mnuReligious.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuReligious)
        AddSpaceTypeMenuItem(LightingSpaceType.ReligiousBuildings_Audience_Seating_Area_PewedAndDais, _mnuReligious.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.ReligiousBuildings_FellowshipExhibitionAndFoyerOrAudienceSeatingAreaChoirRaised, _mnuReligious.DropDown)

        Dim _mnuRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail"))
        AddHandler _mnuRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuRetail)
        AddSpaceTypeMenuItem(LightingSpaceType.Retail_Sales_Area_WorkshopGeneralAndAllRetailSpaces, _mnuRetail.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.GasStationSalesAreaAndFrontCanopy, _mnuRetail.DropDown)

        Dim _mnuSports As New ToolStripMenuItem(rm.GetString("LBL_SportsArena"))
        AddHandler _mnuSports.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuSports)
        AddSpaceTypeMenuItem(LightingSpaceType.SportsArena_Audience_Seating_Area, _mnuSports.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.SportsArena_Play_Area_Class_I_Motion_Picture_and_Television_DowndirectedOrWithSpecificVenueLightingDesign, _mnuSports.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.SportsArena_Play_Area_Class_IV_Exercise_Sports_RecreationalNoTelevisionOrNoDowndirectedLightingDesign, _mnuSports.DropDown)

        Dim _mnuWarehouse As New ToolStripMenuItem(rm.GetString("LBL_Warehouse"))
        AddHandler _mnuWarehouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuWarehouse)
        AddSpaceTypeMenuItem(LightingSpaceType.Bulk_Storage, _mnuWarehouse.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.FineStorage_SmallParts, _mnuWarehouse.DropDown)
        ' Attached directly to Specific, after the Warehouse submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.Active_StorageOrRaceWarehouse, _mnuSpecific.DropDown)

        Dim _mnuTransportation As New ToolStripMenuItem(rm.GetString("LBL_Transportation"))
        AddHandler _mnuTransportation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuTransportation)
        AddSpaceTypeMenuItem(LightingSpaceType.Aircraft_Hangar, _mnuTransportation.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Air_Traffic_Control_Tower_Cab, _mnuTransportation.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Airport_Concourse, _mnuTransportation.DropDown)

    End Sub

    ''' <summary>
    ''' Adds one space type entry to the given drop-down. When no drop-down is given, the entry goes
    ''' on the top level of mnuSpaceType.
    ''' </summary>
    Private Sub AddSpaceTypeMenuItem(_type As LightingSpaceType, Optional ByVal _menu As ToolStripDropDown = Nothing)
        If _menu IsNot Nothing Then
            ' The enum value goes in Tag and the display text comes from
            ' LightingSpaceTypeToString. The space type can therefore be read back from Tag
            ' without parsing the shown text.
            _menu.Items.Add(LightingEnums.LightingSpaceTypeToString(_type)).Tag = _type
        Else
            mnuSpaceType.Items.Add(LightingEnums.LightingSpaceTypeToString(_type)).Tag = _type
        End If
    End Sub

#End Region

End Class
