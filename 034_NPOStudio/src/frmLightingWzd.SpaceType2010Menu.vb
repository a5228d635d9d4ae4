' Builds the space-type picker as a tree of menu items under mnuSpaceType, with two top-level
' groups, Common and Specific, and nested sub-groups beneath them. Each selectable entry comes
' from one LightingSpaceType2010 value passed to AddSpaceType2010MenuItem along with the drop-down
' it belongs in. Every group item wires its DropDownItemClicked event to the one shared handler,
' mnuSpaceType_ItemClicked, so a click at any depth reaches the same code. Menu order is simply
' the order of the calls, and which group a value sits in depends only on which drop-down the call
' names.
Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole menu in one pass, and can be called again to repopulate it. The tree is
    ''' at most three levels deep: mnuSpaceType, then Common or Specific, then a sub-group, with
    ''' leaves allowed at the second and third levels.
    ''' </summary>
    Public Sub PopulateSpaceType2010Menu()
        ' Clearing first means a repeated call replaces the entries rather than appending a second
        ' copy of the whole tree after the first.
        mnuSpaceType.Items.Clear()

        ' This is the first entry requested and the only call that passes Nothing instead of a
        ' drop-down, so where it lands depends on how AddSpaceType2010MenuItem handles a missing
        ' parent.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Unassigned, Nothing)

        ' The group items built here have no space-type value of their own and only hold
        ' drop-downs. Their text comes from the LBL_ resource key passed in.
        Dim mnuCommon As New ToolStripMenuItem(rm.GetString("LBL_Common"))
        ' DropDownItemClicked fires only for items sitting directly in this item's own drop-down,
        ' which is why each group item needs its own AddHandler. For example, Stairway, added
        ' straight to mnuCommon.DropDown, is reported by this event, while Office_Enclosed is
        ' reported by mnuOffice's event instead.
        AddHandler mnuCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuCommon)

        ' Because mnuAtrium is an item inside mnuCommon's drop-down, clicking the Atrium header
        ' itself also raises mnuCommon's DropDownItemClicked, so the shared handler receives group
        ' items as well as space-type items.
        Dim mnuAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium"))
        AddHandler mnuAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuAtrium)

        ' Sub-group leaves are added after their parent item is already attached, so they take
        ' their place inside a drop-down that is already visible in the tree.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Atrium_First40ft, mnuAtrium.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Atrium_Above40ft, mnuAtrium.DropDown)

        ' Audience seating entries are spread over several groups. This sub-group holds the
        ' theatre and convention-center seating values, while auditorium seating goes straight
        ' into Common below.
        Dim mnuAudienceSeatingArea As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea"))
        AddHandler mnuAudienceSeatingArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuAudienceSeatingArea)

        AddSpaceType2010MenuItem(LightingSpaceType2010.AudienceSeatingAreaPerm_PerformingArtsTheater, mnuAudienceSeatingArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.AudienceSeatingAreaPerm_MotionPictureTheater, mnuAudienceSeatingArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ConventionCenter_AudienceSeating, mnuAudienceSeatingArea.DropDown)

        ' Leaves added directly to mnuCommon.DropDown appear between the sub-group headers in call
        ' order. Here they follow Audience Seating Area and come before Dining Area.
        AddSpaceType2010MenuItem(LightingSpaceType2010.CorridorTransition, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ElectricalMechanical, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.AudienceSeatingAreaPerm_Auditorium, mnuCommon.DropDown)

        ' The Dining Area sub-group mixes values whose enum names carry different prefixes.
        ' Grouping follows the target drop-down named in each call, not the member name.
        Dim mnuDiningArea As New ToolStripMenuItem(rm.GetString("LBL_DiningArea"))
        AddHandler mnuDiningArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuDiningArea)

        AddSpaceType2010MenuItem(LightingSpaceType2010.DiningArea_FamilyDining, mnuDiningArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryDining, mnuDiningArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.DiningArea, mnuDiningArea.DropDown)

        ' The lodging guest-room values live directly in Common, while other hotel and highway
        ' lodging values are placed under Specific, in the Hotel Highway Lodging sub-group.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Dormitory_LivingQuarters, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingGuestRooms, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodging_HotelGuestRooms, mnuCommon.DropDown)

        ' The same pattern repeats for each sub-group: create the item, attach the shared handler,
        ' add it to its parent's items, then add its leaves.
        Dim mnuLaboratory As New ToolStripMenuItem(rm.GetString("LBL_Laboratory"))
        AddHandler mnuLaboratory.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLaboratory)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Laboratory_MedicalIndustrialResearch, mnuLaboratory.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Laboratory_Classrooms, mnuLaboratory.DropDown)

        ' Lobby_Elevator is not placed here. It is added directly to Common a few calls further
        ' down.
        Dim mnuLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby"))
        AddHandler mnuLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLobby)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Lobby_PerformingArtsTheater, mnuLobby.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Lobby_MotionPictureTheater, mnuLobby.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.BankOffice_BankingActivityArea, mnuLobby.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Lobby, mnuLobby.DropDown)

        ' These two direct Common leaves sit between the Lobby and Office sub-groups in the
        ' displayed list.
        AddSpaceType2010MenuItem(LightingSpaceType2010.LoungeRecreation, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Lobby_Elevator, mnuCommon.DropDown)

        ' Office is the last sub-group under Common. Everything after its two leaves goes straight
        ' into Common's own drop-down.
        Dim mnuOffice As New ToolStripMenuItem(rm.GetString("LBL_Office"))
        AddHandler mnuOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuOffice)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Office_OpenPlan, mnuOffice.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Office_Enclosed, mnuOffice.DropDown)

        ' Five direct leaves close the Common list. Their clicks reach the handler through
        ' mnuCommon's DropDownItemClicked.
        AddSpaceType2010MenuItem(LightingSpaceType2010.ParkingGarage_GarageArea, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.DressingFittingRoomPerformingArtsTheater, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Restrooms, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.CourthousePoliceStationPenitentiary_JudgesChambers, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Stairway, mnuCommon.DropDown)

        ' Specific is the second top-level group, added to mnuSpaceType right after Common. Like
        ' every group item here, it only carries a handler for the items in its own drop-down.
        Dim mnuSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific"))
        AddHandler mnuSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuSpecific)

        ' These two leaves are added before any Specific sub-group exists, so they appear at the
        ' top of Specific's drop-down.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Automotive_ServiceRepair, mnuSpecific.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.FoodPreparation, mnuSpecific.DropDown)

        ' Common holds six sub-groups, and Specific, starting here, holds fourteen. Each one
        ' repeats the same create, handler and attach steps.
        Dim mnuConventionCenter As New ToolStripMenuItem(rm.GetString("LBL_ConventionCenter"))
        AddHandler mnuConventionCenter.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuConventionCenter)

        AddSpaceType2010MenuItem(LightingSpaceType2010.ConventionCenter_ExhibitSpace, mnuConventionCenter.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ConferenceMeetingMultipurpose, mnuConventionCenter.DropDown)

        ' Six leaves go into this sub-group, including values whose enum names lack the
        ' CourthousePoliceStationPenitentiary prefix.
        Dim mnuCPP As New ToolStripMenuItem(rm.GetString("LBL_CourthousePoliceStationPenitentiary"))
        AddHandler mnuCPP.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuCPP)

        AddSpaceType2010MenuItem(LightingSpaceType2010.CourthousePoliceStationPenitentiary_ConfinementCells, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Workshop, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryClassroom, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.CourthousePoliceStationPenitentiary_Courtroom, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ClassroomLectureTraining, mnuCPP.DropDown)

        ' A single direct leaf between the Courthouse and Fire Station sub-groups, whose clicks
        ' are reported through mnuSpecific's event.
        AddSpaceType2010MenuItem(LightingSpaceType2010.LockerRoom, mnuSpecific.DropDown)

        ' Fire Station has two leaves, reported by mnuFireStation's DropDownItemClicked.
        Dim mnuFireStation As New ToolStripMenuItem(rm.GetString("LBL_FireStation"))
        AddHandler mnuFireStation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuFireStation)

        AddSpaceType2010MenuItem(LightingSpaceType2010.FireStation_SleepingQuarters, mnuFireStation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.FireStation_EngineRoom, mnuFireStation.DropDown)

        ' The resource key here, LBL_GymnasiumFitnessCenter, differs from the variable name, so
        ' changing the label means changing the key, not the variable.
        Dim mnuGymnasium As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumFitnessCenter"))
        AddHandler mnuGymnasium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuGymnasium)

        AddSpaceType2010MenuItem(LightingSpaceType2010.GymnasiumFitnessCenter_GymnasiumAudienceSeating, mnuGymnasium.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.GymnasiumFitnessCenter_FitnessArea, mnuGymnasium.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.GymnasiumFitnessCenter_PlayingArea, mnuGymnasium.DropDown)

        ' Hospital is the largest sub-group, with fourteen leaves.
        Dim mnuHospital As New ToolStripMenuItem(rm.GetString("LBL_Hospital"))
        AddHandler mnuHospital.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuHospital)

        ' The calls run in alphabetical order of the enum member suffix, from CorridorTransition
        ' to Recovery, and the drop-down keeps that order.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_CorridorTransition, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_Emergency, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_ExamTreatment, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_LaundryWashing, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_LoungeRecreation, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_MedicalSupply, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_Nursery, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_NursesStation, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_OperatingRoom, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_PatientRoom, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_Pharmacy, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_PhysicalTherapy, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_RadiologyImaging, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Hospital_Recovery, mnuHospital.DropDown)

        ' Five leaves are added under this sub-group, two of them with enum names outside the
        ' HotelHighwayLodging prefix.
        Dim mnuHotelHighWayLodging As New ToolStripMenuItem(rm.GetString("LBL_HotelHighwayLodging"))
        AddHandler mnuHotelHighWayLodging.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuHotelHighWayLodging)

        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodging_HotelLobby, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingDining, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodging_HotelDining, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.DiningArea_BarLoungeLeisureDining, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Storage, mnuHotelHighWayLodging.DropDown)

        ' Library and Manufacturing each follow the same wiring, so leaf clicks reach the shared
        ' handler through their own DropDownItemClicked.
        Dim mnuLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library"))
        AddHandler mnuLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuLibrary)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Library_CardFileCataloging, mnuLibrary.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Library_Stacks, mnuLibrary.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Library_ReadingArea, mnuLibrary.DropDown)

        ' The six Manufacturing leaves are listed by call order, not by bay height. Low, high and
        ' extra-high bay are separated by other entries.
        Dim mnuManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing"))
        AddHandler mnuManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuManufacturing)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Manufacturing_LowBay, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Manufacturing_DetailedManufacturing, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Manufacturing_CorridorTransition, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Manufacturing_EquipmentRoom, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Manufacturing_HighBay, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Manufacturing_ExtraHighBay, mnuManufacturing.DropDown)

        ' Museum has two leaves. The two direct Specific leaves that follow appear after it in the
        ' list.
        Dim mnuMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum"))
        AddHandler mnuMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuMuseum)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Museum_Restoration, mnuMuseum.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Museum_GeneralExhibition, mnuMuseum.DropDown)

        ' PostOffice_SortingArea and SalesArea sit directly in Specific, while Retail_SalesArea is
        ' a separate value under the Retail sub-group.
        AddSpaceType2010MenuItem(LightingSpaceType2010.PostOffice_SortingArea, mnuSpecific.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SalesArea, mnuSpecific.DropDown)

        ' Religious Buildings and Retail below follow the usual pattern, each with three leaves.
        Dim mnuReligiousBuildings As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings"))
        AddHandler mnuReligiousBuildings.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuReligiousBuildings)

        AddSpaceType2010MenuItem(LightingSpaceType2010.ReligiousBuildings_FellowshipHall, mnuReligiousBuildings.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ReligiousBuildings_AudienceSeating, mnuReligiousBuildings.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ReligiousBuildings_WorshipPulpitChoir, mnuReligiousBuildings.DropDown)

        ' This sub-group's leaves all use the Retail_ prefix.
        Dim mnuRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail"))
        AddHandler mnuRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuRetail)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Retail_SalesArea, mnuRetail.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Retail_MallConcourse, mnuRetail.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Retail_DressingFittingRoom, mnuRetail.DropDown)

        ' The sports arena values get their own sub-group with six leaves.
        Dim mnuSportsArena As New ToolStripMenuItem(rm.GetString("LBL_SportsArena"))
        AddHandler mnuSportsArena.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuSportsArena)

        ' Menu order follows these calls, so the court classes appear as 3, 1, 4, 2 with audience
        ' seating between them. Reorder the calls to change what users see.
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsArena_RingSportsArena, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsArena_CourtSportsArenaClass3, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsArena_CourtSportsArenaClass1, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsArena_AudienceSeating, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsArena_CourtSportsArenaClass4, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsArena_CourtSportsArenaClass2, mnuSportsArena.DropDown)

        ' Transportation holds four leaves, the last of them an audience seating value.
        Dim mnuTransportation As New ToolStripMenuItem(rm.GetString("LBL_Transportation"))
        AddHandler mnuTransportation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuTransportation)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Transportation_AirportConcourse, mnuTransportation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Transportation_AirTrainBusBaggageArea, mnuTransportation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Transportation_TerminalTicketCounter, mnuTransportation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Transportation_AudienceSeating, mnuTransportation.DropDown)

        ' Warehouse is the last sub-group added, so it ends Specific's drop-down and the menu
        ' tree.
        Dim mnuWarehouse As New ToolStripMenuItem(rm.GetString("LBL_Warehouse"))
        AddHandler mnuWarehouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuWarehouse)

        ' These two leaves are the final entries built. Nothing is added after them, so the shared
        ' handler has already been attached to every group item by this point.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Warehouse_FineMaterialStorage, mnuWarehouse.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Warehouse_MediumBulkyMaterialStorage, mnuWarehouse.DropDown)
    End Sub

End Class
