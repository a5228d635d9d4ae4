''' <summary>
''' Names the space categories a lighting space can be given, each an area kind optionally followed
''' by an underscore and a qualifier such as a building type, a height band or a floor-area band,
''' with _AllOther as the catch-all for its group. Values are implicit, counting up from 0 in
''' declaration order, so Unassigned is 0 and is also what any unset variable of this type holds;
''' inserting or reordering members changes the number of every later one.
''' </summary>
Public Enum LightingSpaceType2013
    Unassigned
    Various
    ''' <summary>
    ''' The three atrium members split by height in 20 ft steps: the first 20 ft, the next 20 ft,
    ''' then anything above 40 ft.
    ''' </summary>
    Atrium_First20ft
    Atrium_Second20ft
    Atrium_Above40ft
    AudienceSeatingArea_Auditorium
    AudienceSeatingArea_ConventionCenter
    AudienceSeatingArea_Gymnasium
    AudienceSeatingArea_MotionPictureTheater
    AudienceSeatingArea_Penitentiary
    AudienceSeatingArea_PerformingArtsTheater
    AudienceSeatingArea_ReligousFacility
    AudienceSeatingArea_SportsArena
    AudienceSeatingArea_AllOther
    BankingActivityArea
    ClassroomLectureTraining_Penitentiary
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
    ''' Enclosed offices split at 250 ft2 inclusive, so an office of exactly 250 ft2 belongs here
    ''' and one of 251 ft2 belongs to the next member.
    ''' </summary>
    Office_EnclosedLessThanEqual250ft2
    Office_EnclosedGreaterThan250ft2
    Office_OpenPlan
    ParkingAreaInterior
    PharmacyArea
    Restrooms_VisuallyImpaired
    Restrooms_AllOther
    SalesArea
    SeatingAreaGeneral
    Stairwell
    ''' <summary>
    ''' Storage splits by floor area: under 50 ft2 here, 50 through 1000 ft2 in the next member with
    ''' both ends included, and AllOther covers the rest, such as a 1200 ft2 room.
    ''' </summary>
    StorageRoom_LessThan50ft2
    StorageRoom_GreaterThanEqual50ft2AndLessThanEqual1000ft2
    StorageRoom_AllOther
    VehicularMaintenanceArea
    Workshop
    FacilityVisuallyImpaired_Chapel
    FacilityVisuallyImpaired_Recreation
    ConventionCenter_ExhibitSpace
    Dormitory_LivingQuarters
    FireStation_SleepingQuarters
    FacilityVisuallyImpaired_RecreationRoom
    GymnasiumFitnessCenter_ExerciseArea
    GymnasiumFitnessCenter_PlayingArea
    Healthcare_ExamTreatment
    Healthcare_ImagingRoom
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
    PerformingArtsTheater_DressingRoom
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
