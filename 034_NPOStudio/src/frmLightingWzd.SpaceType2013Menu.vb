' Builds the lighting wizard's space-type menu as a tree of localized group headings holding
' LightingSpaceType2013 entries. PopulateSpaceType2013Menu empties mnuSpaceType and adds the
' Unassigned entry first. It then fills a Common group and a Specific group, creating their
' submenus here and handing each leaf to AddSpaceType2013MenuItem with the drop-down it belongs
' in. Every heading created here routes its DropDownItemClicked event to mnuSpaceType_ItemClicked,
' so a choice at any depth ends in that one handler. The order of the calls fixes the on-screen
' order of the entries.
Imports System.Resources
Imports NPOData

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every heading label is read through rm, so rm must be ready before this runs. A heading must
    ''' be created before its leaves are added, because each leaf is placed into that heading's
    ''' DropDown. The method can be called again: the tree is rebuilt from nothing each time.
    ''' </summary>
    Public Sub PopulateSpaceType2013Menu()

        ' Clearing first means a repeated call rebuilds the menu instead of appending a second
        ' Unassigned entry and a second pair of groups after the first.
        mnuSpaceType.Items.Clear()

        ' This is the only call that names no drop-down. It runs right after Clear and before
        ' either group heading exists, so whatever it adds to the menu comes before Common and
        ' Specific.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Unassigned, Nothing)

        ' Heading labels come from rm by key. Renaming a key here means renaming it in the
        ' resources too, and the key text itself is never what the user sees.
        Dim mnuCommon As New ToolStripMenuItem(rm.GetString("LBL_Common"))
        ' DropDownItemClicked is raised by the item whose own drop-down holds the clicked entry,
        ' not by that item's ancestors. That is why every heading at every level gets the same
        ' handler. A new submenu added without this AddHandler would give its entries no route
        ' from this method to mnuSpaceType_ItemClicked.
        AddHandler mnuCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuCommon)

        Dim mnuAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium"))
        AddHandler mnuAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        ' DropDownItems and DropDown.Items are one collection. Headings added here and leaves
        ' added later through mnuCommon.DropDown therefore share one list and appear in call
        ' order.
        mnuCommon.DropDownItems.Add(mnuAtrium)
        ' Each leaf lands in the drop-down passed as the second argument, so these three Atrium
        ' entries sit inside the Atrium heading, in this order.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Atrium_Second20ft, mnuAtrium.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Atrium_First20ft, mnuAtrium.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Atrium_Above40ft, mnuAtrium.DropDown)

        Dim mnuAudSeaArea As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea"))
        AddHandler mnuAudSeaArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuAudSeaArea)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_Auditorium, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_SportsArena, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_Gymnasium, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_PerformingArtsTheater, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_MotionPictureTheater, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_ReligousFacility, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_Penitentiary, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_ConventionCenter, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Courtroom, mnuAudSeaArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.AudienceSeatingArea_AllOther, mnuCommon.DropDown)

        Dim mnuClsrmLecTrn As New ToolStripMenuItem(rm.GetString("LBL_ClassroomLectureTraining"))
        AddHandler mnuClsrmLecTrn.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuClsrmLecTrn)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ClassroomLectureTraining_AllOther, mnuClsrmLecTrn.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ClassroomLectureTraining_Penitentiary, mnuClsrmLecTrn.DropDown)
        ' The next three entries also go straight into Common after the Classroom heading. Common
        ' now reads Atrium, Audience Seating, AllOther, Classroom, then Conference, Computer and
        ' Copy/Print.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ConferenceMeetingMultipurpose, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ComputerRoom, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CopyPrintRoom, mnuCommon.DropDown)

        Dim mnuCorridor As New ToolStripMenuItem(rm.GetString("LBL_Corridor"))
        AddHandler mnuCorridor.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuCorridor)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorTransition_VisuallyImpaired, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorTransition_AllOther, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorTransition_Manufacturing, mnuCorridor.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.CorridorTransition_Hospital, mnuCorridor.DropDown)
        ' These two follow the Corridor heading as loose entries in Common, ahead of the Dining
        ' Area heading created next.
        AddSpaceType2013MenuItem(LightingSpaceType2013.FireStation_SleepingQuarters, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.GuestRoom, mnuCommon.DropDown)

        Dim mnuDiningArea As New ToolStripMenuItem(rm.GetString("LBL_DiningArea"))
        AddHandler mnuDiningArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuDiningArea)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningArea_BarLoungeLeisureDining, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningArea_AllOther, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningArea_FamilyDining, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningArea_CafeteriaFastFood, mnuDiningArea.DropDown)
        ' Which heading an entry appears under is decided only by the second argument, not by the
        ' enum name. This entry and the next one are listed inside Dining Area. Moving an entry to
        ' another group means changing only that argument.
        AddSpaceType2013MenuItem(LightingSpaceType2013.FoodPreparationArea, mnuDiningArea.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.FacilityVisuallyImpaired_Recreation, mnuDiningArea.DropDown)
        ' The four entries from here to the Laboratory heading go directly into Common, after the
        ' Dining Area submenu.
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningArea_VisuallyImpaired, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.BankingActivityArea, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.PerformingArtsTheater_DressingRoom, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.DiningArea_Penitentiary, mnuCommon.DropDown)

        Dim mnuLaboratory As New ToolStripMenuItem(rm.GetString("LBL_Laboratory"))
        AddHandler mnuLaboratory.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLaboratory)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Laboratory_Classrooms, mnuLaboratory.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Laboratory_AllOther, mnuLaboratory.DropDown)
        ' As with the other loose entries, these two appear in Common between the Laboratory and
        ' Lobby headings.
        AddSpaceType2013MenuItem(LightingSpaceType2013.LoadingDockInterior, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SeatingAreaGeneral, mnuCommon.DropDown)

        Dim mnuLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby"))
        AddHandler mnuLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLobby)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Lobby_PerformingArtsTheater, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Lobby_Hotel, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Lobby_VisuallyImpaired, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Lobby_MotionPictureTheater, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Lobby_Elevator, mnuLobby.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Lobby_AllOther, mnuLobby.DropDown)
        ' LockerRoom sits directly in Common between the Lobby and Lounge/Breakroom headings.
        AddSpaceType2013MenuItem(LightingSpaceType2013.LockerRoom, mnuCommon.DropDown)

        Dim mnuLoungeBreakRoom As New ToolStripMenuItem(rm.GetString("LBL_LoungeBreakroom"))
        AddHandler mnuLoungeBreakRoom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuLoungeBreakRoom)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LoungeBreakroom_Healthcare, mnuLoungeBreakRoom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LoungeBreakroom_AllOther, mnuLoungeBreakRoom.DropDown)

        Dim mnuOffice As New ToolStripMenuItem(rm.GetString("LBL_Office"))
        AddHandler mnuOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuOffice)
        ' The order within a submenu is the order of these calls, not the order of the enum. The
        ' small enclosed office is listed above Open Plan, and the larger enclosed office comes
        ' last.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Office_EnclosedLessThanEqual250ft2, mnuOffice.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Office_OpenPlan, mnuOffice.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Office_EnclosedGreaterThan250ft2, mnuOffice.DropDown)
        ' These two entries join Common after the Office heading, before Restroom.
        AddSpaceType2013MenuItem(LightingSpaceType2013.EmergencyVehicleGarage, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ParkingAreaInterior, mnuCommon.DropDown)

        Dim mnuRestroom As New ToolStripMenuItem(rm.GetString("LBL_Restroom"))
        AddHandler mnuRestroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuRestroom)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Restrooms_VisuallyImpaired, mnuRestroom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Restrooms_AllOther, mnuRestroom.DropDown)
        ' Three loose entries follow the Restroom heading in Common, ahead of Storage Room.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ElectricalMechanical, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Stairwell, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ConfinementCells, mnuCommon.DropDown)

        Dim mnuStorageRoom As New ToolStripMenuItem(rm.GetString("LBL_StorageRoom"))
        AddHandler mnuStorageRoom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuCommon.DropDownItems.Add(mnuStorageRoom)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StorageRoom_LessThan50ft2, mnuStorageRoom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StorageRoom_GreaterThanEqual50ft2AndLessThanEqual1000ft2, mnuStorageRoom.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.StorageRoom_AllOther, mnuStorageRoom.DropDown)
        ' These two calls are the last entries of Common, placed after the Storage Room submenu.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Transportation_TerminalTicketCounter, mnuCommon.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.VehicularMaintenanceArea, mnuCommon.DropDown)

        ' This is the second top-level group. Like Common, it is added straight to
        ' mnuSpaceType.Items, so it follows Common in the strip. Everything below belongs to it.
        Dim mnuSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific"))
        AddHandler mnuSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpaceType.Items.Add(mnuSpecific)

        Dim mnuAssLvgFac As New ToolStripMenuItem(rm.GetString("LBL_AssistedLivingFacility"))
        AddHandler mnuAssLvgFac.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuAssLvgFac)
        AddSpaceType2013MenuItem(LightingSpaceType2013.FacilityVisuallyImpaired_RecreationRoom, mnuAssLvgFac.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Dormitory_LivingQuarters, mnuAssLvgFac.DropDown)
        ' Passed mnuSpecific.DropDown, this entry and the next two sit in Specific right after the
        ' Assisted Living heading, the same pattern as the loose entries in Common.
        AddSpaceType2013MenuItem(LightingSpaceType2013.FacilityVisuallyImpaired_Chapel, mnuSpecific.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Retail_MallConcourse, mnuSpecific.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.LaundryWashingArea, mnuSpecific.DropDown)

        Dim mnuGymFit As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumFitnessCenter"))
        AddHandler mnuGymFit.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuGymFit)
        AddSpaceType2013MenuItem(LightingSpaceType2013.GymnasiumFitnessCenter_ExerciseArea, mnuGymFit.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.GymnasiumFitnessCenter_PlayingArea, mnuGymFit.DropDown)

        Dim mnuHealthCare As New ToolStripMenuItem(rm.GetString("LBL_Healthcare"))
        AddHandler mnuHealthCare.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuHealthCare)
        ' Nine entries fill the Healthcare submenu in the order given here.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_ExamTreatment, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_Recovery, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_OperatingRoom, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_Nursery, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.PharmacyArea, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_NursesStation, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_PhysicalTherapy, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_ImagingRoom, mnuHealthCare.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Healthcare_PatientRoom, mnuHealthCare.DropDown)

        Dim mnuLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library"))
        AddHandler mnuLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuLibrary)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Library_Stacks, mnuLibrary.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Library_ReadingArea, mnuLibrary.DropDown)

        Dim mnuManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing"))
        AddHandler mnuManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuManufacturing)
        ' The five manufacturing entries keep this call order in their submenu, regardless of enum
        ' order.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Manufacturing_LowBay, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Manufacturing_DetailedManufacturing, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Manufacturing_HighBay, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Manufacturing_EquipmentRoom, mnuManufacturing.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Manufacturing_ExtraHighBay, mnuManufacturing.DropDown)

        Dim mnuMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum"))
        AddHandler mnuMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuMuseum)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Museum_GeneralExhibition, mnuMuseum.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Museum_Restoration, mnuMuseum.DropDown)
        ' This entry is added to Specific before the Religious Buildings heading is created. It
        ' therefore appears above that heading, not inside it.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReligiousBuildings_FellowshipHall, mnuSpecific.DropDown)

        Dim mnuReliBuild As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings"))
        AddHandler mnuReliBuild.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuReliBuild)
        ' Both calls target mnuReliBuild.DropDown, so these two entries are the contents of the
        ' Religious Buildings submenu.
        AddSpaceType2013MenuItem(LightingSpaceType2013.Workshop, mnuReliBuild.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.ReligiousBuildings_WorshipPulpitChoir, mnuReliBuild.DropDown)

        Dim mnuRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail"))
        AddHandler mnuRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuRetail)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Retail_DressingFittingRoom, mnuRetail.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SalesArea, mnuRetail.DropDown)

        Dim mnuSportsArena As New ToolStripMenuItem(rm.GetString("LBL_SportsArena"))
        AddHandler mnuSportsArena.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuSportsArena)
        ' The four class entries are listed one to four because they are added in that order.
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsArena_CourtSportsArenaClass1, mnuSportsArena.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsArena_CourtSportsArenaClass2, mnuSportsArena.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsArena_CourtSportsArenaClass3, mnuSportsArena.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.SportsArena_CourtSportsArenaClass4, mnuSportsArena.DropDown)

        Dim mnuTransportation As New ToolStripMenuItem(rm.GetString("LBL_Transportation"))
        AddHandler mnuTransportation.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuTransportation)
        ' All three calls pass mnuTransportation.DropDown, so they appear inside the
        ' Transportation heading.
        AddSpaceType2013MenuItem(LightingSpaceType2013.ConventionCenter_ExhibitSpace, mnuTransportation.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Transportation_AirportConcourse, mnuTransportation.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.Transportation_BaggageArea, mnuTransportation.DropDown)

        Dim mnuWarehouse As New ToolStripMenuItem(rm.GetString("LBL_Warehouse"))
        AddHandler mnuWarehouse.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked
        mnuSpecific.DropDownItems.Add(mnuWarehouse)
        ' These are the final calls. The Warehouse heading and its two entries close the Specific
        ' group, and nothing is added to the menu after them.
        AddSpaceType2013MenuItem(LightingSpaceType2013.WarehouseStorage_SmallerHandCarried, mnuWarehouse.DropDown)
        AddSpaceType2013MenuItem(LightingSpaceType2013.WarehouseStorage_MediumBulkyPalletized, mnuWarehouse.DropDown)

    End Sub

End Class
