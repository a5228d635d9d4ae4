Imports System.Resources
Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the whole space-type context menu from scratch. The top level holds the None entry,
    ''' then a Common group, then a Specific group. Each group mixes direct entries with titled
    ''' sub-menus, and entries appear in the order the calls below are made. rm and mnuSpaceType
    ''' must both be set before this runs, or the first access to either throws.
    ''' </summary>
    Public Sub PopulateSpaceType2013Menu()

        ' Without this, every call would append a second full copy of the menu, because nothing
        ' below checks for existing entries.
        mnuSpaceType.Items.Clear()

        ' Nothing is passed here as the parent drop-down. Every other call below names a drop-down
        ' explicitly.
        AddSpaceType2013MenuItem(LightingSpaceType2013.None, Nothing)

        ' A ResourceManager returns Nothing for an unknown key, so a missing LBL_ resource gives a
        ' header with no text rather than an error.
        Dim mnuCommon As New ToolStripMenuItem(rm.GetString("LBL_Common"))
        ' DropDownItemClicked reports only the items directly inside this item's own drop-down. A
        ' click two levels down is raised on the nearer parent instead, which is why every
        ' sub-menu below gets its own AddHandler. If a new sub-menu skips this line, clicks on its
        ' entries never reach the shared handler. Both events pass ToolStripItemClickedEventArgs,
        ' so one handler fits every level.
        AddHandler mnuCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuCommon)

        ' The sub-menu is added to Common before its entries are added. Direct entries added to
        ' mnuCommon.DropDown after this block therefore sit below the Atrium sub-menu in Common's
        ' list.
        Dim mnuAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium"))
        AddHandler mnuAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuAtrium)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AtriumClosed4To6High, mnuAtrium.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AtriumOpenLevel1To3High, mnuAtrium.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AtriumOpenHighGreaterOrEq4High, mnuAtrium.DropDown)

        Dim mnuAudSeaArea As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea"))
        AddHandler mnuAudSeaArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuAudSeaArea)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaAudEventHigh, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaAnimatedHigh, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaNonAnimated, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaPerfArtsTheater, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaMotionPictureTheater, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaWhitePlaster, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaBlackDark, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaConvention, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaCourtroom, mnuAudSeaArea.DropDown)
        ' This entry goes straight into Common, not into the Audience Seating sub-menu just built,
        ' so its DropDownItemClicked is raised on mnuCommon.
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudSeaLoungeWaitingArea, mnuCommon.DropDown)

        Dim mnuClsrmLecTrn As New ToolStripMenuItem(rm.GetString("LBL_ClassroomLectureTraining"))
        AddHandler mnuClsrmLecTrn.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuClsrmLecTrn)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ClsrmTask, mnuClsrmLecTrn.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ClsrmNoisy, mnuClsrmLecTrn.DropDown)
        ' These three go directly into Common and show between the Classroom and Corridor
        ' sub-menus, because of where they sit in the call order.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ConfConferenceMeetingMultiPurpose, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ConfConferenceMeetingLectHall, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CopyPrinting, mnuCommon.DropDown)

        Dim mnuCorridor As New ToolStripMenuItem(rm.GetString("LBL_Corridor"))
        AddHandler mnuCorridor.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuCorridor)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorFacilityForAging, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorBuildingEntrance, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorInfrequentUse, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorFrequentUse, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DormitoryLivingHallLodgeSLR, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DormitoryRoom, mnuCommon.DropDown)

        Dim mnuDiningArea As New ToolStripMenuItem(rm.GetString("LBL_DiningArea"))
        AddHandler mnuDiningArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuDiningArea)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaBarLounge, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaLeisure, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaFamStyleRest, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaFastFood, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaCafeteriaFoodCourt, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaRecCenter, mnuDiningArea.DropDown)
        ' The four entries from here on are direct Common entries, not part of the Dining Area
        ' sub-menu above.
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaFacilityForAging, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaHotel, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningAreaMotel, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DintngRoomClassRoom, mnuCommon.DropDown)

        Dim mnuLaboratory As New ToolStripMenuItem(rm.GetString("LBL_Laboratory"))
        AddHandler mnuLaboratory.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLaboratory)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LaboratoryClsrm, mnuLaboratory.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LaboratoryMedResCareFacility, mnuLaboratory.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReceivingDocking, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReceptionWaitingArea, mnuCommon.DropDown)

        Dim mnuLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby"))
        AddHandler mnuLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLobby)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LobbyAduitorium, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LobbyHotel, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LobbyFacilityForAging, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LobbyMotel, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LobbyBuildingEntrance, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LobbyOtherPurposes, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Locker, mnuCommon.DropDown)

        Dim mnuLoungeBreakRoom As New ToolStripMenuItem(rm.GetString("LBL_LoungeBreakroom"))
        AddHandler mnuLoungeBreakRoom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLoungeBreakRoom)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LoungeBreakroomPhysicalTherapy, mnuLoungeBreakRoom.DropDown)
        ' This entry is placed in the Lounge/Breakroom sub-menu, so its click is reported by
        ' mnuLoungeBreakRoom.
        AddSpaceType2013MenuItem(LightingSpaceType2013.MedClinicalATExamRoom, mnuLoungeBreakRoom.DropDown)

        Dim mnuOffice As New ToolStripMenuItem(rm.GetString("LBL_Office"))
        AddHandler mnuOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuOffice)
        AddSpaceType2013MenuItem(LightingSpaceType2013.OfficeReadingTask, mnuOffice.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.OfficeOpenPlan, mnuOffice.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.OfficeEnclosed, mnuOffice.DropDown)
        ' The two parking entries are direct Common entries that appear after the Office sub-menu.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ParkingSpecial, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Parking, mnuCommon.DropDown)

        Dim mnuRestroom As New ToolStripMenuItem(rm.GetString("LBL_Restroom"))
        AddHandler mnuRestroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuRestroom)
        AddSpaceType2013MenuItem(LightingSpaceType2013.RestroomPublic, mnuRestroom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.RestroomAnyType, mnuRestroom.DropDown)
        ' The three stairway entries are direct Common entries. There is no stairway sub-menu.
        AddSpaceType2013MenuItem(LightingSpaceType2013.StairwayNonBuildingOrLighting, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StairwayBuildingInterior, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StairwayActive, mnuCommon.DropDown)

        Dim mnuStorageRoom As New ToolStripMenuItem(rm.GetString("LBL_StorageRoom"))
        AddHandler mnuStorageRoom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuStorageRoom)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StorageLess2mHigh, mnuStorageRoom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StorageEqOrGreater2mHigh, mnuStorageRoom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StorageMedClinical, mnuStorageRoom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.TransportHoistElevator, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.VehicularMaintenanceArea, mnuCommon.DropDown)

        ' Specific is added after Common has been filled, so it is the last top-level item and
        ' sits below Common.
        Dim mnuSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific"))
        AddHandler mnuSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuSpecific)

        Dim mnuAssLvgFac As New ToolStripMenuItem(rm.GetString("LBL_AssistedLivingFacility"))
        AddHandler mnuAssLvgFac.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuAssLvgFac)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AssisLivingFacDwellingCommonSpace, mnuAssLvgFac.DropDown)
        ' This entry is listed inside the Assisted Living Facility sub-menu, not as a direct
        ' Specific entry.
        AddSpaceType2013MenuItem(LightingSpaceType2013.DormitoryLivingQuarters, mnuAssLvgFac.DropDown)
        ' These three are direct Specific entries. They follow the Assisted Living sub-menu in
        ' Specific's list.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Chapel, mnuSpecific.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CheckoutDesk, mnuSpecific.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CleaningLaundry, mnuSpecific.DropDown)

        Dim mnuGymFit As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumFitnessCenter"))
        AddHandler mnuGymFit.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuGymFit)
        AddSpaceType2013MenuItem(LightingSpaceType2013.GymnasiumSportActivAreaClassLev1To3, mnuGymFit.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.GymnasiumSportActivAreaPlayingFloor, mnuGymFit.DropDown)

        Dim mnuHealthCare As New ToolStripMenuItem(rm.GetString("LBL_Healthcare"))
        AddHandler mnuHealthCare.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuHealthCare)
        AddSpaceType2013MenuItem(LightingSpaceType2013.MedicalClinicPhysicianExamRoom, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.MedicalClinicPhysicianWaitingRoom, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalEmergencyDept, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalNurseryInfant, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalPharmacy, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalRadiologyPatientExam, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalRadiologyPhototherapy, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalRadiologyImagingRoom, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.HospitalPatientRoom, mnuHealthCare.DropDown)

        Dim mnuLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library"))
        AddHandler mnuLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuLibrary)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LibraryCardFileProcess, mnuLibrary.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LibraryReading, mnuLibrary.DropDown)

        Dim mnuManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing"))
        AddHandler mnuManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuManufacturing)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ManufacturingDetailNotEasy, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ManufacturingExtremeVisual, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ManufacturingFineNotEasyVisual, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ManufacturingMedium, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ManufacturingNoticeable, mnuManufacturing.DropDown)

        Dim mnuMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum"))
        AddHandler mnuMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuMuseum)
        AddSpaceType2013MenuItem(LightingSpaceType2013.MuseumGeneralExhibition, mnuMuseum.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.MuseumRestoration, mnuMuseum.DropDown)
        ' This entry is added directly to Specific, ahead of the Religious Buildings sub-menu, so
        ' it is not one of that sub-menu's items.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReligiousBuildingFellowshipHall, mnuSpecific.DropDown)

        Dim mnuReliBuild As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings"))
        AddHandler mnuReliBuild.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuReliBuild)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReligiousBuildingWorship, mnuReliBuild.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReligiousBuildingWorshipPulpitChoir, mnuReliBuild.DropDown)

        Dim mnuRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail"))
        AddHandler mnuRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuRetail)
        AddSpaceType2013MenuItem(LightingSpaceType2013.RetailRetailTypeSkatingRink, mnuRetail.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.RetailMerchandiseSalesArea, mnuRetail.DropDown)

        Dim mnuSportsArena As New ToolStripMenuItem(rm.GetString("LBL_SportsArena"))
        AddHandler mnuSportsArena.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuSportsArena)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsAreaExhVentEngRooms1to4HighLev5to10Lx, mnuSportsArena.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsAreaExhVentEngRoomsLevels5To10Lx2, mnuSportsArena.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsAreaExhVentEngRoomsLevEq20Lx, mnuSportsArena.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsAreaExhVentEngRoomsLevGT20Lx, mnuSportsArena.DropDown)

        Dim mnuTransportation As New ToolStripMenuItem(rm.GetString("LBL_Transportation"))
        AddHandler mnuTransportation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuTransportation)
        AddSpaceType2013MenuItem(LightingSpaceType2013.TransportationAirportArrivalGeneral, mnuTransportation.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.TransportationAirportConcourse, mnuTransportation.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.TransportationAirportBaggageClaim, mnuTransportation.DropDown)

        ' Warehouse is the last sub-menu, so its two entries close the Specific group.
        Dim mnuWarehouse As New ToolStripMenuItem(rm.GetString("LBL_Warehouse"))
        AddHandler mnuWarehouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuWarehouse)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Warehouse5mHigh, mnuWarehouse.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.WarehouseGriCover5mOr7mHigh, mnuWarehouse.DropDown)

    End Sub

End Class
