''' <summary>
''' Declares the fixed value sets the project data uses to classify envelope components, lighting
''' building and space types, the lighting method, building area types and climate zones. Each enum
''' takes implicit Integer values from declaration order starting at 0, so the first member is also
''' what a new field of that type or a cast of 0 yields. Several enums begin with Unassigned, which
''' a field of that type therefore holds until something sets it. Of these enums, only ClimateZone
''' is used in the shown code, as the Project default and in Project.ClimateZoneToString. Inserting
''' or reordering members shifts the integer of every later member.
''' </summary>
Public Enum ComponentType
    ''' <summary>
    ''' Value 0, so an unset ComponentType reads as Unassigned. The text before the underscore
    ''' groups members by envelope category and the text after it names the variant, as in
    ''' Roofs_MetalBuilding.
    ''' </summary>
    Unassigned
    Roofs_InsulationEntirelyAboveDeck
    Roofs_MetalBuilding
    Roofs_AtticAndOther
    WallsAboveGrade_Mass
    WallsAboveGrade_MetalBuilding
    WallsAboveGrade_SteelFramed
    WallsAboveGrade_WoodFramedAndOther
    WallsBelowGrade_BelowGradeWall
    Floors_Mass
    Floors_SteelJoist
    Floors_WoodFramedAndOther
    SlabOnGradeFloors_Unheated
    SlabOnGradeFloors_Heated
    OpaqueDoors_Swinging
    OpaqueDoors_NonSwinging
    VerticalGlazing_NonMetalFraming_All
    VerticalGlazing_MetalFraming_CurtainWall_StoreFront
    VerticalGlazing_MetalFraming_EntranceDoor
    VerticalGlazing_MetalFraming_AllOther
    SkylightWithCurb_Glass
    SkylightWithCurb_Plastic
    SkylightWithoutCurb_All

End Enum
''' <summary>
''' Unassigned is 0 and so is the default here as well.
''' </summary>
Public Enum LightingBuildingType
    Unassigned
    AutomotiveFacility
    ConventionCenter
    Courthouse
    Dining_BarLoungeLeisure
    Dining_CafeteriaFastFood
    Dining_Family
    Dormitory
    ExerciseCenter
    Gymnasium
    HealthcareClinic
    Hospital
    Hotel
    Library
    ManufacturingFacility
    Motel
    MotionPictureTheater
    Multifamily
    Museum
    Office
    ParkingGarage
    Penitentiary
    PerformingArtsTheater
    PoliceFireStation
    PostOffice
    ReligiousBuilding
    Retail
    SchoolUniversity
    SportsArena
    TownHall
    Transportation
    Warehouse
    Workshop
    ''' <summary>
    ''' These three come after Workshop (32), so they take 33, 34 and 35. They are separate values
    ''' from PoliceFireStation (23), Hotel (12) and Motel (15), so code matching one of those does
    ''' not match these.
    ''' </summary>
    FireStation
    PoliceStation
    HotelMotel

End Enum
''' <summary>
''' Unassigned is 0 and Various is 1. A _Default member sits beside variants named for a building
''' type, as Lobby_Default beside Lobby_Hotel, and each is its own value.
''' </summary>
Public Enum LightingSpaceType
    Unassigned
    Various
    Office_Enclosed
    Office_OpenPlan
    ConferenceMeetingMultipurpose
    ClassroomLectureTraining_Default
    ClassroomLectureTraining_Penitentiary
    Lobby_Default
    Lobby_Hotel
    Lobby_PerformingArtsTheater
    Lobby_MotionPictureTheater
    AudienceSeatingArea_Default
    AudienceSeatingArea_Gymnasium
    AudienceSeatingArea_ExerciseCenter
    AudienceSeatingArea_ConventionCenter
    AudienceSeatingArea_Penitentiary
    AudienceSeatingArea_ReligiousBuilding
    AudienceSeatingArea_SportsArena
    AudienceSeatingArea_PerformingArtsTheater
    AudienceSeatingArea_MotionPictureTheater
    AudienceSeatingArea_Transportation
    Atrium_FirstThree
    Atrium_Additional
    LoungeRecreation_Default
    LoungeRecreation_Hospital
    DiningArea_Default
    DiningArea_Penitentiary
    DiningArea_Hotel
    DiningArea_Motel
    DiningArea_BarLoungeLeisure
    DiningArea_Family
    FoodPreparation
    Laboratory
    Restrooms
    DressingLockerFitting
    CorridorTransition_Default
    CorridorTransition_Hospital
    CorridorTransition_Manufacturing
    Stairs_Active
    StorageActive_Default
    StorageActive_Hospital
    StorageInactive_Default
    StorageInactive_Museum
    ElectricalMechanical
    Workshop
    SalesArea
    GymnasiumExercise_PlayingArea
    GymnasiumExercise_ExerciseArea
    CourthousePolicePenitentiary_Courtroom
    CourthousePolicePenitentiary_ConfinementCells
    CourthousePolicePenitentiary_JudgesChambers
    FireStation_EngineRoom
    FireStation_SleepingQuarters
    PostOffice_SortingArea
    ConventionCenter_ExhibitSpace
    Library_CardFileCataloging
    Library_Stacks
    Library_ReadingArea
    Hospital_Emergency
    Hospital_Recovery
    Hospital_NursesStation
    Hospital_ExamTreatment
    Hospital_Pharmacy
    Hospital_PatientRoom
    Hospital_OperatingRoom
    Hospital_Nursery
    Hospital_MedicalSupply
    Hospital_PhysicalTherapy
    Hospital_Radiology
    Hospital_LaundryWashing
    Automotive_ServiceRepair
    Manufacturing_LowBay
    Manufacturing_HighBay
    Manufacturing_DetailedManufacturing
    Manufacturing_EquipmentRoom
    Manufacturing_ControlRoom
    HotelMotel_GuestRooms
    Dormitory_LivingQuarters
    Museum_GeneralExhibition
    Museum_Restoration
    BankOffice_BankingActivityArea
    Religious_WorshipPulpitChoir
    Religious_FellowshipHall
    Retail_SalesArea
    Retail_MallConcourse
    SportsArena_RingSports
    SportsArena_CourtSports
    SportsArena_IndoorPlayingField
    Warehouse_FineMaterialStorage
    Warehouse_MediumBulkyMaterialStorage
    ParkingGarage_GarageArea
    Transportation_AirportConcourse
    Transportation_AirTrainBusBaggageArea
    Transportation_TerminalTicketCounter
End Enum
''' <summary>
''' A separate list from LightingSpaceType that reuses many of its names but not their integers.
''' Office_Enclosed is 24 here but 2 in LightingSpaceType, and casting 24 to LightingSpaceType gives
''' LoungeRecreation_Hospital, so an integer cast between the two enums changes the meaning.
''' </summary>
Public Enum LightingSpaceType2010
    Unassigned
    Various
    Atrium_First40ft
    Atrium_Above40ft
    AudienceSeatingAreaPerm_Auditorium
    AudienceSeatingAreaPerm_PerformingArtsTheater
    AudienceSeatingAreaPerm_MotionPictureTheater
    ClassroomLectureTraining
    ConferenceMeetingMultipurpose
    CorridorTransition
    DiningArea
    DiningArea_BarLoungeLeisureDining
    DiningArea_FamilyDining
    DressingFittingRoomPerformingArtsTheater
    ElectricalMechanical
    FoodPreparation
    Laboratory_Classrooms
    Laboratory_MedicalIndustrialResearch
    Lobby
    Lobby_Elevator
    Lobby_PerformingArtsTheater
    Lobby_MotionPictureTheater
    LockerRoom
    LoungeRecreation
    Office_Enclosed
    Office_OpenPlan
    Restrooms
    SalesArea
    Stairway
    Storage
    Workshop
    Automotive_ServiceRepair
    BankOffice_BankingActivityArea
    ConventionCenter_AudienceSeating
    ConventionCenter_ExhibitSpace
    CourthousePoliceStationPenitentiary_Courtroom
    CourthousePoliceStationPenitentiary_ConfinementCells
    CourthousePoliceStationPenitentiary_JudgesChambers
    CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating
    CourthousePoliceStationPenitentiary_PenitentiaryClassroom
    CourthousePoliceStationPenitentiary_PenitentiaryDining
    Dormitory_LivingQuarters
    FireStation_EngineRoom
    FireStation_SleepingQuarters
    GymnasiumFitnessCenter_FitnessArea
    GymnasiumFitnessCenter_GymnasiumAudienceSeating
    GymnasiumFitnessCenter_PlayingArea
    Hospital_CorridorTransition
    Hospital_Emergency
    Hospital_ExamTreatment
    Hospital_LaundryWashing
    Hospital_LoungeRecreation
    Hospital_MedicalSupply
    Hospital_Nursery
    Hospital_NursesStation
    Hospital_OperatingRoom
    Hospital_PatientRoom
    Hospital_Pharmacy
    Hospital_PhysicalTherapy
    Hospital_RadiologyImaging
    Hospital_Recovery
    HotelHighwayLodging_HotelDining
    HotelHighwayLodging_HotelGuestRooms
    HotelHighwayLodging_HotelLobby
    HotelHighwayLodging_HighwayLodgingDining
    HotelHighwayLodging_HighwayLodgingGuestRooms
    Library_CardFileCataloging
    Library_ReadingArea
    Library_Stacks
    Manufacturing_CorridorTransition
    Manufacturing_DetailedManufacturing
    Manufacturing_EquipmentRoom
    Manufacturing_ExtraHighBay
    Manufacturing_HighBay
    Manufacturing_LowBay
    Museum_GeneralExhibition
    Museum_Restoration
    ParkingGarage_GarageArea
    PostOffice_SortingArea
    ReligiousBuildings_AudienceSeating
    ReligiousBuildings_FellowshipHall
    ReligiousBuildings_WorshipPulpitChoir
    Retail_DressingFittingRoom
    Retail_MallConcourse
    Retail_SalesArea
    SportsArena_AudienceSeating
    ''' <summary>
    ''' Declared from Class4 down to Class1, so Class4 has the lowest value (86) and Class1 the
    ''' highest (89), the reverse of their numbering.
    ''' </summary>
    SportsArena_CourtSportsArenaClass4
    SportsArena_CourtSportsArenaClass3
    SportsArena_CourtSportsArenaClass2
    SportsArena_CourtSportsArenaClass1
    SportsArena_RingSportsArena
    Transportation_AirTrainBusBaggageArea
    Transportation_AirportConcourse
    Transportation_AudienceSeating
    Transportation_TerminalTicketCounter
    Warehouse_FineMaterialStorage
    Warehouse_MediumBulkyMaterialStorage

End Enum
''' <summary>
''' BuildingAreaMethod is 0, so an unset LightingMethod reads as the building area method.
''' </summary>
Public Enum LightingMethod
    BuildingAreaMethod
    SpaceBySpaceMethod
End Enum
''' <summary>
''' GeneralBuildingAreaType is 0 and therefore the default. The hotel and office entries split one
''' building kind into size bands named in the member itself. The enum carries only the band, so a
''' caller must choose the matching member.
''' </summary>
Public Enum BuildingAreaType
    GeneralBuildingAreaType
    GroceryStore
    HealthcareOutpatient
    Hospital
    HotelMotelLessThanOrEqualTo75Rooms
    HotelMotelGreaterThan75Rooms
    OfficeLessThanOrEqualTo5000Sqft
    Office5000To50000Sqft
    OfficeGreaterThan50000Sqft
    RestaurantQuickService
    RestaurantFullService
    RetailStandAlone
    RetailStripMall
    SchoolPrimary
    SchoolSecondaryUniversity
    WarehouseNonRefrigerated

End Enum
''' <summary>
''' CZ1A is 0 and the values climb to CZ8 at 16, then CZ0A is 17, CZ0B 18 and CZ7B 19. The integers
''' therefore do not follow zone order, and CZ7B is not next to CZ7A. The Project default CZ4A is 7.
''' </summary>
Public Enum ClimateZone
    CZ1A
    CZ1B
    CZ2A
    CZ2B
    CZ3A
    CZ3B
    CZ3C
    CZ4A
    CZ4B
    CZ4C
    CZ5A
    CZ5B
    CZ5C
    CZ6A
    CZ6B
    CZ7A
    CZ8
    ''' <summary>
    ''' Placed after CZ8, so the values of all earlier zones stay unchanged. ClimateZoneToString
    ''' lists CZ7B before CZ8, but Select Case matches by value, so that order has no effect.
    ''' </summary>
    CZ0A
    CZ0B
    CZ7B
End Enum
