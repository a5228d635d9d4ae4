' Fills the lighting wizard's space-type context menu with the 2016 space types, shows or hides
' form controls and zone-tree columns to suit the chosen lighting method and regulation year, and
' marks zones picked in the tree as lighted or unlighted. The method and year are stored in
' frmMain.myProject.WzdLighting. The radio-button handlers write the method there first and then
' call ShowRightStuff, which reads it back. Each space-type menu entry shows a caption and keeps
' its enum value in Tag, and every sub-menu routes its clicks to the same mnuSpaceType_ItemClicked
' handler. Zone edits change both the LightingZone data and the node's display text, and the tree
' is refreshed once at the end.
Imports NPOData
Imports NPOData.LightingEnums
Imports EDSL.Controls.Tree

Partial Public Class frmLightingWzd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Populate the mnuSpaceType menu with the 2016 space types
    ''' </summary>
    Public Sub PopulateSpaceType2016Menu()
        ' Clearing first means the menu is rebuilt from scratch, so calling this method again does
        ' not append a second copy of every entry.
        mnuSpaceType.Items.Clear()

        'Build the 'Common' sub-menu
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Unassigned)
        ' The Unassigned entry above goes straight onto the top-level menu because no drop-down is
        ' passed to it. The Common branch comes next and Specific after it, and within each
        ' drop-down the items appear in the order of these calls. A ToolStripMenuItem's
        ' DropDownItemClicked fires only for items in its own drop-down, so each branch and each
        ' nested sub-menu gets its own AddHandler to route clicks to mnuSpaceType_ItemClicked.
        Dim tsiCommon As New ToolStripMenuItem(rm.GetString("LBL_Common")) : AddHandler tsiCommon.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : mnuSpaceType.Items.Add(tsiCommon)
        ' Each nested sub-menu is built in three steps on one line. The item is created with its
        ' label text from rm.GetString, its drop-down click is hooked to the shared handler, and
        ' it is added to its parent's DropDownItems, which here is tsiCommon.
        Dim tsiAudienceSeating As New ToolStripMenuItem(rm.GetString("LBL_AudienceSeatingArea")) : AddHandler tsiAudienceSeating.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiAudienceSeating)
        ' Passing tsiAudienceSeating.DropDown puts this entry in that sub-menu instead of on the
        ' top level. The target is chosen call by call, so an entry's place in the tree depends
        ' only on the drop-down argument and not on its enum name.
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_Penitentiary, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_PerformingArtsTheater, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_AllOther, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_MotionPictureTheater, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_Auditorium, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_ConventionCenter, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_Gymnasium, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.BankingActivityArea, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Courtroom, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ComputerRoom, tsiAudienceSeating.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ConferenceMeetingMultipurpose, tsiAudienceSeating.DropDown)
        ' The atrium sub-menu is built the same way and holds two entries; the next call goes back
        ' to tsiCommon.DropDown, so it lands in Common after this sub-menu.
        Dim tsiAtrium As New ToolStripMenuItem(rm.GetString("LBL_Atrium")) : AddHandler tsiAtrium.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiAtrium)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Atrium_First40ft, tsiAtrium.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Atrium_Above40ft, tsiAtrium.DropDown)
        ' Entries given tsiCommon.DropDown sit directly in Common as leaf items between the
        ' sub-menus. They need no handler of their own because tsiCommon already routes clicks
        ' from its drop-down.
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_ExerciseCenter, tsiCommon.DropDown)
        Dim tsiClassroom As New ToolStripMenuItem(rm.GetString("LBL_ClassroomLectureTraining")) : AddHandler tsiClassroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiClassroom)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ClassroomLectureTraining_AllOther, tsiClassroom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ClassroomLectureTraining_Preschool12thGradeLabShop, tsiClassroom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ClassroomLectureTraining_Penitentiary, tsiClassroom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.CopyPrintRoom, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Lobby_Elevator, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.JudgesChambers, tsiCommon.DropDown)
        Dim tsiCorridor As New ToolStripMenuItem(rm.GetString("LBL_Corridor")) : AddHandler tsiCorridor.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiCorridor)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.CorridorTransition_VisuallyImpaired, tsiCorridor.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.CorridorTransition_AllOther, tsiCorridor.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.CorridorTransition_Manufacturing, tsiCorridor.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.CorridorTransition_Hospital, tsiCorridor.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ElectricalMechanical, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ConfinementCells, tsiCommon.DropDown)
        Dim tsiDiningArea As New ToolStripMenuItem(rm.GetString("LBL_DiningArea")) : AddHandler tsiDiningArea.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiDiningArea)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.FoodPreparationArea, tsiDiningArea.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.DiningArea_VisuallyImpaired, tsiDiningArea.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.DiningArea_AllOther, tsiDiningArea.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.DiningArea_FamilyDining, tsiDiningArea.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.DiningArea_CafeteriaFastFood, tsiDiningArea.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.DiningArea_BarLoungeLeisureDining, tsiDiningArea.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Dormitory_LivingQuarters, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.FireStation_SleepingQuarters, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.GuestRoom, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.DiningArea_Penitentiary, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Laboratory_AllOther, tsiCommon.DropDown)
        Dim tsiLaboratory As New ToolStripMenuItem(rm.GetString("LBL_Laboratory")) : AddHandler tsiLaboratory.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiLaboratory)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Laboratory_Classrooms, tsiLaboratory.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Stairwell, tsiLaboratory.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.LoungeBreakroom_AllOther, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.LockerRoom, tsiCommon.DropDown)
        Dim tsiLobby As New ToolStripMenuItem(rm.GetString("LBL_Lobby")) : AddHandler tsiLobby.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiLobby)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_ReligousFacility, tsiLobby.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Lobby_VisuallyImpaired, tsiLobby.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Lobby_AllOther, tsiLobby.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_TransportationFacility, tsiLobby.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Lobby_Hotel, tsiLobby.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Lobby_PerformingArtsTheater, tsiLobby.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Retail_MallConcourse, tsiCommon.DropDown)
        Dim tsiLoungeBreakroom As New ToolStripMenuItem(rm.GetString("LBL_LoungeBreakroom")) : AddHandler tsiLoungeBreakroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiLoungeBreakroom)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.LoungeBreakroom_Healthcare, tsiLoungeBreakroom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_NursesStation, tsiLoungeBreakroom.DropDown)
        Dim tsiOffice As New ToolStripMenuItem(rm.GetString("LBL_Office")) : AddHandler tsiOffice.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiOffice)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Office_Enclosed, tsiOffice.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Office_OpenPlan, tsiOffice.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.EmergencyVehicleGarage, tsiOffice.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ParkingAreaInterior, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.LoadingDockInterior, tsiCommon.DropDown)
        Dim tsiRestroom As New ToolStripMenuItem(rm.GetString("LBL_Restroom")) : AddHandler tsiRestroom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiRestroom)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Restrooms_AllOther, tsiRestroom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Restrooms_VisuallyImpaired, tsiRestroom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Library_ReadingArea, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Office_OpenPlan_WorkstationOccupancySensor, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.SalesArea, tsiCommon.DropDown)
        Dim tsiStorageRoom As New ToolStripMenuItem(rm.GetString("LBL_StorageRoom")) : AddHandler tsiStorageRoom.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiCommon.DropDownItems.Add(tsiStorageRoom)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.StorageRoom_LessThan50ft2, tsiStorageRoom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.StorageRoom_GreaterThanEqual50ft2, tsiStorageRoom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.StorageRoom_Hospital, tsiStorageRoom.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.VehicularMaintenanceArea, tsiCommon.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Workshop, tsiCommon.DropDown)

        ' Specific is a second top-level branch built the same way as Common. It is added to
        ' mnuSpaceType.Items after the whole Common tree, so it appears below Common and below the
        ' Unassigned entry.
        Dim tsiSpecific As New ToolStripMenuItem(rm.GetString("LBL_Specific")) : AddHandler tsiSpecific.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : mnuSpaceType.Items.Add(tsiSpecific)
        ' A sub-menu hung on tsiSpecific instead of tsiCommon; its entries go in through
        ' tsiAssistedLiving.DropDown in the next two calls.
        Dim tsiAssistedLiving As New ToolStripMenuItem(rm.GetString("LBL_AssistedLivingFacility")) : AddHandler tsiAssistedLiving.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiAssistedLiving)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.PostOffice_SortingArea, tsiAssistedLiving.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AssistedLivingFacility_Recreation, tsiAssistedLiving.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_SportsArena, tsiSpecific.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.AssistedLivingFacility_Chapel, tsiSpecific.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ConventionCenter_ExhibitSpace, tsiSpecific.DropDown)
        Dim tsiGym As New ToolStripMenuItem(rm.GetString("LBL_GymnasiumFitnessCenter")) : AddHandler tsiGym.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiGym)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.GymnasiumFitnessCenter_PlayingArea, tsiGym.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.GymnasiumFitnessCenter_ExerciseArea, tsiGym.DropDown)
        Dim tsiHealth As New ToolStripMenuItem(rm.GetString("LBL_Healthcare")) : AddHandler tsiHealth.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiHealth)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_OperatingRoom, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_MedicalSupplyRoom, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_PhysicalTherapy, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_Emergency, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_ExamTreatment, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_Recovery, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_PatientRoom, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.PharmacyArea, tsiHealth.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.LaundryWashingArea, tsiHealth.DropDown)
        Dim tsiLibrary As New ToolStripMenuItem(rm.GetString("LBL_Library")) : AddHandler tsiLibrary.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiLibrary)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Library_Stacks, tsiLibrary.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.SeatingAreaGeneral, tsiLibrary.DropDown)
        Dim tsiManufacturing As New ToolStripMenuItem(rm.GetString("LBL_Manufacturing")) : AddHandler tsiManufacturing.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiManufacturing)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Manufacturing_DetailedManufacturing, tsiManufacturing.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Manufacturing_LowBay, tsiManufacturing.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Manufacturing_HighBay, tsiManufacturing.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Manufacturing_EquipmentRoom, tsiManufacturing.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Manufacturing_ExtraHighBay, tsiManufacturing.DropDown)
        Dim tsiMuseum As New ToolStripMenuItem(rm.GetString("LBL_Museum")) : AddHandler tsiMuseum.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiMuseum)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Museum_Restoration, tsiMuseum.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Museum_GeneralExhibition, tsiMuseum.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Healthcare_Nursery, tsiSpecific.DropDown)
        Dim tsiReligious As New ToolStripMenuItem(rm.GetString("LBL_ReligiousBuildings")) : AddHandler tsiReligious.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiReligious)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ReligiousBuildings_FellowshipHall, tsiReligious.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.ReligiousBuildings_WorshipPulpitChoir, tsiReligious.DropDown)
        Dim tsiRetail As New ToolStripMenuItem(rm.GetString("LBL_Retail")) : AddHandler tsiRetail.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiRetail)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Retail_DressingFittingRoom, tsiRetail.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Lobby_MotionPictureTheater, tsiRetail.DropDown)
        Dim tsiSports As New ToolStripMenuItem(rm.GetString("LBL_SportsArena")) : AddHandler tsiSports.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiSports)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass4, tsiSports.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass3, tsiSports.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass2, tsiSports.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass1, tsiSports.DropDown)
        Dim tsiTrans As New ToolStripMenuItem(rm.GetString("LBL_Transportation")) : AddHandler tsiTrans.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiTrans)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Transportation_AirportConcourse, tsiTrans.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Transportation_BaggageArea, tsiTrans.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.Transportation_TerminalTicketCounter, tsiTrans.DropDown)
        Dim tsiWare As New ToolStripMenuItem(rm.GetString("LBL_Warehouse")) : AddHandler tsiWare.DropDownItemClicked, AddressOf mnuSpaceType_ItemClicked : tsiSpecific.DropDownItems.Add(tsiWare)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.WarehouseStorage_MediumBulkyPalletized, tsiWare.DropDown)
        AddSpaceType2016MenuItem(LightingSpaceType2016AppendixGTable3_7.WarehouseStorage_SmallerHandCarried, tsiWare.DropDown)
    End Sub

    ''' <summary>
    ''' Add the Space Type to the appropriate menu
    ''' </summary>
    ''' <param name="_type">LightingSpaceType2010 to add</param>
    ''' <param name="_menu">Optional menu if item needs to go into a sub-menu; if left empty, it adds to the base menu</param>
    Private Sub AddSpaceType2010MenuItem(ByVal _type As LightingSpaceType2010, Optional _menu As ToolStripDropDown = Nothing)
        ' When a drop-down is given, the new item goes into that sub-menu. With the default of
        ' Nothing it goes onto the top level of mnuSpaceType.
        If _menu IsNot Nothing Then
            ' Items.Add with a string returns the ToolStripItem it created, so Tag can be set on
            ' the same line. The caption comes from LightingSpaceType2010ToString, and Tag keeps
            ' the enum value apart from the displayed text.
            _menu.Items.Add(LightingSpaceType2010ToString(_type)).Tag = _type
        Else
            ' This is the same add as above, aimed at the top-level collection of mnuSpaceType.
            mnuSpaceType.Items.Add(LightingSpaceType2010ToString(_type)).Tag = _type
        End If
    End Sub

    ''' <summary>
    ''' Add the Space Type to the appropriate menu
    ''' </summary>
    ''' <param name="_type">LightingSpaceType2013 to add</param>
    ''' <param name="_menu">Optional menu if item needs to go into a sub-menu; if left empty, it adds to the base menu</param>
    Private Sub AddSpaceType2013MenuItem(ByVal _type As LightingSpaceType2013, Optional _menu As ToolStripDropDown = Nothing)
        ' This has the same shape as the 2010 variant, but the caption comes from
        ' LightingSpaceType2013ToString and Tag holds a LightingSpaceType2013 value. Code that
        ' reads Tag must therefore know which year's enum the menu was built with.
        If _menu IsNot Nothing Then
            _menu.Items.Add(LightingSpaceType2013ToString(_type)).Tag = _type
        Else
            mnuSpaceType.Items.Add(LightingSpaceType2013ToString(_type)).Tag = _type
        End If
    End Sub

    ''' <summary>
    ''' Add the Space Type to the appropriate menu
    ''' </summary>
    ''' <param name="_type">LightingSpaceType2016AppendixGTable3_7 to add</param>
    ''' <param name="_menu">Optional menu if item needs to go into a sub-menu; if left empty, it adds to the base menu</param>
    Private Sub AddSpaceType2016MenuItem(ByVal _type As LightingSpaceType2016AppendixGTable3_7, Optional _menu As ToolStripDropDown = Nothing)
        ' PopulateSpaceType2016Menu calls this for every entry and relies on the Nothing default
        ' only for the Unassigned item.
        If _menu IsNot Nothing Then
            ' The caption is Item1 of the tuple returned by
            ' LightingSpaceType2016AppendixGTable3_7LPD, called with 0.0F as its second argument.
            ' The other tuple members are not used here, and the enum value itself is kept in Tag.
            _menu.Items.Add(LightingSpaceType2016AppendixGTable3_7LPD(_type, 0.0F).Item1).Tag = _type
        Else
            ' This is the top-level case; the caption and Tag are built the same way as in the
            ' sub-menu case.
            mnuSpaceType.Items.Add(LightingSpaceType2016AppendixGTable3_7LPD(_type, 0.0F).Item1).Tag = _type
        End If
    End Sub

    ''' <summary>
    ''' Shows/hides controls based on Lighting Approach
    ''' </summary>
    Public Sub ShowRightStuff()
        ' The method is read back from the shared project object, so the caller must store the new
        ' method there before calling. Both radio-button handlers below do so. A method value
        ' other than the two cases leaves every control as it was.
        Select Case frmMain.myProject.WzdLighting.Method
            ' For Building Area the building-type combo and tcLighted are shown, and tcType plus
            ' all six year-dependent columns are hidden, whatever the regulation year.
            Case LightingMethod.BuildingAreaMethod
                cmbBuildingType.Visible = True
                tcLighted.IsVisible = True
                tcType.IsVisible = False
                tcAtriumHeight.IsVisible = False
                tcRCH.IsVisible = False
                tcRCRCalc.IsVisible = False
                tcRCRLimit.IsVisible = False
                tcRCRExceeded.IsVisible = False
                tcOSFlag.IsVisible = False
            ' For Space-by-Space the building-type combo and tcLighted are hidden and tcType is
            ' shown. Which of the remaining six columns appear then depends on RegYear.
            Case LightingMethod.SpaceBySpaceMethod
                cmbBuildingType.Visible = False
                tcLighted.IsVisible = False
                tcType.IsVisible = True
                ' A RegYear outside the three cases below leaves the six year-dependent columns in
                ' whatever state they were last set.
                Select Case frmMain.myProject.WzdLighting.RegYear
                    ' For reg2007 none of the six year-dependent columns is shown, so among these
                    ' controls tcType is the only visible one.
                    Case regYear.reg2007
                        tcAtriumHeight.IsVisible = False
                        tcRCH.IsVisible = False
                        tcRCRCalc.IsVisible = False
                        tcRCRLimit.IsVisible = False
                        tcRCRExceeded.IsVisible = False
                        tcOSFlag.IsVisible = False
                    ' reg2010 and reg2013 share one layout: tcAtriumHeight and the five tcRCH and
                    ' tcRCR columns are shown, and tcOSFlag is hidden.
                    Case regYear.reg2010, regYear.reg2013
                        tcAtriumHeight.IsVisible = True
                        tcRCH.IsVisible = True
                        tcRCRCalc.IsVisible = True
                        tcRCRLimit.IsVisible = True
                        tcRCRExceeded.IsVisible = True
                        tcOSFlag.IsVisible = False
                    ' reg2016 keeps tcAtriumHeight, hides the five tcRCH and tcRCR columns and
                    ' shows tcOSFlag instead. Each case sets all six columns explicitly, so adding
                    ' a column means adding a line to every case.
                    Case regYear.reg2016
                        tcAtriumHeight.IsVisible = True
                        tcRCH.IsVisible = False
                        tcRCRCalc.IsVisible = False
                        tcRCRLimit.IsVisible = False
                        tcRCRExceeded.IsVisible = False
                        tcOSFlag.IsVisible = True
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' Indicates that the Building Area lighting method should be used
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Additional information for this event</param>
    Private Sub rbnBuildingArea_CheckedChanged(sender As Object, e As EventArgs) Handles rbnBuildingArea.CheckedChanged
        ' CheckedChanged fires both for the button being cleared and for the one being set. The
        ' guard makes only the newly checked button write the method, so switching from
        ' Space-by-Space to Building Area stores and redraws once.
        If rbnBuildingArea.Checked Then
            frmMain.myProject.WzdLighting.Method = LightingMethod.BuildingAreaMethod
            ShowRightStuff()
        End If
    End Sub

    ''' <summary>
    ''' Indicates that the Space-by-Space lighting method should be used
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Additional information for this event</param>
    Private Sub rbnSpaceBySpace_CheckedChanged(sender As Object, e As EventArgs) Handles rbnSpaceBySpace.CheckedChanged
        ' This uses the same guard as rbnBuildingArea. The store has to come before ShowRightStuff
        ' because that method reads the method back from the project.
        If rbnSpaceBySpace.Checked Then
            frmMain.myProject.WzdLighting.Method = LightingMethod.SpaceBySpaceMethod
            ShowRightStuff()
        End If
    End Sub

    ''' <summary>
    ''' Indicates the building type has been changed
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Additional information for this event</param>
    Private Sub cmbBuildingType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbBuildingType.SelectedIndexChanged
        ' This assumes every combo entry is a ComboItem. When the selection is cleared,
        ' SelectedItem is Nothing and reading item.EnumValue raises a NullReferenceException.
        Dim item As ComboItem = cmbBuildingType.SelectedItem
        ' The new type is written straight into the project's building object, and nothing on the
        ' form is redrawn here.
        frmMain.myProject.WzdLighting.Building.BuildingType = item.EnumValue
    End Sub

    ''' <summary>
    ''' Sets selected zones as Lighted
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Additional information for this event</param>
    Private Sub miSetLighted_Click(sender As Object, e As EventArgs) Handles miSetLighted.Click
        ' Each selected tree node carries a ZoneNode in its Tag, and each ZoneNode carries its
        ' LightingZone in its own Tag. The handler updates both layers so the stored flag and the
        ' displayed text agree.
        Dim zone As ZoneNode
        ' Selecting both a group and one of its zones updates that zone twice. The same values are
        ' assigned both times, so the result is unchanged.
        For Each tn As TreeNodeAdv In tvaZones.SelectedNodes
            zone = tn.Tag
            ' A group's own Tag is never cast to a LightingZone here; only its children are
            ' treated as zones.
            If zone.IsGroup Then
                'If it is a group node, treat as group node and all subnodes
                'First set all subnodes
                For Each node As ZoneNode In zone.Nodes
                    ' Only the direct children in zone.Nodes are touched. Each child's Tag is cast
                    ' with DirectCast, so a child that does not hold a LightingZone throws
                    ' InvalidCastException.
                    DirectCast(node.Tag, LightingZone).LightedArea = True
                    ' The label is the text from rm.GetString for LBL_Yes, not a boolean. For a
                    ' group of three zones the loop sets three LightedArea flags and three child
                    ' labels, and the line after it sets a fourth label on the group.
                    node.Lighted = rm.GetString("LBL_Yes")
                Next
                'Then set the group node
                zone.Lighted = rm.GetString("LBL_Yes")
            Else
                'If it's not a group node, just update that node and any others related to it (i.e., duplicates of it)
                Dim lz As LightingZone = zone.Tag
                ' The boolean goes on the data object and the Yes text goes on the node.
                lz.LightedArea = True
                zone.Lighted = rm.GetString("LBL_Yes")
                ' UpdateRelatedNodes is called only after the flag and label are already set, so
                ' it receives the zone with its new value.
                UpdateRelatedNodes(lz)
            End If
        Next
        ' A single Refresh after the loop repaints every changed label at once instead of once per
        ' node.
        tvaZones.Refresh()
    End Sub

    ''' <summary>
    ''' Sets selected zones as Unlighted
    ''' </summary>
    ''' <param name="sender">The object that raised the event</param>
    ''' <param name="e">Additional information for this event</param>
    Private Sub miSetUnlighted_Click(sender As Object, e As EventArgs) Handles miSetUnlighted.Click
        ' This mirrors miSetLighted_Click but uses False and the LBL_No text. The two handlers
        ' have to change together so the flag and label rules stay identical.
        Dim zone As ZoneNode
        For Each tn As TreeNodeAdv In tvaZones.SelectedNodes
            zone = tn.Tag
            ' Group nodes are again handled by walking their direct children, and the group itself
            ' gets only a label.
            If zone.IsGroup Then
                'If it is a group node, treat as group node and all subnodes
                'First set all subnodes
                For Each node As ZoneNode In zone.Nodes
                    ' As in the lighted case, each child must hold a LightingZone in Tag for the
                    ' DirectCast to succeed.
                    DirectCast(node.Tag, LightingZone).LightedArea = False
                    node.Lighted = rm.GetString("LBL_No")
                Next
                'Then set the group node
                zone.Lighted = rm.GetString("LBL_No")
            Else
                'If it's not a group node, just update that node and any others related to it (i.e., duplicates of it)
                Dim lz As LightingZone = zone.Tag
                ' The flag is set first, then the label, then UpdateRelatedNodes is called, so the
                ' related update sees the cleared flag.
                lz.LightedArea = False
                zone.Lighted = rm.GetString("LBL_No")
                UpdateRelatedNodes(lz)
            End If
        Next
        ' One repaint covers every node changed in the loop, whether group or single zone.
        tvaZones.Refresh()
    End Sub

End Class
