Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole space-type menu, so it can be called again without duplicating entries.
    ''' The layout is two top-level groups, Common and Specific, each holding direct leaf entries
    ''' and nested submenus. The order of the calls below is the order shown to the user.
    ''' </summary>
    Public Sub PopulateSpaceType2010Menu()
        ' Clearing first keeps repeated calls from appending a second copy of every group.
        mnuSpaceType.Items.Clear()

        ' This is the only call that passes Nothing as the parent; every other call passes a
        ' DropDown. Because it comes first, it sits above the Common and Specific groups.
        AddSpaceType2010MenuItem(LightingSpaceType2010.Common, Nothing)

        Dim mnuCommon As New ToolStripMenuItem(rm.GetString("LBL_Common"))
        ' DropDownItemClicked is raised only by the item whose dropdown directly holds the clicked
        ' entry. Every group or submenu that holds leaf entries therefore needs this handler, or
        ' its leaves do nothing when clicked. Clicking a submenu caption also raises its owner's
        ' event, so the handler can receive caption items as well as space-type entries.
        AddHandler mnuCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuCommon)

        Dim mnuAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium"))
        AddHandler mnuAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        ' The submenu is attached to its parent before its leaves are added. Handlers are looked
        ' up only when a click happens, so this order does not matter as long as the tree is
        ' complete before the menu is shown.
        mnuCommon.DropDownItems.Add(mnuAtrium)

        ' Entries go into the DropDown rather than DropDownItems. Reading
        ' ToolStripMenuItem.DropDown creates the dropdown if it does not exist yet, so the helper
        ' always gets a container to add to.
        AddSpaceType2010MenuItem(LightingSpaceType2010.AtriumLessThanOrEqual40Ft, mnuAtrium.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.AtriumGreaterThan40Ft, mnuAtrium.DropDown)

        Dim mnuAudienceSeatingArea As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea"))
        AddHandler mnuAudienceSeatingArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuAudienceSeatingArea)

        AddSpaceType2010MenuItem(LightingSpaceType2010.AudienceSeatingAreaInPerformingArts, mnuAudienceSeatingArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.AudienceSeatingAreaInMotionPictureTheater, mnuAudienceSeatingArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.AudienceSeatingAreaInConventionCenter, mnuAudienceSeatingArea.DropDown)

        ' These three are direct leaves of Common. They are added between the Audience Seating and
        ' Dining submenus, which fixes their place in the list.
        AddSpaceType2010MenuItem(LightingSpaceType2010.CorridorTransition, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Electrical, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Under400FC2AbovePlaceOfAssembly, mnuCommon.DropDown)

        Dim mnuDiningArea As New ToolStripMenuItem(rm.GetString("LBL_DiningArea"))
        AddHandler mnuDiningArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuDiningArea)

        AddSpaceType2010MenuItem(LightingSpaceType2010.DiningAreaInFastFoodFacility, mnuDiningArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.DiningAreaInPenitentiaryDiningHall, mnuDiningArea.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.DiningAreaInCafeteriaOrFoodCourt, mnuDiningArea.DropDown)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Dormitory, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Dwelling, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelGuestroom, mnuCommon.DropDown)

        Dim mnuLaboratory As New ToolStripMenuItem(rm.GetString("LBL_Laboratory"))
        AddHandler mnuLaboratory.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLaboratory)

        AddSpaceType2010MenuItem(LightingSpaceType2010.LaboratoryInMedicalAndDentalFacility, mnuLaboratory.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.LaboratoryForPharmaceuticalOrBiologicalWork, mnuLaboratory.DropDown)

        Dim mnuLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby"))
        AddHandler mnuLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLobby)

        AddSpaceType2010MenuItem(LightingSpaceType2010.LobbyInAPerformingArtsTheater, mnuLobby.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.LobbyInAMotionPictureTheater, mnuLobby.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.LobbyInABankBranch, mnuLobby.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.LobbyExceptForABankBranchOrInAHotel, mnuLobby.DropDown)

        AddSpaceType2010MenuItem(LightingSpaceType2010.Lounge, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.MainEntry, mnuCommon.DropDown)

        Dim mnuOffice As New ToolStripMenuItem(rm.GetString("LBL_Office"))
        AddHandler mnuOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuOffice)

        AddSpaceType2010MenuItem(LightingSpaceType2010.OfficeOpenPlanOffice, mnuOffice.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.OfficeCloseOffice, mnuOffice.DropDown)

        AddSpaceType2010MenuItem(LightingSpaceType2010.ParkingArea, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Projection, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.Restroom, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SecurityChase, mnuCommon.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.StairwayEmergency, mnuCommon.DropDown)

        ' This is the second top-level group. It is built the same way as Common: a captioned item
        ' with its own click handler, and leaves and submenus added beneath it.
        Dim mnuSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific"))
        AddHandler mnuSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuSpecific)

        ' The farm entries are direct leaves of Specific, so they are listed above all of its
        ' submenus.
        AddSpaceType2010MenuItem(LightingSpaceType2010.FarmBarn, mnuSpecific.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.FarmMilkingParlor, mnuSpecific.DropDown)

        Dim mnuConventionCenter As New ToolStripMenuItem(rm.GetString("LBL_ConventionCenter"))
        AddHandler mnuConventionCenter.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuConventionCenter)

        AddSpaceType2010MenuItem(LightingSpaceType2010.ConventionCenterExhibitOrTradeShow, mnuConventionCenter.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ConventionCenterExhibitSpaceOtherThanExhibitOrTradeShow, mnuConventionCenter.DropDown)

        Dim mnuCPP As New ToolStripMenuItem(rm.GetString("LBL_CourthousePoliceStationPenitentiary"))
        AddHandler mnuCPP.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuCPP)

        AddSpaceType2010MenuItem(LightingSpaceType2010.DormitoryCellBlock, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.IndustrialWorkshopCorrectional, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.DayRoom, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ExerciseAreaCorrectional, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.PrisonCellCell, mnuCPP.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.PrisonCellPhysicallyRestrained, mnuCPP.DropDown)

        ' This entry is added straight to Specific rather than to the Fire Station submenu created
        ' next. It therefore appears as its own line just above that submenu.
        AddSpaceType2010MenuItem(LightingSpaceType2010.FireStationRestoom, mnuSpecific.DropDown)

        Dim mnuFireStation As New ToolStripMenuItem(rm.GetString("LBL_FireStation"))
        AddHandler mnuFireStation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuFireStation)

        AddSpaceType2010MenuItem(LightingSpaceType2010.FireStationSleepingQuarters, mnuFireStation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.FireStationApparatusRoom, mnuFireStation.DropDown)

        Dim mnuGymnasium As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumFitnessCenter"))
        AddHandler mnuGymnasium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuGymnasium)

        AddSpaceType2010MenuItem(LightingSpaceType2010.GymnasiumAndFitnessCenterAudiencePlayingCourt, mnuGymnasium.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.GymnasiumAndFitnessCenterFitnessArea, mnuGymnasium.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.GymnasiumAndFitnessCenterGymnasiumPlayingCourt, mnuGymnasium.DropDown)

        Dim mnuHospital As New ToolStripMenuItem(rm.GetString("LBL_Hospital"))
        AddHandler mnuHospital.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuHospital)

        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalCorridorsTransitionalSpace, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalEmergency, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalGeneralExamTreatment, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalLaundryWashing, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalLoungeRecreation, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalMedicalSupply, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalNursery, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalNurseStation, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalOperatingRoom, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalPatientRoom, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalPharmacy, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalPhysicalTherapy, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalRadiologyImaging, mnuHospital.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HospitalRecoveryRoom, mnuHospital.DropDown)

        Dim mnuHotelHighWayLodging As New ToolStripMenuItem(rm.GetString("LBL_HotelHighwayLodging"))
        AddHandler mnuHotelHighWayLodging.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuHotelHighWayLodging)

        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodgingExitCorridor, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodgingFrontDesk, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodgingGuestroomLounge, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodgingLaundry, mnuHotelHighWayLodging.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.HotelHighwayLodgingStorageRoom, mnuHotelHighWayLodging.DropDown)

        Dim mnuLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library"))
        AddHandler mnuLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuLibrary)

        AddSpaceType2010MenuItem(LightingSpaceType2010.LibraryCardFile, mnuLibrary.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.LibraryReadingStacks, mnuLibrary.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.LibraryReadingSpaceWithComputerWorkstation, mnuLibrary.DropDown)

        Dim mnuManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing"))
        AddHandler mnuManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuManufacturing)

        AddSpaceType2010MenuItem(LightingSpaceType2010.ManufacturingSlaughterPlantPenMarket, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ManufacturingInspectionTaskDetermineAnimalDistress, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ManufacturingFoodProcessingTurkishHall, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ManufacturingFoodProcessingRestaurant, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ManufacturingHighBayBareFluorescent, mnuManufacturing.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ManufacturingHighBayIntenseDischarge, mnuManufacturing.DropDown)

        Dim mnuMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum"))
        AddHandler mnuMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuMuseum)

        AddSpaceType2010MenuItem(LightingSpaceType2010.MuseumGeneralHighlightSpotLight, mnuMuseum.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.MuseumGeneralExhibitlow, mnuMuseum.DropDown)

        ' These two are direct leaves of Specific. They are placed between the Museum and
        ' Religious Buildings submenus.
        AddSpaceType2010MenuItem(LightingSpaceType2010.OrchestraPit, mnuSpecific.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.PoolNatatorium, mnuSpecific.DropDown)

        Dim mnuReligiousBuildings As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings"))
        AddHandler mnuReligiousBuildings.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuReligiousBuildings)

        AddSpaceType2010MenuItem(LightingSpaceType2010.ReligiousBuildingMeditationRoom, mnuReligiousBuildings.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ReligiousBuildingPew, mnuReligiousBuildings.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.ReligiousBuildingFont, mnuReligiousBuildings.DropDown)

        Dim mnuRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail"))
        AddHandler mnuRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuRetail)

        AddSpaceType2010MenuItem(LightingSpaceType2010.RetailSalesAreasService, mnuRetail.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.RetailMerchandiseWrap, mnuRetail.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.RetailDressingRoom, mnuRetail.DropDown)

        Dim mnuSportsArena As New ToolStripMenuItem(rm.GetString("LBL_SportsArena"))
        AddHandler mnuSportsArena.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuSportsArena)

        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsIceRink, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsPlayingAreaSportsLighting, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsPlayingAreaTelevisionLighting, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsAudiencePlayingArea, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsClubHouse, mnuSportsArena.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.SportsIndoorPlayingFieldArea, mnuSportsArena.DropDown)

        Dim mnuTransportation As New ToolStripMenuItem(rm.GetString("LBL_Transportation"))
        AddHandler mnuTransportation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuTransportation)

        AddSpaceType2010MenuItem(LightingSpaceType2010.TranportationAirportConcourse, mnuTransportation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.TranportationAirportBaggageClaimArea, mnuTransportation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.TranportationAirportTerminalArea, mnuTransportation.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.TranportationAtrium, mnuTransportation.DropDown)

        Dim mnuWarehouse As New ToolStripMenuItem(rm.GetString("LBL_Warehouse"))
        AddHandler mnuWarehouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuWarehouse)

        AddSpaceType2010MenuItem(LightingSpaceType2010.WarehouseInterlibraryLoan, mnuWarehouse.DropDown)
        AddSpaceType2010MenuItem(LightingSpaceType2010.WarehouseActiveStorage, mnuWarehouse.DropDown)
    End Sub

End Class
