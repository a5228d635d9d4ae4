''' <summary>
''' This matches LightingSpaceType2013 name for name and value for value up to
''' FireStation_SleepingQuarters (68 in both). It lacks FacilityVisuallyImpaired_RecreationRoom, so
''' each later member is one lower. Values are implicit from 0, so adding a member anywhere but the
''' end renumbers all those after it.
''' </summary>
Public Enum LightingSpaceType2016
    ''' <summary>
    ''' Unassigned has value 0, so it is the default of any uninitialized field or variable of this
    ''' enum type.
    ''' </summary>
    Unassigned
    Various
    ''' <summary>
    ''' The three atrium members split by height band, first 20 ft, second 20 ft and above 40 ft, so
    ''' a height that falls on a boundary must be assigned by code that uses this enum.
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
    ''' <summary>
    ''' Each AllOther member covers any sub-type its group does not name.
    ''' </summary>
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
    ''' The 250 ft2 boundary belongs to the smaller office member, so an enclosed office of exactly
    ''' 250 ft2 is Office_EnclosedLessThanEqual250ft2.
    ''' </summary>
    Office_EnclosedLessThanEqual250ft2
    ''' <summary>
    ''' Counting from Unassigned at 0, this member is 54, since the enclosed office member of 250
    ''' ft2 or less comes just before it at 53.
    ''' </summary>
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
    ''' Storage is split by area. Exactly 50 ft2 and exactly 1000 ft2 both fall in the middle
    ''' member, and StorageRoom_AllOther covers the remaining sizes.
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
    ''' <summary>
    ''' The four court sports arena classes are separate members, so a class number must be matched
    ''' to its own member, not added to an index.
    ''' </summary>
    SportsArena_CourtSportsArenaClass1
    SportsArena_CourtSportsArenaClass2
    SportsArena_CourtSportsArenaClass3
    SportsArena_CourtSportsArenaClass4
    Transportation_BaggageArea
    Transportation_AirportConcourse
    Transportation_TerminalTicketCounter
    WarehouseStorage_MediumBulkyPalletized
    ''' <summary>
    ''' This last member has value 107, and a new member added after it leaves every existing value
    ''' unchanged.
    ''' </summary>
    WarehouseStorage_SmallerHandCarried
End Enum
