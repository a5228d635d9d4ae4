' Turns an integer activity identifier into a HelperClasses.ActivityData record holding eleven
' literal settings and a name string. The single function matches the argument against
' ActivityEnumv5_2 constants in Select Case order, and the first matching arm builds the record
' and returns it at once. No field of Project is read or written and nothing is cached, so calls
' may come in any order. Arms are mostly grouped by name prefix. Rows that share a name suffix,
' such as Office, Toilet or Plant, tend to repeat a fixed pattern of Booleans and codes, while the
' fourth value changes from group to group.
Partial Public Class Project
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Caters for latest activity data (v5.2.x and above)
    ''' </summary>
    ''' <param name="ActivityID">An Enumeration that identifies the Activity ID</param>
    Public Function ActivityLookupv5_2(ActivityID As Integer) As UKBRData.HelperClasses.ActivityData
        ' The parameter is a plain Integer, so any value can arrive here, including one that
        ' matches no member of ActivityEnumv5_2. Such a value raises no error and falls through to
        ' Case Else. Select Case takes the first Case whose value matches. If two enum members
        ' ever shared one integer value, only the earlier row below would be reached.
        Select Case ActivityID
            ' Every Store row passes True, False in the first two positions and 0 in the tenth.
            ' B1_Store stands apart by its fourth value: 0.025 here, against roughly 0.10 to 0.126
            ' for the Store rows of every other group. It is therefore a poor template when adding
            ' a Store row for a new group.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Store
                ' Every row passes twelve positional arguments to the same ActivityData
                ' constructor: two Booleans, an integer code, a fractional number, a number, two
                ' Booleans, an integer code, a Boolean, an integer code, a Boolean and a name
                ' string. A value placed one position off still compiles wherever the types line
                ' up, so check the order against this row when adding an activity. Each call
                ' builds a new object, so a caller that changes the result cannot alter what a
                ' later lookup returns.
                Return New HelperClasses.ActivityData(True, False, 1, 0.025, 0, False, False, 0, False, 0, False, "B1_Store")
            ' Each Circulation row passes 0 in the tenth position. All but Dwell_DomCirculation
            ' pass False, True in the first two positions, and all but CarPark_Circulation pass 1
            ' in the eighth. The fourth value here, 0.11733333333333335, is the same literal that
            ' Hosp_Laund uses, so a search by value finds both rows.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11733333333333335, 0, False, False, 1, False, 0, False, "B1_Circulation")
            ' Every Toilet row passes False, False first and 0 in the tenth position, and all
            ' except CarPark_Toilet pass 1 in the eighth. In many groups the Toilet row repeats
            ' the Circulation row's fourth value, for example 0.12375 for Indust_,
            ' 0.10083333333333333 for D2_ and 0.10647435897435898 for C2_Uni_. B1_ does not:
            ' 0.11244444444444445 here against 0.11733333333333335 for B1_Circulation. An edit to
            ' one of these two rows therefore need not be mirrored in the other.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.11244444444444445, 0, False, False, 1, False, 0, False, "B1_Toilet")
            ' Every Reception row passes False, False first, 1 in the eighth position and 1 in the
            ' tenth. The fourth value here, 0.10083333333333333, is the same literal used by
            ' D2_Circulation and D2_Toilet. The rows are otherwise unrelated, so equal numbers
            ' across groups do not tie the rows together in code.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.10083333333333333, 9, False, False, 1, False, 1, False, "B1_Reception")
            ' Plant rows pass True, False first and 0 in the eighth and tenth positions, and most
            ' use 0.11 as the fourth value. The exceptions are Ware_Plant and A1A2_Plant at
            ' 0.10607142857142858, Hosp_Plant at 0.10153846153846154 and Misc24Hr_HeavyPlant at
            ' about 0.09625. B1_Plant differs from B1_Store only in the fourth value and the name,
            ' 0.11 against 0.025.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "B1_Plant")
            ' Office rows share one pattern: True, False first, then 1, True and 1 in positions
            ' eight to ten, with CarPark_Office the one exception. Fourth values run from 0.082
            ' for PrmHlthCare_Office to 0.19500000000000001 for Hosp_Office. This row's 0.111 is
            ' also the fourth value of CarPark_Office.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.111, 0, False, False, 1, True, 1, False, "B1_Office")
            ' B1_Gym is the only row whose name ends in Gym without Fit in front of it. Its
            ' Booleans and codes match the FitGym rows exactly: False, True first, 1 in the third
            ' position and 1, False, 1 in positions eight to ten. Only the fourth value and the
            ' name set it apart, so a lookup by the FitGym suffix would not find it.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Gym
                Return New HelperClasses.ActivityData(False, True, 1, 0.1648484913508097, 0, False, False, 1, False, 1, False, "B1_Gym")
            ' Changing rows pass False, True first and 0, False, 0 in positions eight to ten, the
            ' same combination used by the two Stage rows. Fourth values among them range from 0.1
            ' here to 0.5 for Hosp_Changing, with Ware_Changing next at 0.325.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.1, 0, False, False, 0, False, 0, False, "B1_Changing")
            ' FoodPrep rows pass False, False first and 1, False, 0 in positions eight to ten.
            ' C1_FoodPrep repeats this row's fourth value, 0.10803571428571428. It differs only in
            ' the third position, where it passes 0, and in the name, so the two rows can fall out
            ' of step if only one is edited.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.10803571428571428, 0, False, False, 1, False, 0, False, "B1_FoodPrep")
            ' EatDrink rows pass False, True first and 1, False, 1 in positions eight to ten.
            ' Their fourth values spread widely, from about 0.141 for Prison_EatDrink to about
            ' 0.413 for EmgcySvc_EatDrink. This row's 0.28888888888888892 sits in the upper half
            ' of that range.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.28888888888888892, 0, False, False, 1, False, 1, False, "B1_EatDrink")
            ' B1_WkshpSS passes exactly the same eleven values as Indust_IndProcess, Indust_Lab,
            ' Indust_WareStore, Ware_WareStore and Ware_24x7WareStore, and only the name differs.
            ' Every other WkshpSS row passes True, False first, 1 in the third position and 1,
            ' True, 1, False in positions eight to eleven, which is the office pattern. The
            ' workshop rows therefore do not share one template.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_WkshpSS
                ' In this table, every row with 2 in the eighth position also has True in the
                ' ninth position, 1 in the tenth and True in the eleventh. No row pairs True in
                ' the ninth position with 0 in the eighth. Keep that combination when adding a
                ' similar row.
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, False, False, 2, True, 1, True, "B1_WkshpSS")
            ' A1A2_Laund is placed among the B1_ arms, away from the A1A2_ group further down, so
            ' search by member name when editing that group. Laund rows pass False, False first
            ' and 1, False, 0 in positions eight to ten. Their fourth values lie between about
            ' 0.086 for Prison_Laund and about 0.125 here.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Laund
                Return New HelperClasses.ActivityData(False, False, 1, 0.12466666666666666, 0, False, False, 1, False, 0, False, "A1A2_Laund")
            ' C1_Hall differs from C1_Circulation only in the fourth value and the name. Both pass
            ' False, True, 0 first and 1, False, 0, False in positions eight to eleven. No other
            ' arm's name ends in _Hall.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Hall
                ' The third argument is set row by row, not by the prefix. Most C1_ rows pass 0
                ' here, but C1_FitGym passes 1. Copy this value from the closest matching row
                ' rather than assuming it from the group name.
                Return New HelperClasses.ActivityData(False, True, 0, 0.18333333333333332, 0, False, False, 1, False, 0, False, "C1_Hall")
            ' C1_EnsuiteBedroom passes 1 in the third position, so alongside C1_FitGym it is a
            ' second C1_ row that does not pass 0 there. The rest of its pattern, False, False
            ' first and 1, False, 1 in positions eight to ten, matches other bed and bedroom rows
            ' such as C1_Bedroom, Hosp_Bed and C2_Uni_Bed.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_EnsuiteBedroom
                Return New HelperClasses.ActivityData(False, False, 1, 0.094432652854425159, 0, False, False, 1, False, 1, False, "C1_EnsuiteBedroom")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Changing
                Return New HelperClasses.ActivityData(False, True, 0, 0.11905263157894737, 0, False, False, 0, False, 0, False, "C1_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Circulation
                Return New HelperClasses.ActivityData(False, True, 0, 0.11472392638036809, 0, False, False, 1, False, 0, False, "C1_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 0, 0.10803571428571428, 0, False, False, 1, False, 0, False, "C1_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_EatDrink
                ' The fifth argument is nonzero in only a few rows: 9 for the reception rows, 10
                ' for the sales rows and some EatDrink rows, 13.2 for LibMusGall_DisplayPublic and
                ' 22 for A1A2_Display. Not every EatDrink row carries 10. The A345_, C1_ and A1A2_
                ' EatDrink rows do, and the others pass 0.
                Return New HelperClasses.ActivityData(False, True, 0, 0.18738738738738739, 10, False, False, 1, False, 1, False, "C1_EatDrink")
            ' FitGym rows pass False, True first and 1, False, 1 in positions eight to ten.
            ' EmgcySvc_FitGym, D2_FitGym and Prison_FitGym all use 0.17 as the fourth value. This
            ' row uses about 0.140 and C2_Uni_FitGym about 0.182.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_FitGym
                Return New HelperClasses.ActivityData(False, True, 1, 0.14017543859649122, 0, False, False, 1, False, 1, False, "C1_FitGym")
            ' C1_Laund and C2_Schools_Laund are identical except for the name string. Both pass 0
            ' in the third position and 0.121 as the fourth value, followed by the usual Laund
            ' pattern. Changing one does not change the other.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Laund
                Return New HelperClasses.ActivityData(False, False, 0, 0.121, 0, False, False, 1, False, 0, False, "C1_Laund")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Plant
                Return New HelperClasses.ActivityData(True, False, 0, 0.11, 0, False, False, 0, False, 0, False, "C1_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Reception
                Return New HelperClasses.ActivityData(False, False, 0, 0.10460122699386503, 9, False, False, 1, False, 1, False, "C1_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Toilet
                Return New HelperClasses.ActivityData(False, False, 0, 0.11785714285714286, 0, False, False, 1, False, 0, False, "C1_Toilet")
            ' Swim rows pass False, True first and 1, False, 1 in positions eight to ten, and
            ' Hosp_Hydrotherapy follows the same pattern. D1_Edu_Swim and C2_Schools_Swim share
            ' the fourth value 0.14577956223950673. This row uses about 0.1395 and, like most C1_
            ' rows, passes 0 in the third position.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Swim
                Return New HelperClasses.ActivityData(False, True, 0, 0.13954166666666667, 0, False, False, 1, False, 1, False, "C1_Swim")
            ' Every DrySptHall row passes False, True first. Their fourth values stay between
            ' about 0.041 here and about 0.054 for C2_Uni_DrySptHall. C1_DrySptHall is the only
            ' one that passes 0 in the third position, and the rest pass 1.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 0, 0.041228070175438595, 0, False, False, 2, True, 1, True, "C1_DrySptHall")
            ' C1_Store and C1_Plant pass identical values: True, False, 0, 0.11 and the same
            ' trailing zeros and False values, differing only in the name string. DayCtr_Store and
            ' DayCtr_Plant pair up the same way, with 1 in the third position instead.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Store
                Return New HelperClasses.ActivityData(True, False, 0, 0.11, 0, False, False, 0, False, 0, False, "C1_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Office
                Return New HelperClasses.ActivityData(True, False, 0, 0.10606666666666667, 0, False, False, 1, True, 1, False, "C1_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_Circulation
                ' A345_Circulation uses about 0.128 as its fourth value, which A345_Store at
                ' 0.12375 and A345_Toilet at about 0.088 do not share. In other groups, such as
                ' LibMusGall_, DayCtr_ and PrmHlthCare_, the Store, Circulation and Toilet rows
                ' all carry one number.
                Return New HelperClasses.ActivityData(False, True, 1, 0.12763963963963962, 0, False, False, 1, False, 0, False, "A345_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.2, 10, False, False, 1, False, 1, False, "A345_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.11, 0, False, False, 1, False, 0, False, "A345_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.12375, 0, False, False, 0, False, 0, False, "A345_Store")
            ' A345_Stage and D2_Stage use the Changing-row combination, False, True first and 0,
            ' False, 0 in positions eight to ten. Their fourth values are small, about 0.036 and
            ' 0.049. They are the only arms whose names end in Stage.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_Stage
                Return New HelperClasses.ActivityData(False, True, 1, 0.035924369747899159, 0, False, False, 0, False, 0, False, "A345_Stage")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "A345_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.088404907975460128, 0, False, False, 1, False, 0, False, "A345_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A345_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.10943661971830985, 0, False, False, 1, True, 1, False, "A345_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Circulation
                ' All Indust_ and Ware_ rows pass True in the eleventh position, while most other
                ' groups pass False. Elsewhere it is True only where the eighth position is 2.
                Return New HelperClasses.ActivityData(False, True, 2, 0.12375, 0, False, False, 1, False, 0, True, "Indust_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_EatDrink
                Return New HelperClasses.ActivityData(False, True, 2, 0.17777777777777778, 0, False, False, 1, False, 1, True, "Indust_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 2, 0.21266666666666667, 0, False, False, 1, False, 0, True, "Indust_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_IndProcess
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, False, False, 2, True, 1, True, "Indust_IndProcess")
            ' Indust_Lab repeats Indust_IndProcess value for value. Every other Lab row, namely
            ' Hosp_Lab, LibMusGall_Lab, D1_Edu_Lab, C2_Schools_Lab and C2_Uni_Lab, passes True,
            ' False, 1 first and 1, True, 1, False in positions eight to eleven. The Indust_ row
            ' is therefore the odd one out among the labs.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Lab
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, False, False, 2, True, 1, True, "Indust_Lab")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Plant
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, True, "Indust_Plant")
            ' Indust_Reception uses 0.11 as its fourth value, the same as PrmHlthCare_Reception.
            ' Like the rest of the Indust_ group, it keeps 2 in the third position and True in the
            ' eleventh. Otherwise it follows the usual Reception pattern.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Reception
                Return New HelperClasses.ActivityData(False, False, 2, 0.11, 9, False, False, 1, False, 1, True, "Indust_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Store
                Return New HelperClasses.ActivityData(True, False, 2, 0.12375, 0, False, False, 0, False, 0, True, "Indust_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Toilet
                Return New HelperClasses.ActivityData(False, False, 2, 0.12375, 0, False, False, 1, False, 0, True, "Indust_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_WareStore
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, False, False, 2, True, 1, True, "Indust_WareStore")
            ' Indust_Office, Ware_Office and Ware_24x7Office are the only Office rows that pass
            ' True in the eleventh position, and each also passes 2 in the third. Misc_24x7Office
            ' passes 2 in the third position but False in the eleventh.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Indust_Office
                Return New HelperClasses.ActivityData(True, False, 2, 0.10791666666666666, 0, False, False, 1, True, 1, True, "Indust_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Circulation
                Return New HelperClasses.ActivityData(False, True, 2, 0.094285714285714287, 0, False, False, 1, False, 0, True, "Ware_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 2, 0.12400307125307125, 0, False, False, 1, False, 0, True, "Ware_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_EatDrink
                Return New HelperClasses.ActivityData(False, True, 2, 0.35796610169491526, 0, False, False, 1, False, 1, True, "Ware_EatDrink")
            ' Ware_Plant and A1A2_Plant share the fourth value 0.10607142857142858. They differ
            ' only in the third position (2 against 1), the eleventh (True against False) and the
            ' name. The same split separates Ware_Office from A1A2_Office.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Plant
                Return New HelperClasses.ActivityData(True, False, 2, 0.10607142857142858, 0, False, False, 0, False, 0, True, "Ware_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Reception
                ' Ware_Reception passes 1 in the third position, while the other Ware_ rows pass
                ' 2. The value is kept per row, as written.
                Return New HelperClasses.ActivityData(False, False, 1, 0.11281395348837209, 9, False, False, 1, False, 1, True, "Ware_Reception")
            ' Ware_Store and Ware_Toilet share 0.10371428571428572 as the fourth value, as do
            ' A1A2_Circulation, A1A2_Store, A1A2_Toilet and Misc_24x7Toilet. Within that set the
            ' rows still differ in their Booleans and codes, so only the number is shared.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Store
                Return New HelperClasses.ActivityData(True, False, 2, 0.10371428571428572, 0, False, False, 0, False, 0, True, "Ware_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Toilet
                Return New HelperClasses.ActivityData(False, False, 2, 0.10371428571428572, 0, False, False, 1, False, 0, True, "Ware_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_WareStore
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, False, False, 2, True, 1, True, "Ware_WareStore")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Changing
                Return New HelperClasses.ActivityData(False, True, 2, 0.325, 0, False, False, 0, False, 0, True, "Ware_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_IndProcess
                ' The sixth argument is True in only five rows: Ware_IndProcess,
                ' Prison_IndProcess, C2_Uni_IndProcess, TM33 and IEA21c. Every other IndProcess
                ' row passes False here.
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, True, False, 2, True, 1, True, "Ware_IndProcess")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_Office
                Return New HelperClasses.ActivityData(True, False, 2, 0.095142857142857143, 0, False, False, 1, True, 1, True, "Ware_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.10371428571428572, 0, False, False, 1, False, 0, False, "A1A2_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.108, 0, False, False, 1, False, 0, False, "A1A2_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.33050847457627119, 10, False, False, 1, False, 1, False, "A1A2_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.10607142857142858, 0, False, False, 0, False, 0, False, "A1A2_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Sales
                ' The A1A2_Sales, A1A2_SalesChill and A1A2_SalesElectric rows differ only in their
                ' name string. The same holds for the three DepStoreSales rows and the three
                ' RetWareSales rows further down. Code that needs to tell them apart can only use
                ' the name or the enum value, not the numeric fields.
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 1, False, 1, False, "A1A2_Sales")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_SalesChill
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 1, False, 1, False, "A1A2_SalesChill")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_SalesElectric
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 1, False, 1, False, "A1A2_SalesElectric")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.10371428571428572, 0, False, False, 0, False, 0, False, "A1A2_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.10371428571428572, 0, False, False, 1, False, 0, False, "A1A2_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.095142857142857143, 0, False, False, 1, True, 1, False, "A1A2_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomLounge
                ' The Dwell_ rows carry much smaller fourth values than the non-domestic rows. For
                ' example, 0.0187563025210084 here against 0.11 for most Plant rows. All the
                ' Dwell_ rows pass 0 in the third position.
                Return New HelperClasses.ActivityData(False, False, 0, 0.0187563025210084, 0, False, False, 1, False, 1, False, "Dwell_DomLounge")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomBed
                Return New HelperClasses.ActivityData(False, False, 0, 0.022938775510204082, 0, False, False, 1, False, 1, False, "Dwell_DomBed")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomDining
                Return New HelperClasses.ActivityData(False, False, 0, 0.0169163, 0, False, False, 1, False, 0, False, "Dwell_DomDining")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomToilet
                Return New HelperClasses.ActivityData(False, False, 0, 0.024317180616740087, 0, False, False, 1, False, 0, False, "Dwell_DomToilet")
            ' Among the Dwell_ rows, only Dwell_DomLounge, Dwell_DomBed and Dwell_DomKitchen pass
            ' 1 in the tenth position, and the other five pass 0. All eight pass False in the
            ' first position and 1, False in positions eight and nine.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomKitchen
                Return New HelperClasses.ActivityData(False, False, 0, 0.023703703703703703, 0, False, False, 1, False, 1, False, "Dwell_DomKitchen")
            ' Dwell_DomCirculation has the smallest fourth value among the Dwell_ rows, about
            ' 0.0155. Unlike every other Circulation row, it passes False in the second position,
            ' following the rest of its group rather than the Circulation pattern.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomCirculation
                Return New HelperClasses.ActivityData(False, False, 0, 0.015503875968992248, 0, False, False, 1, False, 0, False, "Dwell_DomCirculation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomBath
                Return New HelperClasses.ActivityData(False, False, 0, 0.018736842105263156, 0, False, False, 1, False, 0, False, "Dwell_DomBath")
            ' Dwell_DomCommonAreas is the only Dwell_ row that passes True in the second position.
            ' As the Circulation rows of other groups do, it pairs that with 1, False, 0 in
            ' positions eight to ten.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Dwell_DomCommonAreas
                Return New HelperClasses.ActivityData(False, True, 0, 0.019646017699115045, 0, False, False, 1, False, 0, False, "Dwell_DomCommonAreas")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.10153846153846154, 0, False, False, 0, False, 0, False, "Hosp_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11354838709677419, 0, False, False, 1, False, 0, False, "Hosp_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.1177, 0, False, False, 1, False, 0, False, "Hosp_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.15166666666666667, 9, False, False, 1, False, 1, False, "Hosp_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_PostMortem
                ' Hosp_PostMortem and Hosp_Diagnostic pass 0 in the eighth position yet 1 in the
                ' tenth. Most other rows with 0 in the eighth position also pass 0 in the tenth.
                Return New HelperClasses.ActivityData(False, False, 1, 0.05, 0, False, False, 0, False, 1, False, "Hosp_PostMortem")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.35, 0, False, False, 1, False, 1, False, "Hosp_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.161, 0, False, False, 1, False, 0, False, "Hosp_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.10153846153846154, 0, False, False, 0, False, 0, False, "Hosp_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Physiotherapy
                Return New HelperClasses.ActivityData(False, True, 1, 0.2, 0, False, False, 1, False, 1, False, "Hosp_Physiotherapy")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Bed
                Return New HelperClasses.ActivityData(False, False, 1, 0.10468571428571429, 0, False, False, 1, False, 1, False, "Hosp_Bed")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Laund
                Return New HelperClasses.ActivityData(False, False, 1, 0.11733333333333335, 0, False, False, 1, False, 0, False, "Hosp_Laund")
            ' 0.070000000000000007 is the seventeen-digit form of the Double nearest 0.07, so this
            ' literal gives the same value as writing 0.07. The same holds for
            ' 0.050000000000000003 and 0.05 in the EmgcySvc_ and Prison_ DrySptHall rows. The rest
            ' of this row follows the pattern False, True, 1 first and 1, False, 1 in positions
            ' eight to ten.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_AECons
                Return New HelperClasses.ActivityData(False, True, 1, 0.070000000000000007, 0, False, False, 1, False, 1, False, "Hosp_AECons")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Lecture
                ' Hosp_Lecture and Hosp_ClassRm pass exactly 1 as the fourth value. That is the
                ' largest fourth value in the table, where most rows fall between about 0.004 and
                ' 0.55.
                Return New HelperClasses.ActivityData(False, True, 1, 1, 0, False, False, 1, False, 1, False, "Hosp_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Hydrotherapy
                Return New HelperClasses.ActivityData(False, True, 1, 0.1, 0, False, False, 1, False, 1, False, "Hosp_Hydrotherapy")
            ' Hosp_IndProcess is the only Hosp_ row with 2 in the third position and True in the
            ' eleventh. Its Booleans and codes match Indust_IndProcess. Its fourth value, about
            ' 0.1235, is well above the 0.05 that the Indust_ and Ware_ IndProcess rows use.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_IndProcess
                Return New HelperClasses.ActivityData(True, True, 2, 0.12352459016393442, 0, False, False, 2, True, 1, True, "Hosp_IndProcess")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Lab
                ' Hosp_Lab follows the office-like pattern shared by most Lab rows: True, False, 1
                ' first and 1, True, 1, False in positions eight to eleven. Its fourth literal is
                ' 0.080000000000000016.
                Return New HelperClasses.ActivityData(True, False, 1, 0.080000000000000016, 0, False, False, 1, True, 1, False, "Hosp_Lab")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_OpTheatre
                ' Hosp_OpTheatre is the only row that passes True in the seventh position.
                Return New HelperClasses.ActivityData(False, False, 1, 0.125, 0, False, True, 0, False, 0, False, "Hosp_OpTheatre")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.5, 0, False, False, 0, False, 0, False, "Hosp_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_ClassRm
                ' Hosp_ClassRm passes True in the first position and True in the ninth, like the
                ' office rows, while Hosp_Lecture above it passes False in both.
                Return New HelperClasses.ActivityData(True, False, 1, 1, 0, False, False, 1, True, 1, False, "Hosp_ClassRm")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Diagnostic
                Return New HelperClasses.ActivityData(False, False, 1, 0.1, 0, False, False, 0, False, 1, False, "Hosp_Diagnostic")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Bath
                Return New HelperClasses.ActivityData(False, False, 1, 0.2341162790697674, 0, False, False, 1, False, 0, False, "Hosp_Bath")
            ' Hosp_Wards is the only row that passes True in the ninth position together with
            ' False in the first and 1 in the eighth. Every other row with 1 and True in positions
            ' eight and nine, such as the Office, Lab, ClassRm, HighDensIT and Teaching rows,
            ' passes True first. Its fourth value, 0.17515385, is written to eight decimal places.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Wards
                Return New HelperClasses.ActivityData(False, False, 1, 0.17515385, 0, False, False, 1, True, 1, False, "Hosp_Wards")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.19500000000000001, 0, False, False, 1, True, 1, False, "Hosp_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11611111111111111, 0, False, False, 1, False, 0, False, "Terminal_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "Terminal_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.121, 9, False, False, 1, False, 1, False, "Terminal_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_Store
                ' Terminal_Store and Terminal_FoodPrep share 0.1184615384615385 as the fourth
                ' value. They differ in the first position, True here and False there, and in the
                ' eighth, 0 here and 1 there.
                Return New HelperClasses.ActivityData(True, False, 1, 0.1184615384615385, 0, False, False, 0, False, 0, False, "Terminal_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.11888888888888889, 0, False, False, 1, False, 0, False, "Terminal_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_WaitRm
                Return New HelperClasses.ActivityData(False, True, 1, 0.18461538461538463, 0, False, False, 1, False, 1, False, "Terminal_WaitRm")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_Lounges
                Return New HelperClasses.ActivityData(False, True, 1, 0.20493197302030119, 0, False, False, 1, False, 1, False, "Terminal_Lounges")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.1184615384615385, 0, False, False, 1, False, 0, False, "Terminal_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminal_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.21428571428571427, 0, False, False, 1, False, 1, False, "Terminal_EatDrink")
            ' Terminals_Office and Terminals_Checkin use the prefix Terminals_, while the rest of
            ' the group uses Terminal_. The name strings follow the member names, so code that
            ' matches on a prefix must allow for both spellings.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminals_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.1226481481481482, 0, False, False, 1, True, 1, False, "Terminals_Office")
            ' Terminals_Checkin follows the Circulation pattern: False, True first and 1, False, 0
            ' in positions eight to ten. It differs from Terminal_WaitRm and Terminal_Lounges,
            ' which pass 1 in the tenth position. Its fourth value, about 0.341, is nearly three
            ' times that of Terminal_Circulation.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Terminals_Checkin
                Return New HelperClasses.ActivityData(False, True, 1, 0.3414351851851852, 0, False, False, 1, False, 0, False, "Terminals_Checkin")
            ' EmgcySvc_Store, EmgcySvc_Circulation and EmgcySvc_Toilet all use 0.121 as the fourth
            ' value. PrmHlthCare_ uses the same value for its three matching rows, LibMusGall_
            ' uses 0.12375 and DayCtr_ uses 0.11. EmgcySvc_Plant keeps the usual 0.11 instead.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.121, 0, False, False, 0, False, 0, False, "EmgcySvc_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.121, 0, False, False, 1, False, 0, False, "EmgcySvc_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.121, 0, False, False, 1, False, 0, False, "EmgcySvc_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.1201851851851852, 9, False, False, 1, False, 1, False, "EmgcySvc_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.13, 0, False, False, 0, False, 0, False, "EmgcySvc_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.21533898305084747, 0, False, False, 1, False, 0, False, "EmgcySvc_FoodPrep")
            ' EmgcySvc_DrySptHall is the only EmgcySvc_ row that passes True in the eleventh
            ' position. It follows the DrySptHall pattern rather than its group's False.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.050000000000000003, 0, False, False, 2, True, 1, True, "EmgcySvc_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.4128813559322034, 0, False, False, 1, False, 1, False, "EmgcySvc_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "EmgcySvc_Plant")
            ' The three Cell rows, EmgcySvc_Cell, Court_Cell and Prison_Cell, share the pattern
            ' False, False, 1 first and 1, False, 1 in positions eight to ten. Their fourth values
            ' are about 0.223, 0.143 and 0.190.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Cell
                Return New HelperClasses.ActivityData(False, False, 1, 0.22285714285714286, 0, False, False, 1, False, 1, False, "EmgcySvc_Cell")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Bed
                Return New HelperClasses.ActivityData(False, False, 1, 0.091428571428571428, 0, False, False, 1, False, 1, False, "EmgcySvc_Bed")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Bath
                Return New HelperClasses.ActivityData(False, False, 1, 0.16603773584905658, 0, False, False, 1, False, 0, False, "EmgcySvc_Bath")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_FitGym
                Return New HelperClasses.ActivityData(False, True, 1, 0.17, 0, False, False, 1, False, 1, False, "EmgcySvc_FitGym")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.EmgcySvc_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.12765, 0, False, False, 1, True, 1, False, "EmgcySvc_Office")
            ' Misc24Hr_DataCentre and Misc24Hr_ServerRoom pass the same values except in the third
            ' position, which is 2 here and 1 for ServerRoom. Both follow the Plant pattern, True,
            ' False first and 0, False, 0 in positions eight to ten, with about 0.09625 as the
            ' fourth value.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Misc24Hr_DataCentre
                Return New HelperClasses.ActivityData(True, False, 2, 0.096250000000000002, 0, False, False, 0, False, 0, False, "Misc24Hr_DataCentre")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Misc24Hr_ServerRoom
                Return New HelperClasses.ActivityData(True, False, 1, 0.096250000000000002, 0, False, False, 0, False, 0, False, "Misc24Hr_ServerRoom")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.12375, 0, False, False, 0, False, 0, False, "LibMusGall_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.12375, 0, False, False, 1, False, 0, False, "LibMusGall_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.12375, 0, False, False, 1, False, 0, False, "LibMusGall_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.094722222222222228, 9, False, False, 1, False, 1, False, "LibMusGall_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.17600000000000002, 0, False, False, 1, False, 0, False, "LibMusGall_FoodPrep")
            ' Lecture rows split on the first position. Hosp_, LibMusGall_, DayCtr_, Court_ and
            ' D2_ pass False, while D1_Edu_, Prison_, C2_Schools_ and C2_Uni_ pass True. All of
            ' them pass True in the second position and 1, False, 1 in positions eight to ten.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Lecture
                Return New HelperClasses.ActivityData(False, True, 1, 0.14999999999999999, 0, False, False, 1, False, 1, False, "LibMusGall_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Lab
                Return New HelperClasses.ActivityData(True, False, 1, 0.097777777777777783, 0, False, False, 1, True, 1, False, "LibMusGall_Lab")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.32, 0, False, False, 1, False, 1, False, "LibMusGall_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "LibMusGall_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.062222222222222227, 0, False, False, 1, True, 1, False, "LibMusGall_WkshpSS")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_DisplayPublic
                ' 13.2 is the only non-integer fifth value in the table.
                Return New HelperClasses.ActivityData(False, True, 1, 0.14970231992033315, 13.2, False, False, 1, False, 1, False, "LibMusGall_DisplayPublic")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.LibMusGall_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.098666666666666666, 0, False, False, 1, True, 1, False, "LibMusGall_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "DayCtr_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11, 0, False, False, 1, False, 0, False, "DayCtr_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.11, 0, False, False, 1, False, 0, False, "DayCtr_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.10845070422535211, 9, False, False, 1, False, 1, False, "DayCtr_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.046875, 0, False, False, 2, True, 1, True, "DayCtr_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.14300000000000002, 0, False, False, 1, False, 0, False, "DayCtr_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.3, 0, False, False, 1, False, 1, False, "DayCtr_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "DayCtr_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.11375, 0, False, False, 0, False, 0, False, "DayCtr_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.06416666666666666, 0, False, False, 1, True, 1, False, "DayCtr_WkshpSS")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Lecture
                Return New HelperClasses.ActivityData(False, True, 1, 0.16901408450704225, 0, False, False, 1, False, 1, False, "DayCtr_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.DayCtr_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.10588028169014084, 0, False, False, 1, True, 1, False, "DayCtr_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.PrmHlthCare_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.121, 0, False, False, 0, False, 0, False, "PrmHlthCare_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.PrmHlthCare_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.121, 0, False, False, 1, False, 0, False, "PrmHlthCare_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.PrmHlthCare_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.121, 0, False, False, 1, False, 0, False, "PrmHlthCare_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.PrmHlthCare_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.11, 9, False, False, 1, False, 1, False, "PrmHlthCare_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.PrmHlthCare_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "PrmHlthCare_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.PrmHlthCare_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.082, 0, False, False, 1, True, 1, False, "PrmHlthCare_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.12375, 0, False, False, 0, False, 0, False, "Court_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.1124444444444445, 0, False, False, 1, False, 0, False, "Court_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.1124444444444445, 0, False, False, 1, False, 0, False, "Court_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.10388888888888889, 9, False, False, 1, False, 1, False, "Court_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.18333333333333332, 0, False, False, 1, False, 0, False, "Court_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Lecture
                Return New HelperClasses.ActivityData(False, True, 1, 0.1625, 0, False, False, 1, False, 1, False, "Court_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.25777777777777777, 0, False, False, 1, False, 1, False, "Court_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "Court_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Cell
                Return New HelperClasses.ActivityData(False, False, 1, 0.14300000000000002, 0, False, False, 1, False, 1, False, "Court_Cell")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Court_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.12116197530864198, 0, False, False, 1, True, 1, False, "Court_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.12587301587301588, 0, False, False, 0, False, 0, False, "D2_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.10083333333333333, 0, False, False, 1, False, 0, False, "D2_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.046710526315789477, 0, False, False, 2, True, 1, True, "D2_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.21830508474576269, 0, False, False, 1, False, 1, False, "D2_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_FitStud
                Return New HelperClasses.ActivityData(False, True, 1, 0.13222222222222224, 0, False, False, 1, False, 1, False, "D2_FitStud")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_FitGym
                Return New HelperClasses.ActivityData(False, True, 1, 0.17, 0, False, False, 1, False, 1, False, "D2_FitGym")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.13050847457627118, 0, False, False, 1, False, 0, False, "D2_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Lecture
                Return New HelperClasses.ActivityData(False, True, 1, 0.17499999999999999, 0, False, False, 1, False, 1, False, "D2_Lecture")
            ' D2_Auditoria and D2_IceRink pass 0 in the eighth position with 1 in the tenth.
            ' Hosp_PostMortem, Hosp_Diagnostic, TM33, IEA21c and CarPark_Office share this
            ' combination. Both D2_ rows also pass False, True first, as the Changing and Stage
            ' rows do.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Auditoria
                Return New HelperClasses.ActivityData(False, True, 1, 0.34117647058823525, 0, False, False, 0, False, 1, False, "D2_Auditoria")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_IceRink
                Return New HelperClasses.ActivityData(False, True, 1, 0.22500000000000001, 0, False, False, 0, False, 1, False, "D2_IceRink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Laund
                Return New HelperClasses.ActivityData(False, False, 1, 0.096250000000000016, 0, False, False, 1, False, 0, False, "D2_Laund")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Stage
                Return New HelperClasses.ActivityData(False, True, 1, 0.049411764705882349, 0, False, False, 0, False, 0, False, "D2_Stage")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "D2_Plant")
            ' D2_CirculationPub and Hosp_CirculationPub keep the Circulation pattern but carry
            ' higher fourth values than the plain Circulation rows of their groups. D2_ has about
            ' 0.241 against 0.101, and Hosp_ has 0.2125 against about 0.114.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_CirculationPub
                Return New HelperClasses.ActivityData(False, True, 1, 0.24117647058823532, 0, False, False, 1, False, 0, False, "D2_CirculationPub")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.12558333333333332, 9, False, False, 1, False, 1, False, "D2_Reception")
            ' D2_Sales passes 10 in the fifth position and 1, False, 1 in positions eight to ten,
            ' like A1A2_Sales. Its fourth value, about 0.102, is its own rather than the 0.116875
            ' shared by the A1A2_ sales rows.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Sales
                Return New HelperClasses.ActivityData(False, True, 1, 0.10225352112676056, 10, False, False, 1, False, 1, False, "D2_Sales")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Store
                ' D2_Store passes 1 in the eighth position, while every other Store row passes 0.
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 1, False, 0, False, "D2_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Swim
                Return New HelperClasses.ActivityData(False, True, 1, 0.16305340607481995, 0, False, False, 1, False, 1, False, "D2_Swim")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.10083333333333333, 0, False, False, 1, False, 0, False, "D2_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.067083333333333336, 0, False, False, 1, True, 1, False, "D2_WkshpSS")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D2_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.11647183426797385, 0, False, False, 1, True, 1, False, "D2_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.14138686826041577, 0, False, False, 0, False, 0, False, "D1_Edu_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11, 0, False, False, 1, False, 0, False, "D1_Edu_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.052724358974358974, 0, False, False, 2, True, 1, True, "D1_Edu_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.2, 0, False, False, 1, False, 1, False, "D1_Edu_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.18150000000000002, 0, False, False, 1, False, 0, False, "D1_Edu_FoodPrep")
            ' D1_Edu_Lecture and D1_Edu_HighDensIT share 0.2183098591549296. They differ in the
            ' second position, True here and False for HighDensIT, and in the ninth, False here
            ' and True there. Prison_Lecture and Prison_ClassRm split the same way around their
            ' shared 0.1830985915492958.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Lecture
                Return New HelperClasses.ActivityData(True, True, 1, 0.2183098591549296, 0, False, False, 1, False, 1, False, "D1_Edu_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_HighDensIT
                Return New HelperClasses.ActivityData(True, False, 1, 0.2183098591549296, 0, False, False, 1, True, 1, False, "D1_Edu_HighDensIT")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Lab
                Return New HelperClasses.ActivityData(True, False, 1, 0.20985915492957746, 0, False, False, 1, True, 1, False, "D1_Edu_Lab")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "D1_Edu_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.11550000000000001, 9, False, False, 1, False, 1, False, "D1_Edu_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.12100000000000002, 0, False, False, 0, False, 0, False, "D1_Edu_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Swim
                Return New HelperClasses.ActivityData(False, True, 1, 0.14577956223950673, 0, False, False, 1, False, 1, False, "D1_Edu_Swim")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.11, 0, False, False, 1, False, 0, False, "D1_Edu_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.063259259259259261, 0, False, False, 1, True, 1, False, "D1_Edu_WkshpSS")
            ' D1_Edu_Teaching's fourth value, about 0.552, is the largest in the table apart from
            ' the two Hosp_ rows at exactly 1, and it is above Hosp_Changing's 0.5. Its Booleans
            ' and codes follow the office pattern.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Teaching
                Return New HelperClasses.ActivityData(True, False, 1, 0.55232394366197178, 0, False, False, 1, True, 1, False, "D1_Edu_Teaching")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.D1_Edu_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.10300000000000001, 0, False, False, 1, True, 1, False, "D1_Edu_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Cell
                Return New HelperClasses.ActivityData(False, False, 1, 0.18984126984126985, 0, False, False, 1, False, 1, False, "Prison_Cell")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.12583026484388847, 0, False, False, 0, False, 0, False, "Prison_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11365313688856106, 0, False, False, 1, False, 0, False, "Prison_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.11365313688856106, 0, False, False, 1, False, 0, False, "Prison_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.121, 9, False, False, 1, False, 1, False, "Prison_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.050000000000000003, 0, False, False, 2, True, 1, True, "Prison_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.13, 0, False, False, 0, False, 0, False, "Prison_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Lecture
                Return New HelperClasses.ActivityData(True, True, 1, 0.1830985915492958, 0, False, False, 1, False, 1, False, "Prison_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.14060606060606061, 0, False, False, 1, False, 1, False, "Prison_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Bath
                Return New HelperClasses.ActivityData(False, False, 1, 0.20848484848484848, 0, False, False, 1, False, 0, False, "Prison_Bath")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "Prison_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.048125000000000001, 0, False, False, 1, True, 1, False, "Prison_WkshpSS")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_IndProcess
                ' Prison_IndProcess passes 1 in the third position, while the other IndProcess
                ' rows pass 2. Its fourth value, 0.01375, is also far below the 0.05 used by the
                ' Indust_ and Ware_ IndProcess rows.
                Return New HelperClasses.ActivityData(True, True, 1, 0.013750000000000001, 0, True, False, 2, True, 1, True, "Prison_IndProcess")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Laund
                Return New HelperClasses.ActivityData(False, False, 1, 0.085555555555555551, 0, False, False, 1, False, 0, False, "Prison_Laund")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_FitGym
                Return New HelperClasses.ActivityData(False, True, 1, 0.17, 0, False, False, 1, False, 1, False, "Prison_FitGym")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_ClassRm
                Return New HelperClasses.ActivityData(True, False, 1, 0.1830985915492958, 0, False, False, 1, True, 1, False, "Prison_ClassRm")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.093144444444444451, 0, False, False, 1, True, 1, False, "Prison_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Prison_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.11111111111111112, 0, False, False, 1, False, 0, False, "Prison_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.14138686826041577, 0, False, False, 0, False, 0, False, "C2_Schools_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.11, 0, False, False, 1, False, 0, False, "C2_Schools_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.052724358974358974, 0, False, False, 2, True, 1, True, "C2_Schools_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.162281323183908, 0, False, False, 1, False, 1, False, "C2_Schools_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.094300865800865808, 0, False, False, 1, False, 0, False, "C2_Schools_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Lecture
                ' The C2_Schools_ rows mostly repeat the D1_Edu_ values exactly. For example,
                ' 0.2183098591549296 for Lecture and HighDensIT and 0.55232394366197178 for
                ' Teaching. A change to one group does not carry over to the other.
                Return New HelperClasses.ActivityData(True, True, 1, 0.2183098591549296, 0, False, False, 1, False, 1, False, "C2_Schools_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_HighDensIT
                Return New HelperClasses.ActivityData(True, False, 1, 0.2183098591549296, 0, False, False, 1, True, 1, False, "C2_Schools_HighDensIT")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Lab
                Return New HelperClasses.ActivityData(True, False, 1, 0.20985915492957746, 0, False, False, 1, True, 1, False, "C2_Schools_Lab")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "C2_Schools_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.11550000000000001, 9, False, False, 1, False, 1, False, "C2_Schools_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.12100000000000002, 0, False, False, 0, False, 0, False, "C2_Schools_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Swim
                Return New HelperClasses.ActivityData(False, True, 1, 0.14577956223950673, 0, False, False, 1, False, 1, False, "C2_Schools_Swim")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.11, 0, False, False, 1, False, 0, False, "C2_Schools_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.063259259259259261, 0, False, False, 1, True, 1, False, "C2_Schools_WkshpSS")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Teaching
                Return New HelperClasses.ActivityData(True, False, 1, 0.55232394366197178, 0, False, False, 1, True, 1, False, "C2_Schools_Teaching")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.10300000000000001, 0, False, False, 1, True, 1, False, "C2_Schools_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Bedroom
                ' C2_Schools_Bedroom and C2_Schools_Laund pass 0 in the third position, while the
                ' rest of the C2_Schools_ rows pass 1.
                Return New HelperClasses.ActivityData(False, False, 0, 0.096304761904761904, 0, False, False, 1, False, 1, False, "C2_Schools_Bedroom")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Bath
                Return New HelperClasses.ActivityData(False, False, 1, 0.23157894736842105, 0, False, False, 1, False, 0, False, "C2_Schools_Bath")
            ' C2_Schools_CommunalArea and C2_Uni_CommunalArea are identical apart from the name.
            ' Both use 0.11416216216216215 as the fourth value and the pattern False, False, 1
            ' first and 1, False, 0 in positions eight to ten. C2_Schools_Bath and C2_Uni_Bath
            ' likewise share every value, with 0.23157894736842105 as the fourth.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_CommunalArea
                Return New HelperClasses.ActivityData(False, False, 1, 0.11416216216216215, 0, False, False, 1, False, 0, False, "C2_Schools_CommunalArea")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Schools_Laund
                Return New HelperClasses.ActivityData(False, False, 0, 0.121, 0, False, False, 1, False, 0, False, "C2_Schools_Laund")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Bath
                Return New HelperClasses.ActivityData(False, False, 1, 0.23157894736842105, 0, False, False, 1, False, 0, False, "C2_Uni_Bath")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Bed
                Return New HelperClasses.ActivityData(False, False, 1, 0.12038095238095238, 0, False, False, 1, False, 1, False, "C2_Uni_Bed")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.13386904761904763, 0, False, False, 0, False, 0, False, "C2_Uni_Changing")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.10647435897435898, 0, False, False, 1, False, 0, False, "C2_Uni_Circulation")
            ' This member is named Uni_ClassRm, without the C2_ prefix used by its neighbours. Its
            ' name string follows the member name.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Uni_ClassRm
                Return New HelperClasses.ActivityData(True, False, 1, 0.20342465753424659, 0, False, False, 1, True, 1, False, "Uni_ClassRm")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_CommunalArea
                Return New HelperClasses.ActivityData(False, False, 1, 0.11416216216216215, 0, False, False, 1, False, 0, False, "C2_Uni_CommunalArea")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_DrySptHall
                Return New HelperClasses.ActivityData(False, True, 1, 0.05362021604938271, 0, False, False, 2, True, 1, True, "C2_Uni_DrySptHall")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_EatDrink
                Return New HelperClasses.ActivityData(False, True, 1, 0.20623853211009174, 0, False, False, 1, False, 1, False, "C2_Uni_EatDrink")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_FitGym
                Return New HelperClasses.ActivityData(False, True, 1, 0.18230874530410184, 0, False, False, 1, False, 1, False, "C2_Uni_FitGym")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_FoodPrep
                Return New HelperClasses.ActivityData(False, False, 1, 0.095609589041095894, 0, False, False, 1, False, 0, False, "C2_Uni_FoodPrep")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Lecture
                Return New HelperClasses.ActivityData(True, True, 1, 0.20166666666666666, 0, False, False, 1, False, 1, False, "C2_Uni_Lecture")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_HighDensIT
                Return New HelperClasses.ActivityData(True, False, 1, 0.23125000000000001, 0, False, False, 1, True, 1, False, "C2_Uni_HighDensIT")
            ' C2_Uni_IndProcess passes 1 in the third position, as Prison_IndProcess does. Its
            ' fourth value, about 0.0193, is far below 0.05, as Prison's 0.01375 is. It is one of
            ' the five rows with True in the sixth position.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_IndProcess
                Return New HelperClasses.ActivityData(True, True, 1, 0.019318181818181818, 0, True, False, 2, True, 1, True, "C2_Uni_IndProcess")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Lab
                Return New HelperClasses.ActivityData(True, False, 1, 0.10625, 0, False, False, 1, True, 1, False, "C2_Uni_Lab")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Laund
                Return New HelperClasses.ActivityData(False, False, 1, 0.10521739130434783, 0, False, False, 1, False, 0, False, "C2_Uni_Laund")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "C2_Uni_Plant")
            ' C2_Uni_Reception and C2_Uni_Tea share 0.1122 as the fourth value. C2_Uni_Tea passes
            ' 0 in both the fifth and the tenth positions, following the FoodPrep pattern rather
            ' than the Reception one.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Reception
                Return New HelperClasses.ActivityData(False, False, 1, 0.1122, 9, False, False, 1, False, 1, False, "C2_Uni_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Store
                Return New HelperClasses.ActivityData(True, False, 1, 0.10153846153846154, 0, False, False, 0, False, 0, False, "C2_Uni_Store")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Swim
                Return New HelperClasses.ActivityData(False, True, 1, 0.18066479735814813, 0, False, False, 1, False, 1, False, "C2_Uni_Swim")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Tea
                Return New HelperClasses.ActivityData(False, False, 1, 0.1122, 0, False, False, 1, False, 0, False, "C2_Uni_Tea")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.10647435897435898, 0, False, False, 1, False, 0, False, "C2_Uni_Toilet")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_WkshpSS
                Return New HelperClasses.ActivityData(True, False, 1, 0.067613636363636368, 0, False, False, 1, True, 1, False, "C2_Uni_WkshpSS")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C2_Uni_Office
                Return New HelperClasses.ActivityData(True, False, 1, 0.10300000000000001, 0, False, False, 1, True, 1, False, "C2_Uni_Office")
            ' The rows from here down are not grouped with the others of the same prefix. Search
            ' by member name rather than by position when editing a group.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Bath
                ' C1_Bath has the largest fourth value of the Bath rows, about 0.259, against
                ' about 0.019 for Dwell_DomBath and about 0.232 for the C2_Schools_ and C2_Uni_
                ' Bath rows. Every Bath row passes False, False first and 1, False, 0 in positions
                ' eight to ten. Like most C1_ rows, this one passes 0 in the third position.
                Return New HelperClasses.ActivityData(False, False, 0, 0.2589473684210526, 0, False, False, 1, False, 0, False, "C1_Bath")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_CirculationPub
                Return New HelperClasses.ActivityData(False, True, 1, 0.21250000000000002, 0, False, False, 1, False, 0, False, "Hosp_CirculationPub")
            ' Every CarPark_ row passes 0 in the eighth position. For this row and CarPark_Toilet,
            ' that breaks the 1 that the other Circulation and Toilet rows pass there.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.CarPark_Circulation
                Return New HelperClasses.ActivityData(False, True, 1, 0.058566666666666666, 0, False, False, 0, False, 0, False, "CarPark_Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.CarPark_Plant
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "CarPark_Plant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.CarPark_Toilet
                Return New HelperClasses.ActivityData(False, False, 1, 0.0605, 0, False, False, 0, False, 0, False, "CarPark_Toilet")
            ' CarPark_CarPark, A1A2_CarPark and B1_CarPark pass the same Booleans and codes:
            ' False, True, 1 first and 0, False, 0, False after. They differ only in the fourth
            ' value and the name. Those values, about 0.0053, 0.0043 and 0.0059, are the smallest
            ' nonzero fourth values in the table, and A1A2_CarPark's is the lowest.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.CarPark_CarPark
                Return New HelperClasses.ActivityData(False, True, 1, 0.0053242424242424243, 0, False, False, 0, False, 0, False, "CarPark_CarPark")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.CarPark_Office
                ' CarPark_Office passes 0 in the eighth position and False in the ninth, unlike
                ' the other Office rows, which pass 1 and True.
                Return New HelperClasses.ActivityData(True, False, 1, 0.111, 0, False, False, 0, False, 1, False, "CarPark_Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_CarPark
                Return New HelperClasses.ActivityData(False, True, 1, 0.004299465240641711, 0, False, False, 0, False, 0, False, "A1A2_CarPark")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.B1_CarPark
                Return New HelperClasses.ActivityData(False, True, 1, 0.0058947368421052633, 0, False, False, 0, False, 0, False, "B1_CarPark")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_Display
                ' A1A2_Display has the largest fifth value in the table, 22, but passes 0 in the
                ' tenth position, unlike the sales rows, which pass 1.
                Return New HelperClasses.ActivityData(False, True, 1, 0.0433125, 22, False, False, 1, False, 0, False, "A1A2_Display")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.TM33
                ' TM33 and IEA21c are the only rows with 3 in the third position and 0 as the
                ' fourth value. Any calculation that divides by or scales with the fourth value
                ' gets zero for these two.
                Return New HelperClasses.ActivityData(False, False, 3, 0, 0, True, False, 0, False, 1, False, "TM33")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.IEA21c
                ' The name string here is "IEA 21c" with a space, unlike the member name IEA21c.
                Return New HelperClasses.ActivityData(False, False, 3, 0, 0, True, False, 0, False, 1, False, "IEA 21c")
            ' Stand_Changing is the only Stand_ arm. It passes exactly the values of D2_Changing,
            ' including 0.12587301587301588 as the fourth value, and differs from D2_Changing only
            ' in the name string.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Stand_Changing
                Return New HelperClasses.ActivityData(False, True, 1, 0.12587301587301588, 0, False, False, 0, False, 0, False, "Stand_Changing")
            ' Misc24Hr_HeavyPlant follows the Plant pattern with 1 in the third position, as
            ' Misc24Hr_ServerRoom does. Its fourth literal, 0.096250000000000016, differs in its
            ' last digits from the 0.096250000000000002 written for the other two Misc24Hr_ rows.
            ' D2_Laund uses the same literal as this row.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Misc24Hr_HeavyPlant
                Return New HelperClasses.ActivityData(True, False, 1, 0.096250000000000016, 0, False, False, 0, False, 0, False, "Misc24Hr_HeavyPlant")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_24x7WareStore
                ' Ware_24x7WareStore passes the same values as Ware_WareStore and differs only in
                ' the name string.
                Return New HelperClasses.ActivityData(True, True, 2, 0.05, 0, False, False, 2, True, 1, True, "Ware_24x7WareStore")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Ware_24x7Office
                ' Ware_24x7Office passes the same values as Ware_Office and differs only in the
                ' name string.
                Return New HelperClasses.ActivityData(True, False, 2, 0.095142857142857143, 0, False, False, 1, True, 1, True, "Ware_24x7Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_DepStoreSales
                ' The DepStoreSales rows share the fourth and fifth values with A1A2_Sales, but
                ' pass 0 in the eighth position where A1A2_Sales passes 1.
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 0, False, 1, False, "A1A2_DepStoreSales")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_DepStoreSalesChill
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 0, False, 1, False, "A1A2_DepStoreSalesChill")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_DepStoreSalesElectric
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 0, False, 1, False, "A1A2_DepStoreSalesElectric")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_RetWareSales
                ' The RetWareSales rows share the fourth and fifth values with A1A2_Sales, but
                ' pass 2, True, 1 and True in positions eight to eleven, like the warehouse rows.
                ' They keep 1 in the third position, however, where the Ware_ rows pass 2.
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 2, True, 1, True, "A1A2_RetWareSales")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_RetWareSalesChill
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 2, True, 1, True, "A1A2_RetWareSalesChill")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.A1A2_RetWareSalesElectric
                Return New HelperClasses.ActivityData(False, True, 1, 0.116875, 10, False, False, 2, True, 1, True, "A1A2_RetWareSalesElectric")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Misc_24x7Office
                ' Misc_24x7Office matches Ware_24x7Office in every numeric and Boolean position
                ' except the eleventh, which is False here.
                Return New HelperClasses.ActivityData(True, False, 2, 0.095142857142857143, 0, False, False, 1, True, 1, False, "Misc_24x7Office")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Misc_24x7Circulation
                ' Misc_24x7Circulation and Misc_24x7Toilet repeat the Ware_Circulation and
                ' Ware_Toilet values, but pass False in the eleventh position.
                Return New HelperClasses.ActivityData(False, True, 2, 0.094285714285714287, 0, False, False, 1, False, 0, False, "Misc_24x7Circulation")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Misc_24x7Toilet
                Return New HelperClasses.ActivityData(False, False, 2, 0.10371428571428572, 0, False, False, 1, False, 0, False, "Misc_24x7Toilet")
            ' C1_Bedroom matches C2_Schools_Bedroom in every Boolean and code, with 0 in the third
            ' position and 1, False, 1 in positions eight to ten. It uses 0.05 as the fourth value
            ' against about 0.096. C1_EnsuiteBedroom, in the C1_ group above, passes 1 in the
            ' third position instead.
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.C1_Bedroom
                Return New HelperClasses.ActivityData(False, False, 0, 0.05, 0, False, False, 1, False, 1, False, "C1_Bedroom")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Reception_24x7
                ' Reception_24x7 passes the same values as Hosp_Reception. Its name string is
                ' "24x7_Reception", not the member name.
                Return New HelperClasses.ActivityData(False, False, 1, 0.15166666666666667, 9, False, False, 1, False, 1, False, "24x7_Reception")
            Case DataEnum.SADLActivityLookup.ActivityEnumv5_2.Hosp_Bed_24x7
                ' Hosp_Bed_24x7 passes the same values as Hosp_Bed and differs only in the name
                ' string.
                Return New HelperClasses.ActivityData(False, False, 1, 0.10468571428571429, 0, False, False, 1, False, 1, False, "Hosp_Bed_24x7")
            Case Else
                ' Any unlisted value returns Nothing rather than raising an error. A caller that
                ' reads a member of the result without first testing for Nothing gets a
                ' NullReferenceException. A caller that should reject an unknown activity has to
                ' do so itself.
                Return Nothing
        End Select
    End Function

End Class
