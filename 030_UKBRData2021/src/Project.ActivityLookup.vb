' Maps an integer activity ID to a newly constructed HelperClasses.ActivityData whose contents are
' fixed constants, with one Case per known ID and Nothing for every other value. The lookup is a
' single Shared function on the partial Project class. It reads and writes no fields, so it needs
' no Project instance, no prior setup and no particular call order. Every Case calls the same
' constructor with sixteen positional arguments in one fixed order, so the position of a value,
' not any label, decides which ActivityData member receives it. The caller gets a fresh object on
' each successful call and must test for Nothing before using it.
Option Explicit On

Imports TPDx2021

Partial Public Class Project
    Implements IXmlSerialise

    ''' <summary>
    ''' Resolves ActivityID by exact integer match against the Case labels and returns the matching
    ''' constructor result at once, so each call builds at most one ActivityData and evaluates no
    ''' later Case. The IDs are not contiguous. Values such as 1011, 1027, 1035, 1037, 1047, 1048,
    ''' 1139 to 1144, 1285 to 1287 and 1298 have no Case and fall to Case Else, as do zero, negative
    ''' numbers, anything below 1000 and anything above 1320. For example, ActivityLookupv2021(1005)
    ''' yields a record built with "B1_Office", while ActivityLookupv2021(1011) yields Nothing.
    ''' </summary>
    Public Shared Function ActivityLookupv2021(ByVal ActivityID As Integer) As HelperClasses.ActivityData

        ' Each Case label appears once, so moving Cases around does not change any result. Visual
        ' Basic runs only the first Case that matches, so a label repeated further down would
        ' never be reached. Cases are laid out in ascending ID order rather than grouped strictly
        ' by name prefix, and a new entry can go anywhere above Case Else as long as its ID is not
        ' already used.
        Select Case ActivityID

            ' This first entry shows the argument layout that every Case below follows. Positions
            ' one and two are Booleans, three is an integer from 1 to 4, four is a fraction, five
            ' is a number, six and seven are Booleans, eight is an integer from 0 to 2, nine is a
            ' Boolean, ten is 0 or 1, eleven is a Boolean, twelve is the name string, thirteen to
            ' fifteen are numbers, and sixteen is a hexadecimal string. A value placed one slot
            ' off still compiles wherever the types convert, so keep this order exactly when
            ' adding or editing entries.
            Case 1000   'B1_Store, v2021
                ' The fourth value here, 0.025, sits below the roughly 0.10 to 0.126 carried by
                ' the other *_Store entries in the table. Across every entry the fifteenth
                ' argument is never smaller than the fourteenth. Most pairs are equal, for example
                ' 200 and 200 on the *_Plant entries. Others rise, as 100 to 200 here, and the
                ' widest spread is 500 to 5000 on Hosp_PostMortem.
                Return New HelperClasses.ActivityData(True, False, 2, 0.025, 0, False, False, 0, False, 0, False, "B1_Store", 0, 100, 200, "DC9CF2087BB6527FCAE325ACC0FAD1D6612DF0A5")
            Case 1001   'B1_Circulation, v2021
                ' This circulation entry has True in the second position, 1 in the eighth and 0 in
                ' the tenth, and ends 100, 100. Not every *_Circulation entry matches it. The
                ' Hosp, EmgcySvc and PrmHlthCare circulation entries end 100, 200.
                ' Dwell_DomCirculation has False in the second position and 0.12 in the
                ' thirteenth. CarPark_Circulation has 0 in the eighth position.
                Return New HelperClasses.ActivityData(False, True, 2, 0.117333333, 0, False, False, 1, False, 0, False, "B1_Circulation", 0, 100, 100, "8E6A6ECB0EE07A8A44BAEDD6CDB55F240C1F3DAE")
            Case 1002   'B1_Toilets, v2021
                ' The name string passed in position twelve is "B1_Toilet", in the singular, and
                ' that exact text is what the returned record carries. Code that compares names
                ' must use it rather than the wording of the trailing label.
                Return New HelperClasses.ActivityData(False, False, 2, 0.112444444, 0, False, False, 1, False, 0, False, "B1_Toilet", 0, 200, 200, "F26B23C4738FFFE7ABDD54CF4C28A6E1FABBBA0C")
            Case 1003   'B1_Reception, v2021
                ' The fifth argument is 9 in this entry and in every *_Reception entry in the
                ' table: the B1, C1, Indust, Ware, Hosp, Terminal, EmgcySvc, LibMusGall, DayCtr,
                ' PrmHlthCare, Court, D2, D1_Edu, Prison, C2_Schools and C2_Uni receptions, plus
                ' 24x7_Reception. No other entry uses 9. Elsewhere the value is 0, except 10 on
                ' some EatDrink and Sales entries, 13.2 on LibMusGall_DisplayPublic and 22 on
                ' A1A2_Display.
                Return New HelperClasses.ActivityData(False, False, 2, 0.100833333, 9, False, False, 1, False, 1, False, "B1_Reception", 0, 300, 300, "DC147407C2A7C6349DBE98AD550BA324F198BD04")
            Case 1004   'B1_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "B1_Plant", 0, 200, 200, "E97D8361881B4113102A6965D644425C055E0613")
            Case 1005   'B1_Office, v2021
                ' Every *_Office entry except CarPark_Office has True in the first position and
                ' the run 1, True, 1 in positions eight to ten, as here. The thirteenth value 0.12
                ' recurs across many entries. By contrast, 0.7 appears only on bed and bedroom
                ' entries, and 0.88 only on Changing entries. Hosp_Office is the one Office entry
                ' with 0 in the thirteenth place.
                Return New HelperClasses.ActivityData(True, False, 2, 0.111, 0, False, False, 1, True, 1, False, "B1_Office", 0.12, 300, 500, "73A9CFCFC4A9FC3DF58C9CF2C13077CBF98DDA14")
            Case 1006   'B1_Gym, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.164848485, 0, False, False, 1, False, 1, False, "B1_Gym", 0, 300, 300, "E58CBF16BDCBF55264695200021A55708247710F")
            Case 1007   'B1_Changing, v2021
                ' Every Changing entry carries 0.88 in the thirteenth position, True in the
                ' second, and 0 in both the eighth and tenth. That holds for B1, C1, Ware, Hosp,
                ' EmgcySvc, DayCtr, D2, D1_Edu, Prison, the C2 groups and the Stand_ and D2 Medium
                ' and Low copies near the end.
                Return New HelperClasses.ActivityData(False, True, 2, 0.1, 0, False, False, 0, False, 0, False, "B1_Changing", 0.88, 100, 200, "9BF529F4A727345632C7C7E552823CD3CCE4DA1E")
            Case 1008   'B1_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.108035714, 0, False, False, 1, False, 0, False, "B1_FoodPrep", 0.12, 500, 500, "B5B3332C293D554AF277C5ADDBA600663E284962")
            Case 1009   'B1_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.288888889, 0, False, False, 1, False, 1, False, "B1_EatDrink", 0.12, 200, 300, "5E75F5460DFF7B915349189552687ED360128F69")
            Case 1010   'B1_WkshpSS, v2021
                ' Unlike the other B1 entries, this one carries 3 in the third position and True
                ' in the eleventh. Apart from the fourteenth value (300 against 200), its
                ' arguments match Indust_IndProcess. Throughout the table, wherever the eighth
                ' argument is 2, the ninth and eleventh are both True, and this entry keeps that
                ' pairing.
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, False, False, 2, True, 1, True, "B1_WkshpSS", 0.12, 300, 500, "9AB8524613E9C371F1D6C3C1EBDD1757119AC0FD")
            Case 1012   'A1A2_Laund, v2021
                ' Cases follow numeric ID rather than name prefix, so A1A2_Laund sits here with ID
                ' 1012 while the other A1A2 entries begin at 1067. The same applies to C1_Bath,
                ' which appears near the end at 1288 and not with the other C1 entries.
                Return New HelperClasses.ActivityData(False, False, 2, 0.124666667, 0, False, False, 1, False, 0, False, "A1A2_Laund", 0, 300, 300, "B4BF947FE8C6B3AA86A3B960055E56EC110B35E7")
            Case 1013   'C1_Hall, v2021
                ' C1 entries carry 1 in the third position, against 2 for most other groups. The
                ' two exceptions are C1_EnsuiteBedroom and C1_FitGym, which carry 2. This Hall
                ' entry also ends 300, 500 with 0 in the thirteenth slot.
                Return New HelperClasses.ActivityData(False, True, 1, 0.183333333, 0, False, False, 1, False, 0, False, "C1_Hall", 0, 300, 500, "7D01923E92D4A76A6EBB5D88DBD55B859B822D30")
            Case 1014   'C1_EnsuiteBedroom, v2021
                ' This is one of the entries with 0.7 in the thirteenth position. The others are
                ' Hosp_Bed, EmgcySvc_Bed, C2_Schools_Bedroom, C2_Uni_Bed, C1_Bedroom and
                ' Hosp_Bed_24x7. Dwell_DomBed carries 0.12 instead.
                Return New HelperClasses.ActivityData(False, False, 2, 0.094432653, 0, False, False, 1, False, 1, False, "C1_EnsuiteBedroom", 0.7, 100, 100, "0823AC3407269B18EE0B886CE9B3282265ECFE1E")
            Case 1015   'C1_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 1, 0.119052632, 0, False, False, 0, False, 0, False, "C1_Changing", 0.88, 100, 200, "F74862F53995EAB1F2423687F7D816AB4458A5C6")
            Case 1016   'C1_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 1, 0.114723926, 0, False, False, 1, False, 0, False, "C1_Circulation", 0, 100, 100, "379EF8CEDEDD79F68A40E21CBA9EC08CD6669D87")
            Case 1017   'C1_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.108035714, 0, False, False, 1, False, 0, False, "C1_FoodPrep", 0.12, 500, 500, "63159DE5AEB99B80F79589075DFB96301CB1AFC6")
            Case 1018   'C1_EatDrink, v2021
                ' The fifth value is 10 here, whereas B1_EatDrink carries 0. The value 10 appears
                ' only on C1_EatDrink, A345_EatDrink, A1A2_EatDrink, the three A1A2_Sales
                ' variants, D2_Sales and IDs 1305 to 1310.
                Return New HelperClasses.ActivityData(False, True, 1, 0.187387387, 10, False, False, 1, False, 1, False, "C1_EatDrink", 0.12, 200, 300, "C506E0EA7D31C35C663FE62FC84FDE2E842A9E36")
            Case 1019   'C1_FitGym, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.140175439, 0, False, False, 1, False, 1, False, "C1_FitGym", 0, 300, 300, "4D1A9DAF1262E6B616C140DF6E9F14EC486DA3DB")
            Case 1020   'C1_Laund, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.121, 0, False, False, 1, False, 0, False, "C1_Laund", 0, 300, 300, "9992257AD4D48D5938B9BE2497E19FD7BEEEC473")
            Case 1021   'C1_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "C1_Plant", 0, 200, 200, "F71A28427D9363D5729E25C369D7B6A89F35CDD0")
            Case 1022   'C1_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.104601227, 9, False, False, 1, False, 1, False, "C1_Reception", 0, 300, 300, "7ED90EE5BE1C65434E68DDE6A313CBF0C44ED855")
            Case 1023   'C1_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.117857143, 0, False, False, 1, False, 0, False, "C1_Toilet", 0, 200, 200, "AF65FADACE08F8E263FA687B8426349894D38F6E")
            Case 1024   'C1_Swim, v2021
                Return New HelperClasses.ActivityData(False, True, 1, 0.139541667, 0, False, False, 1, False, 1, False, "C1_Swim", 0, 300, 300, "90608391430D5762736029BB8A781A8CF8C6208E")
            Case 1025   'C1_DrySptHall, v2021
                ' DrySptHall entries share one pattern: True in the second position, 2 in the
                ' eighth, True in the ninth and eleventh, 0 in the thirteenth, 300 in the
                ' fourteenth, and 300 or 500 in the fifteenth. This holds for C1, EmgcySvc,
                ' DayCtr, D2, D1_Edu, Prison, C2_Schools and C2_Uni. Only the third value and the
                ' fraction in the fourth differ between them.
                Return New HelperClasses.ActivityData(False, True, 1, 0.04122807, 0, False, False, 2, True, 1, True, "C1_DrySptHall", 0, 300, 300, "00002D6FD5ADAB54990536F4E826BEE2E393DCD3")
            Case 1026   'C1_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 1, 0.11, 0, False, False, 0, False, 0, False, "C1_Store", 0, 100, 200, "0EC2DAD64F91B81E02A74E8DB4F19B03837782CE")
            Case 1028   'C1_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 1, 0.106066667, 0, False, False, 1, True, 1, False, "C1_Office", 0.12, 300, 500, "84418916EFB497DDF7258A6600B7B57AF6900695")
            Case 1029   'A345_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.12763964, 0, False, False, 1, False, 0, False, "A345_Circulation", 0, 100, 100, "95EB702A47F21EC8C00E3F10B3B55938FF2D297F")
            Case 1030   'A345_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.2, 10, False, False, 1, False, 1, False, "A345_EatDrink", 0.12, 200, 300, "0AEE6D57CA75329DCBF52760256DF7CE3BC0E9F7")
            Case 1031   'A345_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.11, 0, False, False, 1, False, 0, False, "A345_FoodPrep", 0.12, 500, 500, "0F039210355794D3B9CA0B8757B98F53BA64584B")
            Case 1032   'A345_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.12375, 0, False, False, 0, False, 0, False, "A345_Store", 0, 100, 200, "E15DA471290B7BB1ED18B8B64D9DAA15D341F714")
            Case 1033   'A345_Stage, v2021
                ' Both Stage entries, this one and D2_Stage, carry a fourth value below 0.05
                ' (0.03592437 and 0.049411765), 0 in the eighth and tenth positions, and 300, 300
                ' at the end.
                Return New HelperClasses.ActivityData(False, True, 2, 0.03592437, 0, False, False, 0, False, 0, False, "A345_Stage", 0, 300, 300, "8A7BDAC8723A212439A5197B9643F97A184B5D45")
            Case 1034   'A345_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "A345_Plant", 0, 200, 200, "DDEA31625B9B6CE817830BC5E0E7D1F7925CEF75")
            Case 1036   'A345_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.088404908, 0, False, False, 1, False, 0, False, "A345_Toilet", 0, 200, 200, "35BD9885CEB5B741BFCEBED4CE3136E29640200F")
            Case 1038   'A345_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.10943662, 0, False, False, 1, True, 1, False, "A345_Office", 0.12, 300, 500, "1C42B28C8D9C19781126EF1CCC81AEEB98DE97F9")
            Case 1039   'Indust_Circulation, v2021
                ' Every Indust_ and Ware_ entry carries True in the eleventh position, including
                ' the later Ware_24x7WareStore and Ware_24x7Office. Outside those two name
                ' prefixes, the eleventh value is True only where the eighth is 2. This entry also
                ' carries 3 in the third position, shared by every Indust_ entry.
                Return New HelperClasses.ActivityData(False, True, 3, 0.12375, 0, False, False, 1, False, 0, True, "Indust_Circulation", 0, 100, 100, "E83BBA05964F8C18ED3D17A947E8C89B489F4DB4")
            Case 1040   'Indust_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 3, 0.177777778, 0, False, False, 1, False, 1, True, "Indust_EatDrink", 0.12, 200, 300, "28CBA15B461E27817B28ADC72D4BB0D5731B1B3A")
            Case 1041   'Indust_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 3, 0.212666667, 0, False, False, 1, False, 0, True, "Indust_FoodPrep", 0.12, 500, 500, "5343C1895E0A0C8D99200D4ED9E408CE13ADC325")
            Case 1042   'Indust_IndProcess, v2021
                ' Indust_IndProcess has False in the sixth position and non-zero values 0.12, 200
                ' and 500 after its name. This separates it from Ware_IndProcess,
                ' Prison_IndProcess and C2_Uni_IndProcess, which carry True and zeros there.
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, False, False, 2, True, 1, True, "Indust_IndProcess", 0.12, 200, 500, "3C801B0FDC2332C060C5DFE1834F717E638F5611")
            Case 1043   'Indust_Lab, v2021
                ' The trailing pair 500 and 1500 is one of the widest in the table. Only
                ' Hosp_PostMortem (500 to 5000) is wider.
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, False, False, 2, True, 1, True, "Indust_Lab", 0.12, 500, 1500, "8231AEECD77913ACCEC9779F2A977287B4DFDF22")
            Case 1044   'Indust_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 3, 0.11, 0, False, False, 0, False, 0, True, "Indust_Plant", 0, 200, 200, "FB0DC0ABB69C5781267BBA030103B2B93E57A282")
            Case 1045   'Indust_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 3, 0.11, 9, False, False, 1, False, 1, True, "Indust_Reception", 0, 100, 200, "BF5D918DC7A6C563A0A46AB51B3EDF656C364BE4")
            Case 1046   'Indust_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 3, 0.12375, 0, False, False, 0, False, 0, True, "Indust_Store", 0, 100, 200, "36A28AE28A90A8B34C22229B00AB3A3947B8EA96")
            Case 1049   'Indust_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 3, 0.12375, 0, False, False, 1, False, 0, True, "Indust_Toilet", 0, 200, 200, "A5C107E75E2D4F70D152A958BD28D831F85ED955")
            Case 1050   'Indust_WareStore, v2021
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, False, False, 2, True, 1, True, "Indust_WareStore", 0.12, 100, 300, "9821D33CE1C9D825E74CAC13A0CF597BE3347040")
            Case 1052   'Indust_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 3, 0.107916667, 0, False, False, 1, True, 1, True, "Indust_Office", 0.12, 300, 500, "4D066B678EB557A32503F0A33CEC1868136C7263")
            Case 1053   'Ware_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 3, 0.094285714, 0, False, False, 1, False, 0, True, "Ware_Circulation", 0, 100, 100, "54FEBC2280896E8C4A45C9B269A15AD1E94E4A7B")
            Case 1054   'Ware_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 3, 0.124003067, 0, False, False, 1, False, 0, True, "Ware_FoodPrep", 0.12, 500, 500, "2C5975EE8928D86649D05C295706BCE28BA44378")
            Case 1055   'Ware_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 3, 0.357966102, 0, False, False, 1, False, 1, True, "Ware_EatDrink", 0.12, 200, 300, "6E5CA7A4163629E103E34ABA3AC53B94F335A6E7")
            Case 1056   'Ware_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 3, 0.106071429, 0, False, False, 0, False, 0, True, "Ware_Plant", 0, 200, 200, "D673A3BC4AAE1C96196FA3DBD660FF8593081A88")
            Case 1057   'Ware_Reception, v2021
                ' Ware_Reception carries 2 in the third position, while every other Ware_ entry
                ' carries 3. It keeps True in the eleventh position like the rest of its group.
                Return New HelperClasses.ActivityData(False, False, 2, 0.112813953, 9, False, False, 1, False, 1, True, "Ware_Reception", 0, 100, 200, "C65D07DE73B2043B1C8850F959174818D749FBA0")
            Case 1059   'Ware_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 3, 0.103714286, 0, False, False, 0, False, 0, True, "Ware_Store", 0, 100, 200, "B339C4068C8E2C9C7C0A6A6F7BD44FB42AC7AA51")
            Case 1060   'Ware_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 3, 0.103714286, 0, False, False, 1, False, 0, True, "Ware_Toilet", 0, 200, 200, "2FB10D51922329F8C0D75C3D6026B7DB2715F97E")
            Case 1063   'Ware_WareStore, v2021
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, False, False, 2, True, 1, True, "Ware_WareStore", 0.12, 100, 300, "9D73E4CB95E46B8B9825F5098EA52A6C52852CE8")
            Case 1064   'Ware_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 3, 0.325, 0, False, False, 0, False, 0, True, "Ware_Changing", 0.88, 100, 200, "837E0729C478FBE124797CF9714A43635C501C9F")
            Case 1065   ' Ware_IndProcess, v2021
                ' The sixth argument is True here, and the thirteenth to fifteenth values are all
                ' 0. Only five entries have True in the sixth position: Ware_IndProcess,
                ' Prison_IndProcess, C2_Uni_IndProcess, TM33 and IEA 21c. In each of them those
                ' three trailing numbers are zero.
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, True, False, 2, True, 1, True, "Ware_IndProcess", 0, 0, 0, "3782859DF029E2F9B4FC302E6E331A390BD05817")
            Case 1066   'Ware_Office, v2021
                ' Ware_24x7Office further down passes the same arguments as this entry, differing
                ' only in its name and hexadecimal string. Misc_24x7Office also matches, except
                ' that it carries False in the eleventh position.
                Return New HelperClasses.ActivityData(True, False, 3, 0.095142857, 0, False, False, 1, True, 1, True, "Ware_Office", 0.12, 300, 500, "57E5FCBBD9BA851B8D954A0410285F615D23F301")
            Case 1067   'A1A2_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.103714286, 0, False, False, 1, False, 0, False, "A1A2_Circulation", 0, 100, 100, "2A40F55512168816998442525213ACDD225D3FC9")
            Case 1068   'A1A2_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.108, 0, False, False, 1, False, 0, False, "A1A2_FoodPrep", 0.12, 500, 500, "699D8FEE506B1D5DC92167EFCD622D13E41138A0")
            Case 1069   'A1A2_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.330508475, 10, False, False, 1, False, 1, False, "A1A2_EatDrink", 0.12, 200, 300, "55474D3406ED7EB7B4B3B15877041E37EA1FB01D")
            Case 1070   'A1A2_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.106071429, 0, False, False, 0, False, 0, False, "A1A2_Plant", 0, 200, 200, "12BA2E26848816023CDB99816F135BCFC22C8671")
            Case 1071   'A1A2_Sales, v2021
                ' A1A2_Sales, A1A2_SalesChill and A1A2_SalesElectric pass identical arguments
                ' apart from the name string and the final hexadecimal string. Records from IDs
                ' 1071, 1072 and 1073 therefore differ only in those two values.
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 1, False, 1, False, "A1A2_Sales", 0, 300, 500, "A7CF7146782C172639D337A60447923AB365C59C")
            Case 1072   'A1A2_SalesChill, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 1, False, 1, False, "A1A2_SalesChill", 0, 300, 500, "3044715ECA92B0819E6BC75B5D78E641A9F171A8")
            Case 1073   'A1A2_SalesElectric, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 1, False, 1, False, "A1A2_SalesElectric", 0, 300, 500, "F0A0E463AA316B4361770DDAB5AA55B6B18F48E0")
            Case 1074   'A1A2_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.103714286, 0, False, False, 0, False, 0, False, "A1A2_Store", 0, 100, 200, "F0E18A8508CFF614F5E9A1019F7793EEE8522B56")
            Case 1077   'A1A2_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.103714286, 0, False, False, 1, False, 0, False, "A1A2_Toilet", 0, 200, 200, "CE3FC2010B3A4EFD5E75CFA19F14F1A62C34AD47")
            Case 1078   'A1A2_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.095142857, 0, False, False, 1, True, 1, False, "A1A2_Office", 0.12, 300, 500, "83C2B02815DFC18E4EB25CAE9D7A840E90B7445A")
            Case 1079   'Dwell_DomLounge, v2021
                ' The Dwell_ entries carry 1 in the third position and a fourth value between
                ' 0.0155 and 0.0244, far below the typical 0.1 range of the non-residential
                ' groups. All of them except Dwell_DomCommonAreas carry 0.12 in the thirteenth
                ' place. This lounge entry ends 50, 300.
                Return New HelperClasses.ActivityData(False, False, 1, 0.018756303, 0, False, False, 1, False, 1, False, "Dwell_DomLounge", 0.12, 50, 300, "432B73D3063A1BB447E0B923709E49BAEC6336AF")
            Case 1080   'Dwell_DomBed, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.022938776, 0, False, False, 1, False, 1, False, "Dwell_DomBed", 0.12, 100, 100, "89B54DC67DCC6006AC1AA86C7ABCA18B5E50EDE3")
            Case 1081   'Dwell_DomDining, v2021
                ' Dwell_DomDining is one of only two entries with 50 in the fifteenth position;
                ' A1A2_Display is the other. Its fourth value, 0.0169163, has fewer decimal places
                ' than most.
                Return New HelperClasses.ActivityData(False, False, 1, 0.0169163, 0, False, False, 1, False, 0, False, "Dwell_DomDining", 0.12, 50, 50, "21A66FBCDFE3E4C8BAA9DCE04285431D27A18F37")
            Case 1082   'Dwell_DomToilet, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.024317181, 0, False, False, 1, False, 0, False, "Dwell_DomToilet", 0.12, 100, 100, "21665EC8CA585027C83A24CE6C410D5479150EF3")
            Case 1083   'Dwell_DomKitchen, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.023703704, 0, False, False, 1, False, 1, False, "Dwell_DomKitchen", 0.12, 150, 300, "346D4E6A2C4C55AB39AC2C67BCC405D51C689E21")
            Case 1084   'Dwell_DomCirculation, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.015503876, 0, False, False, 1, False, 0, False, "Dwell_DomCirculation", 0.12, 100, 100, "7F86BC0FDC6A081888C79E5B4236FE67A1A59B7D")
            Case 1085   'Dwell_DomBath, v2021
                Return New HelperClasses.ActivityData(False, False, 1, 0.018736842, 0, False, False, 1, False, 0, False, "Dwell_DomBath", 0.12, 150, 150, "8D15BF40360BB2D07841FC72550093FF8863E6CB")
            Case 1086   'Dwell_DomCommonAreas, v2021
                ' Dwell_DomCommonAreas is the only Dwell_ entry with True in the second position,
                ' and the only one with 0 in the thirteenth.
                Return New HelperClasses.ActivityData(False, True, 1, 0.019646018, 0, False, False, 1, False, 0, False, "Dwell_DomCommonAreas", 0, 100, 100, "6B12B58B43737CAD39FE8ED8FE2132B779C9710B")
            Case 1087   'Hosp_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.101538462, 0, False, False, 0, False, 0, False, "Hosp_Store", 0, 100, 200, "4A836C7AA87FD59DB5AFF9159DEF0F81AA2494C9")
            Case 1088   'Hosp_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.113548387, 0, False, False, 1, False, 0, False, "Hosp_Circulation", 0, 100, 200, "60A5F3DD2C057CCBC7943F2261571DFA2E67D302")
            Case 1089   'Hosp_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.1177, 0, False, False, 1, False, 0, False, "Hosp_Toilet", 0, 200, 200, "F5BEA64102FD7A28D896EC3F55BB525616849BE2")
            Case 1090   'Hosp_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.151666667, 9, False, False, 1, False, 1, False, "Hosp_Reception", 0, 200, 200, "51DBDAB49694D58E3B755674A7F60BABF36B0B2B")
            Case 1093   'Hosp_PostMortem, v2021
                ' Hosp_PostMortem combines 0 in the eighth position with 1 in the tenth. It also
                ' has the largest fifteenth value in the table, 5000, against 500 in the
                ' fourteenth.
                Return New HelperClasses.ActivityData(False, False, 2, 0.05, 0, False, False, 0, False, 1, False, "Hosp_PostMortem", 0.12, 500, 5000, "CE0F145B6667E645F1305E87C120C25AF0E5865F")
            Case 1094   'Hosp_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.35, 0, False, False, 1, False, 1, False, "Hosp_EatDrink", 0.12, 200, 300, "92B561E390F2B69D642D6355B5FB7E1BA96C0D93")
            Case 1095   'Hosp_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.161, 0, False, False, 1, False, 0, False, "Hosp_FoodPrep", 0.12, 500, 500, "DAF722122ACC6F2C240601170C7B3A5520FD7815")
            Case 1096   'Hosp_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.101538462, 0, False, False, 0, False, 0, False, "Hosp_Plant", 0, 200, 200, "F8AAAE8DF9A898836AE2D464E1D3237930091803")
            Case 1097   'Hosp_Physiotherapy, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.2, 0, False, False, 1, False, 1, False, "Hosp_Physiotherapy", 0, 300, 300, "FFB96D7DFA6F465FFCD40236C9530E66C28D72D2")
            Case 1098   'Hosp_Bed, v2021
                ' Hosp_Bed_24x7 at ID 1316 passes exactly these arguments apart from its name and
                ' hexadecimal string. Both IDs therefore produce records that agree in every other
                ' field.
                Return New HelperClasses.ActivityData(False, False, 2, 0.104685714, 0, False, False, 1, False, 1, False, "Hosp_Bed", 0.7, 100, 300, "11FD778F642DA060CF9E3BD252CE00A4D44079CB")
            Case 1099   'Hosp_Laund, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.117333333, 0, False, False, 1, False, 0, False, "Hosp_Laund", 0, 300, 300, "1247CD9A45902987666CC0CEC2D5B129C873D32A")
            Case 1100   'Hosp_AECons, v2021
                ' Hosp_AECons pairs True in the second position with 0.12 in the thirteenth and
                ' ends 300, 1000.
                Return New HelperClasses.ActivityData(False, True, 2, 0.07, 0, False, False, 1, False, 1, False, "Hosp_AECons", 0.12, 300, 1000, "882A1E9B430C5FF8BD904A71D3C7BBF4A30133FF")
            Case 1101   'Hosp_Lecture, v2021
                ' The fourth value here is 1, the highest in the table. It is shared only by
                ' Hosp_ClassRm. The next highest is 0.552323944 on the two Teaching entries.
                Return New HelperClasses.ActivityData(False, True, 2, 1, 0, False, False, 1, False, 1, False, "Hosp_Lecture", 0, 200, 200, "FD185E2A522DD5319A22A1B2E752C0A7C42E94CB")
            Case 1102   'Hosp_Hydrotherapy, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.1, 0, False, False, 1, False, 1, False, "Hosp_Hydrotherapy", 0, 300, 300, "BABF02604BE85F89BC1DA2D8375896EE350BC22E")
            Case 1103   'Hosp_IndProcess, v2021
                ' Hosp_IndProcess carries 3 in the third position and True in the eleventh, unlike
                ' the other Hosp_ entries, which carry 2 and False. It follows the rule that an
                ' eighth value of 2 comes with True in the ninth and eleventh.
                Return New HelperClasses.ActivityData(True, True, 3, 0.12352459, 0, False, False, 2, True, 1, True, "Hosp_IndProcess", 0, 300, 500, "36D9BB614E4EEEDF4E8C859763D81042554ED8F6")
            Case 1104   'Hosp_Lab, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.08, 0, False, False, 1, True, 1, False, "Hosp_Lab", 0.12, 500, 1000, "8F4BEE63D10828EE4B8831657207BD5BC41010FC")
            Case 1105   'Hosp_OpTheatre, v2021
                ' Hosp_OpTheatre is the only entry in the table with True in the seventh position.
                Return New HelperClasses.ActivityData(False, False, 2, 0.125, 0, False, True, 0, False, 0, False, "Hosp_OpTheatre", 0.12, 500, 1000, "B9D54FF112E74F83AD88475165238918BAFD6566")
            Case 1106   'Hosp_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.5, 0, False, False, 0, False, 0, False, "Hosp_Changing", 0.88, 100, 200, "944440BB3B2AC982E3AD1681750D8581483BFA1A")
            Case 1107   'Hosp_ClassRm, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 1, 0, False, False, 1, True, 1, False, "Hosp_ClassRm", 0, 300, 300, "8945CE9DEE83F3992B4EE8ADCD1B8995EA933520")
            Case 1108   'Hosp_Diagnostic, v2021
                ' Hosp_Diagnostic has 0 in the eighth position and 1 in the tenth, like
                ' Hosp_PostMortem. Its trailing pair runs 50 to 300.
                Return New HelperClasses.ActivityData(False, False, 2, 0.1, 0, False, False, 0, False, 1, False, "Hosp_Diagnostic", 0.12, 50, 300, "FE2C12A2260388C06C6889B0232A3C46DAD65FBC")
            Case 1109   'Hosp_Bath, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.234116288, 0, False, False, 1, False, 0, False, "Hosp_Bath", 0, 200, 200, "6AE7BF12E28BB3C2A73444CBB577699B1F764437")
            Case 1110   'Hosp_Wards, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.175153846, 0, False, False, 1, True, 1, False, "Hosp_Wards", 0.12, 100, 300, "F591E7D25FCE58187E668751BE01EA0507818D2F")
            Case 1111   'Hosp_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.195, 0, False, False, 1, True, 1, False, "Hosp_Office", 0, 300, 500, "696982C220ED4B3FDF286D9C46615089C47F1436")
            Case 1112   'Terminal_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.116111111, 0, False, False, 1, False, 0, False, "Terminal_Circulation", 0, 100, 100, "46B23AE404C8FCB4ECD35DC1C9450E0EDA5C1F70")
            Case 1113   'Terminal_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "Terminal_Plant", 0, 200, 200, "3DF7D1EAAFEE3FF4B7C2C6776B14CFED3E9C9B72")
            Case 1114   'Terminal_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.121, 9, False, False, 1, False, 1, False, "Terminal_Reception", 0, 200, 200, "67449CCAD7AEC6CC8062EAC947BA0A69737D630D")
            Case 1115   'Terminal_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.118461538, 0, False, False, 0, False, 0, False, "Terminal_Store", 0, 100, 200, "B2342296D29115476C41F2083EE8878810191F97")
            Case 1118   'Terminal_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.118888889, 0, False, False, 1, False, 0, False, "Terminal_Toilet", 0, 200, 200, "AC14BA48936641488D9B25F1689B343E3E433259")
            Case 1119   'Terminal_WaitRm, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.184615385, 0, False, False, 1, False, 1, False, "Terminal_WaitRm", 0.12, 200, 200, "C06A829EEC813F64E3EF76015CC0B7BB6FFF2922")
            Case 1120   'Terminal_Lounges, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.204931973, 0, False, False, 1, False, 1, False, "Terminal_Lounges", 0.12, 200, 200, "F729F429E65B7C3CF4482F384788F4BE857D1952")
            Case 1121   'Terminal_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.118461538, 0, False, False, 1, False, 0, False, "Terminal_FoodPrep", 0.12, 500, 500, "B2FB0803BAA98D92A5A2ACBCD9DAEC786C449F62")
            Case 1122   'Terminal_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.214285714, 0, False, False, 1, False, 1, False, "Terminal_EatDrink", 0.12, 200, 300, "AF604A43634DEA1BEEAF16CA048091DD294E1C34")
            Case 1123   'Terminals_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.122648148, 0, False, False, 1, True, 1, False, "Terminals_Office", 0.12, 300, 500, "FE13AD69C83BF942EC038E92EEA8DE7432C20F9C")
            Case 1124   'Terminal_Checkin, v2021
                ' The name string passed is "Terminals_Checkin", with an s after Terminal, and the
                ' returned record carries that exact text. Compare names against this string, not
                ' against the trailing label.
                Return New HelperClasses.ActivityData(False, True, 2, 0.341435185, 0, False, False, 1, False, 0, False, "Terminals_Checkin", 0.12, 200, 500, "0094190E7B84BDCF8A213867EA21EED6770D450B")
            Case 1125   'EmgcySvc_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.121, 0, False, False, 0, False, 0, False, "EmgcySvc_Store", 0, 100, 200, "C3E41173C4D6A1D2430CC1D802CE55A0E572F7AE")
            Case 1126   'EmgcySvc_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.121, 0, False, False, 1, False, 0, False, "EmgcySvc_Circulation", 0, 100, 200, "B117F757368D3A2B8D4720B65AD0316F6D8CBA23")
            Case 1127   'EmgcySvc_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.121, 0, False, False, 1, False, 0, False, "EmgcySvc_Toilet", 0, 200, 200, "F91DD0D636F9201E6539C70D39F088E7C3382D1F")
            Case 1128   'EmgcySvc_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.120185185, 9, False, False, 1, False, 1, False, "EmgcySvc_Reception", 0, 100, 200, "BFBFD7B61C11AC2CB407900A34DEB037E651C2BF")
            Case 1129   'EmgcySvc_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.13, 0, False, False, 0, False, 0, False, "EmgcySvc_Changing", 0.88, 100, 200, "8B98F315779EC63DCDBFB96B3D02E0BE07E53EDC")
            Case 1130   'EmgcySvc_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.215338983, 0, False, False, 1, False, 0, False, "EmgcySvc_FoodPrep", 0.12, 500, 500, "A75E5BFF32FC458470999B6B2C383C69453F2930")
            Case 1131   'EmgcySvc_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.05, 0, False, False, 2, True, 1, True, "EmgcySvc_DrySptHall", 0, 300, 300, "A90EA6FE3C47EEDBC634BC341C461CC43AE6B375")
            Case 1132   'EmgcySvc_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.412881356, 0, False, False, 1, False, 1, False, "EmgcySvc_EatDrink", 0.12, 200, 300, "CEB9368E56D9621B14A75E3A2CD2498E3ACA9A95")
            Case 1133   'EmgcySvc_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "EmgcySvc_Plant", 0, 200, 200, "41D460E5D57089C59387781CAB967B75F462CADC")
            Case 1134   'EmgcySvc_Cell, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.222857143, 0, False, False, 1, False, 1, False, "EmgcySvc_Cell", 0, 100, 100, "31A48E56182CC880C43C43FC8C7B2827B75E70BC")
            Case 1135   'EmgcySvc_Bed, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.091428571, 0, False, False, 1, False, 1, False, "EmgcySvc_Bed", 0.7, 100, 100, "A6679B83D0CD546EFB586BEAF55919D67E6E1585")
            Case 1136   'EmgcySvc_Bath, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.166037736, 0, False, False, 1, False, 0, False, "EmgcySvc_Bath", 0, 200, 200, "8BF74A1B7DB4EA4CCC150826EBCBEE25468FFF61")
            Case 1137   'EmgcySvc_FitGym, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.17, 0, False, False, 1, False, 1, False, "EmgcySvc_FitGym", 0, 300, 300, "ABD6DD075FFDA6CB16D4524BB0FE0CCAA85F3924")
            Case 1138   'EmgcySvc_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.12765, 0, False, False, 1, True, 1, False, "EmgcySvc_Office", 0.12, 300, 500, "DC4283542653563087DAE962F8DAF01385B5814F")
            Case 1145   'Misc24Hr_DataCentre, v2021
                ' Misc24Hr_DataCentre carries 3 in the third position and 500, 500 at the end.
                ' Misc24Hr_ServerRoom carries 2 and 100, 100. Both share the fourth value 0.09625.
                Return New HelperClasses.ActivityData(True, False, 3, 0.09625, 0, False, False, 0, False, 0, False, "Misc24Hr_DataCentre", 0, 500, 500, "6690A54EEA7F3CB9CD45D311A4A80BC30E343424")
            Case 1146   'Misc24Hr_ServerRoom, v2021
                ' Misc24Hr_HeavyPlant at ID 1302 repeats these arguments except that its fifteenth
                ' value is 200 rather than 100.
                Return New HelperClasses.ActivityData(True, False, 2, 0.09625, 0, False, False, 0, False, 0, False, "Misc24Hr_ServerRoom", 0, 100, 100, "D40A6FAEF1A7537A2C4C3DCD1DACF29EE335FCE6")
            Case 1147   'LibMusGall_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.12375, 0, False, False, 0, False, 0, False, "LibMusGall_Store", 0, 100, 200, "40884D4B33F7C9EB3A923C9EA14DD309F9786D6F")
            Case 1148   'LibMusGall_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.12375, 0, False, False, 1, False, 0, False, "LibMusGall_Circulation", 0, 100, 100, "C5D7D0962D648AC264FA50A510DCEA6C43374724")
            Case 1149   'LibMusGall_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.12375, 0, False, False, 1, False, 0, False, "LibMusGall_Toilet", 0, 200, 200, "82F86AC7A9438442EC838F42E951C1D9FDBAC04C")
            Case 1150   'LibMusGall_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.094722222, 9, False, False, 1, False, 1, False, "LibMusGall_Reception", 0, 100, 300, "4BC53102BE5B7E6283311130EC79DFAE581E8F99")
            Case 1151   'LibMusGall_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.176, 0, False, False, 1, False, 0, False, "LibMusGall_FoodPrep", 0.12, 500, 500, "E9E868E5B20FBF505020D4645A802506510D2516")
            Case 1152   'LibMusGall_Lecture, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.15, 0, False, False, 1, False, 1, False, "LibMusGall_Lecture", 0, 200, 500, "15C77E38A432B75BF48B62C715C6EC76AF29F8B7")
            Case 1153   'LibMusGall_Lab, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.097777778, 0, False, False, 1, True, 1, False, "LibMusGall_Lab", 0.12, 500, 500, "DE8123D9690A2B80DCAD6FEA08950E9439176AB8")
            Case 1154   'LibMusGall_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.32, 0, False, False, 1, False, 1, False, "LibMusGall_EatDrink", 0.12, 200, 300, "385B046D85579CC6DAE0E146A3C8760BB201BE46")
            Case 1155   'LibMusGall_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "LibMusGall_Plant", 0, 200, 200, "E4951D0C60448481788A2626545F3ADBC6FCD33E")
            Case 1156   'LibMusGall_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.062222222, 0, False, False, 1, True, 1, False, "LibMusGall_WkshpSS", 0.12, 300, 500, "FD356415C2FEF5BA05A0B94C2B405F391D19EE8E")
            Case 1157   'LibMusGall_DisplayPublic, v2021
                ' The fifth value 13.2 is the only non-integer fifth value in the table. The
                ' largest fifth value, 22, belongs to A1A2_Display.
                Return New HelperClasses.ActivityData(False, True, 2, 0.149702315, 13.2, False, False, 1, False, 1, False, "LibMusGall_DisplayPublic", 0, 200, 500, "4CB1B9CD1B6EE120116821468C1AD97F18D6E6F0")
            Case 1158   'LibMusGall_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.098666667, 0, False, False, 1, True, 1, False, "LibMusGall_Office", 0.12, 300, 500, "D6B19C7A7BF4E4D5AC0FD050861BE5B18FD37CAE")
            Case 1159   'DayCtr_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "DayCtr_Store", 0, 100, 200, "B098A07353FDFC2AA83BCCD513569521046A16ED")
            Case 1160   'DayCtr_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.11, 0, False, False, 1, False, 0, False, "DayCtr_Circulation", 0, 100, 100, "010FC6D8782A09DA8AEF0EC78A42CB63043FEC30")
            Case 1161   'DayCtr_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.11, 0, False, False, 1, False, 0, False, "DayCtr_Toilet", 0, 200, 200, "4DBF07B2328F8F7DB7A7B3C1EE61D74958C01028")
            Case 1162   'DayCtr_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.108450704, 9, False, False, 1, False, 1, False, "DayCtr_Reception", 0, 100, 200, "799FEDE4CF1619D45EFFBD51B3E314450BBF0E71")
            Case 1163   'DayCtr_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.046875, 0, False, False, 2, True, 1, True, "DayCtr_DrySptHall", 0, 300, 300, "2E6E6EAB4DE2FBA97D7F62C95F23B3CD35FBE433")
            Case 1164   'DayCtr_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.143, 0, False, False, 1, False, 0, False, "DayCtr_FoodPrep", 0.12, 500, 500, "DCFD4777CFECC7CC0DA9D4C4294E6FA94A8E1988")
            Case 1165   'DayCtr_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.3, 0, False, False, 1, False, 1, False, "DayCtr_EatDrink", 0.12, 200, 300, "7082D163A1329D73344AD0AFCD6252E9FDC9495F")
            Case 1166   'DayCtr_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "DayCtr_Plant", 0, 200, 200, "2221169DC96949D401508BE64C7E0C5D24F0493D")
            Case 1167   'DayCtr_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.11375, 0, False, False, 0, False, 0, False, "DayCtr_Changing", 0.88, 100, 200, "724F0FAD9918E8793B1A67423F3F10EA3CF4C82F")
            Case 1168   'DayCtr_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.064166667, 0, False, False, 1, True, 1, False, "DayCtr_WkshpSS", 0.12, 300, 500, "45CC5540B94FBA3E63544B0646F6673B80C86DBE")
            Case 1169   'DayCtr_Lecture, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.169014085, 0, False, False, 1, False, 1, False, "DayCtr_Lecture", 0, 200, 300, "6002410CE4B3A99C25FD182BA098D3F839C51FAD")
            Case 1170   'DayCtr_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.105880282, 0, False, False, 1, True, 1, False, "DayCtr_Office", 0.12, 300, 500, "B067408450470289A1CB37DC5ABFBABF53459696")
            Case 1171   'Prm_HlthCare_Store, v2021
                ' The name string is "PrmHlthCare_Store", without the underscore that appears in
                ' the trailing label. That matches the other PrmHlthCare_ names.
                Return New HelperClasses.ActivityData(True, False, 2, 0.121, 0, False, False, 0, False, 0, False, "PrmHlthCare_Store", 0, 100, 200, "3BF3F40944BA6FFEAD255DD3E30B94EC427EBEE9")
            Case 1172   'PrmHlthCare_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.121, 0, False, False, 1, False, 0, False, "PrmHlthCare_Circulation", 0, 100, 200, "2CCF1E4011B8483B3E96775EB08F07CB18FEBD02")
            Case 1173   'PrmHlthCare_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.121, 0, False, False, 1, False, 0, False, "PrmHlthCare_Toilet", 0, 200, 200, "5A96B293F4D1647EE8C304B98F670C891684AFF1")
            Case 1174   'PrmHlthCare_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.11, 9, False, False, 1, False, 1, False, "PrmHlthCare_Reception", 0, 200, 200, "5EB8B2A1B7DA5619A0DC23FC89C09D8AAE0C9458")
            Case 1175   'PrmHlthCare_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "PrmHlthCare_Plant", 0, 200, 200, "097C6FA4659A6A0128A56DBEF0BDC8A2FB8918F3")
            Case 1176   'PrmHlthCare_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.082, 0, False, False, 1, True, 1, False, "PrmHlthCare_Office", 0.12, 300, 500, "D4DFE01004B84E234B428D4345AE595FAB3251ED")
            Case 1177   'Court_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.12375, 0, False, False, 0, False, 0, False, "Court_Store", 0, 100, 200, "AF261FA6FA761C511BA0F9D1BDB29180C12CD0C1")
            Case 1178   'Court_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.112444444, 0, False, False, 1, False, 0, False, "Court_Circulation", 0, 100, 100, "97DC0211DA322F117F63487D9C6FBAEDD92FD3C7")
            Case 1179   'Court_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.112444444, 0, False, False, 1, False, 0, False, "Court_Toilet", 0, 200, 200, "E270F85F73F559D6BEA9901D71AE71DF38FAEBB5")
            Case 1180   'Court_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.103888889, 9, False, False, 1, False, 1, False, "Court_Reception", 0, 100, 200, "73E8DFA83595122F79B0C5E50A4F11BA6F35AE8B")
            Case 1181   'Court_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.183333333, 0, False, False, 1, False, 0, False, "Court_FoodPrep", 0.12, 500, 500, "166526C3C5E037D9B02DF73E8D9A2FD3B3AE4FB3")
            Case 1182   'Court_Lecture, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.1625, 0, False, False, 1, False, 1, False, "Court_Lecture", 0, 200, 300, "0C43DE206D8F053D38EA3E3CCB372A774DA7095C")
            Case 1183   'Court_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.257777778, 0, False, False, 1, False, 1, False, "Court_EatDrink", 0.12, 200, 300, "DF1FC6874EAE400182697C1E75FC878662E8B528")
            Case 1184   'Court_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "Court_Plant", 0, 200, 200, "BE596902A3B6F4CCDAF5DFB5D79DEE9E0B307BF0")
            Case 1185   'Court_Cell, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.143, 0, False, False, 1, False, 1, False, "Court_Cell", 0, 100, 100, "5E56A33E329D7BAB04CB73C74794D66C9B6BD9BE")
            Case 1186   'Court_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.121161972, 0, False, False, 1, True, 1, False, "Court_Office", 0.12, 300, 500, "9451534A5AE3C5270A7E926CB0A5B34E97AEFDCC")
            Case 1187   'D2_Changing_High, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.125873016, 0, False, False, 0, False, 0, False, "D2_Changing_High", 0.88, 100, 200, "6A0E4751405E88AAA6EC9E412486BFB2D1DDEDC4")
            Case 1188   'D2_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.100833333, 0, False, False, 1, False, 0, False, "D2_Circulation", 0, 100, 100, "E6D6435C3BB7C9BAD32E8B46743B32CA094B22C2")
            Case 1189   'D2_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.046710526, 0, False, False, 2, True, 1, True, "D2_DrySptHall", 0, 300, 300, "1BCBEA94BAAAA8DB2EC7435761AE72C94F3FAEFC")
            Case 1190   'D2_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.218305085, 0, False, False, 1, False, 1, False, "D2_EatDrink", 0.12, 200, 300, "3BD115C22EC7B827449E30FBCC47764212B94A3A")
            Case 1191   'D2_FitStud, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.132222222, 0, False, False, 1, False, 1, False, "D2_FitStud", 0, 300, 300, "B9C83BF8EBAB38C10567BA1E99DEB7CBC6C9FA69")
            Case 1192   'D2_FitGym, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.17, 0, False, False, 1, False, 1, False, "D2_FitGym", 0, 300, 300, "756EE67CE514C18A5340F86C7D4141541BAB9880")
            Case 1193   'D2_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.130508474, 0, False, False, 1, False, 0, False, "D2_FoodPrep", 0.12, 500, 500, "4AA3210A22581DD59AE6B55262D6D57778E488F0")
            Case 1194   'D2_Lecture, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.175, 0, False, False, 1, False, 1, False, "D2_Lecture", 0, 200, 300, "699EABA94FD796C6D04EAA1345DE83F95E670001")
            Case 1195   'D2_Auditoria, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.34117647, 0, False, False, 0, False, 1, False, "D2_Auditoria", 0, 200, 300, "FFC80C92E163F71D9C81AE046A99B0749380F858")
            Case 1196   'D2_IceRink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.225, 0, False, False, 0, False, 1, False, "D2_IceRink", 0, 300, 750, "1DA74D268A4BCAE5DA66A781C57A9950227EDF4F")
            Case 1197   'D2_Laund, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.09625, 0, False, False, 1, False, 0, False, "D2_Laund", 0, 300, 300, "610BF455DE7AAFBD7A44F34AC29931BC724F9F10")
            Case 1198   'D2_Stage, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.049411765, 0, False, False, 0, False, 0, False, "D2_Stage", 0, 300, 300, "98110EB1A70E209C7B766454360DC3B9F4C447CD")
            Case 1199   'D2_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "D2_Plant", 0, 200, 200, "15190A27BE9AAEDDAF77020CFC5043634BB9CD72")
            Case 1200   'D2_CirculationPub, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.241176471, 0, False, False, 1, False, 0, False, "D2_CirculationPub", 0, 100, 200, "3D2B945E15A2451DFAEE354CC96C40DB09817A19")
            Case 1201   'D2_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.125583333, 9, False, False, 1, False, 1, False, "D2_Reception", 0, 100, 300, "4C8644A97F38235EDFE3C3CEC29B33095B66A11B")
            Case 1202   'D2_Sales, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.102253521, 10, False, False, 1, False, 1, False, "D2_Sales", 0, 300, 500, "DD479F4BA243B34295A4CEE3F6852494D400DAF5")
            Case 1203   'D2_Store, v2021
                ' D2_Store carries 1 in the eighth position, whereas the other *_Store entries
                ' carry 0.
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 1, False, 0, False, "D2_Store", 0, 100, 200, "89103062120B8FD10548178CB7363C096E689624")
            Case 1204   'D2_Swim, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.163053411, 0, False, False, 1, False, 1, False, "D2_Swim", 0, 300, 300, "F8CE8A2EE2B940C4DA39F3F78BEC864D23FCDEED")
            Case 1205   'D2_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.100833333, 0, False, False, 1, False, 0, False, "D2_Toilet", 0, 200, 200, "A8FBA63CE0CE91494B7491265E0EF939076EB9AF")
            Case 1206   'D2_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.067083333, 0, False, False, 1, True, 1, False, "D2_WkshpSS", 0.12, 300, 500, "E8CB97A7AF0AF3FF5558096B2E0F2FB3EFA8B880")
            Case 1207   'D2_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.116471831, 0, False, False, 1, True, 1, False, "D2_Office", 0.12, 300, 500, "1930BA625DD487B6C2FD502EF44284D64D2079A3")
            Case 1208   'D1_Edu_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.141386861, 0, False, False, 0, False, 0, False, "D1_Edu_Changing", 0.88, 100, 100, "146DB773CF6C947E79878E3D5F3D037F88795A2E")
            Case 1209   'D1_Edu_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.11, 0, False, False, 1, False, 0, False, "D1_Edu_Circulation", 0, 100, 100, "4B9BB3E4CDEC8F604E3D487C3F3845F6F59E0DD5")
            Case 1210   'D1_Edu_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.052724359, 0, False, False, 2, True, 1, True, "D1_Edu_DrySptHall", 0, 300, 500, "054CBEED36E79FC7C96C31E8A803E6376EF951B1")
            Case 1211   'D1_Edu_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.2, 0, False, False, 1, False, 1, False, "D1_Edu_EatDrink", 0.12, 200, 200, "47CB0A4A86AF5754A977779ECEBD00CCA24E59A8")
            Case 1212   'D1_Edu_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.1815, 0, False, False, 1, False, 0, False, "D1_Edu_FoodPrep", 0.12, 500, 500, "B3D85D4EE335C67EE9D5444AC02E3A0278E54C78")
            Case 1213   'D1_Edu_Lecture, v2021
                ' D1_Edu_Lecture and C2_Schools_Lecture carry True in the first position.
                ' Prison_Lecture and C2_Uni_Lecture also carry True there. The LibMusGall, DayCtr,
                ' Court, D2 and Hosp lecture entries carry False.
                Return New HelperClasses.ActivityData(True, True, 2, 0.218309859, 0, False, False, 1, False, 1, False, "D1_Edu_Lecture", 0, 300, 300, "06D865610220BEEA313F3F09F5DF03C75A00C0C9")
            Case 1214   'D1_Edu_HighDensIT, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.218309859, 0, False, False, 1, True, 1, False, "D1_Edu_HighDensIT", 0.12, 300, 300, "96E421D1F1CA0E910379E9CBB6E994254130260F")
            Case 1215   'D1_Edu_Lab, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.209859155, 0, False, False, 1, True, 1, False, "D1_Edu_Lab", 0, 500, 500, "AD4AD586E79AF11A83B51CAF7CD37CFDE0C0F436")
            Case 1216   'D1_Edu_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "D1_Edu_Plant", 0, 200, 200, "317D67A1A14B3C452A8EB2FC16C2B88AE722863D")
            Case 1217   'D1_Edu_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.1155, 9, False, False, 1, False, 1, False, "D1_Edu_Reception", 0, 300, 300, "37B34BC374634BA5104D7B12519036D0C47D3A73")
            Case 1218   'D1_Edu_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.121, 0, False, False, 0, False, 0, False, "D1_Edu_Store", 0, 100, 100, "A5CE1941DB10FF03D8A94014E2CD912C3C1C9249")
            Case 1219   'D1_Edu_Swim, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.14577957, 0, False, False, 1, False, 1, False, "D1_Edu_Swim", 0, 300, 300, "E064300912659F425DA0FE7B9500A988A136D770")
            Case 1220   'D1_Edu_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.11, 0, False, False, 1, False, 0, False, "D1_Edu_Toilet", 0, 100, 100, "C50D837924B02E4995AF20FF08D9D5BF5BF76380")
            Case 1221   'D1_Edu_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.063259259, 0, False, False, 1, True, 1, False, "D1_Edu_WkshpSS", 0.12, 500, 500, "5AFDAFE366AAD2D9C2642A07B949975C193F3CA3")
            Case 1222   'D1_Edu_Teaching, v2021
                ' 0.552323944 is the largest fourth value below 1. It is shared only with
                ' C2_Schools_Teaching.
                Return New HelperClasses.ActivityData(True, False, 2, 0.552323944, 0, False, False, 1, True, 1, False, "D1_Edu_Teaching", 0.12, 300, 300, "F29EE1D03614F50ACC45F6E551360DAEE03E0F45")
            Case 1223   'D1_Edu_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.103, 0, False, False, 1, True, 1, False, "D1_Edu_Office", 0.12, 300, 300, "B13E6F13C08B2593E0BB053E6FAC2EAA38EC9BE6")
            Case 1224   'Prison_Cell, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.18984127, 0, False, False, 1, False, 1, False, "Prison_Cell", 0.12, 100, 100, "C1107C540161C05DCB6091D4A94AC529DEBD83EF")
            Case 1225   'Prison_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.125830258, 0, False, False, 0, False, 0, False, "Prison_Store", 0, 100, 200, "771E98E1173A27F36D13803CFF9637DBA8F63D70")
            Case 1226   'Prison_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.113653137, 0, False, False, 1, False, 0, False, "Prison_Circulation", 0, 100, 100, "BC138CBCBDE7A72257882BE779AE7D44A9FC4E2F")
            Case 1227   'Prison_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.113653137, 0, False, False, 1, False, 0, False, "Prison_Toilet", 0, 200, 200, "07C27D034DF36DD9FE6CE944976FB8409C442434")
            Case 1228   'Prison_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.121, 9, False, False, 1, False, 1, False, "Prison_Reception", 0, 100, 200, "433D0CDC93267B2BC0218812217C94FB440B3792")
            Case 1229   'Prison_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.05, 0, False, False, 2, True, 1, True, "Prison_DrySptHall", 0, 300, 300, "FE0118BD9C6DE0BA692E13B147F2D29DA4735594")
            Case 1230   'Prison_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.13, 0, False, False, 0, False, 0, False, "Prison_Changing", 0.88, 100, 200, "76D05D4D1CF1B98CDAEBD8CD6F2E072AFDAE71D1")
            Case 1231   'Prison_Lecture, v2021
                Return New HelperClasses.ActivityData(True, True, 2, 0.183098592, 0, False, False, 1, False, 1, False, "Prison_Lecture", 0, 200, 300, "4EFB9EAC2A0A5842799AB9A55E0F4B2BD227206F")
            Case 1232   'Prison_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.140606061, 0, False, False, 1, False, 1, False, "Prison_EatDrink", 0.12, 200, 300, "8BB41059CC44BCCEA193B3E7C38A3AFDC155FAF4")
            Case 1233   'Prison_Bath, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.208484848, 0, False, False, 1, False, 0, False, "Prison_Bath", 0, 200, 200, "B3C4FA99E41F19BA52FF6CF25BB674AF507EB0FD")
            Case 1234   'Prison_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "Prison_Plant", 0, 200, 200, "7C8A83A3A802472B149BAB2B6DC7866F1D3AF60F")
            Case 1235   'Prison_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.048125, 0, False, False, 1, True, 1, False, "Prison_WkshpSS", 0.12, 300, 500, "6F22F9D00601C0075B9B20A9821BFB95BC905BA1")
            Case 1236   'Prison_IndProcess, v2021
                ' Prison_IndProcess is one of the five entries with True in the sixth position and
                ' zeros in the thirteenth to fifteenth. Its fourth value, 0.01375, is among the
                ' smallest outside the car park entries.
                Return New HelperClasses.ActivityData(True, True, 2, 0.01375, 0, True, False, 2, True, 1, True, "Prison_IndProcess", 0, 0, 0, "C6789A686A5F90B159077E15CC7059A2B5DA03ED")
            Case 1237   'Prison_Laund, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.085555556, 0, False, False, 1, False, 0, False, "Prison_Laund", 0, 300, 300, "FBC27AF8255F764C5EA24EA9CAF840EE451D02AD")
            Case 1238   'Prison_FitGym, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.17, 0, False, False, 1, False, 1, False, "Prison_FitGym", 0, 300, 300, "BA8FD4C82554C0250003F9199B5F7CCFCEEDACB0")
            Case 1239   'Prison_ClassRm, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.183098592, 0, False, False, 1, True, 1, False, "Prison_ClassRm", 0, 300, 300, "A00677FB3919719C4622DFCE5F05298A802948C5")
            Case 1240   'Prison_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.093144444, 0, False, False, 1, True, 1, False, "Prison_Office", 0.12, 300, 500, "712C1E0544FB7D2D376A286838A5E478BEFC27CF")
            Case 1241   'Prison_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.111111111, 0, False, False, 1, False, 0, False, "Prison_FoodPrep", 0.12, 500, 500, "C4716627F72E4BB0E096A099C0A236DA4FC9FA7F")
            Case 1242   'C2_Schools_Changing, v2021
                ' C2_Schools entries 1242 to 1257 repeat D1_Edu entries 1208 to 1223 argument for
                ' argument, except for the name and hexadecimal strings. The two differences are
                ' EatDrink, with 0.162281306 against 0.2 in the fourth position, and FoodPrep,
                ' with 0.094300868 against 0.1815.
                Return New HelperClasses.ActivityData(False, True, 2, 0.141386861, 0, False, False, 0, False, 0, False, "C2_Schools_Changing", 0.88, 100, 100, "6A761C9D7403401B0DD4CF576653CB278A464A7E")
            Case 1243   'C2_Schools_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.11, 0, False, False, 1, False, 0, False, "C2_Schools_Circulation", 0, 100, 100, "C48560ECC221D9589E690D635E4102EBA1E890AA")
            Case 1244   'C2_Schools_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.052724359, 0, False, False, 2, True, 1, True, "C2_Schools_DrySptHall", 0, 300, 500, "5EDF709F0FD1F66BEA77DBC6BF8C10A9E5DA86D2")
            Case 1245   'C2_Schools_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.162281306, 0, False, False, 1, False, 1, False, "C2_Schools_EatDrink", 0.12, 200, 200, "31D217807374C8F646C36D16DDBD5C3E038A6F61")
            Case 1246   'C2_Schools_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.094300868, 0, False, False, 1, False, 0, False, "C2_Schools_FoodPrep", 0.12, 500, 500, "26F57F5E2B45E3C04718B56777DC138D2DC625A5")
            Case 1247   'C2_Schools_Lecture, v2021
                Return New HelperClasses.ActivityData(True, True, 2, 0.218309859, 0, False, False, 1, False, 1, False, "C2_Schools_Lecture", 0, 300, 300, "CBC7E57FDF5915230FBC7EC4E5CD1F0E3AE96A97")
            Case 1248   'C2_Schools_HighDensIT, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.218309859, 0, False, False, 1, True, 1, False, "C2_Schools_HighDensIT", 0.12, 300, 300, "E3F8EB049028C1FFFCD09FAB7AE153ACDA62ADA4")
            Case 1249   'C2_Schools_Lab, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.209859155, 0, False, False, 1, True, 1, False, "C2_Schools_Lab", 0, 500, 500, "13A0E91704B270CBEE626849EE1D2566AE108B10")
            Case 1250   'C2_Schools_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "C2_Schools_Plant", 0, 200, 200, "CCA4B9C2F7F220EC868103D21F5D81EC5680F3C3")
            Case 1251   'C2_Schools_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.1155, 9, False, False, 1, False, 1, False, "C2_Schools_Reception", 0, 300, 300, "F848E03C02A942D30629A64DF555B579F4242AF4")
            Case 1252   'C2_Schools_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.121, 0, False, False, 0, False, 0, False, "C2_Schools_Store", 0, 100, 100, "E09E075A913797EA7C68B73050E0A982800AAD98")
            Case 1253   'C2_Schools_Swim, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.14577957, 0, False, False, 1, False, 1, False, "C2_Schools_Swim", 0, 300, 300, "9B48DF673290F1247B37E539593D54693C06CC0D")
            Case 1254   'C2_Schools_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.11, 0, False, False, 1, False, 0, False, "C2_Schools_Toilet", 0, 100, 100, "1FDFFFDB41D5B8D2FA94FFD0BB9F6CF121ED433A")
            Case 1255   'C2_Schools_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.063259259, 0, False, False, 1, True, 1, False, "C2_Schools_WkshpSS", 0.12, 500, 500, "87F56F95CB1F5015A9C758CDEA0705284EAAE1FB")
            Case 1256   'C2_Schools_Teaching, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.552323944, 0, False, False, 1, True, 1, False, "C2_Schools_Teaching", 0.12, 300, 300, "2C3926B29906D97517F40EE30A30A74EF39F6BFE")
            Case 1257   'C2_Schools_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.103, 0, False, False, 1, True, 1, False, "C2_Schools_Office", 0.12, 300, 300, "31F0FB5F1CA982F79AEA40D60CE81EDB53E712A9")
            Case 1258   'C2_Schools_Bedroom, v2021
                ' C2_Schools_Bedroom carries 1 in the third position, unlike the surrounding
                ' C2_Schools entries, which carry 2. It shares 0.7 in the thirteenth position with
                ' the other bed and bedroom entries.
                Return New HelperClasses.ActivityData(False, False, 1, 0.096304762, 0, False, False, 1, False, 1, False, "C2_Schools_Bedroom", 0.7, 100, 100, "A8018D308EE6A0FA60C15AA57EEB641F32483098")
            Case 1259   'C2_Schools_Bath, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.231578947, 0, False, False, 1, False, 0, False, "C2_Schools_Bath", 0, 200, 200, "5381A5BACCA68B5F2130965BEC747078D7AF1A2E")
            Case 1260   'C2_Schools_CommunalArea, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.114162162, 0, False, False, 1, False, 0, False, "C2_Schools_CommunalArea", 0.12, 200, 200, "38C04CC5F953EBD1BDEE2919F327B6D6A115E207")
            Case 1261   'C2_Schools_Laund, v2021
                ' C2_Schools_Laund also carries 1 in the third position, while C2_Uni_Laund below
                ' carries 2.
                Return New HelperClasses.ActivityData(False, False, 1, 0.121, 0, False, False, 1, False, 0, False, "C2_Schools_Laund", 0, 300, 300, "E44DD3AA5010C10E4115DD54F00112389C51B3FB")
            Case 1262   'C2_Uni_Bath, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.231578947, 0, False, False, 1, False, 0, False, "C2_Uni_Bath", 0, 200, 200, "29BCBA3E7AE7E2F40F8AABA43CE76E54D22C7A3D")
            Case 1263   'C2_Uni_Bed, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.120380952, 0, False, False, 1, False, 1, False, "C2_Uni_Bed", 0.7, 100, 100, "0AF2969C36AAE065629CA407D107A5F1E2B4B732")
            Case 1264   'C2_Uni_Changing, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.133869048, 0, False, False, 0, False, 0, False, "C2_Uni_Changing", 0.88, 100, 100, "2452DCD52E739223089A0480BBFF593EBD820AF2")
            Case 1265   'C2_Uni_Circulation, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.106474359, 0, False, False, 1, False, 0, False, "C2_Uni_Circulation", 0, 100, 100, "451C30678498DCF6055607D60A5234E003AF846F")
            Case 1266   'C2_Uni_ClassRm, v2021
                ' The name string passed is "Uni_ClassRm", without the C2_ prefix carried by the
                ' other entries in this group. Name comparisons must use that exact text.
                Return New HelperClasses.ActivityData(True, False, 2, 0.203424658, 0, False, False, 1, True, 1, False, "Uni_ClassRm", 0, 300, 300, "F24940A0ABD75768FF0B8551810BDAE69F0154FD")
            Case 1267   'C2_Uni_CommunalArea, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.114162162, 0, False, False, 1, False, 0, False, "C2_Uni_CommunalArea", 0, 200, 200, "6B9BBB6E597CEC0B6DC4CA37F4D9A69A77B4829C")
            Case 1268   'C2_Uni_DrySptHall, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.053620219, 0, False, False, 2, True, 1, True, "C2_Uni_DrySptHall", 0, 300, 500, "75CE1BF1D1EB44F4276E63473CD04E70D7E0144A")
            Case 1269   'C2_Uni_EatDrink, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.206238532, 0, False, False, 1, False, 1, False, "C2_Uni_EatDrink", 0.12, 200, 200, "9DF874602A7AC00E1AC5A1238B3C8A237C860104")
            Case 1270   'C2_Uni_FitGym, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.182308743, 0, False, False, 1, False, 1, False, "C2_Uni_FitGym", 0, 300, 300, "C880FB7F8B8DF9A45AC7A0A012F7D477064FEF36")
            Case 1271   'C2_Uni_FoodPrep, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.095609589, 0, False, False, 1, False, 0, False, "C2_Uni_FoodPrep", 0.12, 500, 500, "C6E10CBB1DB2F20BC998B14B1876001027BF888B")
            Case 1272   'C2_Uni_Lecture, v2021
                Return New HelperClasses.ActivityData(True, True, 2, 0.201666667, 0, False, False, 1, False, 1, False, "C2_Uni_Lecture", 0, 300, 300, "884D2BC91FD6CB8946516A309ED1438DCE944889")
            Case 1273   'C2_Uni_HighDensIT, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.23125, 0, False, False, 1, True, 1, False, "C2_Uni_HighDensIT", 0.12, 300, 300, "99C611D75FE4C890A1B071FD07AEBDA4344088C3")
            Case 1274   'C2_Uni_IndProcess, v2021
                ' C2_Uni_IndProcess carries True in the sixth position and zeros after its name,
                ' like Ware_IndProcess and Prison_IndProcess. Its fourth value is 0.019318182.
                Return New HelperClasses.ActivityData(True, True, 2, 0.019318182, 0, True, False, 2, True, 1, True, "C2_Uni_IndProcess", 0, 0, 0, "2564F2D60B529A90B6051B7444F4731F8DD83131")
            Case 1275   'C2_Uni_Lab, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.10625, 0, False, False, 1, True, 1, False, "C2_Uni_Lab", 0.12, 500, 500, "90D645DE7C6AE079826F866798BAB12C1F301D27")
            Case 1276   'C2_Uni_Laund, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.105217391, 0, False, False, 1, False, 0, False, "C2_Uni_Laund", 0, 300, 300, "E747DF7010CA1F7BDA67D5B8B171FEB957D56EDD")
            Case 1277   'C2_Uni_Plant, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "C2_Uni_Plant", 0, 200, 200, "6C749293AFD3D82C90DE38733759729C38D79F76")
            Case 1278   'C2_Uni_Reception, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.1122, 9, False, False, 1, False, 1, False, "C2_Uni_Reception", 0, 300, 300, "580D625533D931D2F5C1A322319337969D1BCC1B")
            Case 1279   'C2_Uni_Store, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.101538462, 0, False, False, 0, False, 0, False, "C2_Uni_Store", 0, 100, 100, "9F5BD41F4E9BC770A5171428BADB190E3F3187CF")
            Case 1280   'C2_Uni_Swim, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.180664794, 0, False, False, 1, False, 1, False, "C2_Uni_Swim", 0, 300, 300, "DCA60819472F86282202A72A5129537943C4DA62")
            Case 1281   'C2_Uni_Tea, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.1122, 0, False, False, 1, False, 0, False, "C2_Uni_Tea", 0, 200, 200, "50B8BA0ADFEE9A1BD7452A835E56B93E25B60401")
            Case 1282   'C2_Uni_Toilet, v2021
                Return New HelperClasses.ActivityData(False, False, 2, 0.106474359, 0, False, False, 1, False, 0, False, "C2_Uni_Toilet", 0, 100, 100, "A4F618409B4EBB95BF36AAADAE6601F9BBF37BE6")
            Case 1283   'C2_Uni_WkshpSS, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.067613636, 0, False, False, 1, True, 1, False, "C2_Uni_WkshpSS", 0.12, 500, 500, "40927F0CCB43E850E0F6ECF932E89FDDDFB08475")
            Case 1284   'C2_Uni_Office, v2021
                Return New HelperClasses.ActivityData(True, False, 2, 0.103, 0, False, False, 1, True, 1, False, "C2_Uni_Office", 0.12, 300, 300, "B8E1BD6C5E7942023498280601EC362FD17215F3")

            Case 1288   'C1_Bath, v2021
                ' C1_Bath carries 1 in the third position like most C1 entries, and 0.258947368 in
                ' the fourth. This is higher than the other *_Bath entries, which range from about
                ' 0.166 to 0.234.
                Return New HelperClasses.ActivityData(False, False, 1, 0.258947368, 0, False, False, 1, False, 0, False, "C1_Bath", 0, 200, 200, "BA844019DF30FC4136A585DB73E40B8BF3DACDB1")


            ' Apart from the name string and the hexadecimal string, the arguments match
            ' Hosp_Circulation at ID 1088 except for the fourth value, which is 0.2125 here
            ' against 0.113548387 there.
            Case 1289
                'Assumptions taken from
                'Hosp_Circulation
                'Hosp_CirculationPub
                Return New HelperClasses.ActivityData(False, True, 2, 0.2125, 0, False, False, 1, False, 0, False, "Hosp_CirculationPub", 0, 100, 200, "4780A8F62D9DE01F5AE324D6E1B39BB9BD07AD09")

            Case 1290 'CarPark_Circulation, v2021
                ' Unlike the other circulation entries, CarPark_Circulation carries 0 in the
                ' eighth position. Its fourth value, 0.058566667, sits well below theirs.
                Return New HelperClasses.ActivityData(False, True, 2, 0.058566667, 0, False, False, 0, False, 0, False, "CarPark_Circulation", 0, 100, 100, "5624BD98708C37EABC1DE7971DAB02C928383A74") ' reduced from setting 2 a reasonable reduction to reflect presence of regular occupation within car-parks
            Case 1291 'CarPark_Plant, v2021
                ' CarPark_Plant passes the same non-name arguments as B1_Plant and the other plant
                ' entries that use 0.11: True first, 2 in the third position, zeros in the middle,
                ' and 200, 200 at the end.
                Return New HelperClasses.ActivityData(True, False, 2, 0.11, 0, False, False, 0, False, 0, False, "CarPark_Plant", 0, 200, 200, "7973306293BBEC697D0803A5F2F5241830006DF1") ' equivalent to effectively uncontrolled term is appropriate
            Case 1292 'CarPark_Toilet, v2021
                ' The fourth value 0.0605 equals 0.121 multiplied by 0.5. Unlike the other
                ' *_Toilet entries, which carry 1 in the eighth position, this one carries 0
                ' there.
                Return New HelperClasses.ActivityData(False, False, 2, 0.0605, 0, False, False, 0, False, 0, False, "CarPark_Toilet", 0, 200, 200, "0C3491C703D318D97E6B51739D983ED7CDE73927") ' likely also acting in a circulation role, so this time set at 50%
            Case 1293 'CarPark_CarPark, v2021
                ' The car park entries CarPark_CarPark, A1A2_CarPark and B1_CarPark are the only
                ' ones ending 75, 75. They also carry the three smallest fourth values in the
                ' table: 0.005324242, 0.004299465 and 0.005894737.
                Return New HelperClasses.ActivityData(False, True, 2, 0.005324242, 0, False, False, 0, False, 0, False, "CarPark_CarPark", 0, 75, 75, "C321DAED3357F5FC89896589E6EB0FCA1DA75B62")
            Case 1294 'CarPark_Office, v2021
                ' CarPark_Office is the one Office entry with 0 in the eighth position and False
                ' in the ninth. It keeps 1 in the tenth, together with 0.12, 300 and 500.
                Return New HelperClasses.ActivityData(True, False, 2, 0.111, 0, False, False, 0, False, 1, False, "CarPark_Office", 0.12, 300, 500, "3E81D749E126322559A89A797CDD99B1DF14FBD9")
            Case 1295 'A1A2_CarPark, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.004299465, 0, False, False, 0, False, 0, False, "A1A2_CarPark", 0, 75, 75, "BB0094B2F5ABB48A118F8BE6B77266F6BE2A64DC")

            Case 1296 'B1_CarPark, v2021
                Return New HelperClasses.ActivityData(False, True, 2, 0.005894737, 0, False, False, 0, False, 0, False, "B1_CarPark", 0, 75, 75, "2CD9321E0D430345DDF9FFB7CDD0B2DB7FFF4058")

            Case 1297 'A1A2_Display, v2021
                ' The fourth argument is the constant expression 0.086625 / 2, which evaluates to
                ' 0.0433125 before the constructor sees it. The fifth value, 22, is the largest in
                ' that position, and the trailing pair is 50, 50.
                Return New HelperClasses.ActivityData(False, True, 2, 0.086625 / 2, 22, False, False, 1, False, 0, False, "A1A2_Display", 0, 50, 50, "5F3A7DC8456B7AA5B040846F3FFAB5BB67BFA74F")

            Case 1299 'TM33 Assumptions for Office (IEA21c)
                ' TM33 and IEA 21c pass identical arguments apart from the name and hexadecimal
                ' strings. They are the only entries with 4 in the third position. They carry 0 as
                ' the fourth value and True in the sixth, with all three trailing numbers at zero.
                Return New HelperClasses.ActivityData(False, False, 4, 0, 0, True, False, 0, False, 1, False, "TM33", 0, 0, 0, "1DD1DD07BE191D93D6C984598E787990C7E360C6") 'Assumptions from default entity of Office (IEA21c)

            Case 1300 'Office (IEA21c) Assumptions for Office (IEA21c)
                ' The name string "IEA 21c" contains a space, unlike every other name in the
                ' table, so code that splits or matches names on underscores will treat it
                ' differently.
                Return New HelperClasses.ActivityData(False, False, 4, 0, 0, True, False, 0, False, 1, False, "IEA 21c", 0, 0, 0, "B2B989615CF71ECD58991E7E16383EEFC3963D54") 'Assumptions from default entity of Office (IEA21c)

            Case 1301 ' Changing_High copy of Changing_High (D2) to support TM54 high usage of standing activities
                ' The arguments match D2_Changing_High at ID 1187 except for the name and
                ' hexadecimal string. IDs 1317 to 1320 are built the same way, so all five
                ' Changing High, Medium and Low variants give records with equal numeric and
                ' Boolean fields.
                Return New HelperClasses.ActivityData(False, True, 2, 0.125873016, 0, False, False, 0, False, 0, False, "Stand_Changing_High", 0.88, 100, 200, "8A9564BB657071071C22970D4DFA5034AA0D6F63") ' High assignment to Changing_High (D2)

            Case 1302 ' Misc24Hr_HeavyPlant resource to support Heavy_Plant hot water load assumption
                ' Misc24Hr_HeavyPlant matches Misc24Hr_ServerRoom except for its fifteenth value,
                ' 200 instead of 100.
                Return New HelperClasses.ActivityData(True, False, 2, 0.09625, 0, False, False, 0, False, 0, False, "Misc24Hr_HeavyPlant", 0, 100, 200, "8AB6C67893AE7DE031552BD1AF9945A4A652EEF8")

            Case 1303 ' RetWare_24x7WareStore from November 2021 for Part O purposes
                ' Ware_24x7WareStore passes the same arguments as Ware_WareStore at ID 1063, apart
                ' from the name and hexadecimal string.
                Return New HelperClasses.ActivityData(True, True, 3, 0.05, 0, False, False, 2, True, 1, True, "Ware_24x7WareStore", 0.12, 100, 300, "C99C7BB616D8DEB323867ECA3A5E18AC7A0C4753")
            Case 1304 ' RetWare_24x7Office from November 2021 for Part O purposes
                ' Ware_24x7Office matches Ware_Office at ID 1066 in every argument except the name
                ' and hexadecimal string, including True in the eleventh position.
                Return New HelperClasses.ActivityData(True, False, 3, 0.095142857, 0, False, False, 1, True, 1, True, "Ware_24x7Office", 0.12, 300, 500, "6D09F2D192E9EF111A4F6AD9E02E5FE9E19574AA")
            Case 1305 ' DepStoreSales from August 2022
                ' IDs 1305 to 1307 repeat the A1A2_Sales arguments except for 0 in the eighth
                ' position where A1A2_Sales has 1. The three differ from each other only in the
                ' name and hexadecimal string.
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 0, False, 1, False, "A1A2_DepStoreSales", 0, 300, 500, "C49AFC0CAF1D0F9D67E731D318494A0A96F6E08E")
            Case 1306 ' DepStoreSales with abiltiy to chill from August 2022
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 0, False, 1, False, "A1A2_DepStoreSalesChill", 0, 300, 500, "95DB5184C38BBA45A2CE56E47C957D37EE90572E")
            Case 1307 ' DepStoreSales without abiltiy to chill from August 2022
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 0, False, 1, False, "A1A2_DepStoreSalesElectric", 0, 300, 500, "FBB3BF78A702DC79ED188A361E0B1868CF816DE9")
            Case 1308 ' RetWare_Sales from August 2022
                ' IDs 1308 to 1310 repeat the A1A2_Sales arguments but carry 2 in the eighth
                ' position with True in the ninth and eleventh. The three are identical apart from
                ' name and hexadecimal string.
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 2, True, 1, True, "A1A2_RetWareSales", 0, 300, 500, "C228B07E258A0BE8FA074E35661E8FB0691ED0DD")
            Case 1309 ' RetWare_Sales with abiltiy to chill from August 2022
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 2, True, 1, True, "A1A2_RetWareSalesChill", 0, 300, 500, "991F9AB67B87F5F7034E2E40B826056C27F6667D")
            Case 1310 ' RetWare_Sales without abiltiy to chill from August 2022
                Return New HelperClasses.ActivityData(False, True, 2, 0.116875, 10, False, False, 2, True, 1, True, "A1A2_RetWareSalesElectric", 0, 300, 500, "74A8B3FBD7223D5C19B6951784E0E9906999CF4D")

            Case 1311 ' 24x7Office from August 2022
                ' Misc_24x7Office, Misc_24x7Circulation and Misc_24x7Toilet repeat Ware_Office,
                ' Ware_Circulation and Ware_Toilet respectively. The one difference is False
                ' instead of True in the eleventh position.
                Return New HelperClasses.ActivityData(True, False, 3, 0.095142857, 0, False, False, 1, True, 1, False, "Misc_24x7Office", 0.12, 300, 500, "7072BA895196E88415787F5997042B1B3B4D01C3")
            Case 1312 ' 24x7Circulation from August 2022
                Return New HelperClasses.ActivityData(False, True, 3, 0.094285714, 0, False, False, 1, False, 0, False, "Misc_24x7Circulation", 0, 100, 100, "6A2E7709DC9094CD0D78AEC08214C9F7AFEEE52C")
            Case 1313 ' 24x7Toilet from August 2022
                Return New HelperClasses.ActivityData(False, False, 3, 0.103714286, 0, False, False, 1, False, 0, False, "Misc_24x7Toilet", 0, 200, 200, "BE4483C8E886F43BFFF5505EE488815CA3BDB6B1")
            Case 1314 ' C1_Bedroom
                ' C1_Bedroom uses 0.05 in the fourth position, lower than C1_EnsuiteBedroom's
                ' 0.094432653. It shares 0.7 in the thirteenth and the 100, 100 ending.
                Return New HelperClasses.ActivityData(False, False, 1, 0.05, 0, False, False, 1, False, 1, False, "C1_Bedroom", 0.7, 100, 100, "8EF9DBBFB889F315220D764225EA4F60862A5CDF")
            Case 1315 ' 24x7 Reception
                ' 24x7_Reception passes the same arguments as Hosp_Reception at ID 1090, apart
                ' from the name and hexadecimal string.
                Return New HelperClasses.ActivityData(False, False, 2, 0.151666667, 9, False, False, 1, False, 1, False, "24x7_Reception", 0, 200, 200, "6AAF84AAD70BC039A8AC994F942A7372286D8A8B")
            Case 1316 ' Hosp_Bed_24x7
                ' This entry mirrors Hosp_Bed at ID 1098 exactly, so the two IDs yield records
                ' that agree in every field except name and hexadecimal string.
                Return New HelperClasses.ActivityData(False, False, 2, 0.104685714, 0, False, False, 1, False, 1, False, "Hosp_Bed_24x7", 0.7, 100, 300, "02C0AFB7CC2F84F16E94C75337D2EDB3908A77A6")
            Case 1317 ' Changing_Medium copy of Changing_High (D2)
                ' Both D2_Changing_Medium and D2_Changing_Low copy D2_Changing_High unchanged
                ' apart from name and hexadecimal string.
                Return New HelperClasses.ActivityData(False, True, 2, 0.125873016, 0, False, False, 0, False, 0, False, "D2_Changing_Medium", 0.88, 100, 200, "90693AE65874785F450456905AD6144AA912C16D")
            Case 1318 ' Changing_Low copy of Changing_High (D2)
                Return New HelperClasses.ActivityData(False, True, 2, 0.125873016, 0, False, False, 0, False, 0, False, "D2_Changing_Low", 0.88, 100, 200, "1A65C096F95A75166852676ED6D0AB5B653E4A6B")
            Case 1319 ' Changing (Stand) copy of Changing_High (D2) - Changing_Medium
                Return New HelperClasses.ActivityData(False, True, 2, 0.125873016, 0, False, False, 0, False, 0, False, "Stand_Changing_Medium", 0.88, 100, 200, "95D6C8A4A88E57043841E004CDE49FC4DE4815C0")
            Case 1320 ' Changing (Stand) copy of Changing_High (D2) - Changing_Low
                Return New HelperClasses.ActivityData(False, True, 2, 0.125873016, 0, False, False, 0, False, 0, False, "Stand_Changing_Low", 0.88, 100, 200, "2491F8CFB1B366947747B93C783744643BBEBC6D")

            ' Any ID without a Case returns Nothing instead of raising an error, so the caller
            ' must check the result with Is Nothing before reading members. Otherwise member
            ' access throws a NullReferenceException.
            Case Else
                Return Nothing
        End Select

    End Function


End Class
