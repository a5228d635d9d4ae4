' Gives Project two lookups by integer activity code, each returning Nothing when the code is
' unknown. ActivityLookupv4_1d answers from a fixed Select Case and builds a new ActivityData for
' every hit. Sys_Heat_T_HoursLookupv4_1d reads a CSV file beside the assembly on its first call
' and stores the parsed rows in a Shared dictionary. Every later call, from any Project instance,
' is then served from that dictionary. The two lookups share no state and can be called in any
' order; only the first call to the second one reads the file.
Imports UKBRData.HelperClasses
Imports TPDx

Partial Public Class Project
    Implements IXmlSerialise

#Region "TPDx ActivityLookup"

    ''' <summary>
    ''' Returns the fixed parameter set for one activity code, or Nothing when the code has no row.
    ''' The result depends only on ActivityID: no field of Project is read or written, so the same
    ''' code always yields the same values. Every matched branch builds a new ActivityData, so no
    ''' instance is shared between two calls or two callers. The nine constructor arguments are
    ''' positional and unnamed, so column meaning comes entirely from the ActivityData constructor
    ''' order. A row written with two arguments swapped still compiles if their types match, and it
    ''' silently yields wrong values.
    ''' </summary>
    Public Function ActivityLookupv4_1d(ByVal ActivityID As Integer) As ActivityData
        ' Codes are not contiguous. 1011, 1027, 1035, 1037, 1047, 1048, 1051, 1058, 1061, 1062,
        ' 1075, 1076, 1091, 1092, 1116, 1117, 1139 to 1144, 1285 to 1287 and 1298 have no case and
        ' fall through to Nothing. So do zero, negatives and anything above 1316. A caller cannot
        ' treat "inside 1000 to 1316" as proof that a code is known.
        Select Case ActivityID
            ' Read across all rows, the table keeps some consistent patterns. The seventh argument
            ' is only ever 0, 1 or 2. Wherever it is 2, the eighth argument is True. The eighth is
            ' True only where the seventh is 1 or 2, and in every such row the ninth is 1. A new
            ' or edited row that breaks these patterns would be the first in the table to do so.
            Case 1000
                ' 1000 is the lowest code that resolves, so 999 and every smaller value reach Case
                ' Else. Its 0.025F third argument is one of the smallest in the table; only a
                ' handful of rows, such as 1079 to 1086 and 1293, go lower.
                Return New ActivityData(True, False, 0.025F, 0.0F, False, False, 0, False, 0)
            Case 1001
                ' 1001 and 1099 share 0.11733333F and differ only in the second argument, True
                ' here and False at 1099. Changing that figure in one row leaves the other
                ' untouched.
                Return New ActivityData(False, True, 0.11733333F, 0.0F, False, False, 1, False, 0)
            Case 1002
                ' 1179 repeats this row argument for argument. 1178 differs from it only by
                ' passing True second, so the same 0.112444445F figure lives in three separate
                ' rows.
                Return New ActivityData(False, False, 0.112444445F, 0.0F, False, False, 1, False, 0)
            Case 1003
                ' 1003 is the first row with 9.0 as fourth argument. In every 9.0 row, from here
                ' through 1315, the first two arguments are False and the seventh is 1. Every 10.0
                ' row passes True second instead.
                Return New ActivityData(False, False, 0.100833334F, 9.0F, False, False, 1, False, 1)
            Case 1004
                ' This exact row recurs unchanged at 1021, 1026, 1034, 1044, 1113, 1133, 1155,
                ' 1159, 1166, 1175, 1184, 1199, 1216, 1234, 1250, 1277 and 1291. The row is True,
                ' False, then 0.11F, with zeros and False after that. Changing the 0.11F value for
                ' all of them means editing each case.
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1005
                ' 1005 and 1294 both use 0.111F with True, False at the front. 1005 ends 1, True,
                ' 1, while 1294 ends 0, False, 1.
                Return New ActivityData(True, False, 0.111F, 0.0F, False, False, 1, True, 1)
            Case 1006
                Return New ActivityData(False, True, 0.16484849F, 0.0F, False, False, 1, False, 1)
            Case 1007
                ' 1007 and 1102 share the 0.1F third argument and the True second argument. They
                ' differ in the seventh and ninth positions: 0 and 0 here, 1 and 1 at 1102.
                Return New ActivityData(False, True, 0.1F, 0.0F, False, False, 0, False, 0)
            Case 1008
                ' 1017 is an exact copy of this row, both with 0.10803571F, so retuning one code
                ' does not reach the other.
                Return New ActivityData(False, False, 0.10803571F, 0.0F, False, False, 1, False, 0)
            Case 1009
                Return New ActivityData(False, True, 0.2888889F, 0.0F, False, False, 1, False, 1)
            ' 1010, 1042, 1043, 1050, 1063 and 1303 carry identical arguments, but each keeps its
            ' own case. That lets one code be retuned without dragging the others along. Merging
            ' them into one comma-separated Case would couple them.
            Case 1010
                Return New ActivityData(True, True, 0.05F, 0.0F, False, False, 2, True, 1)
            ' 1011 is absent, so a lookup for it returns Nothing rather than a neighbour's values.
            Case 1012
                Return New ActivityData(False, False, 0.12466667F, 0.0F, False, False, 1, False, 0)
            Case 1013
                ' 1181 holds the same 0.18333334F but passes False as second argument.
                Return New ActivityData(False, True, 0.18333334F, 0.0F, False, False, 1, False, 0)
            Case 1014
                Return New ActivityData(False, False, 0.09443265F, 0.0F, False, False, 1, False, 1)
            Case 1015
                Return New ActivityData(False, True, 0.11905263F, 0.0F, False, False, 0, False, 0)
            Case 1016
                Return New ActivityData(False, True, 0.11472393F, 0.0F, False, False, 1, False, 0)
            Case 1017
                Return New ActivityData(False, False, 0.10803571F, 0.0F, False, False, 1, False, 0)
            Case 1018
                ' 1018 is the first row with 10.0 as fourth argument. 1018, 1030, 1069 and 1202
                ' pair 10.0 with seventh 1 and ninth 1, but each carries its own third value,
                ' unlike the repeated 0.116875F rows.
                Return New ActivityData(False, True, 0.18738739F, 10.0F, False, False, 1, False, 1)
            Case 1019
                Return New ActivityData(False, True, 0.14017543F, 0.0F, False, False, 1, False, 1)
            Case 1020
                ' 1127, 1173 and 1261 are exact copies of this row: 0.121F with False, False first
                ' and 1, False, 0 last.
                Return New ActivityData(False, False, 0.121F, 0.0F, False, False, 1, False, 0)
            Case 1021
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1022
                Return New ActivityData(False, False, 0.10460123F, 9.0F, False, False, 1, False, 1)
            Case 1023
                Return New ActivityData(False, False, 0.11785714F, 0.0F, False, False, 1, False, 0)
            Case 1024
                Return New ActivityData(False, True, 0.13954167F, 0.0F, False, False, 1, False, 1)
            Case 1025
                ' 1025 is the first row with seventh argument 2 whose first argument is False.
                ' Across all rows with seventh 2, the second argument is True while the first
                ' varies between True and False.
                Return New ActivityData(False, True, 0.04122807F, 0.0F, False, False, 2, True, 1)
            Case 1026
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1028
                Return New ActivityData(True, False, 0.10606667F, 0.0F, False, False, 1, True, 1)
            Case 1029
                Return New ActivityData(False, True, 0.12763964F, 0.0F, False, False, 1, False, 0)
            Case 1030
                Return New ActivityData(False, True, 0.2F, 10.0F, False, False, 1, False, 1)
            Case 1031
                ' 1161, 1220 and 1254 repeat this row exactly: 0.11F with False, False first and
                ' 1, False, 0 last.
                Return New ActivityData(False, False, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1032
                Return New ActivityData(True, False, 0.12375F, 0.0F, False, False, 0, False, 0)
            Case 1033
                Return New ActivityData(False, True, 0.03592437F, 0.0F, False, False, 0, False, 0)
            Case 1034
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1036
                Return New ActivityData(False, False, 0.08840491F, 0.0F, False, False, 1, False, 0)
            Case 1038
                Return New ActivityData(True, False, 0.10943662F, 0.0F, False, False, 1, True, 1)
            Case 1039
                ' 1032, 1039 and 1049 share 0.12375F and step through three shapes. First comes
                ' True, False with seventh 0, then False, True with seventh 1, then False, False
                ' with seventh 1. The same progression reappears at 1147 to 1149.
                Return New ActivityData(False, True, 0.12375F, 0.0F, False, False, 1, False, 0)
            Case 1040
                Return New ActivityData(False, True, 0.17777778F, 0.0F, False, False, 1, False, 1)
            Case 1041
                Return New ActivityData(False, False, 0.21266666F, 0.0F, False, False, 1, False, 0)
            Case 1042
                Return New ActivityData(True, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1043
                Return New ActivityData(True, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1044
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1045
                ' 1174 repeats this row exactly: 0.11F with 9.0 as fourth argument and 1, False, 1
                ' at the end.
                Return New ActivityData(False, False, 0.11F, 9.0F, False, False, 1, False, 1)
            Case 1046
                ' 1046, 1177 and 1032 are identical, all three on 0.12375F with seventh 0 and
                ' ninth 0.
                Return New ActivityData(True, False, 0.12375F, 0.0F, False, False, 0, False, 0)
            Case 1049
                Return New ActivityData(False, False, 0.12375F, 0.0F, False, False, 1, False, 0)
            Case 1050
                Return New ActivityData(True, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1052
                Return New ActivityData(True, False, 0.10791667F, 0.0F, False, False, 1, True, 1)
            Case 1053
                Return New ActivityData(False, True, 0.09428571F, 0.0F, False, False, 1, False, 0)
            Case 1054
                Return New ActivityData(False, False, 0.12400307F, 0.0F, False, False, 1, False, 0)
            Case 1055
                Return New ActivityData(False, True, 0.3579661F, 0.0F, False, False, 1, False, 1)
            Case 1056
                ' 1070 is an exact copy of this row with 0.10607143F.
                Return New ActivityData(True, False, 0.10607143F, 0.0F, False, False, 0, False, 0)
            Case 1057
                Return New ActivityData(False, False, 0.11281395F, 9.0F, False, False, 1, False, 1)
            Case 1059
                ' 0.10371429F is shared by 1059, 1060, 1067, 1074, 1077 and 1313. 1074 copies
                ' 1059, and 1077 and 1313 both copy 1060, so one figure sits in six separate rows.
                Return New ActivityData(True, False, 0.10371429F, 0.0F, False, False, 0, False, 0)
            Case 1060
                Return New ActivityData(False, False, 0.10371429F, 0.0F, False, False, 1, False, 0)
            Case 1063
                Return New ActivityData(True, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1064
                Return New ActivityData(False, True, 0.325F, 0.0F, False, False, 0, False, 0)
            ' 1065 matches the 1010 row except for the fifth argument. The fifth argument is True
            ' in only five codes: 1065, 1236, 1274, 1299 and 1300.
            Case 1065
                Return New ActivityData(True, True, 0.05F, 0.0F, True, False, 2, True, 1)
            Case 1066
                ' 1078, 1304 and 1311 are exact copies of this row, all with 0.095142856F and 1,
                ' True, 1 at the end.
                Return New ActivityData(True, False, 0.095142856F, 0.0F, False, False, 1, True, 1)
            Case 1067
                Return New ActivityData(False, True, 0.10371429F, 0.0F, False, False, 1, False, 0)
            Case 1068
                Return New ActivityData(False, False, 0.108F, 0.0F, False, False, 1, False, 0)
            Case 1069
                Return New ActivityData(False, True, 0.33050847F, 10.0F, False, False, 1, False, 1)
            Case 1070
                Return New ActivityData(True, False, 0.10607143F, 0.0F, False, False, 0, False, 0)
            ' 1071, 1072 and 1073 are identical, including the 10.0 fourth argument. The F suffix
            ' makes each literal a Single, so values like 0.116875F are held to single precision,
            ' about seven significant digits.
            Case 1071
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 1, False, 1)
            Case 1072
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 1, False, 1)
            Case 1073
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 1, False, 1)
            Case 1074
                Return New ActivityData(True, False, 0.10371429F, 0.0F, False, False, 0, False, 0)
            Case 1077
                Return New ActivityData(False, False, 0.10371429F, 0.0F, False, False, 1, False, 0)
            Case 1078
                Return New ActivityData(True, False, 0.095142856F, 0.0F, False, False, 1, True, 1)
            Case 1079
                ' 1079 starts a run of eight consecutive codes, up to 1086, whose third arguments
                ' all lie between 0.0155 and 0.0244. That is well below the roughly 0.1 seen in
                ' most neighbouring rows.
                Return New ActivityData(False, False, 0.018756302F, 0.0F, False, False, 1, False, 1)
            Case 1080
                Return New ActivityData(False, False, 0.022938777F, 0.0F, False, False, 1, False, 1)
            Case 1081
                Return New ActivityData(False, False, 0.0169163F, 0.0F, False, False, 1, False, 0)
            Case 1082
                Return New ActivityData(False, False, 0.02431718F, 0.0F, False, False, 1, False, 0)
            Case 1083
                Return New ActivityData(False, False, 0.023703704F, 0.0F, False, False, 1, False, 1)
            Case 1084
                Return New ActivityData(False, False, 0.015503876F, 0.0F, False, False, 1, False, 0)
            Case 1085
                Return New ActivityData(False, False, 0.018736841F, 0.0F, False, False, 1, False, 0)
            Case 1086
                Return New ActivityData(False, True, 0.019646019F, 0.0F, False, False, 1, False, 0)
            Case 1087
                ' 1096 and 1279 are exact copies of this row with 0.101538464F.
                Return New ActivityData(True, False, 0.101538464F, 0.0F, False, False, 0, False, 0)
            Case 1088
                Return New ActivityData(False, True, 0.11354839F, 0.0F, False, False, 1, False, 0)
            Case 1089
                Return New ActivityData(False, False, 0.1177F, 0.0F, False, False, 1, False, 0)
            Case 1090
                Return New ActivityData(False, False, 0.15166667F, 9.0F, False, False, 1, False, 1)
            Case 1093
                ' 1093 pairs a seventh argument of 0 with a ninth argument of 1, as 1108 also
                ' does, so a ninth of 1 does not imply a nonzero seventh.
                Return New ActivityData(False, False, 0.05F, 0.0F, False, False, 0, False, 1)
            Case 1094
                Return New ActivityData(False, True, 0.35F, 0.0F, False, False, 1, False, 1)
            Case 1095
                Return New ActivityData(False, False, 0.161F, 0.0F, False, False, 1, False, 0)
            Case 1096
                Return New ActivityData(True, False, 0.101538464F, 0.0F, False, False, 0, False, 0)
            Case 1097
                Return New ActivityData(False, True, 0.2F, 0.0F, False, False, 1, False, 1)
            Case 1098
                Return New ActivityData(False, False, 0.10468572F, 0.0F, False, False, 1, False, 1)
            Case 1099
                Return New ActivityData(False, False, 0.11733333F, 0.0F, False, False, 1, False, 0)
            Case 1100
                Return New ActivityData(False, True, 0.07F, 0.0F, False, False, 1, False, 1)
            ' The third argument reaches its largest value in the table, 1.0, here and at 1107.
            ' Every other row stays between 0.0 and 0.55232394.
            Case 1101
                Return New ActivityData(False, True, 1.0F, 0.0F, False, False, 1, False, 1)
            Case 1102
                Return New ActivityData(False, True, 0.1F, 0.0F, False, False, 1, False, 1)
            Case 1103
                ' 1103 has the largest third argument among the rows with seventh 2, 0.12352459F.
                ' The others in that group stay at or below the 0.116875F of 1308 to 1310.
                Return New ActivityData(True, True, 0.12352459F, 0.0F, False, False, 2, True, 1)
            Case 1104
                Return New ActivityData(True, False, 0.08F, 0.0F, False, False, 1, True, 1)
            ' 1105 is the only code whose sixth argument is True. Every other row passes False
            ' there.
            Case 1105
                Return New ActivityData(False, False, 0.125F, 0.0F, False, True, 0, False, 0)
            Case 1106
                Return New ActivityData(False, True, 0.5F, 0.0F, False, False, 0, False, 0)
            Case 1107
                Return New ActivityData(True, False, 1.0F, 0.0F, False, False, 1, True, 1)
            Case 1108
                Return New ActivityData(False, False, 0.1F, 0.0F, False, False, 0, False, 1)
            Case 1109
                Return New ActivityData(False, False, 0.23411629F, 0.0F, False, False, 1, False, 0)
            Case 1110
                ' 1110 is the one row that starts with False while its seventh argument is 1 and
                ' its eighth is True. Every other row with seventh 1 and eighth True starts with
                ' True.
                Return New ActivityData(False, False, 0.17515385F, 0.0F, False, False, 1, True, 1)
            Case 1111
                Return New ActivityData(True, False, 0.195F, 0.0F, False, False, 1, True, 1)
            Case 1112
                Return New ActivityData(False, True, 0.116111115F, 0.0F, False, False, 1, False, 0)
            Case 1113
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1114
                ' 1228 is an exact copy of this row: 0.121F with 9.0 as fourth argument.
                Return New ActivityData(False, False, 0.121F, 9.0F, False, False, 1, False, 1)
            Case 1115
                Return New ActivityData(True, False, 0.118461534F, 0.0F, False, False, 0, False, 0)
            Case 1118
                Return New ActivityData(False, False, 0.11888889F, 0.0F, False, False, 1, False, 0)
            Case 1119
                Return New ActivityData(False, True, 0.18461539F, 0.0F, False, False, 1, False, 1)
            Case 1120
                Return New ActivityData(False, True, 0.20493197F, 0.0F, False, False, 1, False, 1)
            Case 1121
                Return New ActivityData(False, False, 0.118461534F, 0.0F, False, False, 1, False, 0)
            Case 1122
                Return New ActivityData(False, True, 0.21428572F, 0.0F, False, False, 1, False, 1)
            Case 1123
                Return New ActivityData(True, False, 0.12264815F, 0.0F, False, False, 1, True, 1)
            Case 1124
                Return New ActivityData(False, True, 0.3414352F, 0.0F, False, False, 1, False, 0)
            Case 1125
                ' 1125 to 1127 share 0.121F and follow the same three-row shape as 1147 to 1149.
                ' 1171 to 1173 repeat 1125 to 1127 exactly, row for row.
                Return New ActivityData(True, False, 0.121F, 0.0F, False, False, 0, False, 0)
            Case 1126
                Return New ActivityData(False, True, 0.121F, 0.0F, False, False, 1, False, 0)
            Case 1127
                Return New ActivityData(False, False, 0.121F, 0.0F, False, False, 1, False, 0)
            Case 1128
                Return New ActivityData(False, False, 0.12018518F, 9.0F, False, False, 1, False, 1)
            Case 1129
                ' 1230 repeats this row exactly: 0.13F with True second and zeros after.
                Return New ActivityData(False, True, 0.13F, 0.0F, False, False, 0, False, 0)
            Case 1130
                Return New ActivityData(False, False, 0.21533899F, 0.0F, False, False, 1, False, 0)
            Case 1131
                ' 1131 and 1229 are identical. They differ from the 1010 row only in passing False
                ' as first argument.
                Return New ActivityData(False, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1132
                Return New ActivityData(False, True, 0.41288134F, 0.0F, False, False, 1, False, 1)
            Case 1133
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1134
                Return New ActivityData(False, False, 0.22285715F, 0.0F, False, False, 1, False, 1)
            Case 1135
                Return New ActivityData(False, False, 0.09142857F, 0.0F, False, False, 1, False, 1)
            Case 1136
                Return New ActivityData(False, False, 0.16603774F, 0.0F, False, False, 1, False, 0)
            Case 1137
                ' 1192 and 1238 are exact copies of this row: 0.17F with 1, False, 1 at the end.
                Return New ActivityData(False, True, 0.17F, 0.0F, False, False, 1, False, 1)
            Case 1138
                Return New ActivityData(True, False, 0.12765F, 0.0F, False, False, 1, True, 1)
            ' Codes 1139 to 1144 have no row. A request for any of them reaches Case Else and
            ' returns Nothing.
            Case 1145
                ' 1145, 1146 and 1302 are identical rows built on 0.09625F. 1197 uses the same
                ' figure with False, False first and seventh 1.
                Return New ActivityData(True, False, 0.09625F, 0.0F, False, False, 0, False, 0)
            Case 1146
                Return New ActivityData(True, False, 0.09625F, 0.0F, False, False, 0, False, 0)
            Case 1147
                Return New ActivityData(True, False, 0.12375F, 0.0F, False, False, 0, False, 0)
            Case 1148
                Return New ActivityData(False, True, 0.12375F, 0.0F, False, False, 1, False, 0)
            Case 1149
                Return New ActivityData(False, False, 0.12375F, 0.0F, False, False, 1, False, 0)
            Case 1150
                Return New ActivityData(False, False, 0.09472222F, 9.0F, False, False, 1, False, 1)
            Case 1151
                Return New ActivityData(False, False, 0.176F, 0.0F, False, False, 1, False, 0)
            Case 1152
                Return New ActivityData(False, True, 0.15F, 0.0F, False, False, 1, False, 1)
            Case 1153
                Return New ActivityData(True, False, 0.09777778F, 0.0F, False, False, 1, True, 1)
            Case 1154
                Return New ActivityData(False, True, 0.32F, 0.0F, False, False, 1, False, 1)
            Case 1155
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1156
                Return New ActivityData(True, False, 0.062222224F, 0.0F, False, False, 1, True, 1)
            ' 13.2 is the only fourth argument here that is neither 0, 9 nor 10. Apart from 1297's
            ' 22.0, every nonzero fourth argument in the table is 9.0 or 10.0.
            Case 1157
                Return New ActivityData(False, True, 0.14970231F, 13.2F, False, False, 1, False, 1)
            Case 1158
                Return New ActivityData(True, False, 0.09866667F, 0.0F, False, False, 1, True, 1)
            Case 1159
                ' 1159 to 1161 follow the same True/False, False/True, False/False progression as
                ' 1147 to 1149, here on 0.11F.
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1160
                Return New ActivityData(False, True, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1161
                Return New ActivityData(False, False, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1162
                Return New ActivityData(False, False, 0.1084507F, 9.0F, False, False, 1, False, 1)
            Case 1163
                Return New ActivityData(False, True, 0.046875F, 0.0F, False, False, 2, True, 1)
            Case 1164
                Return New ActivityData(False, False, 0.143F, 0.0F, False, False, 1, False, 0)
            Case 1165
                Return New ActivityData(False, True, 0.3F, 0.0F, False, False, 1, False, 1)
            Case 1166
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1167
                Return New ActivityData(False, True, 0.11375F, 0.0F, False, False, 0, False, 0)
            Case 1168
                Return New ActivityData(True, False, 0.064166665F, 0.0F, False, False, 1, True, 1)
            Case 1169
                Return New ActivityData(False, True, 0.16901408F, 0.0F, False, False, 1, False, 1)
            Case 1170
                Return New ActivityData(True, False, 0.10588028F, 0.0F, False, False, 1, True, 1)
            Case 1171
                Return New ActivityData(True, False, 0.121F, 0.0F, False, False, 0, False, 0)
            Case 1172
                Return New ActivityData(False, True, 0.121F, 0.0F, False, False, 1, False, 0)
            Case 1173
                Return New ActivityData(False, False, 0.121F, 0.0F, False, False, 1, False, 0)
            Case 1174
                Return New ActivityData(False, False, 0.11F, 9.0F, False, False, 1, False, 1)
            Case 1175
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1176
                Return New ActivityData(True, False, 0.082F, 0.0F, False, False, 1, True, 1)
            Case 1177
                Return New ActivityData(True, False, 0.12375F, 0.0F, False, False, 0, False, 0)
            Case 1178
                Return New ActivityData(False, True, 0.112444445F, 0.0F, False, False, 1, False, 0)
            Case 1179
                Return New ActivityData(False, False, 0.112444445F, 0.0F, False, False, 1, False, 0)
            Case 1180
                Return New ActivityData(False, False, 0.10388889F, 9.0F, False, False, 1, False, 1)
            Case 1181
                Return New ActivityData(False, False, 0.18333334F, 0.0F, False, False, 1, False, 0)
            Case 1182
                Return New ActivityData(False, True, 0.1625F, 0.0F, False, False, 1, False, 1)
            Case 1183
                Return New ActivityData(False, True, 0.25777778F, 0.0F, False, False, 1, False, 1)
            Case 1184
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1185
                Return New ActivityData(False, False, 0.143F, 0.0F, False, False, 1, False, 1)
            Case 1186
                Return New ActivityData(True, False, 0.121161975F, 0.0F, False, False, 1, True, 1)
            Case 1187
                ' 1301 is an exact copy of this row: 0.12587301F with seventh 0.
                Return New ActivityData(False, True, 0.12587301F, 0.0F, False, False, 0, False, 0)
            Case 1188
                ' 0.100833334F also appears at 1003 and 1205. 1205 differs from this row only in
                ' passing False second, while 1003 adds 9.0 fourth and ends with 1.
                Return New ActivityData(False, True, 0.100833334F, 0.0F, False, False, 1, False, 0)
            Case 1189
                Return New ActivityData(False, True, 0.046710525F, 0.0F, False, False, 2, True, 1)
            Case 1190
                Return New ActivityData(False, True, 0.21830508F, 0.0F, False, False, 1, False, 1)
            Case 1191
                Return New ActivityData(False, True, 0.13222222F, 0.0F, False, False, 1, False, 1)
            Case 1192
                Return New ActivityData(False, True, 0.17F, 0.0F, False, False, 1, False, 1)
            Case 1193
                Return New ActivityData(False, False, 0.13050847F, 0.0F, False, False, 1, False, 0)
            Case 1194
                Return New ActivityData(False, True, 0.175F, 0.0F, False, False, 1, False, 1)
            Case 1195
                ' 1195 and 1196 keep seventh 0 with ninth 1, like 1093 and 1108, but pass True as
                ' second argument.
                Return New ActivityData(False, True, 0.34117648F, 0.0F, False, False, 0, False, 1)
            Case 1196
                Return New ActivityData(False, True, 0.225F, 0.0F, False, False, 0, False, 1)
            Case 1197
                Return New ActivityData(False, False, 0.09625F, 0.0F, False, False, 1, False, 0)
            Case 1198
                Return New ActivityData(False, True, 0.049411766F, 0.0F, False, False, 0, False, 0)
            Case 1199
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1200
                Return New ActivityData(False, True, 0.24117647F, 0.0F, False, False, 1, False, 0)
            Case 1201
                Return New ActivityData(False, False, 0.12558334F, 9.0F, False, False, 1, False, 1)
            Case 1202
                Return New ActivityData(False, True, 0.10225352F, 10.0F, False, False, 1, False, 1)
            Case 1203
                ' 1203 uses the same 0.11F as the common 1004 row but passes 1 as seventh
                ' argument. It is the only row that begins True, False with seventh 1 and keeps
                ' the eighth argument False; every other such row passes True there.
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1204
                Return New ActivityData(False, True, 0.16305341F, 0.0F, False, False, 1, False, 1)
            Case 1205
                Return New ActivityData(False, False, 0.100833334F, 0.0F, False, False, 1, False, 0)
            Case 1206
                Return New ActivityData(True, False, 0.06708334F, 0.0F, False, False, 1, True, 1)
            Case 1207
                Return New ActivityData(True, False, 0.116471834F, 0.0F, False, False, 1, True, 1)
            ' 1208, 1209 and 1210 are repeated value-for-value as 1242, 1243 and 1244. An edit to
            ' one of these rows has no effect on its twin, so both need changing to keep them
            ' equal.
            Case 1208
                Return New ActivityData(False, True, 0.14138687F, 0.0F, False, False, 0, False, 0)
            Case 1209
                Return New ActivityData(False, True, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1210
                Return New ActivityData(False, True, 0.052724358F, 0.0F, False, False, 2, True, 1)
            Case 1211
                ' 1097 is identical to this row: 0.2F ending 1, False, 1. 1030 shares 0.2F but
                ' adds 10.0 as fourth argument.
                Return New ActivityData(False, True, 0.2F, 0.0F, False, False, 1, False, 1)
            Case 1212
                Return New ActivityData(False, False, 0.1815F, 0.0F, False, False, 1, False, 0)
            ' 1213 to 1223 are duplicated argument-for-argument as 1247 to 1257, for example 1222
            ' and 1256 both use 0.55232394F. The copies diverge from 1224 versus 1258 onward. A
            ' correction made in one block must be repeated in the other if the pair is meant to
            ' stay identical.
            Case 1213
                Return New ActivityData(True, True, 0.21830986F, 0.0F, False, False, 1, False, 1)
            Case 1214
                Return New ActivityData(True, False, 0.21830986F, 0.0F, False, False, 1, True, 1)
            Case 1215
                Return New ActivityData(True, False, 0.20985915F, 0.0F, False, False, 1, True, 1)
            Case 1216
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1217
                Return New ActivityData(False, False, 0.1155F, 9.0F, False, False, 1, False, 1)
            Case 1218
                ' 1218 matches 1125 and 1171 as well as its mirror 1252, all True, False with
                ' 0.121F and seventh 0.
                Return New ActivityData(True, False, 0.121F, 0.0F, False, False, 0, False, 0)
            Case 1219
                Return New ActivityData(False, True, 0.14577956F, 0.0F, False, False, 1, False, 1)
            Case 1220
                Return New ActivityData(False, False, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1221
                Return New ActivityData(True, False, 0.06325926F, 0.0F, False, False, 1, True, 1)
            Case 1222
                Return New ActivityData(True, False, 0.55232394F, 0.0F, False, False, 1, True, 1)
            Case 1223
                Return New ActivityData(True, False, 0.103F, 0.0F, False, False, 1, True, 1)
            Case 1224
                Return New ActivityData(False, False, 0.18984127F, 0.0F, False, False, 1, False, 1)
            Case 1225
                Return New ActivityData(True, False, 0.12583026F, 0.0F, False, False, 0, False, 0)
            Case 1226
                ' 1227 differs from this row only by passing False second; both use 0.11365314F.
                Return New ActivityData(False, True, 0.11365314F, 0.0F, False, False, 1, False, 0)
            Case 1227
                Return New ActivityData(False, False, 0.11365314F, 0.0F, False, False, 1, False, 0)
            Case 1228
                Return New ActivityData(False, False, 0.121F, 9.0F, False, False, 1, False, 1)
            Case 1229
                Return New ActivityData(False, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1230
                Return New ActivityData(False, True, 0.13F, 0.0F, False, False, 0, False, 0)
            Case 1231
                ' Only 1213, 1231, 1247 and 1272 pass True in both of the first two positions with
                ' seventh 1, and all four keep the eighth argument False. Every other row with
                ' both leading arguments True has seventh 2.
                Return New ActivityData(True, True, 0.1830986F, 0.0F, False, False, 1, False, 1)
            Case 1232
                Return New ActivityData(False, True, 0.14060606F, 0.0F, False, False, 1, False, 1)
            Case 1233
                Return New ActivityData(False, False, 0.20848484F, 0.0F, False, False, 1, False, 0)
            Case 1234
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1235
                Return New ActivityData(True, False, 0.048125F, 0.0F, False, False, 1, True, 1)
            Case 1236
                ' 1236 has the smallest third argument of any row with seventh 2, 0.01375F. 1274
                ' comes next at 0.019318182F.
                Return New ActivityData(True, True, 0.01375F, 0.0F, True, False, 2, True, 1)
            Case 1237
                Return New ActivityData(False, False, 0.08555555F, 0.0F, False, False, 1, False, 0)
            Case 1238
                Return New ActivityData(False, True, 0.17F, 0.0F, False, False, 1, False, 1)
            Case 1239
                ' 1239 shares 0.1830986F with 1231 but starts True, False and ends 1, True, 1.
                Return New ActivityData(True, False, 0.1830986F, 0.0F, False, False, 1, True, 1)
            Case 1240
                Return New ActivityData(True, False, 0.09314445F, 0.0F, False, False, 1, True, 1)
            Case 1241
                Return New ActivityData(False, False, 0.11111111F, 0.0F, False, False, 1, False, 0)
            Case 1242
                Return New ActivityData(False, True, 0.14138687F, 0.0F, False, False, 0, False, 0)
            Case 1243
                Return New ActivityData(False, True, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1244
                Return New ActivityData(False, True, 0.052724358F, 0.0F, False, False, 2, True, 1)
            Case 1245
                Return New ActivityData(False, True, 0.1622813F, 0.0F, False, False, 1, False, 1)
            Case 1246
                Return New ActivityData(False, False, 0.094300866F, 0.0F, False, False, 1, False, 0)
            ' This block mirrors 1213 to 1223 exactly. See that block before changing any value
            ' here.
            Case 1247
                Return New ActivityData(True, True, 0.21830986F, 0.0F, False, False, 1, False, 1)
            Case 1248
                Return New ActivityData(True, False, 0.21830986F, 0.0F, False, False, 1, True, 1)
            Case 1249
                Return New ActivityData(True, False, 0.20985915F, 0.0F, False, False, 1, True, 1)
            Case 1250
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1251
                Return New ActivityData(False, False, 0.1155F, 9.0F, False, False, 1, False, 1)
            Case 1252
                Return New ActivityData(True, False, 0.121F, 0.0F, False, False, 0, False, 0)
            Case 1253
                Return New ActivityData(False, True, 0.14577956F, 0.0F, False, False, 1, False, 1)
            Case 1254
                Return New ActivityData(False, False, 0.11F, 0.0F, False, False, 1, False, 0)
            Case 1255
                Return New ActivityData(True, False, 0.06325926F, 0.0F, False, False, 1, True, 1)
            Case 1256
                Return New ActivityData(True, False, 0.55232394F, 0.0F, False, False, 1, True, 1)
            Case 1257
                Return New ActivityData(True, False, 0.103F, 0.0F, False, False, 1, True, 1)
            Case 1258
                Return New ActivityData(False, False, 0.09630476F, 0.0F, False, False, 1, False, 1)
            Case 1259
                ' 1262 is an exact copy of this row with 0.23157895F.
                Return New ActivityData(False, False, 0.23157895F, 0.0F, False, False, 1, False, 0)
            Case 1260
                ' 1267 is an exact copy of this row with 0.11416216F.
                Return New ActivityData(False, False, 0.11416216F, 0.0F, False, False, 1, False, 0)
            Case 1261
                Return New ActivityData(False, False, 0.121F, 0.0F, False, False, 1, False, 0)
            Case 1262
                Return New ActivityData(False, False, 0.23157895F, 0.0F, False, False, 1, False, 0)
            Case 1263
                Return New ActivityData(False, False, 0.12038095F, 0.0F, False, False, 1, False, 1)
            Case 1264
                Return New ActivityData(False, True, 0.13386905F, 0.0F, False, False, 0, False, 0)
            Case 1265
                ' 1282 uses the same 0.10647436F and differs only by passing False second.
                Return New ActivityData(False, True, 0.10647436F, 0.0F, False, False, 1, False, 0)
            Case 1266
                Return New ActivityData(True, False, 0.20342466F, 0.0F, False, False, 1, True, 1)
            Case 1267
                Return New ActivityData(False, False, 0.11416216F, 0.0F, False, False, 1, False, 0)
            Case 1268
                Return New ActivityData(False, True, 0.05362022F, 0.0F, False, False, 2, True, 1)
            Case 1269
                Return New ActivityData(False, True, 0.20623854F, 0.0F, False, False, 1, False, 1)
            Case 1270
                Return New ActivityData(False, True, 0.18230875F, 0.0F, False, False, 1, False, 1)
            Case 1271
                Return New ActivityData(False, False, 0.09560959F, 0.0F, False, False, 1, False, 0)
            Case 1272
                Return New ActivityData(True, True, 0.20166667F, 0.0F, False, False, 1, False, 1)
            Case 1273
                Return New ActivityData(True, False, 0.23125F, 0.0F, False, False, 1, True, 1)
            Case 1274
                Return New ActivityData(True, True, 0.019318182F, 0.0F, True, False, 2, True, 1)
            Case 1275
                Return New ActivityData(True, False, 0.10625F, 0.0F, False, False, 1, True, 1)
            Case 1276
                Return New ActivityData(False, False, 0.10521739F, 0.0F, False, False, 1, False, 0)
            Case 1277
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1278
                Return New ActivityData(False, False, 0.1122F, 9.0F, False, False, 1, False, 1)
            Case 1279
                Return New ActivityData(True, False, 0.101538464F, 0.0F, False, False, 0, False, 0)
            Case 1280
                Return New ActivityData(False, True, 0.1806648F, 0.0F, False, False, 1, False, 1)
            Case 1281
                ' 0.1122F also appears at 1278, which adds 9.0 as fourth argument and ends 1,
                ' False, 1. This row ends 1, False, 0.
                Return New ActivityData(False, False, 0.1122F, 0.0F, False, False, 1, False, 0)
            Case 1282
                Return New ActivityData(False, False, 0.10647436F, 0.0F, False, False, 1, False, 0)
            Case 1283
                Return New ActivityData(True, False, 0.06761364F, 0.0F, False, False, 1, True, 1)
            Case 1284
                ' 1284 repeats 1223 and 1257 exactly: 0.103F with 1, True, 1 at the end.
                Return New ActivityData(True, False, 0.103F, 0.0F, False, False, 1, True, 1)
            ' 1285 to 1287 have no row, so they return Nothing even though 1284 and 1288 both
            ' resolve.
            Case 1288
                Return New ActivityData(False, False, 0.25894737F, 0.0F, False, False, 1, False, 0)
            Case 1289
                Return New ActivityData(False, True, 0.2125F, 0.0F, False, False, 1, False, 0)
            Case 1290
                Return New ActivityData(False, True, 0.058566667F, 0.0F, False, False, 0, False, 0)
            Case 1291
                Return New ActivityData(True, False, 0.11F, 0.0F, False, False, 0, False, 0)
            Case 1292
                Return New ActivityData(False, False, 0.0605F, 0.0F, False, False, 0, False, 0)
            Case 1293
                ' 1293, 1295 and 1296 hold the smallest nonzero third arguments, each below 0.006,
                ' with 1295's 0.004299465F the lowest. All three pass True second and end 0,
                ' False, 0.
                Return New ActivityData(False, True, 0.005324242F, 0.0F, False, False, 0, False, 0)
            Case 1294
                Return New ActivityData(True, False, 0.111F, 0.0F, False, False, 0, False, 1)
            Case 1295
                Return New ActivityData(False, True, 0.004299465F, 0.0F, False, False, 0, False, 0)
            Case 1296
                Return New ActivityData(False, True, 0.005894737F, 0.0F, False, False, 0, False, 0)
            ' 1297 has the largest fourth argument in the table, 22.0. It is also the only row
            ' with a nonzero fourth argument whose ninth argument is 0. Everywhere else a nonzero
            ' fourth argument comes with a ninth argument of 1.
            Case 1297
                Return New ActivityData(False, True, 0.0433125F, 22.0F, False, False, 1, False, 0)
            ' 1299 and 1300 are identical and are the only rows whose third argument is 0.0. Any
            ' arithmetic that divides by that argument would hit zero for these two codes, unlike
            ' every other row.
            Case 1299
                Return New ActivityData(False, False, 0.0F, 0.0F, True, False, 0, False, 1)
            Case 1300
                Return New ActivityData(False, False, 0.0F, 0.0F, True, False, 0, False, 1)
            Case 1301
                Return New ActivityData(False, True, 0.12587301F, 0.0F, False, False, 0, False, 0)
            Case 1302
                Return New ActivityData(True, False, 0.09625F, 0.0F, False, False, 0, False, 0)
            Case 1303
                Return New ActivityData(True, True, 0.05F, 0.0F, False, False, 2, True, 1)
            Case 1304
                Return New ActivityData(True, False, 0.095142856F, 0.0F, False, False, 1, True, 1)
            ' 1305 to 1307 are identical to each other and share the 0.116875F and 10.0F values of
            ' 1071 to 1073, but with a seventh argument of 0. 1308 to 1310 repeat the same pair
            ' with 2 and True in the seventh and eighth positions.
            Case 1305
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 0, False, 1)
            Case 1306
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 0, False, 1)
            Case 1307
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 0, False, 1)
            Case 1308
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 2, True, 1)
            Case 1309
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 2, True, 1)
            Case 1310
                Return New ActivityData(False, True, 0.116875F, 10.0F, False, False, 2, True, 1)
            Case 1311
                Return New ActivityData(True, False, 0.095142856F, 0.0F, False, False, 1, True, 1)
            Case 1312
                ' 1312 repeats 1053 exactly, and 1313 on the next line repeats 1060.
                Return New ActivityData(False, True, 0.09428571F, 0.0F, False, False, 1, False, 0)
            Case 1313
                Return New ActivityData(False, False, 0.10371429F, 0.0F, False, False, 1, False, 0)
            Case 1314
                ' 1314 uses 0.05F like 1093 but passes 1 as seventh argument where 1093 passes 0.
                Return New ActivityData(False, False, 0.05F, 0.0F, False, False, 1, False, 1)
            Case 1315
                Return New ActivityData(False, False, 0.15166667F, 9.0F, False, False, 1, False, 1)
            ' 1316 is the highest code with a row. It duplicates 1098 exactly, just as 1315
            ' duplicates 1090.
            Case 1316
                Return New ActivityData(False, False, 0.10468572F, 0.0F, False, False, 1, False, 1)
            ' Unknown codes return Nothing instead of throwing, so every caller must test the
            ' result before reading a member. Reading from Nothing raises NullReferenceException
            ' at the point of use, away from the lookup that failed.
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Cache for the monthly-hours table. Being Shared, one copy serves every Project instance. It
    ''' stays Nothing until the first call to Sys_Heat_T_HoursLookupv4_1d fills it; after that the
    ''' file is not read again while the process runs.
    ''' </summary>
    Private Shared SysHeatTHoursv4_1d As Dictionary(Of Integer, Sys_Heat_T_Hours)

    ''' <summary>
    ''' Monthly hours of system heating operation for one activity code (NCM 4.1d table), or
    ''' Nothing when the code has no row. The table is read once from Sys_Heat_T_Hoursv4_1d.csv
    ''' beside this assembly: a header line, then one line per code "ActivityID,Jan,...,Dec".
    ''' </summary>
    Public Function Sys_Heat_T_HoursLookupv4_1d(ByVal ActivityID As Integer) As Sys_Heat_T_Hours
        ' This test runs on every call. Once the field is set, the whole loading block is skipped
        ' and a lookup costs one dictionary probe.
        If SysHeatTHoursv4_1d Is Nothing Then
            Dim table As New Dictionary(Of Integer, Sys_Heat_T_Hours)
            ' The file is looked for in the directory of the assembly that defines Project, not
            ' the current working directory, so it has to be deployed next to that assembly.
            Dim path As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Project).Assembly.Location), "Sys_Heat_T_Hoursv4_1d.csv")
            ' A missing file raises no error. The loop is skipped, an empty table is cached below,
            ' and every later lookup misses even if the file appears afterwards.
            If IO.File.Exists(path) Then
                ' Skip(1) drops exactly one line as the header, whatever it contains, so a file
                ' without a header loses its first data row.
                For Each line As String In IO.File.ReadAllLines(path).Skip(1)
                    ' Every field is converted with CInt before the field count is checked, so any
                    ' non-numeric field throws and aborts the load. CInt on text such as 12.5
                    ' rounds to the nearest even whole number, 12, rather than failing.
                    Dim h() As Integer = line.Split(","c).Select(Function(v) CInt(v)).ToArray()
                    ' Only lines with exactly thirteen fields become entries: the code, then the
                    ' twelve monthly values in file order. For example, "1000,1,2,...,12" stores
                    ' key 1000 built from 1 to 12. Shorter or longer lines are skipped silently.
                    ' Indexer assignment lets a code repeated later in the file overwrite the
                    ' earlier row, where Add would throw.
                    If h.Length = 13 Then table(h(0)) = New Sys_Heat_T_Hours(h(1), h(2), h(3), h(4), h(5), h(6), h(7), h(8), h(9), h(10), h(11), h(12))
                Next
            End If
            ' The field is assigned only after the loop finishes. If parsing throws, the field
            ' stays Nothing, and the next call retries the whole load.
            SysHeatTHoursv4_1d = table
        End If
        Dim row As Sys_Heat_T_Hours = Nothing
        ' On a miss, TryGetValue stores the type's default into row, the same value row started
        ' with. Its Boolean result is ignored, so an unknown code returns that default instead of
        ' raising the KeyNotFoundException the indexer would.
        SysHeatTHoursv4_1d.TryGetValue(ActivityID, row)
        Return row
    End Function

#End Region

End Class
