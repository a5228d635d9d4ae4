''' <summary>
''' Names the space categories a lighting space can be given under this table's scheme, using the
''' same area-kind plus qualifier pattern, with _AllOther as each group's catch-all. Members carry
''' implicit values from 0 in declaration order, so Unassigned is 0 and is what an unset variable
''' holds. Because members are added and dropped relative to LightingSpaceType2013, the same name
''' can have a different number in each enum: AudienceSeatingArea_Auditorium is 5 there but 2 here,
''' so an integer from one enum does not map to the same name in the other.
''' </summary>
Public Enum LightingSpaceType2016AppendixGTable3_7
    Unassigned
    Various
    AudienceSeatingArea_Auditorium
    AudienceSeatingArea_ConventionCenter
    AudienceSeatingArea_ExerciseCenter
    AudienceSeatingArea_Gymnasium
    AudienceSeatingArea_MotionPictureTheater
    AudienceSeatingArea_Penitentiary
    AudienceSeatingArea_PerformingArtsTheater
    AudienceSeatingArea_ReligousFacility
    AudienceSeatingArea_SportsArena
    AudienceSeatingArea_TransportationFacility
    AudienceSeatingArea_AllOther
    ''' <summary>
    ''' Atriums split once at 40 ft, into the first 40 ft and anything above it, where the 2013 enum
    ''' uses three bands.
    ''' </summary>
    Atrium_First40ft
    Atrium_Above40ft
    BankingActivityArea
    ClassroomLectureTraining_Penitentiary
    ClassroomLectureTraining_Preschool12thGradeLabShop
    ClassroomLectureTraining_AllOther
    ConferenceMeetingMultipurpose
    ConfinementCells
    CopyPrintRoom
    CorridorTransition_VisuallyImpaired
    CorridorTransition_Hospital
    CorridorTransition_Manufacturing
    CorridorTransition_AllOther
    Courtroom
    ComputerRoom
    DiningArea_Penitentiary
    DiningArea_VisuallyImpaired
    DiningArea_BarLoungeLeisureDining
    DiningArea_CafeteriaFastFood
    DiningArea_FamilyDining
    DiningArea_AllOther
    ElectricalMechanical
    EmergencyVehicleGarage
    FoodPreparationArea
    GuestRoom
    JudgesChambers
    Laboratory_Classrooms
    Laboratory_AllOther
    LaundryWashingArea
    LoadingDockInterior
    Lobby_VisuallyImpaired
    Lobby_Elevator
    Lobby_Hotel
    Lobby_MotionPictureTheater
    Lobby_PerformingArtsTheater
    Lobby_AllOther
    LockerRoom
    LoungeBreakroom_Healthcare
    LoungeBreakroom_AllOther
    ''' <summary>
    ''' Enclosed offices have no floor-area split here, and open-plan offices gain a separate member
    ''' for workstation occupancy sensors.
    ''' </summary>
    Office_Enclosed
    Office_OpenPlan
    Office_OpenPlan_WorkstationOccupancySensor
    ParkingAreaInterior
    PharmacyArea
    Restrooms_VisuallyImpaired
    Restrooms_AllOther
    SalesArea
    SeatingAreaGeneral
    Stairwell
    ''' <summary>
    ''' Hospital storage rooms get their own member; otherwise a room of exactly 50 ft2 goes to
    ''' GreaterThanEqual50ft2, not LessThan50ft2, and there is no upper band.
    ''' </summary>
    StorageRoom_Hospital
    StorageRoom_GreaterThanEqual50ft2
    StorageRoom_LessThan50ft2
    VehicularMaintenanceArea
    Workshop
    AssistedLivingFacility_Chapel
    AssistedLivingFacility_Recreation
    ConventionCenter_ExhibitSpace
    Dormitory_LivingQuarters
    FireStation_SleepingQuarters
    GymnasiumFitnessCenter_ExerciseArea
    GymnasiumFitnessCenter_PlayingArea
    Healthcare_Emergency
    Healthcare_ExamTreatment
    Healthcare_MedicalSupplyRoom
    Healthcare_Nursery
    Healthcare_NursesStation
    Healthcare_OperatingRoom
    Healthcare_PatientRoom
    Healthcare_PhysicalTherapy
    Healthcare_Recovery
    Library_ReadingArea
    Library_Stacks
    Manufacturing_DetailedManufacturing
    Manufacturing_EquipmentRoom
    Manufacturing_ExtraHighBay
    Manufacturing_HighBay
    Manufacturing_LowBay
    Museum_GeneralExhibition
    Museum_Restoration
    PostOffice_SortingArea
    ReligiousBuildings_FellowshipHall
    ReligiousBuildings_WorshipPulpitChoir
    Retail_DressingFittingRoom
    Retail_MallConcourse
    SportsArena_CourtSportsArenaClass1
    SportsArena_CourtSportsArenaClass2
    SportsArena_CourtSportsArenaClass3
    SportsArena_CourtSportsArenaClass4
    Transportation_BaggageArea
    Transportation_AirportConcourse
    Transportation_TerminalTicketCounter
    WarehouseStorage_MediumBulkyPalletized
    WarehouseStorage_SmallerHandCarried
End Enum
