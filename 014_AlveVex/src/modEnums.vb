''' <summary>
''' Converts each choice the program offers between an enum value and the text shown in dropdowns or
''' written out. The choices are baseline system, fan horsepower option, fan efficiency method,
''' exchanger treatment, regulation version, climate zone, plant equipment, heating fuel and
''' heat-pump type. Most enums here come with a pair of converters: EnumToString... picks the text
''' for a value, and StringToEnum... turns a selected or stored text back into the value by testing
''' it against the same texts in turn. Most texts come from FmtStr with a label key, so a pair only
''' round-trips while both sides use identical keys; regulation versions and climate zones use
''' literal strings instead. An input with no matching case calls UnexpectedError with a code that
''' no other function here uses, then yields a null string or a fallback value.
''' </summary>
Module modEnums


#Region "Enums For Baseline System Types"
    ''' <summary>
    ''' Members up to BLsys13 take implicit values 0 to 13, with NoneSelected at 0. The four members
    ''' after them are pinned to 51–54, so they stay apart from the numbered systems, and a member
    ''' appended after BLsys13 would take 14 without moving them.
    ''' </summary>
    Public Enum BaselineSystemType
        NoneSelected
        BLsys1
        BLsys2
        BLsys3
        BLsys4
        BLsys5
        BLsys6
        BLsys7
        BLsys8
        BLsys9
        BLsys10
        BLsys11
        BLsys12
        BLsys13
        'restored for NPO2016
        sys1or2 = 51
        BL_CAV = 52
        BL_VAV = 53
        sys9or10 = 54
    End Enum

    ''' <summary>
    ''' Values are implicit: NoneSelected 0, Option1 1, Option2 2, EnterValue 3. Because
    ''' NoneSelected is 0, a variable of this type that was never assigned reads as NoneSelected.
    ''' </summary>
    Public Enum FanHPOption
        NoneSelected
        Option1
        Option2
        EnterValue
    End Enum

    ''' <summary>
    ''' Each branch passes FmtStr a key built as LBL_ plus the member name, for example Option2
    ''' gives FmtStr("LBL_Option2"). StringToEnumFanHP tests against the same four keys, so renaming
    ''' a key on one side alone breaks the round trip.
    ''' </summary>
    Public Function EnumToStringFanHP(myenum As FanHPOption) As String
        Select Case myenum
            Case FanHPOption.NoneSelected
                EnumToStringFanHP = FmtStr("LBL_NoneSelected")
            Case FanHPOption.Option1
                EnumToStringFanHP = FmtStr("LBL_Option1")
            Case FanHPOption.Option2
                EnumToStringFanHP = FmtStr("LBL_Option2")
            Case FanHPOption.EnterValue
                EnumToStringFanHP = FmtStr("LBL_EnterValue")
            ' Reached only by a value outside 0–3, such as an integer 7 converted to FanHPOption;
            ' the result is then vbNullString, which is Nothing.
            Case Else
                UnexpectedError("0001")
                EnumToStringFanHP = vbNullString
        End Select
    End Function

    ''' <summary>
    ''' The result is typed System.Enum, so the chosen member comes back boxed and the caller must
    ''' convert it to FanHPOption. The Case expressions are evaluated top to bottom, with one FmtStr
    ''' call each, until one equals mystring. If two keys ever gave the same text, the earlier case
    ''' would win.
    ''' </summary>
    Public Function StringToEnumFanHP(mystring As String) As [Enum]
        Select Case mystring
            Case FmtStr("LBL_NoneSelected")
                StringToEnumFanHP = FanHPOption.NoneSelected
            Case FmtStr("LBL_Option1")
                StringToEnumFanHP = FanHPOption.Option1
            Case FmtStr("LBL_Option2")
                StringToEnumFanHP = FanHPOption.Option2
            Case FmtStr("LBL_EnterValue")
                StringToEnumFanHP = FanHPOption.EnterValue
            ' On no match the result is Nothing; converting that back to FanHPOption gives 0,
            ' which is NoneSelected.
            Case Else
                UnexpectedError("0002")
                StringToEnumFanHP = Nothing
        End Select
    End Function

#End Region


#Region "Enums For Mechanical System Baseline Fans"

    ''' <summary>
    ''' NoneSelected and BLsys1 to BLsys13 each map to LBL_ plus the member name, for example BLsys7
    ''' gives FmtStr("LBL_BLsys7"). StringToEnumBLSys must list the same keys for a saved text to
    ''' map back to its value.
    ''' </summary>
    Public Function EnumToStringBLSys(myenum As BaselineSystemType) As String
        Select Case myenum
            Case BaselineSystemType.NoneSelected
                EnumToStringBLSys = FmtStr("LBL_NoneSelected")
            Case BaselineSystemType.BLsys1
                EnumToStringBLSys = FmtStr("LBL_BLsys1")
            Case BaselineSystemType.BLsys2
                EnumToStringBLSys = FmtStr("LBL_BLsys2")
            Case BaselineSystemType.BLsys3
                EnumToStringBLSys = FmtStr("LBL_BLsys3")
            Case BaselineSystemType.BLsys4
                EnumToStringBLSys = FmtStr("LBL_BLsys4")
            Case BaselineSystemType.BLsys5
                EnumToStringBLSys = FmtStr("LBL_BLsys5")
            Case BaselineSystemType.BLsys6
                EnumToStringBLSys = FmtStr("LBL_BLsys6")
            Case BaselineSystemType.BLsys7
                EnumToStringBLSys = FmtStr("LBL_BLsys7")
            Case BaselineSystemType.BLsys8
                EnumToStringBLSys = FmtStr("LBL_BLsys8")
            Case BaselineSystemType.BLsys9
                EnumToStringBLSys = FmtStr("LBL_BLsys9")
            Case BaselineSystemType.BLsys10
                EnumToStringBLSys = FmtStr("LBL_BLsys10")
            Case BaselineSystemType.BLsys11
                EnumToStringBLSys = FmtStr("LBL_BLsys11")
            Case BaselineSystemType.BLsys12
                EnumToStringBLSys = FmtStr("LBL_BLsys12")
            Case BaselineSystemType.BLsys13
                EnumToStringBLSys = FmtStr("LBL_BLsys13")
            Case Else
                UnexpectedError("0003")
                EnumToStringBLSys = vbNullString
        End Select

    End Function

    ''' <summary>
    ''' Unlike the FanHP converter, this one returns the typed enum. On no match it sets
    ''' NoneSelected explicitly after reporting, so every path ends with a declared member.
    ''' </summary>
    Public Function StringToEnumBLSys(mystring As String) As BaselineSystemType
        Select Case mystring
            Case FmtStr("LBL_NoneSelected")
                StringToEnumBLSys = BaselineSystemType.NoneSelected
            Case FmtStr("LBL_BLsys1")
                StringToEnumBLSys = BaselineSystemType.BLsys1
            Case FmtStr("LBL_BLsys2")
                StringToEnumBLSys = BaselineSystemType.BLsys2
            Case FmtStr("LBL_BLsys3")
                StringToEnumBLSys = BaselineSystemType.BLsys3
            Case FmtStr("LBL_BLsys4")
                StringToEnumBLSys = BaselineSystemType.BLsys4
            Case FmtStr("LBL_BLsys5")
                StringToEnumBLSys = BaselineSystemType.BLsys5
            Case FmtStr("LBL_BLsys6")
                StringToEnumBLSys = BaselineSystemType.BLsys6
            Case FmtStr("LBL_BLsys7")
                StringToEnumBLSys = BaselineSystemType.BLsys7
            Case FmtStr("LBL_BLsys8")
                StringToEnumBLSys = BaselineSystemType.BLsys8
            Case FmtStr("LBL_BLsys9")
                StringToEnumBLSys = BaselineSystemType.BLsys9
            Case FmtStr("LBL_BLsys10")
                StringToEnumBLSys = BaselineSystemType.BLsys10
            Case FmtStr("LBL_BLsys11")
                StringToEnumBLSys = BaselineSystemType.BLsys11
            Case FmtStr("LBL_BLsys12")
                StringToEnumBLSys = BaselineSystemType.BLsys12
            Case FmtStr("LBL_BLsys13")
                StringToEnumBLSys = BaselineSystemType.BLsys13
            Case Else
                UnexpectedError("0004")
                StringToEnumBLSys = BaselineSystemType.NoneSelected
        End Select
    End Function
#End Region


#Region "Enums For Fan Eff Method - Enter Custom or Use Table"

    ''' <summary>
    ''' The table-based methods take implicit values 0 to 8 (NPO2007 is 1, NPO2022 is 8).
    ''' EnterValue2007 is pinned at 51 and the rest follow as 52–56, for example EnterValue2016 =
    ''' 54. A table member appended after NPO2022 would take 9 and leave the entered-value codes
    ''' unchanged.
    ''' </summary>
    Public Enum FanEffMethod
        NoneSelected
        NPO2007
        NPO2010A
        NPO2010B
        NPO2010C
        NPO2013
        NPO2016
        NPO2019
        NPO2022
        EnterValue2007 = 51
        EnterValue2010
        EnterValue2013
        EnterValue2016
        EnterValue2019
        EnterValue2022
    End Enum

    ''' <summary>
    ''' Keys do not simply repeat the member names. NPO2007 uses "LBL_NPO2007Table10p8", NPO2013
    ''' uses "LBL_NPO2013Table10p82", and NPO2016 through NPO2022 each use "TableG391" with their
    ''' year. StringToEnumFanEffMethod has to repeat these exact keys.
    ''' </summary>
    Public Function EnumToStringFanEffMethod(myenum As FanEffMethod) As String
        ' used when: displaying "picklists" in dropdown controls on the UI
        ' used when: saving data to output xml file
        ' to keep consistent, names here avoid putting the word "enum" in them
        Select Case myenum
            Case FanEffMethod.NoneSelected
                EnumToStringFanEffMethod = FmtStr("LBL_NoneSelected") ' used during input
            Case FanEffMethod.NPO2007
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2007Table10p8") ' used during input
            Case FanEffMethod.NPO2010A
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2010Table10p8A") ' used during input
            Case FanEffMethod.NPO2010B
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2010Table10p8B") ' used during input
            Case FanEffMethod.NPO2010C
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2010Table10p8C") ' used during input
            Case FanEffMethod.NPO2013
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2013Table10p82") ' used during input
            Case FanEffMethod.NPO2016
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2016TableG391") ' used during input
            Case FanEffMethod.NPO2019
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2019TableG391") ' used during input
            Case FanEffMethod.NPO2022
                EnumToStringFanEffMethod = FmtStr("LBL_NPO2022TableG391") ' used during input
            Case FanEffMethod.EnterValue2007
                EnumToStringFanEffMethod = FmtStr("LBL_EnterValue2007") ' used during input
            Case FanEffMethod.EnterValue2010
                EnumToStringFanEffMethod = FmtStr("LBL_EnterValue2010") ' used during input
            Case FanEffMethod.EnterValue2013
                EnumToStringFanEffMethod = FmtStr("LBL_EnterValue2013") ' used during input
            Case FanEffMethod.EnterValue2016
                EnumToStringFanEffMethod = FmtStr("LBL_EnterValue2016") ' used during input
            Case FanEffMethod.EnterValue2019
                EnumToStringFanEffMethod = FmtStr("LBL_EnterValue2019") ' used during input
            Case FanEffMethod.EnterValue2022
                EnumToStringFanEffMethod = FmtStr("LBL_EnterValue2022") ' used during input

            ' Reached by any value not listed, for example 9 or 50, which fall in the gap between
            ' the two ranges.
            Case Else
                UnexpectedError("0020")
                EnumToStringFanEffMethod = vbNullString
        End Select
    End Function

    ''' <summary>
    ''' Like StringToEnumFanHP, the result is a boxed System.Enum, and it is Nothing when no case
    ''' matches. A new FanEffMethod member needs a case here and in EnumToStringFanEffMethod with
    ''' the same key; otherwise its saved text comes back through Case Else.
    ''' </summary>
    Public Function StringToEnumFanEffMethod(mystring As String) As [Enum]
        ' inverse of above fuction, but used to draw pick lists
        Select Case mystring
            Case FmtStr("LBL_NoneSelected")
                StringToEnumFanEffMethod = FanEffMethod.NoneSelected ' used during input
            Case FmtStr("LBL_NPO2007Table10p8")
                StringToEnumFanEffMethod = FanEffMethod.NPO2007 ' used during input
            Case FmtStr("LBL_NPO2010Table10p8A")
                StringToEnumFanEffMethod = FanEffMethod.NPO2010A ' used during input
            Case FmtStr("LBL_NPO2010Table10p8B")
                StringToEnumFanEffMethod = FanEffMethod.NPO2010B ' used during input
            Case FmtStr("LBL_NPO2010Table10p8C")
                StringToEnumFanEffMethod = FanEffMethod.NPO2010C ' used during input
            Case FmtStr("LBL_NPO2013Table10p82")
                StringToEnumFanEffMethod = FanEffMethod.NPO2013 ' used during input
            Case FmtStr("LBL_NPO2016TableG391")
                StringToEnumFanEffMethod = FanEffMethod.NPO2016 ' used during input
            Case FmtStr("LBL_NPO2019TableG391")
                StringToEnumFanEffMethod = FanEffMethod.NPO2019 ' used during input
            Case FmtStr("LBL_NPO2022TableG391")
                StringToEnumFanEffMethod = FanEffMethod.NPO2022 ' used during input
            Case FmtStr("LBL_EnterValue2007")
                StringToEnumFanEffMethod = FanEffMethod.EnterValue2007 ' used during input
            Case FmtStr("LBL_EnterValue2010")
                StringToEnumFanEffMethod = FanEffMethod.EnterValue2010 ' used during input
            Case FmtStr("LBL_EnterValue2013")
                StringToEnumFanEffMethod = FanEffMethod.EnterValue2013 ' used during input
            Case FmtStr("LBL_EnterValue2016")
                StringToEnumFanEffMethod = FanEffMethod.EnterValue2016 ' used during input
            Case FmtStr("LBL_EnterValue2019")
                StringToEnumFanEffMethod = FanEffMethod.EnterValue2019 ' used during input
            Case FmtStr("LBL_EnterValue2022")
                StringToEnumFanEffMethod = FanEffMethod.EnterValue2022 ' used during input
            Case Else
                UnexpectedError("0021")
                StringToEnumFanEffMethod = Nothing
        End Select
    End Function
#End Region


#Region "Enums for Exchanger Treatment - used to override defaults"
    ''' <summary>
    ''' Values are implicit in declaration order: NoneSelected 0, OverrideOff 1, CheckRegs 2,
    ''' OverrideOn 3.
    ''' </summary>
    Public Enum ExchangerMethod
        NoneSelected
        OverrideOff
        CheckRegs
        OverrideOn
    End Enum


    ''' <summary>
    ''' The cases are listed in a different order from the enum, which does not matter here because
    ''' each value matches exactly one case. The keys differ from the member names: CheckRegs uses
    ''' LBL_CheckAgainstRegulations, OverrideOff uses LBL_DisableExchanger and OverrideOn uses
    ''' LBL_EnableExchanger.
    ''' </summary>
    Public Function EnumToStringExchangerMethod(method As ExchangerMethod)
        ' used when:
        ' displaying "pick lists" in dropdown controls on the UI
        ' to keep consistent with selection pattern, enums returned avoid the word "enum"
        Select Case method
            Case ExchangerMethod.CheckRegs
                EnumToStringExchangerMethod = FmtStr("LBL_CheckAgainstRegulations")
            Case ExchangerMethod.NoneSelected
                EnumToStringExchangerMethod = FmtStr("LBL_NoneSelected")
            Case ExchangerMethod.OverrideOff
                EnumToStringExchangerMethod = FmtStr("LBL_DisableExchanger")
            Case ExchangerMethod.OverrideOn
                EnumToStringExchangerMethod = FmtStr("LBL_EnableExchanger")
            Case Else
                UnexpectedError("0035")
                EnumToStringExchangerMethod = Nothing
        End Select

    End Function

    ''' <summary>
    ''' Tests the same three non-default keys plus LBL_NoneSelected. An unrecognized text is
    ''' reported with its code and then comes back as NoneSelected, never as one of the override
    ''' members.
    ''' </summary>
    Public Function StringToEnumExchangerMethod(method As String) As ExchangerMethod
        ' the inverse of EnumToStringExchangerMethod
        ' used when drawing dropdown controls on ui
        Select Case method
            Case FmtStr("LBL_CheckAgainstRegulations")
                StringToEnumExchangerMethod = ExchangerMethod.CheckRegs
            Case FmtStr("LBL_NoneSelected")
                StringToEnumExchangerMethod = ExchangerMethod.NoneSelected
            Case FmtStr("LBL_DisableExchanger")
                StringToEnumExchangerMethod = ExchangerMethod.OverrideOff
            Case FmtStr("LBL_EnableExchanger")
                StringToEnumExchangerMethod = ExchangerMethod.OverrideOn
            Case Else
                UnexpectedError("0036")
                StringToEnumExchangerMethod = ExchangerMethod.NoneSelected
        End Select

    End Function

    ''' <summary>
    ''' Each non-zero member is a distinct power of two, so conditions combine bitwise. For example,
    ''' a lab with toxic exhaust is eToxicExhaust Or eIsLab = 2 + 8 = 10, and (value And eIsLab)
    ''' &lt;&gt; 0 tests one condition; all ten flags together give 1023. Because of the Flags
    ''' attribute, ToString on 10 gives "eToxicExhaust, eIsLab". eNone cannot be detected with And
    ''' or HasFlag, since HasFlag(eNone) is true for any value, so compare the whole value to eNone
    ''' instead.
    ''' </summary>
    <Flags>
    Public Enum NPOExchFlags
        eNone = 0
        eHRInProposed = 1
        eToxicExhaust = 2
        eGreasyKitchen = 4
        eIsLab = 8
        eHasCooling = 16
        eHeatingTo60F = 32
        ePC60HtngFromSite = 64
        eWeeklyHrsLess20 = 128
        eYrly8000Hrs = 256
        eDehumInSeries = 512
    End Enum

#End Region


#Region "Regs Version"
    ''' <summary>
    ''' Each version's value equals its year, so CInt(v2016) is 2016, and versions compare in year
    ''' order: version &gt;= v2016 holds for v2016, v2019 and v2022. NoneSelected is 1, not 0, so a
    ''' variable that was never assigned holds 0, matches no member and reaches Case Else in
    ''' EnumToStringNPORegsVersion.
    ''' </summary>
    Public Enum NPORegsVersion
        NoneSelected = 1
        v2007 = 2007
        v2010 = 2010
        v2013 = 2013
        v2016 = 2016
        v2019 = 2019
        v2022 = 2022
    End Enum

    Public Function EnumToStringNPORegsVersion(version As NPORegsVersion) As String
        ' used when displaying "pick lists" in dropdown controls on the UI
        ' used when saving data to output xml file
        ' to keep consistent with selection pattern, returned strings do not have word "enum" in them
        Select Case version
            Case NPORegsVersion.NoneSelected
                EnumToStringNPORegsVersion = FmtStr("LBL_NoneSelected") ' used during input
            Case NPORegsVersion.v2007
                EnumToStringNPORegsVersion = "90.1:2007"
            Case NPORegsVersion.v2010
                EnumToStringNPORegsVersion = "90.1:2010"
            Case NPORegsVersion.v2013
                EnumToStringNPORegsVersion = "90.1:2013"
            Case NPORegsVersion.v2016
                EnumToStringNPORegsVersion = "90.1:2016"
            Case NPORegsVersion.v2019
                EnumToStringNPORegsVersion = "90.1:2019"
            Case NPORegsVersion.v2022
                EnumToStringNPORegsVersion = "90.1:2022"
            Case Else
                UnexpectedError("0037")
                EnumToStringNPORegsVersion = vbNullString
        End Select
    End Function

    Public Function StringToEnumNPORegsVersion(version As String) As NPORegsVersion
        ' inverse of above function, but used when drawing dropdown controls on the UI
        Select Case version
            Case FmtStr("LBL_NoneSelected")
                StringToEnumNPORegsVersion = NPORegsVersion.NoneSelected
            Case "90.1:2007"
                StringToEnumNPORegsVersion = NPORegsVersion.v2007
            Case "90.1:2010"
                StringToEnumNPORegsVersion = NPORegsVersion.v2010
            Case "90.1:2013"
                StringToEnumNPORegsVersion = NPORegsVersion.v2013
            Case "90.1:2016"
                StringToEnumNPORegsVersion = NPORegsVersion.v2016
            Case "90.1:2019"
                StringToEnumNPORegsVersion = NPORegsVersion.v2019
            Case "90.1:2022"
                StringToEnumNPORegsVersion = NPORegsVersion.v2022
            Case Else
                UnexpectedError("0038")
                StringToEnumNPORegsVersion = 0
        End Select
    End Function
#End Region


#Region "Climate Zone"

    ''' <summary>
    ''' Apart from NoneSelected, each value is the zone number times ten plus 1, 2 or 3 for the
    ''' letters A, B and C, for example 4C = 43 and 6B = 62. Zones without a letter use the number
    ''' times ten (7 = 70, 8 = 80), and zone 0 uses 5. The values rise in zone order, so sorting by
    ''' value sorts the zones.
    ''' </summary>
    Public Enum NPOClimateZone
        ' ASHRAE Climate Zones
        ' http://ashrae-meteo.info/help/
        NoneSelected = 0 ' set to equal zero to distinguish "none selected" from "climate zone 1" which is the first alphabetically
        z0 = 5
        z1A = 11
        z1B = 12
        z2A = 21
        z2B = 22
        z3A = 31
        z3B = 32
        z3C = 33
        z4A = 41
        z4B = 42
        z4C = 43
        z5A = 51
        z5B = 52
        z5C = 53
        z6A = 61
        z6B = 62
        z7 = 70
        z8 = 80
    End Enum

    ''' <summary>
    ''' Every zone maps to its literal label, for example z3C gives "3C" and z0 gives "0", without
    ''' going through FmtStr. Only NoneSelected uses a label key.
    ''' </summary>
    Public Function EnumToStringClimateZone(zone As NPOClimateZone) As String
        ' used when
        ' displaying "pick lists" in dropdown controls on the UI
        ' saving data to output xml file
        ' to keep consistent with selection pattern, names given here don't have word "enum" in them
        ' the NoneSelected option is intended for input
        Select Case zone
            Case NPOClimateZone.NoneSelected
                EnumToStringClimateZone = FmtStr("LBL_NoneSelected")
            Case NPOClimateZone.z0
                EnumToStringClimateZone = "0"
            Case NPOClimateZone.z1A
                EnumToStringClimateZone = "1A"
            Case NPOClimateZone.z1B
                EnumToStringClimateZone = "1B"
            Case NPOClimateZone.z2A
                EnumToStringClimateZone = "2A"
            Case NPOClimateZone.z2B
                EnumToStringClimateZone = "2B"
            Case NPOClimateZone.z3A
                EnumToStringClimateZone = "3A"
            Case NPOClimateZone.z3B
                EnumToStringClimateZone = "3B"
            Case NPOClimateZone.z3C
                EnumToStringClimateZone = "3C"
            Case NPOClimateZone.z4A
                EnumToStringClimateZone = "4A"
            Case NPOClimateZone.z4B
                EnumToStringClimateZone = "4B"
            Case NPOClimateZone.z4C
                EnumToStringClimateZone = "4C"
            Case NPOClimateZone.z5A
                EnumToStringClimateZone = "5A"
            Case NPOClimateZone.z5B
                EnumToStringClimateZone = "5B"
            Case NPOClimateZone.z5C
                EnumToStringClimateZone = "5C"
            Case NPOClimateZone.z6A
                EnumToStringClimateZone = "6A"
            Case NPOClimateZone.z6B
                EnumToStringClimateZone = "6B"
            Case NPOClimateZone.z7
                EnumToStringClimateZone = "7"
            Case NPOClimateZone.z8
                EnumToStringClimateZone = "8"
            Case Else
                UnexpectedError("0039")
                EnumToStringClimateZone = vbNullString
        End Select

    End Function

    ''' <summary>
    ''' The zone texts are the same literals written by EnumToStringClimateZone. Only the
    ''' NoneSelected text depends on what FmtStr returns for LBL_NoneSelected.
    ''' </summary>
    Public Function StringToEnumClimateZone(zone As String) As NPOClimateZone
        ' used when
        ' displaying entries in input comboboxes
        ' converting selections to enums
        Select Case zone
            Case FmtStr("LBL_NoneSelected")
                StringToEnumClimateZone = NPOClimateZone.NoneSelected
            Case "0"
                StringToEnumClimateZone = NPOClimateZone.z0
            Case "1A"
                StringToEnumClimateZone = NPOClimateZone.z1A
            Case "1B"
                StringToEnumClimateZone = NPOClimateZone.z1B
            Case "2A"
                StringToEnumClimateZone = NPOClimateZone.z2A
            Case "2B"
                StringToEnumClimateZone = NPOClimateZone.z2B
            Case "3A"
                StringToEnumClimateZone = NPOClimateZone.z3A
            Case "3B"
                StringToEnumClimateZone = NPOClimateZone.z3B
            Case "3C"
                StringToEnumClimateZone = NPOClimateZone.z3C
            Case "4A"
                StringToEnumClimateZone = NPOClimateZone.z4A
            Case "4B"
                StringToEnumClimateZone = NPOClimateZone.z4B
            Case "4C"
                StringToEnumClimateZone = NPOClimateZone.z4C
            Case "5A"
                StringToEnumClimateZone = NPOClimateZone.z5A
            Case "5B"
                StringToEnumClimateZone = NPOClimateZone.z5B
            Case "5C"
                StringToEnumClimateZone = NPOClimateZone.z5C
            Case "6A"
                StringToEnumClimateZone = NPOClimateZone.z6A
            Case "6B"
                StringToEnumClimateZone = NPOClimateZone.z6B
            Case "7"
                StringToEnumClimateZone = NPOClimateZone.z7
            Case "8"
                StringToEnumClimateZone = NPOClimateZone.z8
            ' Assigning Nothing to an enum result gives 0, so an unknown text such as "9" comes
            ' back as NoneSelected after UnexpectedError runs with its code.
            Case Else
                UnexpectedError("0040")
                StringToEnumClimateZone = Nothing
        End Select
    End Function

#End Region


#Region "Enums for Plant Equipment and Fuel Types"
    ''' <summary>
    ''' Values are implicit: None 0, Boiler 1, WaterSourceChiller 2, ASHP 3. This enum uses None
    ''' where the others use NoneSelected.
    ''' </summary>
    Public Enum PlantEquip
        None
        Boiler
        WaterSourceChiller
        ASHP
    End Enum

    ''' <summary>
    ''' Returns through Return rather than by assigning to the function name. WaterSourceChiller is
    ''' shown with the key LBL_WaterCooledChiller, and Boiler and ASHP use LBL_ plus their names.
    ''' </summary>
    Public Function EnumToStringPlantEquip(pe As PlantEquip) As String
        ' used to draw dropdown picklist or save to xml
        Select Case pe
            Case PlantEquip.Boiler
                Return FmtStr("LBL_Boiler")
            Case PlantEquip.WaterSourceChiller
                Return FmtStr("LBL_WaterCooledChiller")
            Case PlantEquip.ASHP
                Return FmtStr("LBL_ASHP")
            Case Else
                UnexpectedError("0047")
        End Select
    End Function


    ''' <summary>
    ''' Values are implicit from NoneSelected 0 to AllOther 4. The converters for this enum are
    ''' named BoilerFuel, not after the enum.
    ''' </summary>
    Public Enum PlantHeatingType
        NoneSelected
        Gas
        Oil
        ElectricOrNone
        AllOther
    End Enum

    ''' <summary>
    ''' Each member maps to LBL_ plus its name, for example ElectricOrNone gives
    ''' FmtStr("LBL_ElectricOrNone"). StringToEnumBoilerFuel tests the same five keys.
    ''' </summary>
    Public Function EnumToStringBoilerFuel(bf As PlantHeatingType) As String
        ' used when
        ' displaying "pick lists" in dropdown controls on the UI
        ' saving data to output xml file
        ' to keep consistent with selection pattern, returned strings do not have word "enum" in them
        Select Case bf
            Case PlantHeatingType.NoneSelected
                EnumToStringBoilerFuel = FmtStr("LBL_NoneSelected")
            Case PlantHeatingType.Gas
                EnumToStringBoilerFuel = FmtStr("LBL_Gas")
            Case PlantHeatingType.Oil
                EnumToStringBoilerFuel = FmtStr("LBL_Oil")
            Case PlantHeatingType.ElectricOrNone
                EnumToStringBoilerFuel = FmtStr("LBL_ElectricOrNone")
            Case PlantHeatingType.AllOther
                EnumToStringBoilerFuel = FmtStr("LBL_AllOther")
            Case Else
                UnexpectedError("0049")
                EnumToStringBoilerFuel = vbNullString
        End Select
    End Function

    ''' <summary>
    ''' The Case expressions run in order, with one FmtStr call each, until one equals bf. On no
    ''' match the code is reported and NoneSelected returned, so the result is always a declared
    ''' member.
    ''' </summary>
    Public Function StringToEnumBoilerFuel(bf As String) As PlantHeatingType
        ' inverse of above function
        ' used when drawing dropdown controls on the ui
        Select Case bf
            Case FmtStr("LBL_NoneSelected")
                StringToEnumBoilerFuel = PlantHeatingType.NoneSelected
            Case FmtStr("LBL_Gas")
                StringToEnumBoilerFuel = PlantHeatingType.Gas
            Case FmtStr("LBL_Oil")
                StringToEnumBoilerFuel = PlantHeatingType.Oil
            Case FmtStr("LBL_ElectricOrNone")
                StringToEnumBoilerFuel = PlantHeatingType.ElectricOrNone
            Case FmtStr("LBL_AllOther")
                StringToEnumBoilerFuel = PlantHeatingType.AllOther
            Case Else
                UnexpectedError("0050")
                StringToEnumBoilerFuel = PlantHeatingType.NoneSelected
        End Select
    End Function
#End Region


#Region "Enums for ASHP Type"

    ''' <summary>
    ''' Values are implicit: NoneSelected 0, PTAC 1, PTHP 2, RooftopAC 3, RooftopHP 4.
    ''' </summary>
    Public Enum PlantASHPType
        NoneSelected
        PTAC
        PTHP
        RooftopAC
        RooftopHP
    End Enum

    ''' <summary>
    ''' Each member maps to LBL_ plus its name, for example RooftopHP gives FmtStr("LBL_RooftopHP").
    ''' StringToEnumASHPType must keep the same keys for saved text to read back.
    ''' </summary>
    Public Function EnumToStringASHPType(at As PlantASHPType) As String
        ' used when
        ' displaying "pick lists" in dropdown controls on the UI
        ' saving data to output xml file
        ' to keep consistent with selection pattern, returned strings do not have word "enum" in them
        Select Case at
            Case PlantASHPType.NoneSelected
                EnumToStringASHPType = FmtStr("LBL_NoneSelected")
            Case PlantASHPType.PTAC
                EnumToStringASHPType = FmtStr("LBL_PTAC")
            Case PlantASHPType.PTHP
                EnumToStringASHPType = FmtStr("LBL_PTHP")
            Case PlantASHPType.RooftopAC
                EnumToStringASHPType = FmtStr("LBL_RooftopAC")
            Case PlantASHPType.RooftopHP
                EnumToStringASHPType = FmtStr("LBL_RooftopHP")
            Case Else
                UnexpectedError("0065")
                EnumToStringASHPType = vbNullString
        End Select
    End Function

    ''' <summary>
    ''' Tests the five keys in declaration order. An unmatched text is reported with its own code
    ''' and then falls back to NoneSelected instead of any equipment type.
    ''' </summary>
    Public Function StringToEnumASHPType(at As String) As PlantASHPType
        ' inverse of above function
        ' used when drawing dropdown controls on the ui
        Select Case at
            Case FmtStr("LBL_NoneSelected")
                StringToEnumASHPType = PlantASHPType.NoneSelected
            Case FmtStr("LBL_PTAC")
                StringToEnumASHPType = PlantASHPType.PTAC
            Case FmtStr("LBL_PTHP")
                StringToEnumASHPType = PlantASHPType.PTHP
            Case FmtStr("LBL_RooftopAC")
                StringToEnumASHPType = PlantASHPType.RooftopAC
            Case FmtStr("LBL_RooftopHP")
                StringToEnumASHPType = PlantASHPType.RooftopHP
            Case Else
                UnexpectedError("0066")
                StringToEnumASHPType = PlantASHPType.NoneSelected
        End Select
    End Function

#End Region

End Module
