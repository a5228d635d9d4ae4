' Fills the lighting wizard's three pickers from the project held in
' frmMain.myProject.WzdLighting: the building type combo, the zone tree and the space type context
' menu. PopulateCombo picks a fixed list of building types by regulation year and preselects the
' project's saved type. PopulateTree rebuilds the tree model from the zone groups and records
' which nodes show which group and zone in dictGroups and dictZones, so other code can find a
' zone's nodes. PopulateSpaceTypeMenu builds a two-level menu of space types, and each leaf
' carries its enum value in Tag. Each method clears what it fills first, so it can be called again
' to refresh.
Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form


#Region "Populate"

    ''' <summary>
    ''' Refills cmbBuildingType for the project's regulation year. AddBuildingComboItem selects the
    ''' saved building type while the list is built, and the check at the end falls back to the
    ''' first entry.
    ''' </summary>
    Public Sub PopulateCombo()
        ' Clearing the items also resets SelectedIndex to -1. The fallback check below depends on
        ' that, because an index left over from an earlier fill would hide a saved type that is
        ' missing from the new list.
        cmbBuildingType.Items.Clear()
        ' The order of the calls in each branch is the display order, so it also sets the item
        ' indexes. The 2013 list adds HealthCareClinic after ExerciseCenter. The 2016 list keeps
        ' that entry but drops PoliceFireStation, which shifts every later index by one against
        ' 2013.
        Select Case frmMain.myProject.WzdLighting.RegYear
            ' The first year offered (2007) takes this list too: without a list its building type
            ' combo stays empty and selecting its first entry below throws.
            Case regYear.reg2007, regYear.reg2010
                ' Each call may set the selection, so the saved type is selected as soon as its
                ' entry is added, before the remaining entries exist.
                AddBuildingComboItem(LightingBuildingType.Motel)
                AddBuildingComboItem(LightingBuildingType.Multifamily)
                AddBuildingComboItem(LightingBuildingType.ConventionCenter)
                AddBuildingComboItem(LightingBuildingType.HotelMotel)
                AddBuildingComboItem(LightingBuildingType.SchoolUniversity)
                AddBuildingComboItem(LightingBuildingType.Dining_Family)
                AddBuildingComboItem(LightingBuildingType.Gymnasium)
                AddBuildingComboItem(LightingBuildingType.Hospital)
                AddBuildingComboItem(LightingBuildingType.ExerciseCenter)
                AddBuildingComboItem(LightingBuildingType.Dormitory)
                AddBuildingComboItem(LightingBuildingType.Hotel)
                AddBuildingComboItem(LightingBuildingType.Library)
                AddBuildingComboItem(LightingBuildingType.Museum)
                AddBuildingComboItem(LightingBuildingType.ManufacturingFacility)
                AddBuildingComboItem(LightingBuildingType.PostOffice)
                AddBuildingComboItem(LightingBuildingType.PoliceFireStation)
                AddBuildingComboItem(LightingBuildingType.Office)
                AddBuildingComboItem(LightingBuildingType.ParkingGarage)
                AddBuildingComboItem(LightingBuildingType.Courthouse)
                AddBuildingComboItem(LightingBuildingType.Retail)
                AddBuildingComboItem(LightingBuildingType.AutomotiveFacility)
                AddBuildingComboItem(LightingBuildingType.SportsArena)
                AddBuildingComboItem(LightingBuildingType.PerformingArtsTheater)
                AddBuildingComboItem(LightingBuildingType.Warehouse)
                AddBuildingComboItem(LightingBuildingType.TownHall)
                AddBuildingComboItem(LightingBuildingType.Dining_CafeteriaFastFood)
                AddBuildingComboItem(LightingBuildingType.Transportation)
                AddBuildingComboItem(LightingBuildingType.Workshop)
                AddBuildingComboItem(LightingBuildingType.Penitentiary)
                AddBuildingComboItem(LightingBuildingType.Dining_BarLoungeLeisure)
                AddBuildingComboItem(LightingBuildingType.ReligiousBuilding)
                AddBuildingComboItem(LightingBuildingType.FireStation)
                AddBuildingComboItem(LightingBuildingType.PoliceStation)

            ' This is the 2007/2010 list plus HealthCareClinic. For example, Office lands at index
            ' 17 here but at 16 in the 2007/2010 list.
            Case regYear.reg2013
                AddBuildingComboItem(LightingBuildingType.Motel)
                AddBuildingComboItem(LightingBuildingType.Multifamily)
                AddBuildingComboItem(LightingBuildingType.ConventionCenter)
                AddBuildingComboItem(LightingBuildingType.HotelMotel)
                AddBuildingComboItem(LightingBuildingType.SchoolUniversity)
                AddBuildingComboItem(LightingBuildingType.Dining_Family)
                AddBuildingComboItem(LightingBuildingType.Gymnasium)
                AddBuildingComboItem(LightingBuildingType.Hospital)
                AddBuildingComboItem(LightingBuildingType.ExerciseCenter)
                AddBuildingComboItem(LightingBuildingType.HealthCareClinic)
                AddBuildingComboItem(LightingBuildingType.Dormitory)
                AddBuildingComboItem(LightingBuildingType.Hotel)
                AddBuildingComboItem(LightingBuildingType.Library)
                AddBuildingComboItem(LightingBuildingType.Museum)
                AddBuildingComboItem(LightingBuildingType.ManufacturingFacility)
                AddBuildingComboItem(LightingBuildingType.PostOffice)
                AddBuildingComboItem(LightingBuildingType.PoliceFireStation)
                AddBuildingComboItem(LightingBuildingType.Office)
                AddBuildingComboItem(LightingBuildingType.ParkingGarage)
                AddBuildingComboItem(LightingBuildingType.Courthouse)
                AddBuildingComboItem(LightingBuildingType.Retail)
                AddBuildingComboItem(LightingBuildingType.AutomotiveFacility)
                AddBuildingComboItem(LightingBuildingType.SportsArena)
                AddBuildingComboItem(LightingBuildingType.PerformingArtsTheater)
                AddBuildingComboItem(LightingBuildingType.Warehouse)
                AddBuildingComboItem(LightingBuildingType.TownHall)
                AddBuildingComboItem(LightingBuildingType.Dining_CafeteriaFastFood)
                AddBuildingComboItem(LightingBuildingType.Transportation)
                AddBuildingComboItem(LightingBuildingType.Workshop)
                AddBuildingComboItem(LightingBuildingType.Penitentiary)
                AddBuildingComboItem(LightingBuildingType.Dining_BarLoungeLeisure)
                AddBuildingComboItem(LightingBuildingType.ReligiousBuilding)
                AddBuildingComboItem(LightingBuildingType.FireStation)
                AddBuildingComboItem(LightingBuildingType.PoliceStation)

            ' HealthCareClinic stays, but PoliceFireStation is not offered; FireStation and
            ' PoliceStation remain as separate entries.
            Case regYear.reg2016, regYear.reg2016
                AddBuildingComboItem(LightingBuildingType.Motel)
                AddBuildingComboItem(LightingBuildingType.Multifamily)
                AddBuildingComboItem(LightingBuildingType.ConventionCenter)
                AddBuildingComboItem(LightingBuildingType.HotelMotel)
                AddBuildingComboItem(LightingBuildingType.SchoolUniversity)
                AddBuildingComboItem(LightingBuildingType.Dining_Family)
                AddBuildingComboItem(LightingBuildingType.Gymnasium)
                AddBuildingComboItem(LightingBuildingType.Hospital)
                AddBuildingComboItem(LightingBuildingType.ExerciseCenter)
                AddBuildingComboItem(LightingBuildingType.HealthCareClinic)
                AddBuildingComboItem(LightingBuildingType.Dormitory)
                AddBuildingComboItem(LightingBuildingType.Hotel)
                AddBuildingComboItem(LightingBuildingType.Library)
                AddBuildingComboItem(LightingBuildingType.Museum)
                AddBuildingComboItem(LightingBuildingType.ManufacturingFacility)
                AddBuildingComboItem(LightingBuildingType.PostOffice)
                AddBuildingComboItem(LightingBuildingType.Office)
                AddBuildingComboItem(LightingBuildingType.ParkingGarage)
                AddBuildingComboItem(LightingBuildingType.Courthouse)
                AddBuildingComboItem(LightingBuildingType.Retail)
                AddBuildingComboItem(LightingBuildingType.AutomotiveFacility)
                AddBuildingComboItem(LightingBuildingType.SportsArena)
                AddBuildingComboItem(LightingBuildingType.PerformingArtsTheater)
                AddBuildingComboItem(LightingBuildingType.Warehouse)
                AddBuildingComboItem(LightingBuildingType.TownHall)
                AddBuildingComboItem(LightingBuildingType.Dining_CafeteriaFastFood)
                AddBuildingComboItem(LightingBuildingType.Transportation)
                AddBuildingComboItem(LightingBuildingType.Workshop)
                AddBuildingComboItem(LightingBuildingType.Penitentiary)
                AddBuildingComboItem(LightingBuildingType.Dining_BarLoungeLeisure)
                AddBuildingComboItem(LightingBuildingType.ReligiousBuilding)
                AddBuildingComboItem(LightingBuildingType.FireStation)
                AddBuildingComboItem(LightingBuildingType.PoliceStation)
        End Select

        ' This runs when the saved type is not in the chosen list. For example, a project saved
        ' with PoliceFireStation and opened under 2016 gets no match, the index stays -1, and
        ' Motel at index 0 is selected. If no Case matched, the list is empty and setting index 0
        ' throws.
        If cmbBuildingType.SelectedIndex = -1 Then
            cmbBuildingType.SelectedIndex = 0
        End If

    End Sub

    ''' <summary>
    ''' Adds one building type to the combo and selects it when it equals the project's saved
    ''' building type. If one type were added twice, the later entry would hold the selection.
    ''' </summary>
    Private Sub AddBuildingComboItem(ByVal _type As LightingBuildingType)
        ' The entry keeps the enum's integer value next to its display text, so a selection can be
        ' turned back into a LightingBuildingType without parsing the text. Items.Add returns the
        ' new entry's index, which is what the selection needs.
        Dim idx As Integer = cmbBuildingType.Items.Add(New ComboItem(CInt(_type), LightingEnums.LightingBuildingTypeToString(_type)))
        ' Setting SelectedIndex here raises the combo's selection-changed event while the list is
        ' only partly built.
        If frmMain.myProject.WzdLighting.Building.BuildingType = _type Then
            cmbBuildingType.SelectedIndex = idx
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the zone tree: one group node per zone group that has zones, with one child node
    ''' per zone. It refills dictGroups and dictZones to match, then binds the model to tvaZones.
    ''' </summary>
    Public Sub PopulateTree()

        ' The old nodes and both lookup dictionaries are cleared together. Otherwise the
        ' dictionaries would still point at nodes that are no longer in the model.
        zoneModelField.Nodes.Clear()
        tvaZones.Refresh()
        dictZones.Clear()
        dictGroups.Clear()

        Dim g As ZoneNode
        For Each zg As LightingZoneGroup In frmMain.myProject.WzdLighting.ZoneGroups
            ' Groups without zones get no node and no dictGroups entry, so code that looks a group
            ' up in dictGroups must allow for it being absent.
            If zg.ChildZones.Count = 0 Then
                Continue For
            End If
            ' The True flag and the group reference mark this as a group node; zone nodes below
            ' pass False plus both the group and the zone.
            g = New ZoneNode(zg.Name, True, zg)
            g.Tag = zg
            g.Image = imgIcons.Images("zonegroup")
            zoneModelField.Nodes.Add(g)
            ' Each group object is recorded once, with its single tree node.
            dictGroups.Add(zg, g)

            For Each lz As LightingZone In zg.ChildZones
                Dim z As New ZoneNode(lz.Name, False, zg, lz)
                ' The Lighted column shows localized Yes/No text from the resource manager, not
                ' the Boolean value itself.
                If lz.LightedArea = True Then
                    z.Lighted = rm.GetString("LBL_Yes")
                Else
                    z.Lighted = rm.GetString("LBL_No")
                End If
                z.Tag = lz
                z.Image = imgIcons.Images("zone")
                g.Nodes.Add(z)
                ' A zone can be listed under more than one group, so it gets a node under each
                ' group. dictZones keeps a list of all of a zone's nodes; it is created on the
                ' first sighting and appended to afterwards.
                If Not dictZones.ContainsKey(lz) Then
                    dictZones.Add(lz, New List(Of ZoneNode))
                End If
                ' For example, a zone listed in groups A and B ends with two nodes here: first
                ' A's, then B's.
                dictZones(lz).Add(z)
            Next
            ' Called only after all of this group's zone nodes have been added under g.
            MatchChildNodes(zg)
        Next
        ' The view is assigned the model after every node and dictionary entry is in place.
        tvaZones.Model = zoneModelField
    End Sub

    ''' <summary>
    ''' Rebuilds mnuSpaceType. Unassigned sits at the top level, next to a Common submenu and a
    ''' Specific submenu. Each of those holds category submenus and some direct entries. Menu order
    ''' follows the order of the calls.
    ''' </summary>
    Public Sub PopulateSpaceTypeMenu()
        ' Clearing first keeps repeated calls from stacking a second copy of the whole tree.
        mnuSpaceType.Items.Clear()
        ' With no drop-down passed, this entry goes straight onto mnuSpaceType, so its click comes
        ' through that menu's own ItemClicked rather than any handler added in this method.
        AddSpaceTypeMenuItem(LightingSpaceType.Unassigned)

        Dim _mnuCommon As New ToolStripMenuItem(rm.GetString("LBL_Common"))
        ' A drop-down's DropDownItemClicked is raised only for its own direct items, not for items
        ' in nested submenus. That is why every submenu built below gets the same handler, and a
        ' new category needs its own AddHandler line or clicks on its entries are not handled.
        AddHandler _mnuCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(_mnuCommon)

        Dim _mnuOffice As New ToolStripMenuItem(rm.GetString("LBL_Office"))
        AddHandler _mnuOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuOffice)
        ' The drop-down passed in decides the nesting level: these two go into the Office submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.ConferenceMeetingMultipurpose, _mnuOffice.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Office_Enclosed, _mnuOffice.DropDown)
        ' This entry is given _mnuCommon's drop-down, so it sits directly under Common, beside the
        ' Office submenu rather than inside it.
        AddSpaceTypeMenuItem(LightingSpaceType.Office_OpenPlan, _mnuCommon.DropDown)

        Dim _mnuClassroom As New ToolStripMenuItem(rm.GetString("LBL_ClassroomLectureTraining"))
        AddHandler _mnuClassroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuClassroom)
        AddSpaceTypeMenuItem(LightingSpaceType.ClassroomLectureTraining_Default, _mnuClassroom.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.ClassroomLectureTraining_Penitentiary, _mnuClassroom.DropDown)

        Dim _mnuLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby"))
        AddHandler _mnuLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuLobby)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_Hotel, _mnuLobby.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_PerformingArtsTheater, _mnuLobby.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_MotionPictureTheater, _mnuLobby.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Lobby_Default, _mnuLobby.DropDown)

        Dim _mnuAudience As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea"))
        AddHandler _mnuAudience.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuAudience)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Default, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_ExerciseCenter, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_ConventionCenter, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Gymnasium, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_MotionPictureTheater, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_PerformingArtsTheater, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.SportsArena_IndoorPlayingField, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_ReligiousBuilding, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Transportation, _mnuAudience.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_Penitentiary, _mnuAudience.DropDown)

        Dim _mnuAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium"))
        AddHandler _mnuAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuAtrium)
        AddSpaceTypeMenuItem(LightingSpaceType.Atrium_FirstThree, _mnuAtrium.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Atrium_Additional, _mnuAtrium.DropDown)

        Dim _mnuLounge As New ToolStripMenuItem(rm.GetString("LBL_LoungeRecreation"))
        AddHandler _mnuLounge.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuLounge)
        AddSpaceTypeMenuItem(LightingSpaceType.LoungeRecreation_Hospital, _mnuLounge.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.LoungeRecreation_Default, _mnuLounge.DropDown)

        Dim _mnuDining As New ToolStripMenuItem(rm.GetString("LBL_DiningArea"))
        AddHandler _mnuDining.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuDining)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_BarLoungeLeisure, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_Default, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_Family, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_Hotel, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_Motel, _mnuDining.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DiningArea_Penitentiary, _mnuDining.DropDown)
        ' These four entries go directly into Common. Because of call order, they follow the
        ' Dining submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.HotelMotel_GuestRooms, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.BankOffice_BankingActivityArea, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.FoodPreparation, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Retail_MallConcourse, _mnuCommon.DropDown)

        Dim _mnuCorridor As New ToolStripMenuItem(rm.GetString("LBL_CorridorTransition"))
        AddHandler _mnuCorridor.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuCorridor)
        AddSpaceTypeMenuItem(LightingSpaceType.CorridorTransition_Hospital, _mnuCorridor.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.CorridorTransition_Default, _mnuCorridor.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.CorridorTransition_Manufacturing, _mnuCorridor.DropDown)
        ' This goes directly into Common, right after the Corridor submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.ElectricalMechanical, _mnuCommon.DropDown)

        Dim _mnuStorage As New ToolStripMenuItem(rm.GetString("LBL_Storage"))
        AddHandler _mnuStorage.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuCommon.DropDownItems.Add(_mnuStorage)
        AddSpaceTypeMenuItem(LightingSpaceType.StorageInactive_Default, _mnuStorage.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.StorageActive_Default, _mnuStorage.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.StorageInactive_Museum, _mnuStorage.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.StorageActive_Hospital, _mnuStorage.DropDown)
        ' These three direct Common entries close the Common submenu, after Storage.
        AddSpaceTypeMenuItem(LightingSpaceType.Restrooms, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.DressingLockerFitting, _mnuCommon.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Workshop, _mnuCommon.DropDown)


        ' Specific is the second top-level submenu and follows the same pattern: category submenus
        ' with their own handlers, plus direct entries added through _mnuSpecific.DropDown.
        Dim _mnuSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific"))
        AddHandler _mnuSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(_mnuSpecific)

        Dim _mnuGymnasium As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumExerciseCenter"))
        AddHandler _mnuGymnasium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuGymnasium)
        AddSpaceTypeMenuItem(LightingSpaceType.GymnasiumExercise_ExerciseArea, _mnuGymnasium.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.GymnasiumExercise_PlayingArea, _mnuGymnasium.DropDown)

        Dim _mnuCourthouse As New ToolStripMenuItem(rm.GetString("LBL_CourthousePoliceStationPenintentiary"))
        AddHandler _mnuCourthouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuCourthouse)
        AddSpaceTypeMenuItem(LightingSpaceType.CourthousePolicePenitentiary_Courtroom, _mnuCourthouse.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.CourthousePolicePenitentiary_JudgesChambers, _mnuCourthouse.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.CourthousePolicePenitentiary_ConfinementCells, _mnuCourthouse.DropDown)

        Dim _mnuFireStations As New ToolStripMenuItem(rm.GetString("LBL_FireStations"))
        AddHandler _mnuFireStations.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuFireStations)
        AddSpaceTypeMenuItem(LightingSpaceType.FireStation_SleepingQuarters, _mnuFireStations.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.FireStation_EngineRoom, _mnuFireStations.DropDown)
        ' These two are direct Specific entries, placed after the Fire Stations submenu.
        AddSpaceTypeMenuItem(LightingSpaceType.Automotive_ServiceRepair, _mnuSpecific.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.ConventionCenter_ExhibitSpace, _mnuSpecific.DropDown)

        Dim _mnuLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library"))
        AddHandler _mnuLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuLibrary)
        AddSpaceTypeMenuItem(LightingSpaceType.Library_ReadingArea, _mnuLibrary.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Library_CardFileCataloging, _mnuLibrary.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Library_Stacks, _mnuLibrary.DropDown)

        Dim _mnuHospital As New ToolStripMenuItem(rm.GetString("LBL_Hospital"))
        AddHandler _mnuHospital.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuHospital)
        AddSpaceTypeMenuItem(LightingSpaceType.Dormitory_LivingQuarters, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_OperatingRoom, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Pharmacy, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Nursery, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Radiology, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Recovery, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_NursesStation, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_MedicalSupply, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_ExamTreatment, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_PhysicalTherapy, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_Emergency, _mnuHospital.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_PatientRoom, _mnuHospital.DropDown)
        ' This goes directly under Specific, after the Hospital submenu, not inside it.
        AddSpaceTypeMenuItem(LightingSpaceType.Hospital_LaundryWashing, _mnuSpecific.DropDown)

        Dim _mnuManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing"))
        AddHandler _mnuManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuManufacturing)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_HighBay, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_LowBay, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_ControlRoom, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_DetailedManufacturing, _mnuManufacturing.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Manufacturing_EquipmentRoom, _mnuManufacturing.DropDown)
        ' Two direct Specific entries, placed between the Manufacturing and Museum submenus.
        AddSpaceTypeMenuItem(LightingSpaceType.Stairs_Active, _mnuSpecific.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Laboratory, _mnuSpecific.DropDown)

        Dim _mnuMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum"))
        AddHandler _mnuMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuMuseum)
        AddSpaceTypeMenuItem(LightingSpaceType.Museum_GeneralExhibition, _mnuMuseum.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Museum_Restoration, _mnuMuseum.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.ParkingGarage_GarageArea, _mnuSpecific.DropDown)

        Dim _mnuReligious As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings"))
        AddHandler _mnuReligious.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuReligious)
        AddSpaceTypeMenuItem(LightingSpaceType.Religious_WorshipPulpitChoir, _mnuReligious.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Religious_FellowshipHall, _mnuReligious.DropDown)

        Dim _mnuRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail"))
        AddHandler _mnuRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuRetail)
        AddSpaceTypeMenuItem(LightingSpaceType.Retail_SalesArea, _mnuRetail.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.SalesArea, _mnuRetail.DropDown)

        Dim _mnuSports As New ToolStripMenuItem(rm.GetString("LBL_SportsArena"))
        AddHandler _mnuSports.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuSports)
        AddSpaceTypeMenuItem(LightingSpaceType.AudienceSeatingArea_SportsArena, _mnuSports.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.SportsArena_RingSports, _mnuSports.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.SportsArena_CourtSports, _mnuSports.DropDown)

        Dim _mnuWarehouse As New ToolStripMenuItem(rm.GetString("LBL_Warehouse"))
        AddHandler _mnuWarehouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuWarehouse)
        AddSpaceTypeMenuItem(LightingSpaceType.Warehouse_MediumBulkyMaterialStorage, _mnuWarehouse.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Warehouse_FineMaterialStorage, _mnuWarehouse.DropDown)
        ' This goes directly under Specific, between the Warehouse and Transportation submenus.
        AddSpaceTypeMenuItem(LightingSpaceType.PostOffice_SortingArea, _mnuSpecific.DropDown)

        Dim _mnuTransportation As New ToolStripMenuItem(rm.GetString("LBL_Transportation"))
        AddHandler _mnuTransportation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        _mnuSpecific.DropDownItems.Add(_mnuTransportation)
        AddSpaceTypeMenuItem(LightingSpaceType.Transportation_AirTrainBusBaggageArea, _mnuTransportation.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Transportation_TerminalTicketCounter, _mnuTransportation.DropDown)
        AddSpaceTypeMenuItem(LightingSpaceType.Transportation_AirportConcourse, _mnuTransportation.DropDown)

    End Sub

    ''' <summary>
    ''' Adds one clickable space type entry, either to the drop-down given or, when none is given,
    ''' to the top level of mnuSpaceType.
    ''' </summary>
    Private Sub AddSpaceTypeMenuItem(_type As LightingSpaceType, Optional ByVal _menu As ToolStripDropDown = Nothing)
        If _menu IsNot Nothing Then
            ' Items.Add with a string creates the menu item and returns it. The shown text comes
            ' from LightingSpaceTypeToString, and the enum value itself is stored in Tag, so a
            ' click handler can read the type back without relying on the text.
            _menu.Items.Add(LightingEnums.LightingSpaceTypeToString(_type)).Tag = _type
        Else
            ' Same as above, but the entry lands at the top level of mnuSpaceType.
            mnuSpaceType.Items.Add(LightingEnums.LightingSpaceTypeToString(_type)).Tag = _type
        End If
    End Sub

#End Region

End Class
