' Turns the lighting enumerations into localized display labels and looks up interior lighting
' power allowances from several editions of the ASHRAE 90.1 tables, both per space type and per
' whole building type. Every label comes from the one shared ResourceManager field. The 2013
' edition keeps its name, base allowance, RCR limit and nine control requirements together in
' GetLightingTypeProperties, which both LightingSpaceType2013ToString and LightingSpaceType2013LPD
' read back. The 2010 and 2013 space functions raise a base allowance by 20 percent when the room
' cavity ratio passes a per-type limit or equals the wildcard 50, while their atrium rows scale
' with height instead. Every allowance is multiplied by 10.7639104 before it is returned, and
' apart from the resource manager the functions keep no state, so they can be called in any order.
Imports NPOData.CommonEnums

Imports NPOData.FieldUpdateEnums

''' <summary>
''' As a Module, every member is shared and can be called without qualification by code that sees
''' this namespace; no instance is ever created. The resource manager is the only field. Every other
''' value is built fresh on each call from the arguments, so two calls with the same arguments under
''' the same UI culture return the same result.
''' </summary>
Public Module LightingEnums


#Region "Lighting Types - from ASHRAE 90.1 Appendix G"

    ''' <summary>
    ''' GetString resolves against the current UI culture on each call, so labels follow a culture
    ''' change without a reload. A key found in no resource set yields Nothing.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    ''' <summary>
    ''' No return type is declared, so this returns Object holding the localized String, or Nothing
    ''' when _type has no Case. Unassigned maps to a label, not to Nothing.
    ''' </summary>
    Public Function LightingSpaceTypeToString(_type As LightingSpaceType)
        ' The local is typed As String even though the function returns Object, so each GetString
        ' result is stored without conversion. A value that matches no Case, such as an integer
        ' cast into the enum, never triggers a resource lookup.
        Dim _typeString As String = Nothing

#Disable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
        ' The warning is disabled only across this Select and re-enabled straight after it. Keep
        ' the pair around the block so that conversions elsewhere in the module still warn.
        Select Case _type
            ' The 2010 label function, the building label function, the 2013 properties table and
            ' the 2016 table all use this same key for their Unassigned value. Editing its text in
            ' the resources therefore changes the display for every edition at once.
            Case LightingSpaceType.Unassigned
                _typeString = rm.GetString("LBL_DashUnassignedDash")
            ' LBL_Various is shared in the same way with the 2010 function, the 2013 properties
            ' table and the 2016 table. Various also returns a zero allowance from every space LPD
            ' function in this module, so it can be shown to the user without adding any wattage.
            Case LightingSpaceType.Various
                _typeString = rm.GetString("LBL_Various")
            ' Keys in this function have no underscore between group and variant, while the 2010
            ' function uses keys such as LBL_Office_Enclosed. They are separate resource entries,
            ' so translating or correcting one leaves the other edition's label unchanged.
            Case LightingSpaceType.Office_Enclosed
                _typeString = rm.GetString("LBL_OfficeEnclosed")
            Case LightingSpaceType.Office_OpenPlan
                _typeString = rm.GetString("LBL_OfficeOpenPlan")
            Case LightingSpaceType.ConferenceMeetingMultipurpose
                _typeString = rm.GetString("LBL_ConferenceMeetingMultipurpose")
            ' Members ending in _Default map to the plain group key, here
            ' LBL_ClassroomLectureTraining, which the 2010 function also uses for its single
            ' classroom member. Lobby_Default, DiningArea_Default, LoungeRecreation_Default and
            ' CorridorTransition_Default likewise share plain keys with 2010, while
            ' AudienceSeatingArea_Default and the two storage defaults use keys found only in this
            ' function.
            Case LightingSpaceType.ClassroomLectureTraining_Default
                _typeString = rm.GetString("LBL_ClassroomLectureTraining")
            Case LightingSpaceType.ClassroomLectureTraining_Penitentiary
                _typeString = rm.GetString("LBL_ClassroomLectureTrainingPenitentiary")
            Case LightingSpaceType.Lobby_Default
                _typeString = rm.GetString("LBL_Lobby")
            ' The hotel lobby key here is LBL_LobbyHotel, and the 2013 and 2016 tables use
            ' LBL_Lobby_Hotel. The two differ only by the underscore, but they are distinct
            ' entries and must be edited separately.
            Case LightingSpaceType.Lobby_Hotel
                _typeString = rm.GetString("LBL_LobbyHotel")
            Case LightingSpaceType.Lobby_PerformingArtsTheater
                _typeString = rm.GetString("LBL_LobbyPerformingArtsTheater")
            Case LightingSpaceType.Lobby_MotionPictureTheater
                _typeString = rm.GetString("LBL_LobbyMotionPictureTheater")
            ' The ten audience seating members each have their own key. None of these keys is
            ' reused by the 2013 or 2016 tables, which write the same groups with an underscore,
            ' as in LBL_AudienceSeatingArea_SportsArena, so the two sets of labels can drift apart
            ' if only one is edited.
            Case LightingSpaceType.AudienceSeatingArea_Default
                _typeString = rm.GetString("LBL_AudienceSeatingArea")
            Case LightingSpaceType.AudienceSeatingArea_Gymnasium
                _typeString = rm.GetString("LBL_AudienceSeatingAreaGymnasium")
            Case LightingSpaceType.AudienceSeatingArea_ExerciseCenter
                _typeString = rm.GetString("LBL_AudienceSeatingAreaExerciseCenter")
            Case LightingSpaceType.AudienceSeatingArea_ConventionCenter
                _typeString = rm.GetString("LBL_AudienceSeatingAreaConventionCenter")
            Case LightingSpaceType.AudienceSeatingArea_Penitentiary
                _typeString = rm.GetString("LBL_AudienceSeatingAreaPenitentiary")
            Case LightingSpaceType.AudienceSeatingArea_ReligiousBuilding
                _typeString = rm.GetString("LBL_AudienceSeatingAreaReligiousBuilding")
            Case LightingSpaceType.AudienceSeatingArea_SportsArena
                _typeString = rm.GetString("LBL_AudienceSeatingAreaSportsArena")
            Case LightingSpaceType.AudienceSeatingArea_PerformingArtsTheater
                _typeString = rm.GetString("LBL_AudienceSeatingAreaPerformingArtsTheater")
            Case LightingSpaceType.AudienceSeatingArea_MotionPictureTheater
                _typeString = rm.GetString("LBL_AudienceSeatingAreaMotionPictureTheater")
            Case LightingSpaceType.AudienceSeatingArea_Transportation
                _typeString = rm.GetString("LBL_AudienceSeatingAreaTransportation")
            ' The two atrium keys here are named after floors, LBL_AtriumFloors1To3 and
            ' LBL_AtriumAdditionalFloors. The 2010, 2013 and 2016 code uses keys named after
            ' height bands, such as LBL_Atrium_First40ft and LBL_Atrium_First20ft, so no atrium
            ' label is shared with those editions.
            Case LightingSpaceType.Atrium_FirstThree
                _typeString = rm.GetString("LBL_AtriumFloors1To3")
            Case LightingSpaceType.Atrium_Additional
                _typeString = rm.GetString("LBL_AtriumAdditionalFloors")
            Case LightingSpaceType.LoungeRecreation_Default
                _typeString = rm.GetString("LBL_LoungeRecreation")
            ' The hospital lounge has its own key, while the 2010 function labels the same group
            ' LBL_Hospital_LoungeRecreation. Both sit beside a plain lounge key,
            ' LBL_LoungeRecreation, that the two functions do share.
            Case LightingSpaceType.LoungeRecreation_Hospital
                _typeString = rm.GetString("LBL_LoungeRecreationHospital")
            Case LightingSpaceType.DiningArea_Default
                _typeString = rm.GetString("LBL_DiningArea")
            Case LightingSpaceType.DiningArea_Penitentiary
                _typeString = rm.GetString("LBL_DiningAreaPenitentiary")
            Case LightingSpaceType.DiningArea_Hotel
                _typeString = rm.GetString("LBL_DiningAreaHotel")
            Case LightingSpaceType.DiningArea_Motel
                _typeString = rm.GetString("LBL_DiningAreaMotel")
            Case LightingSpaceType.DiningArea_BarLoungeLeisure
                _typeString = rm.GetString("LBL_DiningAreaBarLoungeLeisure")
            Case LightingSpaceType.DiningArea_Family
                _typeString = rm.GetString("LBL_DiningAreaFamily")
            ' LBL_FoodPreparation and the LBL_Laboratory key just below serve only this function
            ' and, for food preparation, the 2010 function. The 2013 and 2016 tables use
            ' LBL_FoodPreparationArea and split laboratories into classroom and all-other rows
            ' with their own keys.
            Case LightingSpaceType.FoodPreparation
                _typeString = rm.GetString("LBL_FoodPreparation")
            Case LightingSpaceType.Laboratory
                _typeString = rm.GetString("LBL_Laboratory")
            ' LBL_Restrooms is shared with the 2010 Restrooms member. The 2013 and 2016 tables
            ' split restrooms into visually impaired and all-other rows with separate keys.
            Case LightingSpaceType.Restrooms
                _typeString = rm.GetString("LBL_Restrooms")
            ' One member and one key cover dressing, locker and fitting rooms here. The 2010
            ' function has a LockerRoom member and two dressing or fitting room members, each with
            ' its own key, so nothing is shared for this group.
            Case LightingSpaceType.DressingLockerFitting
                _typeString = rm.GetString("LBL_DressingLockerFittingRoom")
            ' The plain corridor key is shared with 2010. The hospital and manufacturing corridor
            ' keys here lack an underscore, while the 2010 function uses
            ' LBL_Hospital_CorridorTransition and LBL_Manufacturing_CorridorTransition.
            Case LightingSpaceType.CorridorTransition_Default
                _typeString = rm.GetString("LBL_CorridorTransition")
            Case LightingSpaceType.CorridorTransition_Hospital
                _typeString = rm.GetString("LBL_CorridorTransitionHospital")
            Case LightingSpaceType.CorridorTransition_Manufacturing
                _typeString = rm.GetString("LBL_CorridorTransitionManufacturing")
            ' Stairs have three separate keys across the module: LBL_StairsActive here,
            ' LBL_Stairway in the 2010 function and LBL_Stairwell in the 2013 and 2016 tables. A
            ' wording change must be made in each.
            Case LightingSpaceType.Stairs_Active
                _typeString = rm.GetString("LBL_StairsActive")
            ' The four storage members here, active and inactive with their default and special
            ' variants, have keys used nowhere else. The 2010 function has a single LBL_Storage,
            ' and the 2013 and 2016 tables size their storage rooms by floor area.
            Case LightingSpaceType.StorageActive_Default
                _typeString = rm.GetString("LBL_StorageActive")
            Case LightingSpaceType.StorageActive_Hospital
                _typeString = rm.GetString("LBL_StorageActiveHospital")
            Case LightingSpaceType.StorageInactive_Default
                _typeString = rm.GetString("LBL_StorageInactive")
            Case LightingSpaceType.StorageInactive_Museum
                _typeString = rm.GetString("LBL_StorageInactiveMuseum")
            ' LBL_ElectricalMechanical is shared by this function, the 2010 function, the 2013
            ' properties table and the 2016 table, so its text appears in four editions.
            Case LightingSpaceType.ElectricalMechanical
                _typeString = rm.GetString("LBL_ElectricalMechanical")
            ' LBL_Workshop is used in five places: this function, the 2010 function, the building
            ' label function, the 2013 properties table and the 2016 table. Only
            ' LBL_DashUnassignedDash is used as often.
            Case LightingSpaceType.Workshop
                _typeString = rm.GetString("LBL_Workshop")
            ' SalesArea and Retail_SalesArea are distinct members with distinct keys,
            ' LBL_SalesArea here and LBL_RetailSalesArea further down. LightingSpaceTypeLPD gives
            ' both 1.7, so only the label tells them apart in a result.
            Case LightingSpaceType.SalesArea
                _typeString = rm.GetString("LBL_SalesArea")
            Case LightingSpaceType.GymnasiumExercise_PlayingArea
                _typeString = rm.GetString("LBL_GymnasiumExerciseCenterPlayingArea")
            Case LightingSpaceType.GymnasiumExercise_ExerciseArea
                _typeString = rm.GetString("LBL_GymnasiumExerciseCenterExerciseArea")
            ' The courthouse keys spell out "PoliceStation" while the enum members shorten it to
            ' Police. The key strings, not the member names, have to match the resource file.
            Case LightingSpaceType.CourthousePolicePenitentiary_Courtroom
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiaryCourtroom")
            Case LightingSpaceType.CourthousePolicePenitentiary_ConfinementCells
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiaryConfinementCells")
            Case LightingSpaceType.CourthousePolicePenitentiary_JudgesChambers
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiaryJudgesChambers")
            Case LightingSpaceType.FireStation_EngineRoom
                _typeString = rm.GetString("LBL_FireStationEngineRoom")
            Case LightingSpaceType.FireStation_SleepingQuarters
                _typeString = rm.GetString("LBL_FireStationSleepingQuarters")
            ' The post office and convention centre keys here have no underscore. The 2010, 2013
            ' and 2016 code shares LBL_PostOffice_SortingArea and
            ' LBL_ConventionCenter_ExhibitSpace instead.
            Case LightingSpaceType.PostOffice_SortingArea
                _typeString = rm.GetString("LBL_PostOfficeSortingArea")
            Case LightingSpaceType.ConventionCenter_ExhibitSpace
                _typeString = rm.GetString("LBL_ConventionCenterExhibitSpace")
            ' The card file key here is LBL_LibraryCardFileAndCataloging, while 2010 uses
            ' LBL_Library_CardFileCataloging. The stacks and reading area keys also differ from
            ' the LBL_Library_ keys that 2010, 2013 and 2016 share.
            Case LightingSpaceType.Library_CardFileCataloging
                _typeString = rm.GetString("LBL_LibraryCardFileAndCataloging")
            Case LightingSpaceType.Library_Stacks
                _typeString = rm.GetString("LBL_LibraryStacks")
            Case LightingSpaceType.Library_ReadingArea
                _typeString = rm.GetString("LBL_LibraryReadingArea")
            ' The twelve hospital members map one to one onto keys starting LBL_Hospital with no
            ' underscore. The 2010 function uses LBL_Hospital_ keys and the 2013 and 2016 tables
            ' use LBL_Healthcare_ keys, so none of these twelve labels is shared with another
            ' edition.
            Case LightingSpaceType.Hospital_Emergency
                _typeString = rm.GetString("LBL_HospitalEmergency")
            Case LightingSpaceType.Hospital_Recovery
                _typeString = rm.GetString("LBL_HospitalRecovery")
            Case LightingSpaceType.Hospital_NursesStation
                _typeString = rm.GetString("LBL_HospitalNursesStation")
            Case LightingSpaceType.Hospital_ExamTreatment
                _typeString = rm.GetString("LBL_HospitalExamTreatment")
            Case LightingSpaceType.Hospital_Pharmacy
                _typeString = rm.GetString("LBL_HospitalPharmacy")
            Case LightingSpaceType.Hospital_PatientRoom
                _typeString = rm.GetString("LBL_HospitalPatientRoom")
            Case LightingSpaceType.Hospital_OperatingRoom
                _typeString = rm.GetString("LBL_HospitalOperatingRoom")
            Case LightingSpaceType.Hospital_Nursery
                _typeString = rm.GetString("LBL_HospitalNursery")
            Case LightingSpaceType.Hospital_MedicalSupply
                _typeString = rm.GetString("LBL_HospitalMedicalSupply")
            Case LightingSpaceType.Hospital_PhysicalTherapy
                _typeString = rm.GetString("LBL_HospitalPhysicalTherapy")
            Case LightingSpaceType.Hospital_Radiology
                _typeString = rm.GetString("LBL_HospitalRadiology")
            Case LightingSpaceType.Hospital_LaundryWashing
                _typeString = rm.GetString("LBL_HospitalLaundryWashing")
            Case LightingSpaceType.Automotive_ServiceRepair
                _typeString = rm.GetString("LBL_AutomotiveServiceRepair")
            ' The manufacturing keys here lack the underscore, while the 2010, 2013 and 2016 code
            ' all share LBL_Manufacturing_LowBay and its siblings. Manufacturing_ControlRoom has a
            ' key only in this function.
            Case LightingSpaceType.Manufacturing_LowBay
                _typeString = rm.GetString("LBL_ManufacturingLowBay")
            Case LightingSpaceType.Manufacturing_HighBay
                _typeString = rm.GetString("LBL_ManufacturingHighBay")
            Case LightingSpaceType.Manufacturing_DetailedManufacturing
                _typeString = rm.GetString("LBL_ManufacturingDetailedManufacturing")
            Case LightingSpaceType.Manufacturing_EquipmentRoom
                _typeString = rm.GetString("LBL_ManufacturingEquipmentRoom")
            Case LightingSpaceType.Manufacturing_ControlRoom
                _typeString = rm.GetString("LBL_ManufacturingControlRoom")
            ' A single member and key cover guest rooms in hotels and motels alike. The 2010
            ' function splits them into hotel and highway lodging guest rooms, and the 2013 and
            ' 2016 tables use LBL_GuestRoom.
            Case LightingSpaceType.HotelMotel_GuestRooms
                _typeString = rm.GetString("LBL_HotelMotelGuestRooms")
            Case LightingSpaceType.Dormitory_LivingQuarters
                _typeString = rm.GetString("LBL_DormitoryLivingQuarters")
            ' The museum keys here lack the underscore used by the LBL_Museum_ keys that 2010,
            ' 2013 and 2016 share.
            Case LightingSpaceType.Museum_GeneralExhibition
                _typeString = rm.GetString("LBL_MuseumGeneralExhibition")
            Case LightingSpaceType.Museum_Restoration
                _typeString = rm.GetString("LBL_MuseumRestoration")
            ' The banking and religious keys below are specific to this function. The 2013 and
            ' 2016 tables label banking with LBL_BankingActivityArea, and their religious rows use
            ' LBL_ReligiousBuildings_ keys.
            Case LightingSpaceType.BankOffice_BankingActivityArea
                _typeString = rm.GetString("LBL_BankOfficeBankingActivityArea")
            Case LightingSpaceType.Religious_WorshipPulpitChoir
                _typeString = rm.GetString("LBL_ReligiousBuildingWorshipPulpitChoir")
            Case LightingSpaceType.Religious_FellowshipHall
                _typeString = rm.GetString("LBL_ReligiousBuildingFellowshipHall")
            Case LightingSpaceType.Retail_SalesArea
                _typeString = rm.GetString("LBL_RetailSalesArea")
            Case LightingSpaceType.Retail_MallConcourse
                _typeString = rm.GetString("LBL_RetailMallConcourse")
            ' The three sports arena members here are ring, court and indoor playing field. Later
            ' editions split court sports into four classes with keys of their own, so this
            ' function shares none of them.
            Case LightingSpaceType.SportsArena_RingSports
                _typeString = rm.GetString("LBL_SportsArenaRingSports")
            Case LightingSpaceType.SportsArena_CourtSports
                _typeString = rm.GetString("LBL_SportsArenaCourtSports")
            Case LightingSpaceType.SportsArena_IndoorPlayingField
                _typeString = rm.GetString("LBL_SportsArenaIndoorPlayingField")
            Case LightingSpaceType.Warehouse_FineMaterialStorage
                _typeString = rm.GetString("LBL_WarehouseFineMaterialStorage")
            Case LightingSpaceType.Warehouse_MediumBulkyMaterialStorage
                _typeString = rm.GetString("LBL_WarehouseMediumBulkyMaterialStorage")
            ' The parking key here is LBL_ParkingGarageGarageArea, while 2010 uses
            ' LBL_ParkingGarage_GarageArea and the 2013 and 2016 tables use
            ' LBL_ParkingAreaInterior.
            Case LightingSpaceType.ParkingGarage_GarageArea
                _typeString = rm.GetString("LBL_ParkingGarageGarageArea")
            ' The three transportation keys here lack the underscore. 2010, 2013 and 2016 share
            ' LBL_Transportation_AirportConcourse and LBL_Transportation_TerminalTicketCounter,
            ' and 2013 and 2016 label the baggage area LBL_Transportation_BaggageArea.
            Case LightingSpaceType.Transportation_AirportConcourse
                _typeString = rm.GetString("LBL_TransportationAirportConcourse")
            Case LightingSpaceType.Transportation_AirTrainBusBaggageArea
                _typeString = rm.GetString("LBL_TransportationAirTrainBusBaggageArea")
            Case LightingSpaceType.Transportation_TerminalTicketCounter
                _typeString = rm.GetString("LBL_TransportationTerminalTicketCounter")

        End Select
#Enable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.

        ' Because the function returns Object, a caller with Option Strict On must convert the
        ' result explicitly before using it as a String.
        Return _typeString
    End Function

    ''' <summary>
    ''' Like LightingSpaceTypeToString, this declares no return type. It returns Object holding the
    ''' localized String, or Nothing for values without a Case.
    ''' </summary>
    Public Function LightingSpaceType2010ToString(_type As LightingSpaceType2010)
        ' This Select works on a separate enum with its own member names, such as Stairway and
        ' Storage. A member added to LightingSpaceType2010 needs a Case here as well as in
        ' LightingSpaceType2010RCR and LightingSpaceType2010LPD, or it gets no label, an RCR of 0
        ' and an allowance of 0.
        Dim _typeString As String = Nothing

#Disable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.
        ' The same warning pair wraps this Select. An added Case belongs inside it.
        Select Case _type
            Case LightingSpaceType2010.Unassigned
                _typeString = rm.GetString("LBL_DashUnassignedDash")
            Case LightingSpaceType2010.Various
                _typeString = rm.GetString("LBL_Various")
            ' Both atrium keys here are the ones the 2016 table uses for its atrium rows, and
            ' LBL_Atrium_Above40ft is also used by the 2013 table. The upper band therefore reads
            ' the same in three editions.
            Case LightingSpaceType2010.Atrium_First40ft
                _typeString = rm.GetString("LBL_Atrium_First40ft")
            Case LightingSpaceType2010.Atrium_Above40ft
                _typeString = rm.GetString("LBL_Atrium_Above40ft")
            ' The three permanent audience seating keys, with the Perm suffix, are used only here.
            ' The 2013 and 2016 tables label auditorium and theatre seating with
            ' LBL_AudienceSeatingArea_ keys instead.
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_Auditorium
                _typeString = rm.GetString("LBL_AudienceSeatingAreaPerm_Auditorium")
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_PerformingArtsTheater
                _typeString = rm.GetString("LBL_AudienceSeatingAreaPerm_PerformingArtsTheater")
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_MotionPictureTheater
                _typeString = rm.GetString("LBL_AudienceSeatingAreaPerm_MotionPictureTheater")
            Case LightingSpaceType2010.ClassroomLectureTraining
                _typeString = rm.GetString("LBL_ClassroomLectureTraining")
            Case LightingSpaceType2010.ConferenceMeetingMultipurpose
                _typeString = rm.GetString("LBL_ConferenceMeetingMultipurpose")
            Case LightingSpaceType2010.CorridorTransition
                _typeString = rm.GetString("LBL_CorridorTransition")
            Case LightingSpaceType2010.DiningArea
                _typeString = rm.GetString("LBL_DiningArea")
            ' These two dining keys match the ones the 2013 and 2016 tables use, so the bar and
            ' family dining labels read the same in all three editions.
            Case LightingSpaceType2010.DiningArea_BarLoungeLeisureDining
                _typeString = rm.GetString("LBL_DiningArea_BarLoungeLeisureDining")
            Case LightingSpaceType2010.DiningArea_FamilyDining
                _typeString = rm.GetString("LBL_DiningArea_FamilyDining")
            ' The performing arts dressing room key is specific to 2010. The 2013 and 2016 tables
            ' use LBL_PerformingArtsTheater_DressingRoom and LBL_Retail_DressingFittingRoom.
            Case LightingSpaceType2010.DressingFittingRoomPerformingArtsTheater
                _typeString = rm.GetString("LBL_DressingFittingRoomPerformingArtsTheater")
            Case LightingSpaceType2010.ElectricalMechanical
                _typeString = rm.GetString("LBL_ElectricalMechanical")
            Case LightingSpaceType2010.FoodPreparation
                _typeString = rm.GetString("LBL_FoodPreparation")
            ' LBL_Laboratory_Classrooms is shared with the 2013 and 2016 tables. The medical and
            ' industrial research key is used only here, as the later tables call the other
            ' laboratory row AllOther.
            Case LightingSpaceType2010.Laboratory_Classrooms
                _typeString = rm.GetString("LBL_Laboratory_Classrooms")
            Case LightingSpaceType2010.Laboratory_MedicalIndustrialResearch
                _typeString = rm.GetString("LBL_Laboratory_MedicalIndustrialResearch")
            Case LightingSpaceType2010.Lobby
                _typeString = rm.GetString("LBL_Lobby")
            ' The elevator, performing arts and motion picture lobby keys are the same strings
            ' that the 2013 and 2016 tables use, so those three lobby labels are shared across the
            ' three editions.
            Case LightingSpaceType2010.Lobby_Elevator
                _typeString = rm.GetString("LBL_Lobby_Elevator")
            Case LightingSpaceType2010.Lobby_PerformingArtsTheater
                _typeString = rm.GetString("LBL_Lobby_PerformingArtsTheater")
            Case LightingSpaceType2010.Lobby_MotionPictureTheater
                _typeString = rm.GetString("LBL_Lobby_MotionPictureTheater")
            ' LBL_LockerRoom is also used by the 2013 and 2016 tables.
            Case LightingSpaceType2010.LockerRoom
                _typeString = rm.GetString("LBL_LockerRoom")
            Case LightingSpaceType2010.LoungeRecreation
                _typeString = rm.GetString("LBL_LoungeRecreation")
            ' LBL_Office_Enclosed is shared with the 2016 table and LBL_Office_OpenPlan with both
            ' 2013 and 2016. The 2013 table splits enclosed offices by size, with two keys of its
            ' own.
            Case LightingSpaceType2010.Office_Enclosed
                _typeString = rm.GetString("LBL_Office_Enclosed")
            Case LightingSpaceType2010.Office_OpenPlan
                _typeString = rm.GetString("LBL_Office_OpenPlan")
            Case LightingSpaceType2010.Restrooms
                _typeString = rm.GetString("LBL_Restrooms")
            Case LightingSpaceType2010.SalesArea
                _typeString = rm.GetString("LBL_SalesArea")
            ' LBL_Stairway is used only here; the later tables use LBL_Stairwell.
            Case LightingSpaceType2010.Stairway
                _typeString = rm.GetString("LBL_Stairway")
            Case LightingSpaceType2010.Storage
                _typeString = rm.GetString("LBL_Storage")
            Case LightingSpaceType2010.Workshop
                _typeString = rm.GetString("LBL_Workshop")
            Case LightingSpaceType2010.Automotive_ServiceRepair
                _typeString = rm.GetString("LBL_Automotive_ServiceRepair")
            Case LightingSpaceType2010.BankOffice_BankingActivityArea
                _typeString = rm.GetString("LBL_BankOffice_BankingActivityArea")
            ' The convention centre exhibit key is shared with 2013 and 2016. The audience seating
            ' key is used only here, because the later tables file that space under audience
            ' seating.
            Case LightingSpaceType2010.ConventionCenter_AudienceSeating
                _typeString = rm.GetString("LBL_ConventionCenter_AudienceSeating")
            Case LightingSpaceType2010.ConventionCenter_ExhibitSpace
                _typeString = rm.GetString("LBL_ConventionCenter_ExhibitSpace")
            ' The courthouse keys here carry the full CourthousePoliceStationPenitentiary prefix
            ' and are used only by this function. The 2013 and 2016 tables use short keys such as
            ' LBL_Courtroom and LBL_ConfinementCells.
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_Courtroom
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiary_Courtroom")
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_ConfinementCells
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiary_ConfinementCells")
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_JudgesChambers
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiary_JudgesChambers")
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating")
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryClassroom
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiary_PenitentiaryClassroom")
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryDining
                _typeString = rm.GetString("LBL_CourthousePoliceStationPenitentiary_PenitentiaryDining")
            ' LBL_Dormitory_LivingQuarters and, below, LBL_FireStation_SleepingQuarters are shared
            ' with the 2013 and 2016 tables. The engine room key is used only here.
            Case LightingSpaceType2010.Dormitory_LivingQuarters
                _typeString = rm.GetString("LBL_Dormitory_LivingQuarters")
            Case LightingSpaceType2010.FireStation_EngineRoom
                _typeString = rm.GetString("LBL_FireStation_EngineRoom")
            Case LightingSpaceType2010.FireStation_SleepingQuarters
                _typeString = rm.GetString("LBL_FireStation_SleepingQuarters")
            ' The playing area key is shared with the later tables. The fitness area key is
            ' specific to 2010, since 2013 and 2016 call that space ExerciseArea.
            Case LightingSpaceType2010.GymnasiumFitnessCenter_FitnessArea
                _typeString = rm.GetString("LBL_GymnasiumFitnessCenter_FitnessArea")
            Case LightingSpaceType2010.GymnasiumFitnessCenter_GymnasiumAudienceSeating
                _typeString = rm.GetString("LBL_GymnasiumFitnessCenter_GymnasiumAudienceSeating")
            Case LightingSpaceType2010.GymnasiumFitnessCenter_PlayingArea
                _typeString = rm.GetString("LBL_GymnasiumFitnessCenter_PlayingArea")
            ' The fourteen LBL_Hospital_ keys are used only by this function. The 2013 and 2016
            ' tables use LBL_Healthcare_ keys for the same rooms.
            Case LightingSpaceType2010.Hospital_CorridorTransition
                _typeString = rm.GetString("LBL_Hospital_CorridorTransition")
            Case LightingSpaceType2010.Hospital_Emergency
                _typeString = rm.GetString("LBL_Hospital_Emergency")
            Case LightingSpaceType2010.Hospital_ExamTreatment
                _typeString = rm.GetString("LBL_Hospital_ExamTreatment")
            Case LightingSpaceType2010.Hospital_LaundryWashing
                _typeString = rm.GetString("LBL_Hospital_LaundryWashing")
            Case LightingSpaceType2010.Hospital_LoungeRecreation
                _typeString = rm.GetString("LBL_Hospital_LoungeRecreation")
            Case LightingSpaceType2010.Hospital_MedicalSupply
                _typeString = rm.GetString("LBL_Hospital_MedicalSupply")
            Case LightingSpaceType2010.Hospital_Nursery
                _typeString = rm.GetString("LBL_Hospital_Nursery")
            Case LightingSpaceType2010.Hospital_NursesStation
                _typeString = rm.GetString("LBL_Hospital_NursesStation")
            Case LightingSpaceType2010.Hospital_OperatingRoom
                _typeString = rm.GetString("LBL_Hospital_OperatingRoom")
            Case LightingSpaceType2010.Hospital_PatientRoom
                _typeString = rm.GetString("LBL_Hospital_PatientRoom")
            Case LightingSpaceType2010.Hospital_Pharmacy
                _typeString = rm.GetString("LBL_Hospital_Pharmacy")
            Case LightingSpaceType2010.Hospital_PhysicalTherapy
                _typeString = rm.GetString("LBL_Hospital_PhysicalTherapy")
            Case LightingSpaceType2010.Hospital_RadiologyImaging
                _typeString = rm.GetString("LBL_Hospital_RadiologyImaging")
            Case LightingSpaceType2010.Hospital_Recovery
                _typeString = rm.GetString("LBL_Hospital_Recovery")
            ' The five lodging keys split hotel from highway lodging and dining from guest rooms.
            ' They are used only here; the later tables have LBL_GuestRoom and LBL_Lobby_Hotel.
            Case LightingSpaceType2010.HotelHighwayLodging_HotelDining
                _typeString = rm.GetString("LBL_HotelHighwayLodging_HotelDining")
            Case LightingSpaceType2010.HotelHighwayLodging_HotelGuestRooms
                _typeString = rm.GetString("LBL_HotelHighwayLodging_HotelGuestRooms")
            Case LightingSpaceType2010.HotelHighwayLodging_HotelLobby
                _typeString = rm.GetString("LBL_HotelHighwayLodging_HotelLobby")
            Case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingDining
                _typeString = rm.GetString("LBL_HotelHighwayLodging_HighwayLodgingDining")
            Case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingGuestRooms
                _typeString = rm.GetString("LBL_HotelHighwayLodging_HighwayLodgingGuestRooms")
            ' Reading area and stacks share their keys with 2013 and 2016; card file and
            ' cataloging has a key only in 2010.
            Case LightingSpaceType2010.Library_CardFileCataloging
                _typeString = rm.GetString("LBL_Library_CardFileCataloging")
            Case LightingSpaceType2010.Library_ReadingArea
                _typeString = rm.GetString("LBL_Library_ReadingArea")
            Case LightingSpaceType2010.Library_Stacks
                _typeString = rm.GetString("LBL_Library_Stacks")
            Case LightingSpaceType2010.Manufacturing_CorridorTransition
                _typeString = rm.GetString("LBL_Manufacturing_CorridorTransition")
            Case LightingSpaceType2010.Manufacturing_DetailedManufacturing
                _typeString = rm.GetString("LBL_Manufacturing_DetailedManufacturing")
            Case LightingSpaceType2010.Manufacturing_EquipmentRoom
                _typeString = rm.GetString("LBL_Manufacturing_EquipmentRoom")
            ' The extra high bay, high bay, low bay, detailed manufacturing and equipment room
            ' keys are shared with 2013 and 2016. The manufacturing corridor key is used only
            ' here.
            Case LightingSpaceType2010.Manufacturing_ExtraHighBay
                _typeString = rm.GetString("LBL_Manufacturing_ExtraHighBay")
            Case LightingSpaceType2010.Manufacturing_HighBay
                _typeString = rm.GetString("LBL_Manufacturing_HighBay")
            Case LightingSpaceType2010.Manufacturing_LowBay
                _typeString = rm.GetString("LBL_Manufacturing_LowBay")
            Case LightingSpaceType2010.Museum_GeneralExhibition
                _typeString = rm.GetString("LBL_Museum_GeneralExhibition")
            Case LightingSpaceType2010.Museum_Restoration
                _typeString = rm.GetString("LBL_Museum_Restoration")
            ' The parking key here is used only by 2010. The 2013 and 2016 tables use
            ' LBL_ParkingAreaInterior.
            Case LightingSpaceType2010.ParkingGarage_GarageArea
                _typeString = rm.GetString("LBL_ParkingGarage_GarageArea")
            Case LightingSpaceType2010.PostOffice_SortingArea
                _typeString = rm.GetString("LBL_PostOffice_SortingArea")
            ' The fellowship hall and worship keys are shared with the later tables; the religious
            ' audience seating key is used only here.
            Case LightingSpaceType2010.ReligiousBuildings_AudienceSeating
                _typeString = rm.GetString("LBL_ReligiousBuildings_AudienceSeating")
            Case LightingSpaceType2010.ReligiousBuildings_FellowshipHall
                _typeString = rm.GetString("LBL_ReligiousBuildings_FellowshipHall")
            Case LightingSpaceType2010.ReligiousBuildings_WorshipPulpitChoir
                _typeString = rm.GetString("LBL_ReligiousBuildings_WorshipPulpitChoir")
            ' Retail dressing room and mall concourse share their keys with the later tables.
            ' LBL_Retail_SalesArea is used only here, as 2013 and 2016 use LBL_SalesArea.
            Case LightingSpaceType2010.Retail_DressingFittingRoom
                _typeString = rm.GetString("LBL_Retail_DressingFittingRoom")
            Case LightingSpaceType2010.Retail_MallConcourse
                _typeString = rm.GetString("LBL_Retail_MallConcourse")
            Case LightingSpaceType2010.Retail_SalesArea
                _typeString = rm.GetString("LBL_Retail_SalesArea")
            ' The four court sports class keys are shared with 2013 and 2016. This Select lists
            ' them from class 4 down to class 1; the order has no effect because Select Case
            ' matches by value.
            Case LightingSpaceType2010.SportsArena_AudienceSeating
                _typeString = rm.GetString("LBL_SportsArena_AudienceSeating")
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass4
                _typeString = rm.GetString("LBL_SportsArena_CourtSportsArenaClass4")
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass3
                _typeString = rm.GetString("LBL_SportsArena_CourtSportsArenaClass3")
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass2
                _typeString = rm.GetString("LBL_SportsArena_CourtSportsArenaClass2")
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass1
                _typeString = rm.GetString("LBL_SportsArena_CourtSportsArenaClass1")
            Case LightingSpaceType2010.SportsArena_RingSportsArena
                _typeString = rm.GetString("LBL_SportsArena_RingSportsArena")
            ' The baggage area and audience seating keys here are used only by 2010. The concourse
            ' and ticket counter keys are shared with the later tables.
            Case LightingSpaceType2010.Transportation_AirTrainBusBaggageArea
                _typeString = rm.GetString("LBL_Transportation_AirTrainBusBaggageArea")
            Case LightingSpaceType2010.Transportation_AirportConcourse
                _typeString = rm.GetString("LBL_Transportation_AirportConcourse")
            Case LightingSpaceType2010.Transportation_AudienceSeating
                _typeString = rm.GetString("LBL_Transportation_AudienceSeating")
            Case LightingSpaceType2010.Transportation_TerminalTicketCounter
                _typeString = rm.GetString("LBL_Transportation_TerminalTicketCounter")
            ' The two warehouse keys here are used only by 2010. The 2013 and 2016 tables use
            ' LBL_WarehouseStorage_ keys.
            Case LightingSpaceType2010.Warehouse_FineMaterialStorage
                _typeString = rm.GetString("LBL_Warehouse_FineMaterialStorage")
            Case LightingSpaceType2010.Warehouse_MediumBulkyMaterialStorage
                _typeString = rm.GetString("LBL_Warehouse_MediumBulkyMaterialStorage")

        End Select
#Enable Warning BC42016 ' Conversion from 'Integer' to 'String' is not allowed.

        Return _typeString
    End Function

    ''' <summary>
    ''' The 2013 names exist only in GetLightingTypeProperties, so a label changed there also
    ''' changes here. When the table yields no Name, the result is a single space, not Nothing and
    ''' not "". A caller testing for an empty string will not catch it.
    ''' </summary>
    Public Function LightingSpaceType2013ToString(_type As LightingSpaceType2013) As String
        ' Unlike the Appendix G, 2010 and method label functions, this one declares As String, so
        ' callers need no conversion.
        Dim _typeString As String = " "

        ' The whole row is built, CtrlReq columns included, but only Name is used here.
        Dim _props As LightingTypeProperties = GetLightingTypeProperties(_type)


        ' The name comes from a resource lookup, so a missing key also leaves the single-space
        ' default in place.
        If _props.Name IsNot Nothing Then
            ' ToString is reached only after the Nothing test, so a row whose resource lookup
            ' failed does not throw here.
            _typeString = _props.Name.ToString
        End If

        Return _typeString
    End Function

    ''' <summary>
    ''' Values without a Case return "", unlike the space-type functions, which return Nothing.
    ''' </summary>
    Public Function LightingBuildingTypeToString(_type As LightingBuildingType) As String
        ' The fallback here is "", while the 2013 label function falls back to a single space and
        ' the Appendix G, 2010 and method functions fall back to Nothing. Code that shows several
        ' kinds of label side by side meets three different empty values.
        Dim _typeString As String = ""

        ' Every building type that LightingBuildingTypeLPD prices in any edition has a Case here.
        ' A type can therefore be labelled even in an edition where its allowance is 0, such as
        ' Hotel under reg2013.
        Select Case _type
            Case LightingBuildingType.Unassigned
                _typeString = rm.GetString("LBL_DashUnassignedDash")
            Case LightingBuildingType.AutomotiveFacility
                _typeString = rm.GetString("LBL_AutomotiveFacility")
            Case LightingBuildingType.ConventionCenter
                _typeString = rm.GetString("LBL_ConventionCenter")
            Case LightingBuildingType.Courthouse
                _typeString = rm.GetString("LBL_Courthouse")
            Case LightingBuildingType.Dining_BarLoungeLeisure
                _typeString = rm.GetString("LBL_DiningBarLoungeLeisure")
            Case LightingBuildingType.Dining_CafeteriaFastFood
                _typeString = rm.GetString("LBL_DiningCafeteriaFastFood")
            Case LightingBuildingType.Dining_Family
                _typeString = rm.GetString("LBL_DiningFamily")
            Case LightingBuildingType.Dormitory
                _typeString = rm.GetString("LBL_Dormitory")
            Case LightingBuildingType.ExerciseCenter
                _typeString = rm.GetString("LBL_ExerciseCenter")
            Case LightingBuildingType.Gymnasium
                _typeString = rm.GetString("LBL_Gymnasium")
            Case LightingBuildingType.HealthcareClinic
                _typeString = rm.GetString("LBL_HealthcareClinic")
            Case LightingBuildingType.Hospital
                _typeString = rm.GetString("LBL_Hospital")
            ' LBL_Hotel and LBL_Motel are also read by the HotelMotel Case below, so a change to
            ' either key also changes the combined label.
            Case LightingBuildingType.Hotel
                _typeString = rm.GetString("LBL_Hotel")
            Case LightingBuildingType.Library
                _typeString = rm.GetString("LBL_Library")
            Case LightingBuildingType.ManufacturingFacility
                _typeString = rm.GetString("LBL_ManufacturingFacility")
            Case LightingBuildingType.Motel
                _typeString = rm.GetString("LBL_Motel")
            Case LightingBuildingType.MotionPictureTheater
                _typeString = rm.GetString("LBL_MotionPictureTheater")
            Case LightingBuildingType.Multifamily
                _typeString = rm.GetString("LBL_Multifamily")
            Case LightingBuildingType.Museum
                _typeString = rm.GetString("LBL_Museum")
            Case LightingBuildingType.Office
                _typeString = rm.GetString("LBL_Office")
            Case LightingBuildingType.ParkingGarage
                _typeString = rm.GetString("LBL_ParkingGarage")
            Case LightingBuildingType.Penitentiary
                _typeString = rm.GetString("LBL_Penitentiary")
            Case LightingBuildingType.PerformingArtsTheater
                _typeString = rm.GetString("LBL_PerformingArtsTheater")
            ' PoliceFireStation has a label in every edition but an allowance only under reg2007.
            ' Under the other editions it shows its name and returns 0.
            Case LightingBuildingType.PoliceFireStation
                _typeString = rm.GetString("LBL_PoliceFireStation")
            Case LightingBuildingType.PostOffice
                _typeString = rm.GetString("LBL_PostOffice")
            Case LightingBuildingType.ReligiousBuilding
                _typeString = rm.GetString("LBL_ReligiousBuilding")
            Case LightingBuildingType.Retail
                _typeString = rm.GetString("LBL_Retail")
            Case LightingBuildingType.SchoolUniversity
                _typeString = rm.GetString("LBL_SchoolUniversity")
            Case LightingBuildingType.SportsArena
                _typeString = rm.GetString("LBL_SportsArena")
            Case LightingBuildingType.TownHall
                _typeString = rm.GetString("LBL_TownHall")
            Case LightingBuildingType.Transportation
                _typeString = rm.GetString("LBL_Transportation")
            Case LightingBuildingType.Warehouse
                _typeString = rm.GetString("LBL_Warehouse")
            Case LightingBuildingType.Workshop
                _typeString = rm.GetString("LBL_Workshop")
            ' FireStation and PoliceStation have their own keys, separate from the combined
            ' PoliceFireStation label above, so the combined and split stations are labelled
            ' independently.
            Case LightingBuildingType.FireStation
                _typeString = rm.GetString("LBL_FireStation")
            Case LightingBuildingType.PoliceStation
                _typeString = rm.GetString("LBL_PoliceStation")
            Case LightingBuildingType.HotelMotel
                ' The combined label is built from the Hotel and Motel labels joined by "/", so it
                ' follows their translations and has no resource key of its own. HotelMotel is
                ' priced only in the 2013 and 2016 building tables; Hotel and Motel are priced
                ' only in 2007 and 2010.
                _typeString = rm.GetString("LBL_Hotel") + "/" + rm.GetString("LBL_Motel")

        End Select
        ' A building type outside every Case returns "", since nothing overwrote the initial
        ' value.
        Return _typeString
    End Function

    ''' <summary>
    ''' This also declares no return type and returns Object. Only the two methods shown have
    ''' labels; any other value returns Nothing.
    ''' </summary>
    Public Function LightingMethodToString(_type As LightingMethod)
        Dim _typeString As String = Nothing

        ' The Select has no Case Else. A LightingMethod value other than the two below keeps the
        ' Nothing set above, and both keys are used only by this function.
        Select Case _type
            Case LightingMethod.BuildingAreaMethod
                _typeString = rm.GetString("LBL_BuildingAreaMethod")
            Case LightingMethod.SpaceBySpaceMethod
                _typeString = rm.GetString("LBL_SpaceBySpaceMethod")

        End Select

        Return _typeString
    End Function

    ''' <summary>
    ''' ASHRAE 90.1 2007 and 2010 is in W / sq. m.
    ''' ASHRAE 90.1 2013 is W / sq. m.
    ''' ASHRAE 90.1 2016 is W / sq. ft.
    ''' changed to LPD to W / ft2 vs. W / m2 b/c of confusion between LPD and W/m2 for interior and exterior lighting respectively
    ''' affects LPD-2007, LPD-2010, and LPD-2013
    ''' </summary>
    ''' <param name="_type"></param>
    ''' <returns></returns>
    Public Function LightingSpaceTypeLPD(_type As LightingSpaceType) As Double
        ' These are the Appendix G space values. They take no RCR and no height, so nothing is
        ' raised. Each value is scaled at the end by 10.7639104, the square feet in a square
        ' metre, so a per-square-foot figure leaves as per square metre. Example: Office_Enclosed
        ' 1.1 returns 11.84.
        Dim _LPD As Double = 0.0
        ' Each Case holds the raw table number, and the single multiplication after End Select
        ' does the scaling. A new Case must therefore hold an unscaled number, or it would be
        ' multiplied twice.
        Select Case _type
            ' Unassigned and Various are listed explicitly even though the initial 0.0 gives the
            ' same result, which keeps them visible beside the priced rows.
            Case LightingSpaceType.Unassigned
                _LPD = 0.0
            Case LightingSpaceType.Various
                _LPD = 0.0
            ' Both office members return the same 11.84, so the allowance alone cannot show which
            ' of the two was chosen.
            Case LightingSpaceType.Office_Enclosed
                _LPD = 1.1
            Case LightingSpaceType.Office_OpenPlan
                _LPD = 1.1
            Case LightingSpaceType.ConferenceMeetingMultipurpose
                _LPD = 1.3
            ' The default classroom is 1.4 and the penitentiary classroom 1.3, which return 15.07
            ' and 13.99.
            Case LightingSpaceType.ClassroomLectureTraining_Default
                _LPD = 1.4
            Case LightingSpaceType.ClassroomLectureTraining_Penitentiary
                _LPD = 1.3
            Case LightingSpaceType.Lobby_Default
                _LPD = 1.3
            ' The hotel and motion picture lobbies share 1.1 (11.84), lower than the default
            ' lobby's 1.3 (13.99).
            Case LightingSpaceType.Lobby_Hotel
                _LPD = 1.1
            Case LightingSpaceType.Lobby_PerformingArtsTheater
                ' This is the largest value in the table: 3.3 becomes 35.52 after scaling.
                _LPD = 3.3
            Case LightingSpaceType.Lobby_MotionPictureTheater
                _LPD = 1.1
            ' The audience seating rows run from 0.3 for exercise centres (3.23 after scaling) to
            ' 2.6 for performing arts theatres (27.99). Gymnasium and sports arena seating share
            ' 0.4, and convention centre and penitentiary seating share 0.7.
            Case LightingSpaceType.AudienceSeatingArea_Default
                _LPD = 0.9
            Case LightingSpaceType.AudienceSeatingArea_Gymnasium
                _LPD = 0.4
            Case LightingSpaceType.AudienceSeatingArea_ExerciseCenter
                _LPD = 0.3
            Case LightingSpaceType.AudienceSeatingArea_ConventionCenter
                _LPD = 0.7
            Case LightingSpaceType.AudienceSeatingArea_Penitentiary
                _LPD = 0.7
            Case LightingSpaceType.AudienceSeatingArea_ReligiousBuilding
                _LPD = 1.7
            Case LightingSpaceType.AudienceSeatingArea_SportsArena
                _LPD = 0.4
            Case LightingSpaceType.AudienceSeatingArea_PerformingArtsTheater
                _LPD = 2.6
            Case LightingSpaceType.AudienceSeatingArea_MotionPictureTheater
                _LPD = 1.2
            Case LightingSpaceType.AudienceSeatingArea_Transportation
                _LPD = 0.5
            ' In this table the two atrium rows are flat values and do not use height, unlike the
            ' 2010, 2013 and 2016 atrium rules. Atrium_FirstThree 0.6 returns 6.46.
            Case LightingSpaceType.Atrium_FirstThree
                _LPD = 0.6
            ' The additional-floors atrium is 0.2, which ties with the parking garage as the
            ' smallest non-zero value and returns 2.15.
            Case LightingSpaceType.Atrium_Additional
                _LPD = 0.2
            Case LightingSpaceType.LoungeRecreation_Default
                _LPD = 1.2
            Case LightingSpaceType.LoungeRecreation_Hospital
                _LPD = 0.8
            ' The default dining area is 0.9 (9.69). Family dining at 2.1 (22.60) is the highest
            ' dining row, and hotel and penitentiary dining share 1.3.
            Case LightingSpaceType.DiningArea_Default
                _LPD = 0.9
            Case LightingSpaceType.DiningArea_Penitentiary
                _LPD = 1.3
            Case LightingSpaceType.DiningArea_Hotel
                _LPD = 1.3
            Case LightingSpaceType.DiningArea_Motel
                _LPD = 1.2
            Case LightingSpaceType.DiningArea_BarLoungeLeisure
                _LPD = 1.4
            Case LightingSpaceType.DiningArea_Family
                _LPD = 2.1
            Case LightingSpaceType.FoodPreparation
                _LPD = 1.2
            Case LightingSpaceType.Laboratory
                _LPD = 1.4
            Case LightingSpaceType.Restrooms
                _LPD = 0.9
            ' The combined dressing, locker and fitting member is 0.6, returning 6.46.
            Case LightingSpaceType.DressingLockerFitting
                _LPD = 0.6
            ' The default and manufacturing corridors share 0.5 (5.38). The hospital corridor is
            ' twice that, at 1.0 (10.76).
            Case LightingSpaceType.CorridorTransition_Default
                _LPD = 0.5
            Case LightingSpaceType.CorridorTransition_Hospital
                _LPD = 1.0
            Case LightingSpaceType.CorridorTransition_Manufacturing
                _LPD = 0.5
            Case LightingSpaceType.Stairs_Active
                _LPD = 0.6
            ' Active storage is 0.8, or 0.9 in hospitals. Inactive storage drops to 0.3 but
            ' returns to 0.8 in museums. After scaling these are 8.61, 9.69, 3.23 and 8.61.
            Case LightingSpaceType.StorageActive_Default
                _LPD = 0.8
            Case LightingSpaceType.StorageActive_Hospital
                _LPD = 0.9
            Case LightingSpaceType.StorageInactive_Default
                _LPD = 0.3
            Case LightingSpaceType.StorageInactive_Museum
                _LPD = 0.8
            ' Electrical and mechanical rooms at 1.5 return 16.15. The workshop below, at 1.9,
            ' returns 20.45.
            Case LightingSpaceType.ElectricalMechanical
                _LPD = 1.5
            Case LightingSpaceType.Workshop
                _LPD = 1.9
            Case LightingSpaceType.SalesArea
                _LPD = 1.7
            ' The gymnasium playing area is 1.4 (15.07) and the exercise area 0.9 (9.69).
            Case LightingSpaceType.GymnasiumExercise_PlayingArea
                _LPD = 1.4
            Case LightingSpaceType.GymnasiumExercise_ExerciseArea
                _LPD = 0.9


            ' The courtroom at 1.9 (20.45) is the highest of the three courthouse rows.
            ' Confinement cells are 0.9 and judges' chambers 1.3.
            Case LightingSpaceType.CourthousePolicePenitentiary_Courtroom
                _LPD = 1.9
            Case LightingSpaceType.CourthousePolicePenitentiary_ConfinementCells
                _LPD = 0.9
            Case LightingSpaceType.CourthousePolicePenitentiary_JudgesChambers
                _LPD = 1.3

            ' The fire station engine room is 0.8 (8.61) and the sleeping quarters 0.3 (3.23).
            Case LightingSpaceType.FireStation_EngineRoom
                _LPD = 0.8
            Case LightingSpaceType.FireStation_SleepingQuarters
                _LPD = 0.3
            Case LightingSpaceType.PostOffice_SortingArea
                _LPD = 1.2
            Case LightingSpaceType.ConventionCenter_ExhibitSpace
                _LPD = 1.3

            Case LightingSpaceType.Library_CardFileCataloging
                _LPD = 1.1
            Case LightingSpaceType.Library_Stacks
                _LPD = 1.7
            Case LightingSpaceType.Library_ReadingArea
                _LPD = 1.2


            ' Hospital emergency at 2.7 (29.06) is the highest hospital row, and it ties with ring
            ' sports. Radiology at 0.4 (4.31) is the lowest.
            Case LightingSpaceType.Hospital_Emergency
                _LPD = 2.7
            Case LightingSpaceType.Hospital_Recovery
                _LPD = 0.8
            Case LightingSpaceType.Hospital_NursesStation
                _LPD = 1.0
            Case LightingSpaceType.Hospital_ExamTreatment
                _LPD = 1.5
            Case LightingSpaceType.Hospital_Pharmacy
                _LPD = 1.2
            Case LightingSpaceType.Hospital_PatientRoom
                _LPD = 0.7
            ' The operating room is 2.2, returning 23.68.
            Case LightingSpaceType.Hospital_OperatingRoom
                _LPD = 2.2
            Case LightingSpaceType.Hospital_Nursery
                _LPD = 0.6
            Case LightingSpaceType.Hospital_MedicalSupply
                _LPD = 1.4
            Case LightingSpaceType.Hospital_PhysicalTherapy
                _LPD = 0.9
            Case LightingSpaceType.Hospital_Radiology
                _LPD = 0.4
            Case LightingSpaceType.Hospital_LaundryWashing
                _LPD = 0.6

            Case LightingSpaceType.Automotive_ServiceRepair
                _LPD = 0.7

            ' The manufacturing rows run from 0.5 for the control room (5.38) to 2.1 for detailed
            ' manufacturing (22.60). Low bay and the equipment room share 1.2.
            Case LightingSpaceType.Manufacturing_LowBay
                _LPD = 1.2
            Case LightingSpaceType.Manufacturing_HighBay
                _LPD = 1.7
            Case LightingSpaceType.Manufacturing_DetailedManufacturing
                _LPD = 2.1
            Case LightingSpaceType.Manufacturing_EquipmentRoom
                _LPD = 1.2
            Case LightingSpaceType.Manufacturing_ControlRoom
                _LPD = 0.5

            ' HotelMotel guest rooms and dormitory living quarters share 1.1, the same 11.84 as
            ' the offices.
            Case LightingSpaceType.HotelMotel_GuestRooms
                _LPD = 1.1
            Case LightingSpaceType.Dormitory_LivingQuarters
                _LPD = 1.1
            Case LightingSpaceType.Museum_GeneralExhibition
                _LPD = 1.0
            Case LightingSpaceType.Museum_Restoration
                _LPD = 1.7
            Case LightingSpaceType.BankOffice_BankingActivityArea
                _LPD = 1.5
            ' The worship, pulpit and choir row is 2.4 (25.83), while the fellowship hall is 0.9
            ' (9.69).
            Case LightingSpaceType.Religious_WorshipPulpitChoir
                _LPD = 2.4
            Case LightingSpaceType.Religious_FellowshipHall
                _LPD = 0.9
            ' Retail sales and the mall concourse share 1.7 with the plain SalesArea row, so all
            ' three return 18.30.
            Case LightingSpaceType.Retail_SalesArea
                _LPD = 1.7
            Case LightingSpaceType.Retail_MallConcourse
                _LPD = 1.7
            ' Ring sports at 2.7 (29.06) is above court sports at 2.3 (24.76) and the indoor
            ' playing field at 1.4 (15.07).
            Case LightingSpaceType.SportsArena_RingSports
                _LPD = 2.7
            Case LightingSpaceType.SportsArena_CourtSports
                _LPD = 2.3
            Case LightingSpaceType.SportsArena_IndoorPlayingField
                _LPD = 1.4
            ' Fine material storage is 1.4 (15.07) and medium or bulky storage 0.9 (9.69).
            Case LightingSpaceType.Warehouse_FineMaterialStorage
                _LPD = 1.4
            Case LightingSpaceType.Warehouse_MediumBulkyMaterialStorage
                _LPD = 0.9
            Case LightingSpaceType.ParkingGarage_GarageArea
                ' This is the smallest non-zero value in the table: 0.2 becomes 2.15 after
                ' scaling.
                _LPD = 0.2

            ' Air, train and bus baggage areas are 1.0 (10.76), the airport concourse 0.6 (6.46)
            ' and the ticket counter 1.5 (16.15).
            Case LightingSpaceType.Transportation_AirportConcourse
                _LPD = 0.6
            Case LightingSpaceType.Transportation_AirTrainBusBaggageArea
                _LPD = 1.0
            Case LightingSpaceType.Transportation_TerminalTicketCounter
                _LPD = 1.5

        End Select
        ' The scaling runs after the Select for every row. Unassigned, Various and any value
        ' without a Case stay 0.
        _LPD *= 10.7639104

        ' A 0 comes back for Unassigned, for Various and for unlisted members alike, so a caller
        ' cannot use a zero to tell an unpriced type from an intentionally empty one.
        Return _LPD
    End Function

#End Region

#Region "2010"
    ''' <summary>
    ''' This holds the RCR limit for each 2010 space type. LightingSpaceType2010LPD repeats every
    ''' limit as a literal in its own If, so a change here must be made there too; at present the
    ''' two agree row for row. -1 marks types with no RCR raise, -2 marks the corridor types raised
    ''' only by the wildcard 50, and values without a Case return 0.
    ''' </summary>
    Public Function LightingSpaceType2010RCR(_type As LightingSpaceType2010) As Integer
        ' Values without a Case return 0. No code in this module compares rcr against this
        ' function's result, so the 0 raises nothing by itself.
        Dim _rcr As Integer = 0

        ' Each Case assigns one integer: -1, -2 or a limit of 4, 6, 8 or 10. A limit is the value
        ' that rcr must exceed before LightingSpaceType2010LPD applies its 20 percent raise to
        ' that type.
        Select Case _type
            Case LightingSpaceType2010.Unassigned
                ' -1 covers Unassigned, Various and both atrium bands. None of these takes the RCR
                ' raise: the first two are 0, and the atria depend on height alone.
                _rcr = -1
            Case LightingSpaceType2010.Various
                _rcr = -1
            Case LightingSpaceType2010.Atrium_First40ft
                _rcr = -1
            Case LightingSpaceType2010.Atrium_Above40ft
                _rcr = -1
            ' The three permanent seating types each have a different limit: 6 for auditoriums, 8
            ' for performing arts theatres and 4 for motion picture theatres.
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_Auditorium
                _rcr = 6
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_PerformingArtsTheater
                _rcr = 8
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_MotionPictureTheater
                _rcr = 4
            Case LightingSpaceType2010.ClassroomLectureTraining
                _rcr = 4
            Case LightingSpaceType2010.ConferenceMeetingMultipurpose
                _rcr = 6
            Case LightingSpaceType2010.CorridorTransition
                ' LightingSpaceType2010LPD never compares rcr with this -2. It checks for the
                ' wildcard 50 instead.
                _rcr = -2 'special case: when room cavity is 20% instead 50%
            ' All three dining types use limit 4, so any rcr above 4 raises each of them.
            Case LightingSpaceType2010.DiningArea
                _rcr = 4
            Case LightingSpaceType2010.DiningArea_BarLoungeLeisureDining
                _rcr = 4
            Case LightingSpaceType2010.DiningArea_FamilyDining
                _rcr = 4
            Case LightingSpaceType2010.DressingFittingRoomPerformingArtsTheater
                _rcr = 6
            Case LightingSpaceType2010.ElectricalMechanical
                _rcr = 6
            Case LightingSpaceType2010.FoodPreparation
                _rcr = 6
            Case LightingSpaceType2010.Laboratory_Classrooms
                _rcr = 6
            Case LightingSpaceType2010.Laboratory_MedicalIndustrialResearch
                _rcr = 6
            Case LightingSpaceType2010.Lobby
                _rcr = 4
            Case LightingSpaceType2010.Lobby_Elevator
                _rcr = 6
            Case LightingSpaceType2010.Lobby_PerformingArtsTheater
                _rcr = 6
            Case LightingSpaceType2010.Lobby_MotionPictureTheater
                _rcr = 4
            Case LightingSpaceType2010.LockerRoom
                _rcr = 6
            Case LightingSpaceType2010.LoungeRecreation
                _rcr = 4
            ' Limit 8 is shared by seven types: enclosed offices, performing arts seating,
            ' restrooms, judges' chambers, dormitory living quarters, hospital exam rooms and
            ' retail dressing rooms.
            Case LightingSpaceType2010.Office_Enclosed
                _rcr = 8
            Case LightingSpaceType2010.Office_OpenPlan
                _rcr = 4
            Case LightingSpaceType2010.Restrooms
                _rcr = 8
            Case LightingSpaceType2010.SalesArea
                _rcr = 6
            ' Ten appears only here and is the largest limit. The wildcard 50 therefore exceeds
            ' every limit in this function.
            Case LightingSpaceType2010.Stairway
                _rcr = 10
            Case LightingSpaceType2010.Storage
                _rcr = 6
            Case LightingSpaceType2010.Workshop
                _rcr = 6
            Case LightingSpaceType2010.Automotive_ServiceRepair
                _rcr = 4
            Case LightingSpaceType2010.BankOffice_BankingActivityArea
                _rcr = 6
            Case LightingSpaceType2010.ConventionCenter_AudienceSeating
                _rcr = 4
            Case LightingSpaceType2010.ConventionCenter_ExhibitSpace
                _rcr = 4
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_Courtroom
                _rcr = 6
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_ConfinementCells
                _rcr = 6
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_JudgesChambers
                _rcr = 8
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating
                _rcr = 4
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryClassroom
                _rcr = 4
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryDining
                _rcr = 6
            Case LightingSpaceType2010.Dormitory_LivingQuarters
                _rcr = 8
            Case LightingSpaceType2010.FireStation_EngineRoom
                _rcr = 4
            Case LightingSpaceType2010.FireStation_SleepingQuarters
                _rcr = 6
            Case LightingSpaceType2010.GymnasiumFitnessCenter_FitnessArea
                _rcr = 4
            Case LightingSpaceType2010.GymnasiumFitnessCenter_GymnasiumAudienceSeating
                _rcr = 6
            Case LightingSpaceType2010.GymnasiumFitnessCenter_PlayingArea
                _rcr = 4
            Case LightingSpaceType2010.Hospital_CorridorTransition
                ' As with CorridorTransition, the -2 is a marker only. The hospital corridor is
                ' raised by the wildcard test, not by comparing rcr with this value.
                _rcr = -2 'special case: when room cavity is 20% instead 50%
            ' Among the hospital rooms, only exam and treatment uses 8 and only laundry uses 4.
            ' The rest use 6, while the hospital corridor carries the -2 marker.
            Case LightingSpaceType2010.Hospital_Emergency
                _rcr = 6
            Case LightingSpaceType2010.Hospital_ExamTreatment
                _rcr = 8
            Case LightingSpaceType2010.Hospital_LaundryWashing
                _rcr = 4
            Case LightingSpaceType2010.Hospital_LoungeRecreation
                _rcr = 6
            Case LightingSpaceType2010.Hospital_MedicalSupply
                _rcr = 6
            Case LightingSpaceType2010.Hospital_Nursery
                _rcr = 6
            Case LightingSpaceType2010.Hospital_NursesStation
                _rcr = 6
            Case LightingSpaceType2010.Hospital_OperatingRoom
                _rcr = 6
            Case LightingSpaceType2010.Hospital_PatientRoom
                _rcr = 6
            Case LightingSpaceType2010.Hospital_Pharmacy
                _rcr = 6
            Case LightingSpaceType2010.Hospital_PhysicalTherapy
                _rcr = 6
            Case LightingSpaceType2010.Hospital_RadiologyImaging
                _rcr = 6
            Case LightingSpaceType2010.Hospital_Recovery
                _rcr = 6
            Case LightingSpaceType2010.HotelHighwayLodging_HotelDining
                _rcr = 4
            Case LightingSpaceType2010.HotelHighwayLodging_HotelGuestRooms
                _rcr = 6
            Case LightingSpaceType2010.HotelHighwayLodging_HotelLobby
                _rcr = 4
            Case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingDining
                _rcr = 4
            Case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingGuestRooms
                _rcr = 6
            Case LightingSpaceType2010.Library_CardFileCataloging
                _rcr = 4
            Case LightingSpaceType2010.Library_ReadingArea
                _rcr = 4
            Case LightingSpaceType2010.Library_Stacks
                _rcr = 4
            Case LightingSpaceType2010.Manufacturing_CorridorTransition
                ' The manufacturing corridor follows the same wildcard rule. Its -2 is not used as
                ' a threshold anywhere in this module.
                _rcr = -2 'special case: when room cavity is 20% instead 50%
            Case LightingSpaceType2010.Manufacturing_DetailedManufacturing
                _rcr = 4
            Case LightingSpaceType2010.Manufacturing_EquipmentRoom
                _rcr = 6
            Case LightingSpaceType2010.Manufacturing_ExtraHighBay
                _rcr = 4
            Case LightingSpaceType2010.Manufacturing_HighBay
                _rcr = 4
            Case LightingSpaceType2010.Manufacturing_LowBay
                _rcr = 4
            Case LightingSpaceType2010.Museum_GeneralExhibition
                _rcr = 6
            Case LightingSpaceType2010.Museum_Restoration
                _rcr = 6
            Case LightingSpaceType2010.ParkingGarage_GarageArea
                _rcr = 4
            Case LightingSpaceType2010.PostOffice_SortingArea
                _rcr = 4
            Case LightingSpaceType2010.ReligiousBuildings_AudienceSeating
                _rcr = 4
            Case LightingSpaceType2010.ReligiousBuildings_FellowshipHall
                _rcr = 4
            Case LightingSpaceType2010.ReligiousBuildings_WorshipPulpitChoir
                _rcr = 4
            Case LightingSpaceType2010.Retail_DressingFittingRoom
                _rcr = 8
            Case LightingSpaceType2010.Retail_MallConcourse
                _rcr = 4
            Case LightingSpaceType2010.Retail_SalesArea
                _rcr = 6
            Case LightingSpaceType2010.SportsArena_AudienceSeating
                _rcr = 4
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass4
                _rcr = 4
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass3
                _rcr = 4
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass2
                _rcr = 4
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass1
                _rcr = 4
            Case LightingSpaceType2010.SportsArena_RingSportsArena
                _rcr = 4
            Case LightingSpaceType2010.Transportation_AirTrainBusBaggageArea
                _rcr = 4
            Case LightingSpaceType2010.Transportation_AirportConcourse
                _rcr = 4
            Case LightingSpaceType2010.Transportation_AudienceSeating
                _rcr = 4
            Case LightingSpaceType2010.Transportation_TerminalTicketCounter
                _rcr = 4
            Case LightingSpaceType2010.Warehouse_FineMaterialStorage
                _rcr = 6
            ' The two warehouse types differ: fine material storage uses 6 and medium or bulky
            ' storage uses 4.
            Case LightingSpaceType2010.Warehouse_MediumBulkyMaterialStorage
                _rcr = 4

        End Select
        ' The result is an Integer, while the LPD function takes rcr as a Single. A fractional rcr
        ' such as 6.5 can only be compared against these limits after widening.
        Return _rcr
    End Function

    ''' <summary>
    ''' Returns the 2010 allowance for one space type, scaled by 10.7639104 at the end. _rcr chooses
    ''' between the base value and a 20% raised value, using a limit written into each Case. _height
    ''' is read only by the two atrium types. Unassigned, Various and values without a Case return
    ''' 0.
    ''' </summary>
    Public Function LightingSpaceType2010LPD(_type As LightingSpaceType2010, _rcr As Single, _height As Single) As Double
        Dim _LPD As Double = 0.0
        ' The raise is always 20% of the base, added to the base. _factor is a Single, so the
        ' product carries Single rounding of 0.2, well below the two decimals of the table values.
        Dim _factor As Single = 0.2
        ' The wildcard flag is computed once before the Select so that the corridor branches can
        ' read it. The other branches never consult it, yet at 50 they reach the raise through
        ' their own greater-than tests.
        Dim _isWildcardRCR As Boolean = False
        ' Exactly 50 is the wildcard RCR. It is the only value that raises the three corridor
        ' types. It also exceeds every limit tested below (the largest is 10), so every other type
        ' with a limit is raised too. Example: Office_Enclosed at rcr 50 gives 1.11 × 1.2 = 1.332,
        ' which is 14.34 after scaling.
        If _rcr = 50 Then
            _isWildcardRCR = True
        End If

        ' Types without a Case keep the initial 0. Their result is still 0 after scaling.
        Select Case _type
            Case LightingSpaceType2010.Unassigned
                _LPD = 0.0
            Case LightingSpaceType2010.Various
                _LPD = 0.0
            ' Neither atrium branch reads _rcr. _height is used as given, without any range check,
            ' so a height of 0 gives an allowance of 0.
            Case LightingSpaceType2010.Atrium_First40ft
                ' 0.0984252 equals 0.03 × 3.28084, the same rate and factor that
                ' LightingSpaceType2013LPD applies to Atrium_First20ft. Both editions therefore
                ' give the same result for one height: 6 gives 0.5906, which is 6.357 after
                ' scaling. No RCR raise applies to atria.
                _LPD = 0.09842519999999999 * _height
            Case LightingSpaceType2010.Atrium_Above40ft
                ' 0.0656168 equals 0.02 × 3.28084, the rate that 2013 uses for Atrium_Above40ft.
                ' The 2013 branch also adds 0.4 before scaling, so for the same height it returns
                ' 4.31 more than this one.
                _LPD = 0.0656168 * _height
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_Auditorium
                ' The test is strictly greater than. Auditorium at rcr 6 keeps 0.79 (8.50); at 6.5
                ' it becomes 0.948 (10.20).
                If _rcr > 6.0 Then
                    _LPD = 0.79 + (0.79 * _factor)
                Else
                    _LPD = 0.79
                End If
            ' Performing arts seating keeps 2.43 (26.16) up to rcr 8 and becomes 2.916 (31.39)
            ' above it.
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_PerformingArtsTheater
                If _rcr > 8.0 Then
                    _LPD = 2.43 + (2.43 * _factor)
                Else
                    _LPD = 2.43
                End If
            ' Motion picture seating uses limit 4: 1.14 (12.27) becomes 1.368 (14.73) once rcr
            ' exceeds 4.
            Case LightingSpaceType2010.AudienceSeatingAreaPerm_MotionPictureTheater
                If _rcr > 4.0 Then
                    _LPD = 1.14 + (1.14 * _factor)
                Else
                    _LPD = 1.14
                End If
            ' The classroom gives 1.24 (13.35) up to rcr 4 and 1.488 (16.02) above it. Its Case
            ' uses the same limit as the 2010 RCR table.
            Case LightingSpaceType2010.ClassroomLectureTraining
                If _rcr > 4.0 Then
                    _LPD = 1.24 + (1.24 * _factor)
                Else
                    _LPD = 1.24
                End If
            ' Conference rooms use limit 6: 1.23 (13.24) becomes 1.476 (15.89).
            Case LightingSpaceType2010.ConferenceMeetingMultipurpose
                If _rcr > 6.0 Then
                    _LPD = 1.23 + (1.23 * _factor)
                Else
                    _LPD = 1.23
                End If
            ' The corridor types skip the numeric comparison. An rcr of 49.9 keeps 0.66 (7.10
            ' after scaling); only exactly 50 gives 0.792 (8.53).
            Case LightingSpaceType2010.CorridorTransition
                If _isWildcardRCR Then
                    _LPD = 0.66 + (0.66 * _factor)
                Else
                    _LPD = 0.66
                End If
            ' The plain dining area gives 0.65 (7.00), or 0.78 (8.40) when rcr exceeds 4.
            Case LightingSpaceType2010.DiningArea
                If _rcr > 4.0 Then
                    _LPD = 0.65 + (0.65 * _factor)
                Else
                    _LPD = 0.65
                End If
            ' Bar, lounge and leisure dining gives 1.31 (14.10), or 1.572 (16.92) above rcr 4.
            Case LightingSpaceType2010.DiningArea_BarLoungeLeisureDining
                If _rcr > 4.0 Then
                    _LPD = 1.31 + (1.31 * _factor)
                Else
                    _LPD = 1.31
                End If
            ' Family dining gives 0.89 (9.58), or 1.068 (11.50) above rcr 4, which are the same
            ' figures as the hospital corridor.
            Case LightingSpaceType2010.DiningArea_FamilyDining
                If _rcr > 4.0 Then
                    _LPD = 0.89 + (0.89 * _factor)
                Else
                    _LPD = 0.89
                End If
            ' This dressing room has limit 6, while Retail_DressingFittingRoom below uses 8. The
            ' two are kept as separate Cases for that reason.
            Case LightingSpaceType2010.DressingFittingRoomPerformingArtsTheater
                If _rcr > 6.0 Then
                    _LPD = 0.4 + (0.4 * _factor)
                Else
                    _LPD = 0.4
                End If
            ' Electrical and mechanical rooms, like the equipment room further down, have base
            ' 0.95 and limit 6: 10.23 unraised, 12.27 raised.
            Case LightingSpaceType2010.ElectricalMechanical
                If _rcr > 6.0 Then
                    _LPD = 0.95 + (0.95 * _factor)
                Else
                    _LPD = 0.95
                End If
            ' Food preparation gives 0.99 (10.66), or 1.188 (12.79) above rcr 6.
            Case LightingSpaceType2010.FoodPreparation
                If _rcr > 6.0 Then
                    _LPD = 0.99 + (0.99 * _factor)
                Else
                    _LPD = 0.99
                End If
            ' Laboratory classrooms give 1.28 (13.78), or 1.536 (16.53) above rcr 6.
            Case LightingSpaceType2010.Laboratory_Classrooms
                If _rcr > 6.0 Then
                    _LPD = 1.28 + (1.28 * _factor)
                Else
                    _LPD = 1.28
                End If
            ' Medical and industrial research labs share limit 6 with lab classrooms but start
            ' higher: 1.81 (19.48), or 2.172 (23.38) when raised.
            Case LightingSpaceType2010.Laboratory_MedicalIndustrialResearch
                If _rcr > 6.0 Then
                    _LPD = 1.81 + (1.81 * _factor)
                Else
                    _LPD = 1.81
                End If
            ' The general lobby uses limit 4, while the elevator and performing arts lobbies use
            ' 6.
            Case LightingSpaceType2010.Lobby
                If _rcr > 4.0 Then
                    _LPD = 0.9 + (0.9 * _factor)
                Else
                    _LPD = 0.9
                End If
            ' The elevator lobby gives 0.64 (6.89), or 0.768 (8.27) above rcr 6.
            Case LightingSpaceType2010.Lobby_Elevator
                If _rcr > 6.0 Then
                    _LPD = 0.64 + (0.64 * _factor)
                Else
                    _LPD = 0.64
                End If
            ' The performing arts lobby gives 2.0 (21.53), or 2.4 (25.83) above rcr 6.
            Case LightingSpaceType2010.Lobby_PerformingArtsTheater
                If _rcr > 6.0 Then
                    _LPD = 2.0 + (2.0 * _factor)
                Else
                    _LPD = 2.0
                End If
            ' The motion picture lobby gives 0.52 (5.60), or 0.624 (6.72) above rcr 4.
            Case LightingSpaceType2010.Lobby_MotionPictureTheater
                If _rcr > 4.0 Then
                    _LPD = 0.52 + (0.52 * _factor)
                Else
                    _LPD = 0.52
                End If
            ' The locker room gives 0.75 (8.07), or 0.9 (9.69) above rcr 6.
            Case LightingSpaceType2010.LockerRoom
                If _rcr > 6.0 Then
                    _LPD = 0.75 + (0.75 * _factor)
                Else
                    _LPD = 0.75
                End If
            ' The lounge gives 0.73 (7.86), or 0.876 (9.43) above rcr 4.
            Case LightingSpaceType2010.LoungeRecreation
                If _rcr > 4.0 Then
                    _LPD = 0.73 + (0.73 * _factor)
                Else
                    _LPD = 0.73
                End If
            Case LightingSpaceType2010.Office_Enclosed
                ' Enclosed offices have limit 8. At rcr 8 they keep 1.11 (11.95); above 8 they get
                ' 1.332 (14.34).
                If _rcr > 8.0 Then
                    _LPD = 1.11 + (1.11 * _factor)
                Else
                    _LPD = 1.11
                End If
            ' Open plan offices use limit 4, half the enclosed office limit, so they are raised
            ' from rcr just over 4: 0.98 becomes 1.176, or 12.66.
            Case LightingSpaceType2010.Office_OpenPlan
                If _rcr > 4.0 Then
                    _LPD = 0.98 + (0.98 * _factor)
                Else
                    _LPD = 0.98
                End If
            ' Restrooms share base 0.98 with open plan offices but use limit 8, not 4. At rcr 6
            ' the office is raised to 12.66 while restrooms stay at 10.55.
            Case LightingSpaceType2010.Restrooms
                If _rcr > 8.0 Then
                    _LPD = 0.98 + (0.98 * _factor)
                Else
                    _LPD = 0.98
                End If
            ' SalesArea and Retail_SalesArea below have identical branches, 1.68 with limit 6,
            ' giving 18.08 or 21.70.
            Case LightingSpaceType2010.SalesArea
                If _rcr > 6.0 Then
                    _LPD = 1.68 + (1.68 * _factor)
                Else
                    _LPD = 1.68
                End If
            Case LightingSpaceType2010.Stairway
                ' Stairway has the highest limit in the table. At rcr 10 it keeps 0.69 (7.43); at
                ' 10.5 it gets 0.828 (8.91).
                If _rcr > 10.0 Then
                    _LPD = 0.69 + (0.69 * _factor)
                Else
                    _LPD = 0.69
                End If
            ' Storage gives 0.63 (6.78), or 0.756 (8.14) above rcr 6.
            Case LightingSpaceType2010.Storage
                If _rcr > 6.0 Then
                    _LPD = 0.63 + (0.63 * _factor)
                Else
                    _LPD = 0.63
                End If
            ' The workshop gives 1.59 (17.11), or 1.908 (20.54) above rcr 6.
            Case LightingSpaceType2010.Workshop
                If _rcr > 6.0 Then
                    _LPD = 1.59 + (1.59 * _factor)
                Else
                    _LPD = 1.59
                End If
            ' Automotive service and repair gives 0.67 (7.21), or 0.804 (8.65) above rcr 4.
            Case LightingSpaceType2010.Automotive_ServiceRepair
                If _rcr > 4.0 Then
                    _LPD = 0.67 + (0.67 * _factor)
                Else
                    _LPD = 0.67
                End If
            ' The banking activity area gives 1.38 (14.85), or 1.656 (17.83) above rcr 6.
            Case LightingSpaceType2010.BankOffice_BankingActivityArea
                If _rcr > 6.0 Then
                    _LPD = 1.38 + (1.38 * _factor)
                Else
                    _LPD = 1.38
                End If
            ' Convention centre seating gives 0.82 (8.83), or 0.984 (10.59) above rcr 4.
            Case LightingSpaceType2010.ConventionCenter_AudienceSeating
                If _rcr > 4.0 Then
                    _LPD = 0.82 + (0.82 * _factor)
                Else
                    _LPD = 0.82
                End If
            ' The exhibit space gives 1.45 (15.61), or 1.74 (18.73) above rcr 4.
            Case LightingSpaceType2010.ConventionCenter_ExhibitSpace
                If _rcr > 4.0 Then
                    _LPD = 1.45 + (1.45 * _factor)
                Else
                    _LPD = 1.45
                End If
            ' The courtroom gives 1.72 (18.51), or 2.064 (22.22) above rcr 6.
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_Courtroom
                If _rcr > 6.0 Then
                    _LPD = 1.72 + (1.72 * _factor)
                Else
                    _LPD = 1.72
                End If
            ' Confinement cells use limit 6: 1.1 stays 11.84 up to rcr 6 and becomes 1.32, or
            ' 14.21, above it.
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_ConfinementCells
                If _rcr > 6.0 Then
                    _LPD = 1.1 + (1.1 * _factor)
                Else
                    _LPD = 1.1
                End If
            ' Judges' chambers use limit 8: 1.17 (12.59), or 1.404 (15.11) when raised.
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_JudgesChambers
                If _rcr > 8.0 Then
                    _LPD = 1.17 + (1.17 * _factor)
                Else
                    _LPD = 1.17
                End If
            ' Penitentiary seating gives 0.43 (4.63), or 0.516 (5.55) above rcr 4. Gymnasium and
            ' sports arena seating share the same base.
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryAudienceSeating
                If _rcr > 4.0 Then
                    _LPD = 0.43 + (0.43 * _factor)
                Else
                    _LPD = 0.43
                End If
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryClassroom
                If _rcr > 4.0 Then
                    _LPD = 1.34 + (1.34 * _factor)
                Else
                    _LPD = 1.34
                End If
            ' Penitentiary dining uses limit 6, unlike the three general dining types, which use
            ' 4.
            Case LightingSpaceType2010.CourthousePoliceStationPenitentiary_PenitentiaryDining
                If _rcr > 6.0 Then
                    _LPD = 1.07 + (1.07 * _factor)
                Else
                    _LPD = 1.07
                End If
            ' The dormitory uses limit 8: 0.38 is 4.09, and 0.456, or 4.91, when rcr exceeds 8.
            Case LightingSpaceType2010.Dormitory_LivingQuarters
                If _rcr > 8.0 Then
                    _LPD = 0.38 + (0.38 * _factor)
                Else
                    _LPD = 0.38
                End If
            ' The engine room gives 0.56 (6.03), or 0.672 (7.23) above rcr 4.
            Case LightingSpaceType2010.FireStation_EngineRoom
                If _rcr > 4.0 Then
                    _LPD = 0.56 + (0.56 * _factor)
                Else
                    _LPD = 0.56
                End If
            ' The sleeping quarters give 0.25 (2.69), or 0.3 (3.23) above rcr 6.
            Case LightingSpaceType2010.FireStation_SleepingQuarters
                If _rcr > 6.0 Then
                    _LPD = 0.25 + (0.25 * _factor)
                Else
                    _LPD = 0.25
                End If
            Case LightingSpaceType2010.GymnasiumFitnessCenter_FitnessArea
                If _rcr > 4.0 Then
                    _LPD = 0.72 + (0.72 * _factor)
                Else
                    _LPD = 0.72
                End If
            Case LightingSpaceType2010.GymnasiumFitnessCenter_GymnasiumAudienceSeating
                If _rcr > 6.0 Then
                    _LPD = 0.43 + (0.43 * _factor)
                Else
                    _LPD = 0.43
                End If
            ' The playing area gives 1.2 (12.92), or 1.44 (15.50) above rcr 4. Court sports class
            ' 3 has the same branch.
            Case LightingSpaceType2010.GymnasiumFitnessCenter_PlayingArea
                If _rcr > 4.0 Then
                    _LPD = 1.2 + (1.2 * _factor)
                Else
                    _LPD = 1.2
                End If
            ' Like the plain corridor, this is raised only by the wildcard 50: 0.89 (9.58) becomes
            ' 1.068 (11.50).
            Case LightingSpaceType2010.Hospital_CorridorTransition
                If _isWildcardRCR Then
                    _LPD = 0.89 + (0.89 * _factor)
                Else
                    _LPD = 0.89
                End If
            ' Hospital emergency gives 2.26 (24.33), or 2.712 (29.19) above rcr 6.
            Case LightingSpaceType2010.Hospital_Emergency
                If _rcr > 6.0 Then
                    _LPD = 2.26 + (2.26 * _factor)
                Else
                    _LPD = 2.26
                End If
            ' Exam and treatment is the only hospital room with limit 8: 1.66 (17.87), or 1.992
            ' (21.44) when raised.
            Case LightingSpaceType2010.Hospital_ExamTreatment
                If _rcr > 8.0 Then
                    _LPD = 1.66 + (1.66 * _factor)
                Else
                    _LPD = 1.66
                End If
            ' Hospital laundry is the only hospital room with limit 4: 0.6 (6.46), or 0.72 (7.75)
            ' when raised.
            Case LightingSpaceType2010.Hospital_LaundryWashing
                If _rcr > 4.0 Then
                    _LPD = 0.6 + (0.6 * _factor)
                Else
                    _LPD = 0.6
                End If
            Case LightingSpaceType2010.Hospital_LoungeRecreation
                If _rcr > 6.0 Then
                    _LPD = 1.07 + (1.07 * _factor)
                Else
                    _LPD = 1.07
                End If
            Case LightingSpaceType2010.Hospital_MedicalSupply
                If _rcr > 6.0 Then
                    _LPD = 1.27 + (1.27 * _factor)
                Else
                    _LPD = 1.27
                End If
            Case LightingSpaceType2010.Hospital_Nursery
                If _rcr > 6.0 Then
                    _LPD = 0.88 + (0.88 * _factor)
                Else
                    _LPD = 0.88
                End If
            Case LightingSpaceType2010.Hospital_NursesStation
                If _rcr > 6.0 Then
                    _LPD = 0.87 + (0.87 * _factor)
                Else
                    _LPD = 0.87
                End If
            ' The operating room gives 1.89 (20.34), or 2.268 (24.41) above rcr 6.
            Case LightingSpaceType2010.Hospital_OperatingRoom
                If _rcr > 6.0 Then
                    _LPD = 1.89 + (1.89 * _factor)
                Else
                    _LPD = 1.89
                End If
            Case LightingSpaceType2010.Hospital_PatientRoom
                If _rcr > 6.0 Then
                    _LPD = 0.62 + (0.62 * _factor)
                Else
                    _LPD = 0.62
                End If
            Case LightingSpaceType2010.Hospital_Pharmacy
                If _rcr > 6.0 Then
                    _LPD = 1.14 + (1.14 * _factor)
                Else
                    _LPD = 1.14
                End If
            Case LightingSpaceType2010.Hospital_PhysicalTherapy
                If _rcr > 6.0 Then
                    _LPD = 0.91 + (0.91 * _factor)
                Else
                    _LPD = 0.91
                End If
            Case LightingSpaceType2010.Hospital_RadiologyImaging
                If _rcr > 6.0 Then
                    _LPD = 1.32 + (1.32 * _factor)
                Else
                    _LPD = 1.32
                End If
            Case LightingSpaceType2010.Hospital_Recovery
                If _rcr > 6.0 Then
                    _LPD = 1.15 + (1.15 * _factor)
                Else
                    _LPD = 1.15
                End If
            Case LightingSpaceType2010.HotelHighwayLodging_HotelDining
                If _rcr > 4.0 Then
                    _LPD = 0.82 + (0.82 * _factor)
                Else
                    _LPD = 0.82
                End If
            ' Hotel guest rooms share base 1.11 with enclosed offices but use limit 6 instead of
            ' 8. At rcr 7 the guest room is raised to 14.34 while the office stays at 11.95.
            Case LightingSpaceType2010.HotelHighwayLodging_HotelGuestRooms
                If _rcr > 6.0 Then
                    _LPD = 1.11 + (1.11 * _factor)
                Else
                    _LPD = 1.11
                End If
            Case LightingSpaceType2010.HotelHighwayLodging_HotelLobby
                If _rcr > 4.0 Then
                    _LPD = 1.06 + (1.06 * _factor)
                Else
                    _LPD = 1.06
                End If
            Case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingDining
                If _rcr > 4.0 Then
                    _LPD = 0.88 + (0.88 * _factor)
                Else
                    _LPD = 0.88
                End If
            ' Highway lodging guest rooms give 0.75 (8.07), or 0.9 (9.69) above rcr 6, lower than
            ' hotel guest rooms.
            Case LightingSpaceType2010.HotelHighwayLodging_HighwayLodgingGuestRooms
                If _rcr > 6.0 Then
                    _LPD = 0.75 + (0.75 * _factor)
                Else
                    _LPD = 0.75
                End If
            Case LightingSpaceType2010.Library_CardFileCataloging
                If _rcr > 4.0 Then
                    _LPD = 0.72 + (0.72 * _factor)
                Else
                    _LPD = 0.72
                End If
            Case LightingSpaceType2010.Library_ReadingArea
                If _rcr > 4.0 Then
                    _LPD = 0.93 + (0.93 * _factor)
                Else
                    _LPD = 0.93
                End If
            ' Library stacks give 1.71 (18.41), or 2.052 (22.09) above rcr 4.
            Case LightingSpaceType2010.Library_Stacks
                If _rcr > 4.0 Then
                    _LPD = 1.71 + (1.71 * _factor)
                Else
                    _LPD = 1.71
                End If
            ' Also wildcard-only: 0.41 (4.41) becomes 0.492 (5.30) when rcr is exactly 50.
            Case LightingSpaceType2010.Manufacturing_CorridorTransition
                If _isWildcardRCR Then
                    _LPD = 0.41 + (0.41 * _factor)
                Else
                    _LPD = 0.41
                End If
            Case LightingSpaceType2010.Manufacturing_DetailedManufacturing
                If _rcr > 4.0 Then
                    _LPD = 1.29 + (1.29 * _factor)
                Else
                    _LPD = 1.29
                End If
            Case LightingSpaceType2010.Manufacturing_EquipmentRoom
                If _rcr > 6.0 Then
                    _LPD = 0.95 + (0.95 * _factor)
                Else
                    _LPD = 0.95
                End If
            ' Extra high bay, at 1.05, is lower than high bay at 1.23 and low bay at 1.19. All
            ' three use limit 4.
            Case LightingSpaceType2010.Manufacturing_ExtraHighBay
                If _rcr > 4.0 Then
                    _LPD = 1.05 + (1.05 * _factor)
                Else
                    _LPD = 1.05
                End If
            Case LightingSpaceType2010.Manufacturing_HighBay
                If _rcr > 4.0 Then
                    _LPD = 1.23 + (1.23 * _factor)
                Else
                    _LPD = 1.23
                End If
            Case LightingSpaceType2010.Manufacturing_LowBay
                If _rcr > 4.0 Then
                    _LPD = 1.19 + (1.19 * _factor)
                Else
                    _LPD = 1.19
                End If
            ' The two museum rows use limit 6, with bases of 1.05 and 1.02 returning 11.30 and
            ' 10.98.
            Case LightingSpaceType2010.Museum_GeneralExhibition
                If _rcr > 6.0 Then
                    _LPD = 1.05 + (1.05 * _factor)
                Else
                    _LPD = 1.05
                End If
            Case LightingSpaceType2010.Museum_Restoration
                If _rcr > 6.0 Then
                    _LPD = 1.02 + (1.02 * _factor)
                Else
                    _LPD = 1.02
                End If
            ' This is the smallest 2010 value: 0.19 becomes 2.05, or 2.45 when rcr exceeds 4.
            Case LightingSpaceType2010.ParkingGarage_GarageArea
                If _rcr > 4.0 Then
                    _LPD = 0.19 + (0.19 * _factor)
                Else
                    _LPD = 0.19
                End If
            Case LightingSpaceType2010.PostOffice_SortingArea
                If _rcr > 4.0 Then
                    _LPD = 0.94 + (0.94 * _factor)
                Else
                    _LPD = 0.94
                End If
            ' Religious audience seating and worship share 1.53 with limit 4: 16.47, or 1.836
            ' (19.76) when raised.
            Case LightingSpaceType2010.ReligiousBuildings_AudienceSeating
                If _rcr > 4.0 Then
                    _LPD = 1.53 + (1.53 * _factor)
                Else
                    _LPD = 1.53
                End If
            Case LightingSpaceType2010.ReligiousBuildings_FellowshipHall
                If _rcr > 4.0 Then
                    _LPD = 0.64 + (0.64 * _factor)
                Else
                    _LPD = 0.64
                End If
            Case LightingSpaceType2010.ReligiousBuildings_WorshipPulpitChoir
                If _rcr > 4.0 Then
                    _LPD = 1.53 + (1.53 * _factor)
                Else
                    _LPD = 1.53
                End If
            ' Retail dressing rooms use limit 8: 0.87 (9.36), or 1.044 (11.24) when raised.
            Case LightingSpaceType2010.Retail_DressingFittingRoom
                If _rcr > 8.0 Then
                    _LPD = 0.87 + (0.87 * _factor)
                Else
                    _LPD = 0.87
                End If
            Case LightingSpaceType2010.Retail_MallConcourse
                If _rcr > 4.0 Then
                    _LPD = 1.1 + (1.1 * _factor)
                Else
                    _LPD = 1.1
                End If
            Case LightingSpaceType2010.Retail_SalesArea
                If _rcr > 6.0 Then
                    _LPD = 1.68 + (1.68 * _factor)
                Else
                    _LPD = 1.68
                End If
            Case LightingSpaceType2010.SportsArena_AudienceSeating
                If _rcr > 4.0 Then
                    _LPD = 0.43 + (0.43 * _factor)
                Else
                    _LPD = 0.43
                End If
            ' The court sports classes rise from class 4 at 0.72 (7.75) through 1.2 and 1.92 to
            ' class 1 at 3.01, and all use limit 4.
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass4
                If _rcr > 4.0 Then
                    _LPD = 0.72 + (0.72 * _factor)
                Else
                    _LPD = 0.72
                End If
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass3
                If _rcr > 4.0 Then
                    _LPD = 1.2 + (1.2 * _factor)
                Else
                    _LPD = 1.2
                End If
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass2
                If _rcr > 4.0 Then
                    _LPD = 1.92 + (1.92 * _factor)
                Else
                    _LPD = 1.92
                End If
            ' This is the largest 2010 value: 3.01 becomes 32.40, or 3.612 (38.88) when rcr
            ' exceeds 4.
            Case LightingSpaceType2010.SportsArena_CourtSportsArenaClass1
                If _rcr > 4.0 Then
                    _LPD = 3.01 + (3.01 * _factor)
                Else
                    _LPD = 3.01
                End If
            Case LightingSpaceType2010.SportsArena_RingSportsArena
                If _rcr > 4.0 Then
                    _LPD = 2.68 + (2.68 * _factor)
                Else
                    _LPD = 2.68
                End If
            ' The four transportation rows all use limit 4. The concourse at 0.36 (3.87) is the
            ' lowest and the ticket counter at 1.08 (11.63) the highest.
            Case LightingSpaceType2010.Transportation_AirTrainBusBaggageArea
                If _rcr > 4.0 Then
                    _LPD = 0.76 + (0.76 * _factor)
                Else
                    _LPD = 0.76
                End If
            Case LightingSpaceType2010.Transportation_AirportConcourse
                If _rcr > 4.0 Then
                    _LPD = 0.36 + (0.36 * _factor)
                Else
                    _LPD = 0.36
                End If
            Case LightingSpaceType2010.Transportation_AudienceSeating
                If _rcr > 4.0 Then
                    _LPD = 0.54 + (0.54 * _factor)
                Else
                    _LPD = 0.54
                End If
            Case LightingSpaceType2010.Transportation_TerminalTicketCounter
                If _rcr > 4.0 Then
                    _LPD = 1.08 + (1.08 * _factor)
                Else
                    _LPD = 1.08
                End If
            ' Fine material storage uses limit 6: 0.95 (10.23), or 1.14 (12.27) when raised.
            ' Medium and bulky storage uses 4.
            Case LightingSpaceType2010.Warehouse_FineMaterialStorage
                If _rcr > 6.0 Then
                    _LPD = 0.95 + (0.95 * _factor)
                Else
                    _LPD = 0.95
                End If
            Case LightingSpaceType2010.Warehouse_MediumBulkyMaterialStorage
                If _rcr > 4.0 Then
                    _LPD = 0.58 + (0.58 * _factor)
                Else
                    _LPD = 0.58
                End If

        End Select
        ' One scaling step for every row, so the literals above stay in the table's own unit.
        ' Example: Office_OpenPlan 0.98 leaves as 10.55, or 12.66 when raised.
        _LPD *= 10.7639104

        Return _LPD
    End Function

#End Region

#Region "2013"
    ''' <summary>
    ''' ASHRAE 90.1 2007 and 2010 is in W / sq. m.
    ''' ASHRAE 90.1 2013 is W / sq. m.
    ''' ASHRAE 90.1 2016 is W / sq. ft.
    ''' changed to LPD to W / ft2 vs. W / m2 b/c of confusion between LPD and W/m2 for interior and exterior lighting respectively
    ''' affects LPD-2007, LPD-2010, and LPD-2013
    ''' </summary>
    ''' <param name="_type"></param>
    ''' <returns></returns>
    Public Function LightingSpaceType2013LPD(_type As LightingSpaceType2013, _rcr As Single, _height As Single) As Double

        ' Every branch of the Select below assigns this variable, so the initial 0 is never the
        ' result on its own.
        Dim _LPD As Double = 0.0
        ' _factor is a Single, so the raise equals 1.2 times the base only up to the Single
        ' rounding of 0.2. That error is far below the precision of any table value.
        Dim _factor As Single = 0.2
        Dim _isWildcardRCR As Boolean = False
        ' Exactly 50 is the wildcard RCR, the only value that raises the four corridor types. It
        ' is larger than every RCR listed in GetLightingTypeProperties (the largest is Stairwell's
        ' 10), so it raises every other listed type as well.
        If _rcr = 50 Then
            _isWildcardRCR = True
        End If

        ' The properties are read once, before the Select. Unassigned and Various ignore them and
        ' return 0; every other branch takes its base LPD and, outside the corridor and atrium
        ' Cases, its RCR limit from this object.
        Dim _props As LightingTypeProperties = GetLightingTypeProperties(_type)

        ' Unassigned and Various return 0 whatever rcr and height are. The properties read above
        ' are not used for them.
        Select Case _type
            ' Unassigned and Various carry RCR -1 in the table, so if they fell to Case Else a
            ' non-negative rcr would raise their 0 to 0. Listing them here makes the zero
            ' explicit.
            Case LightingSpaceType2013.Unassigned, LightingSpaceType2013.Various
                _LPD = 0.0

            Case LightingSpaceType2013.Atrium_First20ft, LightingSpaceType2013.Atrium_Second20ft
                ' 3.28084 is feet per metre. Atrium allowances grow linearly with _height and skip
                ' the RCR check. First20ft and Second20ft share the rate 0.03: height 6 gives
                ' 0.5906, which is 6.357 after scaling.
                _LPD = _props.LPD * 3.28084 * _height
            Case LightingSpaceType2013.Atrium_Above40ft
                ' The 0.4 is added before the final scaling, so it contributes 4.31 to the result.
                ' Height 15 gives 0.4 + 0.984 = 1.384, which is 14.90 after scaling.
                _LPD = 0.4 + (_props.LPD * 3.28084 * _height) '0.02 W / sq. m * h, W (sq. m) constant .4

            ' These four types carry RCR -1 in the properties table. Their limit is never
            ' compared; only the wildcard 50 raises them. If they fell to Case Else, any rcr of 0
            ' or more would exceed -1 and raise them.
            Case LightingSpaceType2013.CorridorTransition_VisuallyImpaired, LightingSpaceType2013.CorridorTransition_Hospital, LightingSpaceType2013.CorridorTransition_Manufacturing, LightingSpaceType2013.CorridorTransition_AllOther
                ' The all-other corridor gives 0.66 (7.10), or 0.792 (8.53) only at exactly 50.
                ' The hospital corridor gives 0.99 (10.66), or 1.188 (12.79).
                If _isWildcardRCR Then
                    _LPD = _props.LPD + (_props.LPD * _factor)
                Else
                    _LPD = _props.LPD
                End If

            ' An rcr below 4 never raises a listed row here, because the smallest non-negative RCR
            ' in the table is 4.
            Case Else
                ' The test is strictly greater than, so an rcr equal to the type's RCR keeps the
                ' base value. Example: Office_OpenPlan (0.98, RCR 4) gives 10.55 at rcr 4, and
                ' 0.98 × 1.2 = 1.176, or 12.66, at rcr 5. A type added with RCR -1 needs its own
                ' Case above, or any non-negative rcr would raise it here.
                If _rcr > _props.RCR Then
                    _LPD = _props.LPD + (_props.LPD * _factor)
                Else
                    _LPD = _props.LPD
                End If
        End Select

        ' Scaling is applied after every branch, including the atrium height products and the
        ' raised values. The zero results for Unassigned and Various stay zero.
        _LPD *= 10.7639104

        ' Results depend only on the arguments and on the current table row, so the same inputs
        ' always give the same figure.
        Return _LPD
    End Function

    ''' <summary>
    ''' Builds a new LightingTypeProperties on every call and reads the localized name from
    ''' resources at that moment. The string and first two numbers are what LightingSpaceType2013LPD
    ''' reads back as Name, LPD and RCR. The nine CtrlReq values that follow are the space's control
    ''' requirements. All arguments are positional, so a new row is safest copied from a neighbour
    ''' and edited column by column.
    ''' </summary>
    Public Function GetLightingTypeProperties(_type As LightingSpaceType2013) As LightingTypeProperties
        ' Every path through the Select assigns this variable, Case Else included, so the function
        ' never returns an unassigned value.
        Dim _props As LightingTypeProperties

        Select Case _type
            'Begin 2013 Update
            Case LightingSpaceType2013.Unassigned
                ' Unassigned and Various carry LPD 0, RCR -1 and nine Blank requirements, so they
                ' add neither allowance nor control obligations.
                _props = New LightingTypeProperties(rm.GetString("LBL_DashUnassignedDash"), 0.0, -1, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank)
            Case LightingSpaceType2013.Various
                _props = New LightingTypeProperties(rm.GetString("LBL_Various"), 0.0, -1, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank)
            Case LightingSpaceType2013.Atrium_First20ft
                ' The atrium rows use RCR -1 because their allowance comes from height; the RCR
                ' column is never compared for them. First20ft differs from Second20ft only in the
                ' fourth requirement, Blank here and Req there.
                _props = New LightingTypeProperties(rm.GetString("LBL_Atrium_First20ft"), 0.03, -1, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            ' The second band carries the same rate as the first, so an atrium's height is not
            ' split between the two bands here. Each band gives rate × height on its own.
            Case LightingSpaceType2013.Atrium_Second20ft
                _props = New LightingTypeProperties(rm.GetString("LBL_Atrium_Second20ft"), 0.03, -1, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Only this atrium band gets the 0.4 constant in LightingSpaceType2013LPD. The RCR
            ' column here is ignored because the atrium Case in that function never reads it.
            Case LightingSpaceType2013.Atrium_Above40ft
                ' Above40ft has the rate 0.02, lower than the 0.03 of the first two bands.
                ' LightingSpaceType2013LPD adds the 0.4 constant on top of it.
                _props = New LightingTypeProperties(rm.GetString("LBL_Atrium_Above40ft"), 0.02, -1, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            Case LightingSpaceType2013.AudienceSeatingArea_Auditorium
                ' Auditorium seating is 0.63 with RCR 6: rcr 6 gives 6.78 after scaling and rcr 7
                ' gives 0.756, or 8.14.
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_Auditorium"), 0.63, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Convention centre seating is 0.82 with RCR 4, giving 8.83, or 10.59 above RCR 4.
            Case LightingSpaceType2013.AudienceSeatingArea_ConventionCenter
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_ConventionCenter"), 0.82, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Gymnasium seating is 0.65 with RCR 6, giving 7.00, or 8.40 when raised.
            Case LightingSpaceType2013.AudienceSeatingArea_Gymnasium
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_Gymnasium"), 0.65, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.AudienceSeatingArea_MotionPictureTheater
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_MotionPictureTheater"), 1.14, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.AudienceSeatingArea_Penitentiary
                ' Penitentiary seating leaves the fourth requirement Blank, as do the sports arena
                ' and all-other seating rows. The remaining seating rows set it to Req.
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_Penitentiary"), 0.28, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Performing arts seating has the highest seating RCR, 8. Its 2.43 gives 26.16 up to
            ' rcr 8 and 31.39 above it.
            Case LightingSpaceType2013.AudienceSeatingArea_PerformingArtsTheater
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_PerformingArtsTheater"), 2.43, 8, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.AudienceSeatingArea_ReligousFacility
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_ReligousFacility"), 1.53, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.AudienceSeatingArea_SportsArena
                ' This row leaves the fourth requirement Blank; the auditorium, convention centre,
                ' gymnasium, theatre and religious rows set it to Req.
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_SportsArena"), 0.43, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.AudienceSeatingArea_AllOther
                ' AllOther carries the same LPD, RCR and requirements as SportsArena. Only the
                ' localized name differs, so the two Cases cannot be told apart by value.
                _props = New LightingTypeProperties(rm.GetString("LBL_AudienceSeatingArea_AllOther"), 0.43, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            ' Banking is 1.01 with RCR 6: 10.87, or 1.212 (13.05) when raised.
            Case LightingSpaceType2013.BankingActivityArea
                _props = New LightingTypeProperties(rm.GetString("LBL_BankingActivityArea"), 1.01, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            ' Penitentiary classrooms are 1.34 and all-other classrooms 1.24. Both use RCR 4 and
            ' the same requirements, so only the LPD separates them.
            Case LightingSpaceType2013.ClassroomLectureTraining_Penitentiary
                _props = New LightingTypeProperties(rm.GetString("LBL_ClassroomLectureTraining_Penitentiary"), 1.34, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.ClassroomLectureTraining_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_ClassroomLectureTraining_AllOther"), 1.24, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.ConferenceMeetingMultipurpose
                ' The last two requirements are Req and Blank rather than Add2 and Add2.
                ' CopyPrintRoom, LockerRoom, both lounges, the smaller enclosed office, two
                ' restroom rows, mid-size storage and the two dressing rooms share this pattern.
                _props = New LightingTypeProperties(rm.GetString("LBL_ConferenceMeetingMultipurpose"), 1.23, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)

            ' Confinement cells are 0.81 with RCR 6, giving 8.72.
            Case LightingSpaceType2013.ConfinementCells
                _props = New LightingTypeProperties(rm.GetString("LBL_ConfinementCells"), 0.81, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The copy and print room is 0.72 with RCR 6: 7.75, or 9.30 above RCR 6.
            Case LightingSpaceType2013.CopyPrintRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_CopyPrintRoom"), 0.72, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)

            Case LightingSpaceType2013.CorridorTransition_VisuallyImpaired
                ' The corridor rows leave the second to fourth requirements Blank. The seventh is
                ' Req for VisuallyImpaired and AllOther, Add2 for Hospital and Blank for
                ' Manufacturing.
                _props = New LightingTypeProperties(rm.GetString("LBL_CorridorTransition_VisuallyImpaired"), 0.92, -1, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.CorridorTransition_Hospital
                _props = New LightingTypeProperties(rm.GetString("LBL_CorridorTransition_Hospital"), 0.99, -1, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2, CtrlReq.Add2)

            Case LightingSpaceType2013.CorridorTransition_Manufacturing
                ' Manufacturing has the lowest corridor LPD at 0.41. Raised by the wildcard it
                ' becomes 0.492, which is 5.30 after scaling.
                _props = New LightingTypeProperties(rm.GetString("LBL_CorridorTransition_Manufacturing"), 0.41, -1, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.CorridorTransition_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_CorridorTransition_AllOther"), 0.66, -1, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)

            ' Courtroom keeps the 2010 figures, 1.72 with RCR 6, so both editions return 18.51, or
            ' 22.22 when raised.
            Case LightingSpaceType2013.Courtroom
                _props = New LightingTypeProperties(rm.GetString("LBL_Courtroom"), 1.72, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The computer room is 1.71 with RCR 4, giving 18.41.
            Case LightingSpaceType2013.ComputerRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_ComputerRoom"), 1.71, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            ' Penitentiary dining is the only dining row with RCR 6. The other five use 4.
            Case LightingSpaceType2013.DiningArea_Penitentiary
                _props = New LightingTypeProperties(rm.GetString("LBL_DiningArea_Penitentiary"), 0.96, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.DiningArea_VisuallyImpaired
                ' DiningArea_VisuallyImpaired is 2.65, about four times the all-other dining value
                ' of 0.65. Both share RCR 4.
                _props = New LightingTypeProperties(rm.GetString("LBL_DiningArea_VisuallyImpaired"), 2.65, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.DiningArea_BarLoungeLeisureDining
                _props = New LightingTypeProperties(rm.GetString("LBL_DiningArea_BarLoungeLeisureDining"), 1.07, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' CafeteriaFastFood and DiningArea_AllOther have identical LPD, RCR and requirements,
            ' 0.65, 4 and the same nine values. Only the resource key differs.
            Case LightingSpaceType2013.DiningArea_CafeteriaFastFood
                _props = New LightingTypeProperties(rm.GetString("LBL_DiningArea_CafeteriaFastFood"), 0.65, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.DiningArea_FamilyDining
                _props = New LightingTypeProperties(rm.GetString("LBL_DiningArea_FamilyDining"), 0.89, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.DiningArea_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_DiningArea_AllOther"), 0.65, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            Case LightingSpaceType2013.ElectricalMechanical
                ' ElectricalMechanical sets only the first, fifth and sixth requirements. Every
                ' other column is Blank.
                _props = New LightingTypeProperties(rm.GetString("LBL_ElectricalMechanical"), 0.42, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank)
            ' The emergency vehicle garage leaves the fourth requirement Blank. It is 0.56 with
            ' RCR 4, giving 6.03.
            Case LightingSpaceType2013.EmergencyVehicleGarage
                _props = New LightingTypeProperties(rm.GetString("LBL_EmergencyVehicleGarage"), 0.56, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Food preparation is 1.21 with RCR 6: 13.02, or 15.63 when raised.
            Case LightingSpaceType2013.FoodPreparationArea
                _props = New LightingTypeProperties(rm.GetString("LBL_FoodPreparationArea"), 1.21, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.GuestRoom
                ' GuestRoom uses RCR 6 and the common Add1, Add1 and Add2, Add2 requirement
                ' pattern: 0.91 becomes 9.80.
                _props = New LightingTypeProperties(rm.GetString("LBL_GuestRoom"), 0.91, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Laboratory classrooms set the seventh requirement to Req and are 1.43 (15.39). The
            ' all-other laboratory below leaves it Blank and is 1.81 (19.48).
            Case LightingSpaceType2013.Laboratory_Classrooms
                _props = New LightingTypeProperties(rm.GetString("LBL_Laboratory_Classrooms"), 1.43, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Laboratory_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_Laboratory_AllOther"), 1.81, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.LaundryWashingArea
                _props = New LightingTypeProperties(rm.GetString("LBL_LaundryWashingArea"), 0.6, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The interior loading dock is 0.47 with RCR 6, giving 5.06, and it leaves the fourth
            ' requirement Blank.
            Case LightingSpaceType2013.LoadingDockInterior
                _props = New LightingTypeProperties(rm.GetString("LBL_LoadingDockInterior"), 0.47, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
                'CtrlReqs changed b/c of interpretation.
            Case LightingSpaceType2013.Lobby_VisuallyImpaired
                ' The lobby rows leave the second to fourth requirements Blank. The seventh is Req
                ' for VisuallyImpaired, PerformingArtsTheater and AllOther, and Blank for
                ' Elevator, Hotel and MotionPictureTheater.
                _props = New LightingTypeProperties(rm.GetString("LBL_Lobby_VisuallyImpaired"), 1.8, 4, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            ' The elevator lobby and the performing arts lobby are the only lobby rows with RCR 6.
            ' The other four use 4.
            Case LightingSpaceType2013.Lobby_Elevator
                _props = New LightingTypeProperties(rm.GetString("LBL_Lobby_Elevator"), 0.64, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Lobby_Hotel
                _props = New LightingTypeProperties(rm.GetString("LBL_Lobby_Hotel"), 1.06, 4, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Lobby_MotionPictureTheater
                _props = New LightingTypeProperties(rm.GetString("LBL_Lobby_MotionPictureTheater"), 0.59, 4, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Lobby_PerformingArtsTheater
                _props = New LightingTypeProperties(rm.GetString("LBL_Lobby_PerformingArtsTheater"), 2.0, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Lobby_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_Lobby_AllOther"), 0.9, 4, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)

            Case LightingSpaceType2013.LockerRoom
                ' The locker room ends with Req and Blank and uses RCR 6: 0.75 becomes 8.07, or
                ' 9.69 when raised.
                _props = New LightingTypeProperties(rm.GetString("LBL_LockerRoom"), 0.75, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
            ' The healthcare lounge is 0.92 with RCR 6 (9.90), while the all-other lounge is 0.73
            ' with RCR 4 (7.86). Both end with Req and Blank.
            Case LightingSpaceType2013.LoungeBreakroom_Healthcare
                _props = New LightingTypeProperties(rm.GetString("LBL_LoungeBreakroom_Healthcare"), 0.92, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
            Case LightingSpaceType2013.LoungeBreakroom_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_LoungeBreakroom_AllOther"), 0.73, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)

            Case LightingSpaceType2013.Office_EnclosedLessThanEqual250ft2
                ' The two enclosed office rows share LPD 1.11 and RCR 8. They differ only in the
                ' last two requirements: Req and Blank up to 250 ft², Add2 and Add2 above it.
                ' Merging them would lose that difference.
                _props = New LightingTypeProperties(rm.GetString("LBL_Office_EnclosedLessThanEqual250ft2"), 1.11, 8, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
            Case LightingSpaceType2013.Office_EnclosedGreaterThan250ft2
                _props = New LightingTypeProperties(rm.GetString("LBL_Office_EnclosedGreaterThan250ft2"), 1.11, 8, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The open plan office ends with Add2 and Add2, like the larger enclosed office.
            Case LightingSpaceType2013.Office_OpenPlan
                _props = New LightingTypeProperties(rm.GetString("LBL_Office_OpenPlan"), 0.98, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            Case LightingSpaceType2013.ParkingAreaInterior
                ' Parking has the smallest 2013 LPD, 0.19, which is 2.05 after scaling, or 2.45
                ' above RCR 4.
                _props = New LightingTypeProperties(rm.GetString("LBL_ParkingAreaInterior"), 0.19, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The pharmacy is 1.68 with RCR 6, giving 18.08.
            Case LightingSpaceType2013.PharmacyArea
                _props = New LightingTypeProperties(rm.GetString("LBL_PharmacyArea"), 1.68, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            'CtrlReqs changed b/c of interpretation.
            Case LightingSpaceType2013.Restrooms_VisuallyImpaired
                ' Both restroom rows leave the first requirement Blank, unlike most rows. They
                ' differ only in LPD, 1.21 against 0.98.
                _props = New LightingTypeProperties(rm.GetString("LBL_Restrooms_VisuallyImpaired"), 1.21, 8, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
            Case LightingSpaceType2013.Restrooms_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_Restrooms_AllOther"), 0.98, 8, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)

            Case LightingSpaceType2013.SalesArea
                ' SalesArea leaves the fifth requirement Blank; only Retail_DressingFittingRoom
                ' does the same.
                _props = New LightingTypeProperties(rm.GetString("LBL_SalesArea"), 1.44, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            ' The general seating area is 0.54 with RCR 4 (5.81) and leaves the fourth requirement
            ' Blank.
            Case LightingSpaceType2013.SeatingAreaGeneral
                _props = New LightingTypeProperties(rm.GetString("LBL_SeatingAreaGeneral"), 0.54, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Stairwell
                ' Stairwell has the highest RCR, 10, and leaves the first three requirements
                ' Blank.
                _props = New LightingTypeProperties(rm.GetString("LBL_Stairwell"), 0.69, 10, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)

                'CtrlReqs changed b/c of interpretation.
            Case LightingSpaceType2013.StorageRoom_LessThan50ft2
                ' The smallest storage rooms get 1.24, about twice the 0.63 of larger rooms. Only
                ' the first requirement and the last two are set.
                _props = New LightingTypeProperties(rm.GetString("LBL_StorageRoom_LessThan50ft2"), 1.24, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.StorageRoom_GreaterThanEqual50ft2AndLessThanEqual1000ft2
                ' This row and StorageRoom_AllOther share 0.63 and RCR 6. They differ in the
                ' seventh requirement and the last two (Blank, Req, Blank here against Req, Add2,
                ' Add2).
                _props = New LightingTypeProperties(rm.GetString("LBL_StorageRoom_GreaterThanEqual50ft2AndLessThanEqual1000ft2"), 0.63, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
            ' The all-other storage room sets the seventh requirement to Req, which the mid-size
            ' row leaves Blank.
            Case LightingSpaceType2013.StorageRoom_AllOther
                _props = New LightingTypeProperties(rm.GetString("LBL_StorageRoom_AllOther"), 0.63, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)

            ' The vehicular maintenance area keeps the 2010 automotive figures, 0.67 with RCR 4,
            ' giving 7.21.
            Case LightingSpaceType2013.VehicularMaintenanceArea
                _props = New LightingTypeProperties(rm.GetString("LBL_VehicularMaintenanceArea"), 0.67, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The workshop is 1.59 with RCR 6, the same as 2010, giving 17.11.
            Case LightingSpaceType2013.Workshop
                _props = New LightingTypeProperties(rm.GetString("LBL_Workshop"), 1.59, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)

            ' The chapel is 2.21 with RCR 4 (23.79). The recreation room below is 2.41 with RCR 6
            ' (25.94).
            Case LightingSpaceType2013.FacilityVisuallyImpaired_Chapel
                _props = New LightingTypeProperties(rm.GetString("LBL_FacilityVisuallyImpaired_Chapel"), 2.21, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.FacilityVisuallyImpaired_RecreationRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_FacilityVisuallyImpaired_RecreationRoom"), 2.41, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
                'End 2013 changes.
            Case LightingSpaceType2013.ConventionCenter_ExhibitSpace
                _props = New LightingTypeProperties(rm.GetString("LBL_ConventionCenter_ExhibitSpace"), 1.45, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Dormitory_LivingQuarters
                ' Dormitory living quarters and fire station sleeping quarters set only the first
                ' requirement.
                _props = New LightingTypeProperties(rm.GetString("LBL_Dormitory_LivingQuarters"), 0.38, 8, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank)
            Case LightingSpaceType2013.FireStation_SleepingQuarters
                ' The sleeping quarters LPD of 0.22 is the lowest non-zero 2013 value after
                ' parking's 0.19.
                _props = New LightingTypeProperties(rm.GetString("LBL_FireStation_SleepingQuarters"), 0.22, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank)
            ' The exercise area is 0.72 and the playing area 1.2. Both use RCR 4 and the same
            ' requirements.
            Case LightingSpaceType2013.GymnasiumFitnessCenter_ExerciseArea
                _props = New LightingTypeProperties(rm.GetString("LBL_GymnasiumFitnessCenter_ExerciseArea"), 0.72, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.GymnasiumFitnessCenter_PlayingArea
                _props = New LightingTypeProperties(rm.GetString("LBL_GymnasiumFitnessCenter_PlayingArea"), 1.2, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_ExamTreatment
                ' The healthcare rows leave the second and third requirements Blank, except
                ' MedicalSupplyRoom, which sets Add1 in both.
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_ExamTreatment"), 1.66, 8, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_ImagingRoom
                ' ImagingRoom and OperatingRoom leave the fifth and sixth requirements Blank,
                ' unlike the other healthcare rows.
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_ImagingRoom"), 1.51, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_MedicalSupplyRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_MedicalSupplyRoom"), 0.74, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Nursery, nurses' station, patient room, physical therapy and recovery all use RCR 6
            ' and share one requirement pattern. They differ only in LPD, from 0.62 for the
            ' patient room to 1.15 for recovery.
            Case LightingSpaceType2013.Healthcare_Nursery
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_Nursery"), 0.88, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_NursesStation
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_NursesStation"), 0.71, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The operating room at 2.48 (26.69) is the highest healthcare row.
            Case LightingSpaceType2013.Healthcare_OperatingRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_OperatingRoom"), 2.48, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_PatientRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_PatientRoom"), 0.62, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_PhysicalTherapy
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_PhysicalTherapy"), 0.91, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Healthcare_Recovery
                _props = New LightingTypeProperties(rm.GetString("LBL_Healthcare_Recovery"), 1.15, 6, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Library stacks set the seventh requirement to Req, and the reading area leaves it
            ' Blank. Both use RCR 4.
            Case LightingSpaceType2013.Library_ReadingArea
                _props = New LightingTypeProperties(rm.GetString("LBL_Library_ReadingArea"), 1.06, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Library_Stacks
                _props = New LightingTypeProperties(rm.GetString("LBL_Library_Stacks"), 1.71, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            ' Detailed manufacturing, extra high bay, high bay and low bay keep their 2010 LPDs
            ' and RCRs. The equipment room is 0.74 here against 0.95 in 2010.
            Case LightingSpaceType2013.Manufacturing_DetailedManufacturing
                _props = New LightingTypeProperties(rm.GetString("LBL_Manufacturing_DetailedManufacturing"), 1.29, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Manufacturing_EquipmentRoom
                _props = New LightingTypeProperties(rm.GetString("LBL_Manufacturing_EquipmentRoom"), 0.74, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Manufacturing_ExtraHighBay
                _props = New LightingTypeProperties(rm.GetString("LBL_Manufacturing_ExtraHighBay"), 1.05, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Manufacturing_HighBay
                _props = New LightingTypeProperties(rm.GetString("LBL_Manufacturing_HighBay"), 1.23, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Manufacturing_LowBay
                _props = New LightingTypeProperties(rm.GetString("LBL_Manufacturing_LowBay"), 1.19, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' The two museum rows keep their 2010 values, 1.05 and 1.02, with RCR 6.
            Case LightingSpaceType2013.Museum_GeneralExhibition
                _props = New LightingTypeProperties(rm.GetString("LBL_Museum_GeneralExhibition"), 1.05, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Museum_Restoration
                _props = New LightingTypeProperties(rm.GetString("LBL_Museum_Restoration"), 1.02, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.PerformingArtsTheater_DressingRoom
                ' This dressing room ends with Req and Blank, like the conference and locker rows,
                ' rather than Add2 and Add2.
                _props = New LightingTypeProperties(rm.GetString("LBL_PerformingArtsTheater_DressingRoom"), 0.61, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
                'CtrlReqs changed b/c of interpretation. 
            Case LightingSpaceType2013.PostOffice_SortingArea
                ' PostOffice_SortingArea sets the seventh requirement to Req; most rows leave it
                ' Blank.
                _props = New LightingTypeProperties(rm.GetString("LBL_PostOffice_SortingArea"), 0.94, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            ' The fellowship hall and worship rows keep their 2010 values, 0.64 and 1.53, with RCR
            ' 4.
            Case LightingSpaceType2013.ReligiousBuildings_FellowshipHall
                _props = New LightingTypeProperties(rm.GetString("LBL_ReligiousBuildings_FellowshipHall"), 0.64, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.ReligiousBuildings_WorshipPulpitChoir
                _props = New LightingTypeProperties(rm.GetString("LBL_ReligiousBuildings_WorshipPulpitChoir"), 1.53, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.Retail_DressingFittingRoom
                ' This row leaves the fifth and seventh requirements Blank and ends with Req and
                ' Blank, a pattern shared with mid-size storage but with Req in the fourth column.
                _props = New LightingTypeProperties(rm.GetString("LBL_Retail_DressingFittingRoom"), 0.71, 8, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Blank)
            ' The mall concourse is 1.1 with RCR 4, unchanged from 2010, giving 11.84.
            Case LightingSpaceType2013.Retail_MallConcourse
                _props = New LightingTypeProperties(rm.GetString("LBL_Retail_MallConcourse"), 1.1, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.SportsArena_CourtSportsArenaClass1
                ' The court sports classes fall from 3.68 for class 1 to 1.2 for class 4. All have
                ' RCR 4, so rcr 5 raises class 1 to 4.416, which is 47.53 after scaling.
                _props = New LightingTypeProperties(rm.GetString("LBL_SportsArena_CourtSportsArenaClass1"), 3.68, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Class 2 at 2.4, class 3 at 1.8 and class 4 at 1.2 share the requirement pattern of
            ' class 1. Class 1 at 3.68 is the largest LPD in this table.
            Case LightingSpaceType2013.SportsArena_CourtSportsArenaClass2
                _props = New LightingTypeProperties(rm.GetString("LBL_SportsArena_CourtSportsArenaClass2"), 2.4, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.SportsArena_CourtSportsArenaClass3
                _props = New LightingTypeProperties(rm.GetString("LBL_SportsArena_CourtSportsArenaClass3"), 1.8, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.SportsArena_CourtSportsArenaClass4
                _props = New LightingTypeProperties(rm.GetString("LBL_SportsArena_CourtSportsArenaClass4"), 1.2, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            ' Baggage area and airport concourse leave the fourth requirement Blank, and the
            ' ticket counter sets it. All three use RCR 4.
            Case LightingSpaceType2013.Transportation_BaggageArea
                _props = New LightingTypeProperties(rm.GetString("LBL_Transportation_BaggageArea"), 0.53, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
                'CtrlReqs changed b/c of interpretation. 
            Case LightingSpaceType2013.Transportation_AirportConcourse
                _props = New LightingTypeProperties(rm.GetString("LBL_Transportation_AirportConcourse"), 0.36, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Blank, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
                'CtrlReqs changed b/c of interpretation. 
            Case LightingSpaceType2013.Transportation_TerminalTicketCounter
                _props = New LightingTypeProperties(rm.GetString("LBL_Transportation_TerminalTicketCounter"), 0.8, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Blank, CtrlReq.Add2, CtrlReq.Add2)
            Case LightingSpaceType2013.WarehouseStorage_MediumBulkyPalletized
                ' Both warehouse rows set the seventh requirement to Req. They differ in LPD and
                ' RCR: 0.58 and 4 against 0.95 and 6.
                _props = New LightingTypeProperties(rm.GetString("LBL_WarehouseStorage_MediumBulkyPalletized"), 0.58, 4, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)
            ' Smaller hand-carried storage is 0.95 with RCR 6, giving 10.23, or 12.27 when raised.
            Case LightingSpaceType2013.WarehouseStorage_SmallerHandCarried
                _props = New LightingTypeProperties(rm.GetString("LBL_WarehouseStorage_SmallerHandCarried"), 0.95, 6, CtrlReq.Req, CtrlReq.Add1, CtrlReq.Add1, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Req, CtrlReq.Add2, CtrlReq.Add2)

            Case Else
                ' Values without a Case get a parameterless instance.
                ' LightingSpaceType2013ToString checks its Name for Nothing before using it.
                _props = New LightingTypeProperties
        End Select
        Return _props
    End Function

#End Region

#Region " ASHRAE 90.1 2016 Appendix G Table 3.7 " '2016 TABLE 9.5.1 space-by-space method for lighting

    ''' <summary>
    ''' Returns a tuple of the localized name, the LPD already scaled, and a third value. Unlike the
    ''' other functions, the scaling happens inside each row. The third item is returned exactly as
    ''' written and is never scaled. There is no RCR input, so nothing is raised; _height matters
    ''' only for the two atrium rows.
    ''' </summary>
    Public Function LightingSpaceType2016AppendixGTable3_7LPD(_type As LightingSpaceType2016AppendixGTable3_7, _height As Single) As Tuple(Of String, Double, Double)
        ' Values without a Case get this default, an empty name and two zeros. Callers therefore
        ' receive "" here, not Nothing.
        Dim _props As New Tuple(Of String, Double, Double)("", 0.0, 0.0)

        'ASHRAE 2016 LPD w / ft ^ 2 is about 10 times less than 2007, 2010, and 2013)
        'units conversion inside because ASHRAE 2016 uses w/ ft^2 LPD
        Dim _conversionFactor As Double = 10.7639104   'sq. ft per sq. m

        ' Unassigned and Various return their label with zeros. Any value outside every Case keeps
        ' the default tuple. A new row must multiply its LPD by _conversionFactor itself, because
        ' no scaling follows the Select.
        Select Case _type
            Case LightingSpaceType2016AppendixGTable3_7.Unassigned
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DashUnassignedDash"), 0.0, 0.0)
            Case LightingSpaceType2016AppendixGTable3_7.Various
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Various"), 0.0, 0.0)

            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_Auditorium
                ' Every audience seating row carries 10 as its third item. The LPD alone
                ' distinguishes them, for example Auditorium at 0.9, which is 9.69 after scaling.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_Auditorium"), 0.9 * _conversionFactor, 10)
            ' Convention centre and penitentiary seating share 0.7 (7.53). Gymnasium and sports
            ' arena seating share 0.4 (4.31).
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_ConventionCenter
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_ConventionCenter"), 0.7 * _conversionFactor, 10)
            ' Exercise centre seating at 0.3 (3.23) is the lowest seating row.
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_ExerciseCenter
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_ExerciseCenter"), 0.3 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_Gymnasium
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_Gymnasium"), 0.4 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_MotionPictureTheater
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_MotionPictureTheater"), 1.2 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_Penitentiary
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_Penitentiary"), 0.7 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_PerformingArtsTheater
                ' Performing arts seating at 2.6 matches LightingSpaceTypeLPD's Appendix G value,
                ' so both functions return 27.99 for it.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_PerformingArtsTheater"), 2.6 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_ReligousFacility
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_ReligousFacility"), 1.7 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_SportsArena
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_SportsArena"), 0.4 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_TransportationFacility
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_TransportationFacility"), 0.5 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.AudienceSeatingArea_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AudienceSeatingArea_AllOther"), 0.9 * _conversionFactor, 10)

            ' The 2016 atrium bands split at 40 ft rather than 20 ft, and both depend on _height
            ' only.
            Case LightingSpaceType2016AppendixGTable3_7.Atrium_First40ft
                ' Height 10 gives 1.2303, which is 13.24 after scaling. The third item stays 10
                ' whatever the height.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Atrium_First40ft"), 0.12303149999999999 * _height * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Atrium_Above40ft
                ' The 0.5 sits inside the parentheses, so it is scaled with the height term and
                ' contributes 5.38. Height 50 gives 4.601, which is 49.53 after scaling.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Atrium_Above40ft"), (0.5 + (0.08202100000000001 * _height)) * _conversionFactor, 10)

            ' Banking is 1.5 with third item 10, giving 16.15.
            Case LightingSpaceType2016AppendixGTable3_7.BankingActivityArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_BankingActivityArea"), 1.5 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.ClassroomLectureTraining_Penitentiary
                ' The third item is 0.0 here, as for the all-other classroom, conference,
                ' laboratory classroom and lounge rows. Most other rows carry 10 or more.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ClassroomLectureTraining_Penitentiary"), 1.3 * _conversionFactor, 0.0)
            Case LightingSpaceType2016AppendixGTable3_7.ClassroomLectureTraining_Preschool12thGradeLabShop
                ' This classroom row shares the 1.4 of the all-other row but carries 30 as its
                ' third item instead of 0.0.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ClassroomLectureTraining_Preschool12thGradeLabShop"), 1.4 * _conversionFactor, 30)
            Case LightingSpaceType2016AppendixGTable3_7.ClassroomLectureTraining_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ClassroomLectureTraining_AllOther"), 1.4 * _conversionFactor, 0.0)

            ' Conference rooms are 1.3 (13.99), and their third item is 0.0.
            Case LightingSpaceType2016AppendixGTable3_7.ConferenceMeetingMultipurpose
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ConferenceMeetingMultipurpose"), 1.3 * _conversionFactor, 0.0)

            ' Confinement cells and the copy room share 0.9 (9.69) and third item 10.
            Case LightingSpaceType2016AppendixGTable3_7.ConfinementCells
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ConfinementCells"), 0.9 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.CopyPrintRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_CopyPrintRoom"), 0.9 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.CorridorTransition_VisuallyImpaired
                ' All four corridor rows carry 25, the same third item as the lobby rows. Hospital
                ' 1.0 is 10.76 after scaling.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_CorridorTransition_VisuallyImpaired"), 1.15 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.CorridorTransition_Hospital
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_CorridorTransition_Hospital"), 1.0 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.CorridorTransition_Manufacturing
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_CorridorTransition_Manufacturing"), 0.5 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.CorridorTransition_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_CorridorTransition_AllOther"), 0.5 * _conversionFactor, 25)

            ' The courtroom is 1.9 (20.45) with third item 10. The computer room below is 2.14
            ' (23.03) with 35.
            Case LightingSpaceType2016AppendixGTable3_7.Courtroom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Courtroom"), 1.9 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.ComputerRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ComputerRoom"), 2.14 * _conversionFactor, 35)

            ' All six dining rows carry third item 35. Visually impaired dining at 3.32 (35.74) is
            ' the largest fixed value outside the court sports rows.
            Case LightingSpaceType2016AppendixGTable3_7.DiningArea_Penitentiary
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DiningArea_Penitentiary"), 1.3 * _conversionFactor, 35)
            Case LightingSpaceType2016AppendixGTable3_7.DiningArea_VisuallyImpaired
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DiningArea_VisuallyImpaired"), 3.32 * _conversionFactor, 35)
            Case LightingSpaceType2016AppendixGTable3_7.DiningArea_BarLoungeLeisureDining
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DiningArea_BarLoungeLeisureDining"), 1.4 * _conversionFactor, 35)
            Case LightingSpaceType2016AppendixGTable3_7.DiningArea_CafeteriaFastFood
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DiningArea_CafeteriaFastFood"), 0.9 * _conversionFactor, 35)
            Case LightingSpaceType2016AppendixGTable3_7.DiningArea_FamilyDining
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DiningArea_FamilyDining"), 2.1 * _conversionFactor, 35)
            Case LightingSpaceType2016AppendixGTable3_7.DiningArea_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_DiningArea_AllOther"), 0.9 * _conversionFactor, 35)

            ' Electrical and mechanical rooms are 1.5 with third item 30, and food preparation is
            ' 1.2 with 30.
            Case LightingSpaceType2016AppendixGTable3_7.ElectricalMechanical
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ElectricalMechanical"), 1.5 * _conversionFactor, 30)
            Case LightingSpaceType2016AppendixGTable3_7.EmergencyVehicleGarage
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_EmergencyVehicleGarage"), 0.8 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.FoodPreparationArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_FoodPreparationArea"), 1.2 * _conversionFactor, 30)
            ' The guest room is 1.14 (12.27) with third item 45.
            Case LightingSpaceType2016AppendixGTable3_7.GuestRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_GuestRoom"), 1.14 * _conversionFactor, 45)
            ' Judges' chambers have a row here but none in the 2013 table. They are 1.3 with third
            ' item 30.
            Case LightingSpaceType2016AppendixGTable3_7.JudgesChambers
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_JudgesChambers"), 1.3 * _conversionFactor, 30)

            ' Laboratory classrooms and the all-other laboratory share 1.4 but differ in third
            ' item, 0.0 against 10.
            Case LightingSpaceType2016AppendixGTable3_7.Laboratory_Classrooms
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Laboratory_Classrooms"), 1.4 * _conversionFactor, 0.0)
            Case LightingSpaceType2016AppendixGTable3_7.Laboratory_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Laboratory_AllOther"), 1.4 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.LaundryWashingArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_LaundryWashingArea"), 0.6 * _conversionFactor, 10)

            ' The interior loading dock is 0.59, giving 6.35.
            Case LightingSpaceType2016AppendixGTable3_7.LoadingDockInterior
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_LoadingDockInterior"), 0.59 * _conversionFactor, 10)

            ' All six lobby rows carry third item 25. The performing arts lobby at 3.3 matches
            ' LightingSpaceTypeLPD's value, so both return 35.52.
            Case LightingSpaceType2016AppendixGTable3_7.Lobby_VisuallyImpaired
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Lobby_VisuallyImpaired"), 2.26 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.Lobby_Elevator
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Lobby_Elevator"), 0.8 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.Lobby_Hotel
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Lobby_Hotel"), 1.1 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.Lobby_MotionPictureTheater
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Lobby_MotionPictureTheater"), 1.1 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.Lobby_PerformingArtsTheater
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Lobby_PerformingArtsTheater"), 3.3 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.Lobby_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Lobby_AllOther"), 1.3 * _conversionFactor, 25)

            ' The locker room is 0.6 (6.46) with third item 25. Both lounge rows carry 0.0.
            Case LightingSpaceType2016AppendixGTable3_7.LockerRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_LockerRoom"), 0.6 * _conversionFactor, 25)
            Case LightingSpaceType2016AppendixGTable3_7.LoungeBreakroom_Healthcare
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_LoungeBreakroom_Healthcare"), 0.8 * _conversionFactor, 0.0)
            Case LightingSpaceType2016AppendixGTable3_7.LoungeBreakroom_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_LoungeBreakroom_AllOther"), 1.2 * _conversionFactor, 0.0)

            ' The enclosed office is 1.1 (11.84) with third item 30, while Office_OpenPlan has the
            ' same LPD with 15.
            Case LightingSpaceType2016AppendixGTable3_7.Office_Enclosed
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Office_Enclosed"), 1.1 * _conversionFactor, 30)
            Case LightingSpaceType2016AppendixGTable3_7.Office_OpenPlan
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Office_OpenPlan"), 1.1 * _conversionFactor, 15)
            ' This open-plan variant shares the 1.1 of Office_OpenPlan. Only its third item
            ' differs, 30 against 15.
            Case LightingSpaceType2016AppendixGTable3_7.Office_OpenPlan_WorkstationOccupancySensor
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Office_OpenPlan_WorkstationOccupancySensor"), 1.1 * _conversionFactor, 30)

            ' Interior parking at 0.2 (2.15) is the smallest fixed non-zero LPD in this table.
            Case LightingSpaceType2016AppendixGTable3_7.ParkingAreaInterior
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ParkingAreaInterior"), 0.2 * _conversionFactor, 15)
            Case LightingSpaceType2016AppendixGTable3_7.PharmacyArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_PharmacyArea"), 1.2 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Restrooms_VisuallyImpaired
                ' The two restroom rows share 45 as their third item. The visually impaired row is
                ' 1.52, which is 16.36 after scaling.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Restrooms_VisuallyImpaired"), 1.52 * _conversionFactor, 45)
            Case LightingSpaceType2016AppendixGTable3_7.Restrooms_AllOther
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Restrooms_AllOther"), 0.9 * _conversionFactor, 45)
            ' The sales area is 1.7 (18.30) with third item 15.
            Case LightingSpaceType2016AppendixGTable3_7.SalesArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_SalesArea"), 1.7 * _conversionFactor, 15)

            ' The general seating area is 0.68, giving 7.32.
            Case LightingSpaceType2016AppendixGTable3_7.SeatingAreaGeneral
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_SeatingAreaGeneral"), 0.68 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Stairwell
                ' Stairwell carries the largest third item in this table, 75.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Stairwell"), 0.6 * _conversionFactor, 75)

            ' Hospital storage is 0.9 (9.69) with third item 45, like the two size-based storage
            ' rows.
            Case LightingSpaceType2016AppendixGTable3_7.StorageRoom_Hospital
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_StorageRoom_Hospital"), 0.9 * _conversionFactor, 45)
            Case LightingSpaceType2016AppendixGTable3_7.StorageRoom_GreaterThanEqual50ft2
                ' The two storage-size rows share 0.8 and 45; only their labels differ. The
                ' hospital storage row is set 0.1 higher.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_StorageRoom_GreaterThanEqual50ft2"), 0.8 * _conversionFactor, 45)
            Case LightingSpaceType2016AppendixGTable3_7.StorageRoom_LessThan50ft2
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_StorageRoom_LessThan50ft2"), 0.8 * _conversionFactor, 45)
            ' Vehicular maintenance is 0.7 (7.53) and the workshop 1.9 (20.45), both with third
            ' item 10.
            Case LightingSpaceType2016AppendixGTable3_7.VehicularMaintenanceArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_VehicularMaintenanceArea"), 0.7 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Workshop
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Workshop"), 1.9 * _conversionFactor, 10)

            ' The chapel is 2.77, giving 29.82.
            Case LightingSpaceType2016AppendixGTable3_7.AssistedLivingFacility_Chapel
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AssistedLivingFacility_Chapel"), 2.77 * _conversionFactor, 10)
            ' The two assisted living rows carry the highest non-sports values in this table: 3.02
            ' is 32.51 after scaling.
            Case LightingSpaceType2016AppendixGTable3_7.AssistedLivingFacility_Recreation
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_AssistedLivingFacility_Recreation"), 3.02 * _conversionFactor, 10)

            ' The convention centre exhibit space is 1.3 with third item 35.
            Case LightingSpaceType2016AppendixGTable3_7.ConventionCenter_ExhibitSpace
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ConventionCenter_ExhibitSpace"), 1.3 * _conversionFactor, 35)

            ' Dormitory living quarters are 1.11 (11.95). Fire station sleeping quarters below are
            ' 0.3 (3.23), and both carry third item 10.
            Case LightingSpaceType2016AppendixGTable3_7.Dormitory_LivingQuarters
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Dormitory_LivingQuarters"), 1.11 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.FireStation_SleepingQuarters
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_FireStation_SleepingQuarters"), 0.3 * _conversionFactor, 10)

            ' The gymnasium rows share the third item 35 and differ only in LPD, 0.9 against 1.4.
            Case LightingSpaceType2016AppendixGTable3_7.GymnasiumFitnessCenter_ExerciseArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_GymnasiumFitnessCenter_ExerciseArea"), 0.9 * _conversionFactor, 35)
            Case LightingSpaceType2016AppendixGTable3_7.GymnasiumFitnessCenter_PlayingArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_GymnasiumFitnessCenter_PlayingArea"), 1.4 * _conversionFactor, 35)

            ' The healthcare rows carry third item 10 except the medical supply room, which
            ' carries 45. Emergency at 2.7 (29.06) is the highest of them.
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_Emergency
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_Emergency"), 2.7 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_ExamTreatment
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_ExamTreatment"), 1.5 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_MedicalSupplyRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_MedicalSupplyRoom"), 1.4 * _conversionFactor, 45)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_Nursery
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_Nursery"), 0.6 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_NursesStation
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_NursesStation"), 1.0 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_OperatingRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_OperatingRoom"), 2.2 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_PatientRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_PatientRoom"), 0.7 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_PhysicalTherapy
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_PhysicalTherapy"), 0.9 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Healthcare_Recovery
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Healthcare_Recovery"), 0.8 * _conversionFactor, 10)

            ' Both library rows carry third item 15. The reading area is 1.2 and the stacks 1.7.
            Case LightingSpaceType2016AppendixGTable3_7.Library_ReadingArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Library_ReadingArea"), 1.2 * _conversionFactor, 15)
            Case LightingSpaceType2016AppendixGTable3_7.Library_Stacks
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Library_Stacks"), 1.7 * _conversionFactor, 15)

            ' The five manufacturing rows share third item 10. Extra high bay is 1.32 (14.21),
            ' between low bay at 1.2 and high bay at 1.7.
            Case LightingSpaceType2016AppendixGTable3_7.Manufacturing_DetailedManufacturing
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Manufacturing_DetailedManufacturing"), 2.1 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Manufacturing_EquipmentRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Manufacturing_EquipmentRoom"), 1.2 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Manufacturing_ExtraHighBay
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Manufacturing_ExtraHighBay"), 1.32 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Manufacturing_HighBay
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Manufacturing_HighBay"), 1.7 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Manufacturing_LowBay
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Manufacturing_LowBay"), 1.2 * _conversionFactor, 10)

            ' The two museum rows are 1.0 and 1.7 with third item 10, matching the Appendix G
            ' museum values in LightingSpaceTypeLPD.
            Case LightingSpaceType2016AppendixGTable3_7.Museum_GeneralExhibition
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Museum_GeneralExhibition"), 1.0 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Museum_Restoration
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Museum_Restoration"), 1.7 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.PostOffice_SortingArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_PostOffice_SortingArea"), 1.2 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.ReligiousBuildings_FellowshipHall
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ReligiousBuildings_FellowshipHall"), 0.9 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.ReligiousBuildings_WorshipPulpitChoir
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_ReligiousBuildings_WorshipPulpitChoir"), 2.4 * _conversionFactor, 10)

            ' The retail dressing room is 0.89 (9.58) and the mall concourse 1.7 (18.30).
            Case LightingSpaceType2016AppendixGTable3_7.Retail_DressingFittingRoom
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Retail_DressingFittingRoom"), 0.89 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Retail_MallConcourse
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Retail_MallConcourse"), 1.7 * _conversionFactor, 10)

            Case LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass1
                ' The court sports classes fall in LPD from class 1 (4.61, which is 49.62 after
                ' scaling) to class 4 (1.5), and all share the third item 10.
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_SportsArena_CourtSportsArenaClass1"), 4.61 * _conversionFactor, 10)
            ' Class 2 is 3.01 (32.40), class 3 is 2.26 (24.33) and class 4 is 1.5 (16.15).
            Case LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass2
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_SportsArena_CourtSportsArenaClass2"), 3.01 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass3
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_SportsArena_CourtSportsArenaClass3"), 2.26 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.SportsArena_CourtSportsArenaClass4
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_SportsArena_CourtSportsArenaClass4"), 1.5 * _conversionFactor, 10)

            ' The baggage area is 1.0, the concourse 0.6 and the ticket counter 1.5, giving 10.76,
            ' 6.46 and 16.15.
            Case LightingSpaceType2016AppendixGTable3_7.Transportation_BaggageArea
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Transportation_BaggageArea"), 1.0 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Transportation_AirportConcourse
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Transportation_AirportConcourse"), 0.6 * _conversionFactor, 10)
            Case LightingSpaceType2016AppendixGTable3_7.Transportation_TerminalTicketCounter
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_Transportation_TerminalTicketCounter"), 1.5 * _conversionFactor, 10)

            ' Both warehouse rows carry third item 45. Medium and bulky palletized storage is 0.9
            ' (9.69) and smaller hand-carried storage 1.4 (15.07).
            Case LightingSpaceType2016AppendixGTable3_7.WarehouseStorage_MediumBulkyPalletized
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_WarehouseStorage_MediumBulkyPalletized"), 0.9 * _conversionFactor, 45)
            Case LightingSpaceType2016AppendixGTable3_7.WarehouseStorage_SmallerHandCarried
                _props = New Tuple(Of String, Double, Double)(rm.GetString("LBL_WarehouseStorage_SmallerHandCarried"), 1.4 * _conversionFactor, 45)

        End Select
        ' Every tuple returned is newly built, either the default above or one from a Case.
        Return _props
    End Function

#End Region

    ''' <summary>
    ''' Selects the edition's table first, then the building type. Each edition lists only the types
    ''' it knows. 2007 has the combined PoliceFireStation and separate Hotel and Motel. 2010 has
    ''' FireStation and PoliceStation with Hotel and Motel. 2013 and 2016 have FireStation,
    ''' PoliceStation and HotelMotel. A type not listed for the chosen edition, or any regYear other
    ''' than these four, returns 0.
    ''' </summary>
    Public Function LightingBuildingTypeLPD(_type As LightingBuildingType, regType As regYear) As Double
        ' Every listed Case and every Case Else overwrites this value. It therefore stays 0 only
        ' when regType matches none of the four editions.
        Dim LPD As Double = 0.0

        ' The outer Select picks the edition and each inner Select the building type. A building
        ' type missing from one edition's list returns 0 there even when another edition prices
        ' it.
        Select Case regType

            ' PoliceFireStation is priced only in this edition. HotelMotel, FireStation and
            ' PoliceStation fall to Case Else here and return 0.
            Case regYear.reg2007
                ' In this edition the highest values are family dining and performing arts at 1.6
                ' (17.22), and the lowest non-zero is the parking garage at 0.3 (3.23).
                Select Case _type
                    Case LightingBuildingType.Unassigned
                        LPD = 0.0
                    Case LightingBuildingType.AutomotiveFacility
                        LPD = 0.9
                    Case LightingBuildingType.ConventionCenter
                        LPD = 1.2
                    Case LightingBuildingType.Courthouse
                        LPD = 1.2
                    Case LightingBuildingType.Dining_BarLoungeLeisure
                        LPD = 1.3
                    Case LightingBuildingType.Dining_CafeteriaFastFood
                        LPD = 1.4
                    Case LightingBuildingType.Dining_Family
                        LPD = 1.6
                    Case LightingBuildingType.Dormitory
                        LPD = 1.0
                    Case LightingBuildingType.ExerciseCenter
                        LPD = 1.0
                    Case LightingBuildingType.Gymnasium
                        LPD = 1.1
                    Case LightingBuildingType.HealthcareClinic
                        LPD = 1.0
                    Case LightingBuildingType.Hospital
                        LPD = 1.2
                    ' Hotel and Motel are both 1.0 here, returning 10.76.
                    Case LightingBuildingType.Hotel
                        LPD = 1.0
                    Case LightingBuildingType.Library
                        LPD = 1.3
                    Case LightingBuildingType.ManufacturingFacility
                        LPD = 1.3
                    Case LightingBuildingType.Motel
                        LPD = 1.0
                    Case LightingBuildingType.MotionPictureTheater
                        LPD = 1.2
                    Case LightingBuildingType.Multifamily
                        LPD = 0.7
                    Case LightingBuildingType.Museum
                        LPD = 1.1
                    Case LightingBuildingType.Office
                        LPD = 1.0
                    Case LightingBuildingType.ParkingGarage
                        LPD = 0.3
                    Case LightingBuildingType.Penitentiary
                        LPD = 1.0
                    Case LightingBuildingType.PerformingArtsTheater
                        LPD = 1.6
                    ' The combined police and fire station is 1.0, returning 10.76.
                    Case LightingBuildingType.PoliceFireStation
                        LPD = 1.0
                    Case LightingBuildingType.PostOffice
                        LPD = 1.1
                    Case LightingBuildingType.ReligiousBuilding
                        LPD = 1.3
                    Case LightingBuildingType.Retail
                        LPD = 1.5
                    Case LightingBuildingType.SchoolUniversity
                        LPD = 1.2
                    Case LightingBuildingType.SportsArena
                        LPD = 1.1
                    Case LightingBuildingType.TownHall
                        LPD = 1.1
                    Case LightingBuildingType.Transportation
                        LPD = 1.0
                    Case LightingBuildingType.Warehouse
                        LPD = 0.8
                    Case LightingBuildingType.Workshop
                        LPD = 1.4
                    ' Case Else gives 0, the same as Unassigned, so an unpriced type adds nothing
                    ' to a building allowance.
                    Case Else
                        LPD = 0.0
                End Select

            ' This edition prices FireStation and PoliceStation separately. PoliceFireStation and
            ' HotelMotel are not listed, so they return 0.
            Case regYear.reg2010
                ' In this edition retail at 1.4 (15.07) is the highest value, and the parking
                ' garage at 0.25 (2.69) the lowest non-zero.
                Select Case _type
                    Case LightingBuildingType.Unassigned
                        LPD = 0.0
                    Case LightingBuildingType.AutomotiveFacility
                        LPD = 0.82
                    Case LightingBuildingType.ConventionCenter
                        LPD = 1.08
                    Case LightingBuildingType.Courthouse
                        LPD = 1.05
                    Case LightingBuildingType.Dining_BarLoungeLeisure
                        LPD = 0.99
                    Case LightingBuildingType.Dining_CafeteriaFastFood
                        LPD = 0.9
                    Case LightingBuildingType.Dining_Family
                        LPD = 0.89
                    Case LightingBuildingType.Dormitory
                        LPD = 0.61
                    Case LightingBuildingType.ExerciseCenter
                        LPD = 0.88
                    ' FireStation first appears in this edition, at 0.71, which returns 7.64.
                    Case LightingBuildingType.FireStation
                        LPD = 0.71
                    Case LightingBuildingType.Gymnasium
                        LPD = 1.0
                    Case LightingBuildingType.HealthcareClinic
                        LPD = 0.87
                    Case LightingBuildingType.Hospital
                        LPD = 1.21
                    ' Hotel stays at 1.0 (10.76) while Motel drops to 0.88 (9.47).
                    Case LightingBuildingType.Hotel
                        LPD = 1.0
                    Case LightingBuildingType.Library
                        LPD = 1.18
                    Case LightingBuildingType.ManufacturingFacility
                        LPD = 1.11
                    Case LightingBuildingType.Motel
                        LPD = 0.88
                    Case LightingBuildingType.MotionPictureTheater
                        LPD = 0.83
                    Case LightingBuildingType.Multifamily
                        LPD = 0.6
                    Case LightingBuildingType.Museum
                        LPD = 1.06
                    Case LightingBuildingType.Office
                        LPD = 0.9
                    Case LightingBuildingType.ParkingGarage
                        LPD = 0.25
                    Case LightingBuildingType.Penitentiary
                        LPD = 0.97
                    Case LightingBuildingType.PerformingArtsTheater
                        LPD = 1.39
                    ' The police station is 0.96, returning 10.33.
                    Case LightingBuildingType.PoliceStation
                        LPD = 0.96
                    Case LightingBuildingType.PostOffice
                        LPD = 0.87
                    Case LightingBuildingType.ReligiousBuilding
                        LPD = 1.05
                    Case LightingBuildingType.Retail
                        LPD = 1.4
                    Case LightingBuildingType.SchoolUniversity
                        LPD = 0.99
                    Case LightingBuildingType.SportsArena
                        LPD = 0.78
                    Case LightingBuildingType.TownHall
                        LPD = 0.92
                    Case LightingBuildingType.Transportation
                        LPD = 0.77
                    Case LightingBuildingType.Warehouse
                        LPD = 0.66
                    Case LightingBuildingType.Workshop
                        LPD = 1.2
                    Case Else
                        LPD = 0.0
                End Select

            ' HotelMotel replaces Hotel and Motel in this edition. Hotel or Motel alone returns 0,
            ' and so does PoliceFireStation.
            Case regYear.reg2013
                ' Performing arts at 1.39 (14.96) is the highest value in this edition, as in
                ' 2010. The parking garage at 0.21 (2.26) is the lowest non-zero.
                Select Case _type
                    Case LightingBuildingType.Unassigned
                        LPD = 0.0
                    Case LightingBuildingType.AutomotiveFacility
                        LPD = 0.8
                    Case LightingBuildingType.ConventionCenter
                        LPD = 1.01
                    Case LightingBuildingType.Courthouse
                        LPD = 1.01
                    Case LightingBuildingType.Dining_BarLoungeLeisure
                        LPD = 1.01
                    Case LightingBuildingType.Dining_CafeteriaFastFood
                        LPD = 0.9
                    Case LightingBuildingType.Dining_Family
                        LPD = 0.95
                    Case LightingBuildingType.Dormitory
                        LPD = 0.57
                    Case LightingBuildingType.ExerciseCenter
                        LPD = 0.84
                    ' The fire station is 0.671, returning 7.22.
                    Case LightingBuildingType.FireStation
                        LPD = 0.671
                    Case LightingBuildingType.Gymnasium
                        LPD = 0.94
                    Case LightingBuildingType.HealthcareClinic
                        LPD = 0.9
                    ' Hospital drops to 1.05 here from 1.21 in 2010, returning 11.30.
                    Case LightingBuildingType.Hospital
                        LPD = 1.05
                    ' This edition prices HotelMotel at 0.87, which returns 9.36. Hotel and Motel
                    ' are not listed here.
                    Case LightingBuildingType.HotelMotel
                        LPD = 0.87
                    Case LightingBuildingType.Library
                        LPD = 1.19
                    Case LightingBuildingType.ManufacturingFacility
                        LPD = 1.17
                    Case LightingBuildingType.MotionPictureTheater
                        LPD = 0.76
                    ' Multifamily has the lowest 2013 building value apart from the parking
                    ' garage: 0.51 returns 5.49.
                    Case LightingBuildingType.Multifamily
                        LPD = 0.51
                    Case LightingBuildingType.Museum
                        LPD = 1.02
                    Case LightingBuildingType.Office
                        LPD = 0.82
                    Case LightingBuildingType.ParkingGarage
                        LPD = 0.21
                    Case LightingBuildingType.Penitentiary
                        LPD = 0.81
                    Case LightingBuildingType.PerformingArtsTheater
                        LPD = 1.39
                    ' The police station is 0.87, returning 9.36.
                    Case LightingBuildingType.PoliceStation
                        LPD = 0.87
                    Case LightingBuildingType.PostOffice
                        LPD = 0.87
                    Case LightingBuildingType.ReligiousBuilding
                        LPD = 1.0
                    Case LightingBuildingType.Retail
                        LPD = 1.26
                    Case LightingBuildingType.SchoolUniversity
                        LPD = 0.87
                    Case LightingBuildingType.SportsArena
                        LPD = 0.91
                    Case LightingBuildingType.TownHall
                        LPD = 0.89
                    Case LightingBuildingType.Transportation
                        LPD = 0.7
                    Case LightingBuildingType.Warehouse
                        LPD = 0.66
                    Case LightingBuildingType.Workshop
                        LPD = 1.19
                    Case Else
                        LPD = 0.0
                End Select

            ' Apart from the split police and fire stations and the merged HotelMotel, these
            ' values match the reg2007 table except ManufacturingFacility, which is 1.17 here
            ' against 1.3 there. HotelMotel 1.09 returns 11.73.
            Case regYear.reg2016
                ' Fire and police stations both take the 1.0 that 2007 gave the combined station,
                ' so each returns 10.76.
                Select Case _type
                    Case LightingBuildingType.Unassigned
                        LPD = 0.0
                    Case LightingBuildingType.AutomotiveFacility
                        LPD = 0.9
                    Case LightingBuildingType.ConventionCenter
                        LPD = 1.2
                    Case LightingBuildingType.Courthouse
                        LPD = 1.2
                    Case LightingBuildingType.Dining_BarLoungeLeisure
                        LPD = 1.3
                    Case LightingBuildingType.Dining_CafeteriaFastFood
                        LPD = 1.4
                    Case LightingBuildingType.Dining_Family
                        LPD = 1.6
                    Case LightingBuildingType.Dormitory
                        LPD = 1.0
                    Case LightingBuildingType.ExerciseCenter
                        LPD = 1.0
                    Case LightingBuildingType.FireStation
                        LPD = 1.0
                    Case LightingBuildingType.Gymnasium
                        LPD = 1.1
                    Case LightingBuildingType.HealthcareClinic
                        LPD = 1.0
                    Case LightingBuildingType.Hospital
                        LPD = 1.2
                    Case LightingBuildingType.HotelMotel
                        LPD = 1.09
                    Case LightingBuildingType.Library
                        LPD = 1.3
                    ' Manufacturing at 1.17 matches the 2013 value, not 2007's 1.3.
                    Case LightingBuildingType.ManufacturingFacility
                        LPD = 1.17
                    Case LightingBuildingType.MotionPictureTheater
                        LPD = 1.2
                    Case LightingBuildingType.Multifamily
                        LPD = 0.7
                    Case LightingBuildingType.Museum
                        LPD = 1.1
                    Case LightingBuildingType.Office
                        LPD = 1.0
                    Case LightingBuildingType.ParkingGarage
                        LPD = 0.3
                    Case LightingBuildingType.Penitentiary
                        LPD = 1.0
                    Case LightingBuildingType.PerformingArtsTheater
                        LPD = 1.6
                    Case LightingBuildingType.PoliceStation
                        LPD = 1.0
                    Case LightingBuildingType.PostOffice
                        LPD = 1.1
                    Case LightingBuildingType.ReligiousBuilding
                        LPD = 1.3
                    Case LightingBuildingType.Retail
                        LPD = 1.5
                    Case LightingBuildingType.SchoolUniversity
                        LPD = 1.2
                    Case LightingBuildingType.SportsArena
                        LPD = 1.1
                    Case LightingBuildingType.TownHall
                        LPD = 1.1
                    Case LightingBuildingType.Transportation
                        LPD = 1.0
                    Case LightingBuildingType.Warehouse
                        LPD = 0.8
                    Case LightingBuildingType.Workshop
                        LPD = 1.4
                    ' Hotel, Motel and PoliceFireStation fall here in this edition and return 0.
                    Case Else
                        LPD = 0.0
                End Select

        End Select

        ' The scaling comes after both Selects, so it covers every edition. Example: Office under
        ' reg2013 is 0.82, which returns 8.83.
        LPD *= 10.7639104
        ' With no edition matched, the result is 0 multiplied by the factor, which is still 0.
        Return LPD
    End Function

End Module
