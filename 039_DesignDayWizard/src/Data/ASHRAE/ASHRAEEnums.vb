' Defines the set of design conditions as an enumeration and two lookups over it: one gives the
' calendar month a condition belongs to, the other builds its display text. The enumeration holds
' annual heating and cooling percentiles, monthly cooling percentiles for dry-bulb and wet-bulb at
' four levels, and two custom design-day entries. GetMonthIntFromEnum maps each monthly member to
' 1 through 12 and all others to 0, so a nonzero result marks a monthly member. ToFullString
' fetches a format template and, for monthly members, a month name through RM.GetString, then
' fills them with the percentile number. Both methods list members explicitly, so a new member
' must be added to both Select Case blocks or it lands in their Case Else branches.
Namespace Data.ASHRAE
''' <summary>
''' Members of a VB Module are implicitly Shared and visible without qualification wherever the
''' namespace is in scope, and a Module is the only place VB allows an extension method such as
''' ToFullString.
''' </summary>
Public Module ASHRAEEnums

    ''' <summary>
    ''' No member has an explicit value, so the compiler numbers them as Integer from 0 in
    ''' declaration order: AnnualHeatingDB99p6 is 0, MonthlyCoolingDB0p4Jan is 5 and
    ''' CustomCoolingDesignDay is 105. Inserting or moving a member shifts the number of every
    ''' member after it. The 106 members are 8 annual percentiles, 96 monthly percentiles and 2
    ''' custom entries.
    ''' </summary>
    Public Enum DesignConditionType
        ''' <summary>
        ''' The p in a member name stands for a decimal point, as ToFullString shows by rendering
        ''' this member with 99.6 and the 0p4 members with 0.4.
        ''' </summary>
        AnnualHeatingDB99p6
        ''' <summary>
        ''' ToFullString renders this with the same heating template as the 99.6 member, only the
        ''' number differs (99, formatted as an Integer).
        ''' </summary>
        AnnualHeatingDB99
        ''' <summary>
        ''' The three annual dry-bulb cooling members carry the levels 0.4, 1 and 2;
        ''' GetMonthIntFromEnum returns 0 for all of them.
        ''' </summary>
        AnnualCoolingDB0p4
        AnnualCoolingDB1
        AnnualCoolingDB2
        ''' <summary>
        ''' The monthly dry-bulb block runs from value 5 to 52, in groups of twelve per percentile
        ''' (0.4, 2, 5, 10), each group in calendar order January to December. Neither method
        ''' derives the month or percentile arithmetically from these numbers; each member is listed
        ''' by name.
        ''' </summary>
        MonthlyCoolingDB0p4Jan
        MonthlyCoolingDB0p4Feb
        MonthlyCoolingDB0p4Mar
        MonthlyCoolingDB0p4Apr
        MonthlyCoolingDB0p4May
        MonthlyCoolingDB0p4Jun
        MonthlyCoolingDB0p4Jul
        MonthlyCoolingDB0p4Aug
        MonthlyCoolingDB0p4Sep
        MonthlyCoolingDB0p4Oct
        MonthlyCoolingDB0p4Nov
        MonthlyCoolingDB0p4Dec
        ''' <summary>
        ''' Second dry-bulb group, values 17 to 28, rendered with the percentile 2.
        ''' </summary>
        MonthlyCoolingDB2Jan
        MonthlyCoolingDB2Feb
        MonthlyCoolingDB2Mar
        MonthlyCoolingDB2Apr
        MonthlyCoolingDB2May
        MonthlyCoolingDB2Jun
        MonthlyCoolingDB2Jul
        MonthlyCoolingDB2Aug
        MonthlyCoolingDB2Sep
        MonthlyCoolingDB2Oct
        MonthlyCoolingDB2Nov
        MonthlyCoolingDB2Dec
        ''' <summary>
        ''' Third dry-bulb group, values 29 to 40, rendered with the percentile 5.
        ''' </summary>
        MonthlyCoolingDB5Jan
        MonthlyCoolingDB5Feb
        MonthlyCoolingDB5Mar
        MonthlyCoolingDB5Apr
        MonthlyCoolingDB5May
        MonthlyCoolingDB5Jun
        MonthlyCoolingDB5Jul
        MonthlyCoolingDB5Aug
        MonthlyCoolingDB5Sep
        MonthlyCoolingDB5Oct
        MonthlyCoolingDB5Nov
        MonthlyCoolingDB5Dec
        ''' <summary>
        ''' Fourth dry-bulb group, values 41 to 52, rendered with the percentile 10.
        ''' </summary>
        MonthlyCoolingDB10Jan
        MonthlyCoolingDB10Feb
        MonthlyCoolingDB10Mar
        MonthlyCoolingDB10Apr
        MonthlyCoolingDB10May
        MonthlyCoolingDB10Jun
        MonthlyCoolingDB10Jul
        MonthlyCoolingDB10Aug
        MonthlyCoolingDB10Sep
        MonthlyCoolingDB10Oct
        MonthlyCoolingDB10Nov
        MonthlyCoolingDB10Dec
        ''' <summary>
        ''' The annual wet-bulb members (values 53 to 55) sit between the monthly dry-bulb and
        ''' monthly wet-bulb blocks, so the 96 monthly members do not form one contiguous value
        ''' range; a numeric range test on the enum would catch these three annual members too.
        ''' </summary>
        AnnualCoolingWB0p4
        AnnualCoolingWB1
        AnnualCoolingWB2
        ''' <summary>
        ''' The monthly wet-bulb block mirrors the dry-bulb one: values 56 to 103, twelve per
        ''' percentile in the order 0.4, 2, 5, 10, each group January to December.
        ''' </summary>
        MonthlyCoolingWB0p4Jan
        MonthlyCoolingWB0p4Feb
        MonthlyCoolingWB0p4Mar
        MonthlyCoolingWB0p4Apr
        MonthlyCoolingWB0p4May
        MonthlyCoolingWB0p4Jun
        MonthlyCoolingWB0p4Jul
        MonthlyCoolingWB0p4Aug
        MonthlyCoolingWB0p4Sep
        MonthlyCoolingWB0p4Oct
        MonthlyCoolingWB0p4Nov
        MonthlyCoolingWB0p4Dec
        ''' <summary>
        ''' Wet-bulb 2 percent group, values 68 to 79.
        ''' </summary>
        MonthlyCoolingWB2Jan
        MonthlyCoolingWB2Feb
        MonthlyCoolingWB2Mar
        MonthlyCoolingWB2Apr
        MonthlyCoolingWB2May
        MonthlyCoolingWB2Jun
        MonthlyCoolingWB2Jul
        MonthlyCoolingWB2Aug
        MonthlyCoolingWB2Sep
        MonthlyCoolingWB2Oct
        MonthlyCoolingWB2Nov
        MonthlyCoolingWB2Dec
        ''' <summary>
        ''' Wet-bulb 5 percent group, values 80 to 91.
        ''' </summary>
        MonthlyCoolingWB5Jan
        MonthlyCoolingWB5Feb
        MonthlyCoolingWB5Mar
        MonthlyCoolingWB5Apr
        MonthlyCoolingWB5May
        MonthlyCoolingWB5Jun
        MonthlyCoolingWB5Jul
        MonthlyCoolingWB5Aug
        MonthlyCoolingWB5Sep
        MonthlyCoolingWB5Oct
        MonthlyCoolingWB5Nov
        MonthlyCoolingWB5Dec
        ''' <summary>
        ''' Wet-bulb 10 percent group, values 92 to 103.
        ''' </summary>
        MonthlyCoolingWB10Jan
        MonthlyCoolingWB10Feb
        MonthlyCoolingWB10Mar
        MonthlyCoolingWB10Apr
        MonthlyCoolingWB10May
        MonthlyCoolingWB10Jun
        MonthlyCoolingWB10Jul
        MonthlyCoolingWB10Aug
        MonthlyCoolingWB10Sep
        MonthlyCoolingWB10Oct
        MonthlyCoolingWB10Nov
        MonthlyCoolingWB10Dec
        ''' <summary>
        ''' The two custom entries carry no percentile or month: GetMonthIntFromEnum returns 0 for
        ''' them and ToFullString returns their resource text as is, without String.Format.
        ''' </summary>
        CustomHeatingDesignDay
        CustomCoolingDesignDay
    End Enum

    ''' <summary>
    ''' Returns the month number of a monthly member, 1 for January through 12 for December, and 0
    ''' for every annual or custom member. The result comes only from which Case list holds the
    ''' member, not from its numeric value, so reordering the enumeration does not change it. Each
    ''' month's Case gathers all eight members for that month: four dry-bulb and four wet-bulb
    ''' percentiles.
    ''' </summary>
    Public Function GetMonthIntFromEnum(designCondition As DesignConditionType) As Integer
        ' The twelve month cases plus the zero case name all 106 declared members, each exactly
        ' once, so every defined value returns without reaching Case Else.
        Select Case designCondition
            ' For example MonthlyCoolingWB5Jan (value 80) appears in this list next to the other
            ' seven January members and yields 1.
            Case DesignConditionType.MonthlyCoolingDB0p4Jan, DesignConditionType.MonthlyCoolingDB2Jan, DesignConditionType.MonthlyCoolingDB5Jan, DesignConditionType.MonthlyCoolingDB10Jan, DesignConditionType.MonthlyCoolingWB0p4Jan, DesignConditionType.MonthlyCoolingWB2Jan, DesignConditionType.MonthlyCoolingWB5Jan, DesignConditionType.MonthlyCoolingWB10Jan
                Return 1
            Case DesignConditionType.MonthlyCoolingDB0p4Feb, DesignConditionType.MonthlyCoolingDB2Feb, DesignConditionType.MonthlyCoolingDB5Feb, DesignConditionType.MonthlyCoolingDB10Feb, DesignConditionType.MonthlyCoolingWB0p4Feb, DesignConditionType.MonthlyCoolingWB2Feb, DesignConditionType.MonthlyCoolingWB5Feb, DesignConditionType.MonthlyCoolingWB10Feb
                Return 2
            Case DesignConditionType.MonthlyCoolingDB0p4Mar, DesignConditionType.MonthlyCoolingDB2Mar, DesignConditionType.MonthlyCoolingDB5Mar, DesignConditionType.MonthlyCoolingDB10Mar, DesignConditionType.MonthlyCoolingWB0p4Mar, DesignConditionType.MonthlyCoolingWB2Mar, DesignConditionType.MonthlyCoolingWB5Mar, DesignConditionType.MonthlyCoolingWB10Mar
                Return 3
            Case DesignConditionType.MonthlyCoolingDB0p4Apr, DesignConditionType.MonthlyCoolingDB2Apr, DesignConditionType.MonthlyCoolingDB5Apr, DesignConditionType.MonthlyCoolingDB10Apr, DesignConditionType.MonthlyCoolingWB0p4Apr, DesignConditionType.MonthlyCoolingWB2Apr, DesignConditionType.MonthlyCoolingWB5Apr, DesignConditionType.MonthlyCoolingWB10Apr
                Return 4
            Case DesignConditionType.MonthlyCoolingDB0p4May, DesignConditionType.MonthlyCoolingDB2May, DesignConditionType.MonthlyCoolingDB5May, DesignConditionType.MonthlyCoolingDB10May, DesignConditionType.MonthlyCoolingWB0p4May, DesignConditionType.MonthlyCoolingWB2May, DesignConditionType.MonthlyCoolingWB5May, DesignConditionType.MonthlyCoolingWB10May
                Return 5
            Case DesignConditionType.MonthlyCoolingDB0p4Jun, DesignConditionType.MonthlyCoolingDB2Jun, DesignConditionType.MonthlyCoolingDB5Jun, DesignConditionType.MonthlyCoolingDB10Jun, DesignConditionType.MonthlyCoolingWB0p4Jun, DesignConditionType.MonthlyCoolingWB2Jun, DesignConditionType.MonthlyCoolingWB5Jun, DesignConditionType.MonthlyCoolingWB10Jun
                Return 6
            Case DesignConditionType.MonthlyCoolingDB0p4Jul, DesignConditionType.MonthlyCoolingDB2Jul, DesignConditionType.MonthlyCoolingDB5Jul, DesignConditionType.MonthlyCoolingDB10Jul, DesignConditionType.MonthlyCoolingWB0p4Jul, DesignConditionType.MonthlyCoolingWB2Jul, DesignConditionType.MonthlyCoolingWB5Jul, DesignConditionType.MonthlyCoolingWB10Jul
                Return 7
            Case DesignConditionType.MonthlyCoolingDB0p4Aug, DesignConditionType.MonthlyCoolingDB2Aug, DesignConditionType.MonthlyCoolingDB5Aug, DesignConditionType.MonthlyCoolingDB10Aug, DesignConditionType.MonthlyCoolingWB0p4Aug, DesignConditionType.MonthlyCoolingWB2Aug, DesignConditionType.MonthlyCoolingWB5Aug, DesignConditionType.MonthlyCoolingWB10Aug
                Return 8
            Case DesignConditionType.MonthlyCoolingDB0p4Sep, DesignConditionType.MonthlyCoolingDB2Sep, DesignConditionType.MonthlyCoolingDB5Sep, DesignConditionType.MonthlyCoolingDB10Sep, DesignConditionType.MonthlyCoolingWB0p4Sep, DesignConditionType.MonthlyCoolingWB2Sep, DesignConditionType.MonthlyCoolingWB5Sep, DesignConditionType.MonthlyCoolingWB10Sep
                Return 9
            Case DesignConditionType.MonthlyCoolingDB0p4Oct, DesignConditionType.MonthlyCoolingDB2Oct, DesignConditionType.MonthlyCoolingDB5Oct, DesignConditionType.MonthlyCoolingDB10Oct, DesignConditionType.MonthlyCoolingWB0p4Oct, DesignConditionType.MonthlyCoolingWB2Oct, DesignConditionType.MonthlyCoolingWB5Oct, DesignConditionType.MonthlyCoolingWB10Oct
                Return 10
            Case DesignConditionType.MonthlyCoolingDB0p4Nov, DesignConditionType.MonthlyCoolingDB2Nov, DesignConditionType.MonthlyCoolingDB5Nov, DesignConditionType.MonthlyCoolingDB10Nov, DesignConditionType.MonthlyCoolingWB0p4Nov, DesignConditionType.MonthlyCoolingWB2Nov, DesignConditionType.MonthlyCoolingWB5Nov, DesignConditionType.MonthlyCoolingWB10Nov
                Return 11
            Case DesignConditionType.MonthlyCoolingDB0p4Dec, DesignConditionType.MonthlyCoolingDB2Dec, DesignConditionType.MonthlyCoolingDB5Dec, DesignConditionType.MonthlyCoolingDB10Dec, DesignConditionType.MonthlyCoolingWB0p4Dec, DesignConditionType.MonthlyCoolingWB2Dec, DesignConditionType.MonthlyCoolingWB5Dec, DesignConditionType.MonthlyCoolingWB10Dec
                Return 12
            ' The ten members here, the eight annual percentiles and both custom entries, share 0
            ' as a month, so callers cannot tell annual from custom by this result alone.
            Case DesignConditionType.AnnualHeatingDB99p6, DesignConditionType.AnnualHeatingDB99, DesignConditionType.AnnualCoolingDB0p4, DesignConditionType.AnnualCoolingDB1, DesignConditionType.AnnualCoolingDB2, DesignConditionType.AnnualCoolingWB0p4, DesignConditionType.AnnualCoolingWB1, DesignConditionType.AnnualCoolingWB2, DesignConditionType.CustomHeatingDesignDay, DesignConditionType.CustomCoolingDesignDay
                Return 0
            ' Reached only by a value outside the declared members, such as CType(200,
            ' DesignConditionType), or by a member added to the enumeration but not to a list
            ' above. For an undeclared value Enum.ToString yields the number itself, so the
            ' message would read "... the enum 200.".
            Case Else
                Throw New NotImplementedException($"GetMonthIntFromEnum method does not account for the enum {designCondition.ToString()}.")
        End Select
    End Function

    ''' <summary>
    ''' The Extension attribute lets callers write condition.ToFullString() on any
    ''' DesignConditionType value; the first parameter receives that value.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function ToFullString(theEnum As DesignConditionType) As String
        ' The cases are grouped differently from the declaration order (dry-bulb and wet-bulb
        ' alternate per percentile), which is harmless because each Case names a single distinct
        ' member and only one can match.
        Select Case theEnum
            ' Annual heating members fill the {0} slot of the heating template with the percentile
            ' text; only one argument is passed, so a template that referred to {1} would make
            ' String.Format throw FormatException.
            Case DesignConditionType.AnnualHeatingDB99p6
                ' 99.6 is a Double, and Double.ToString() uses the current culture, so this text
                ' is "99.6" under an English culture but "99,6" under one that uses a comma as
                ' decimal separator.
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualHeatingDrybulb"), 99.6.ToString())
            Case DesignConditionType.AnnualHeatingDB99
                ' 99 is an Integer literal, so its text is "99" in every culture, with no decimal
                ' part.
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualHeatingDrybulb"), 99.ToString())
            Case DesignConditionType.AnnualCoolingDB0p4
                ' The 0.4 levels are Doubles and follow the current culture just like 99.6: "0.4"
                ' or "0,4".
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualCoolingDrybulb"), 0.4.ToString())
            Case DesignConditionType.AnnualCoolingDB1
                ' 1 and 2 here are Integers, so they render as plain digits with no separator or
                ' decimals.
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualCoolingDrybulb"), 1.ToString())
            Case DesignConditionType.AnnualCoolingDB2
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualCoolingDrybulb"), 2.ToString())
            Case DesignConditionType.AnnualCoolingWB0p4
                ' Wet-bulb annual members use their own template key but the same 0.4, 1 and 2
                ' numbers as the dry-bulb annual members.
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualCoolingWetbulb"), 0.4.ToString())
            Case DesignConditionType.AnnualCoolingWB1
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualCoolingWetbulb"), 1.ToString())
            Case DesignConditionType.AnnualCoolingWB2
                Return String.Format(RM.GetString("ASHRAEDesignCondition_AnnualCoolingWetbulb"), 2.ToString())
            ' Every monthly member passes two arguments: {0} gets the percentile text and {1} gets
            ' the month name from a separate per-month key, so the month wording is fetched
            ' independently of the template. For MonthlyCoolingDB0p4Jan the call becomes
            ' String.Format(drybulb template, "0.4", January text).
            Case DesignConditionType.MonthlyCoolingDB0p4Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingDB0p4Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingDB0p4Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingDB0p4Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingDB0p4May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingDB0p4Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingDB0p4Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingDB0p4Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingDB0p4Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingDB0p4Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingDB0p4Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingDB0p4Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' Wet-bulb 0.4 percent months: same pattern as the dry-bulb ones, only the template
            ' key changes to the wet-bulb one.
            Case DesignConditionType.MonthlyCoolingWB0p4Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingWB0p4Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingWB0p4Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingWB0p4Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingWB0p4May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingWB0p4Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingWB0p4Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingWB0p4Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingWB0p4Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingWB0p4Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingWB0p4Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingWB0p4Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 0.4.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' The 2 percent monthly members pass the Integer 2, so their {0} text is "2"
            ' regardless of culture.
            Case DesignConditionType.MonthlyCoolingDB2Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingDB2Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingDB2Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingDB2Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingDB2May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingDB2Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingDB2Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingDB2Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingDB2Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingDB2Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingDB2Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingDB2Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' Wet-bulb 2 percent months pair the wet-bulb template with the same twelve month keys
            ' as above.
            Case DesignConditionType.MonthlyCoolingWB2Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingWB2Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingWB2Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingWB2Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingWB2May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingWB2Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingWB2Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingWB2Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingWB2Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingWB2Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingWB2Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingWB2Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 2.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' The 5 percent monthly members pass the Integer 5; only the percentile argument
            ' differs from the blocks before it.
            Case DesignConditionType.MonthlyCoolingDB5Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingDB5Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingDB5Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingDB5Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingDB5May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingDB5Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingDB5Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingDB5Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingDB5Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingDB5Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingDB5Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingDB5Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' Wet-bulb 5 percent months, same two-argument pattern with the wet-bulb template.
            Case DesignConditionType.MonthlyCoolingWB5Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingWB5Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingWB5Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingWB5Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingWB5May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingWB5Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingWB5Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingWB5Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingWB5Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingWB5Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingWB5Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingWB5Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 5.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' The 10 percent monthly members pass the Integer 10; Integer.ToString() adds no group
            ' separator, so the text is always "10".
            Case DesignConditionType.MonthlyCoolingDB10Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingDB10Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingDB10Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingDB10Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingDB10May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingDB10Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingDB10Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingDB10Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingDB10Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingDB10Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingDB10Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingDB10Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingDrybulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' Wet-bulb 10 percent months, the last of the eight monthly groups; together the
            ' groups cover all 96 monthly members.
            Case DesignConditionType.MonthlyCoolingWB10Jan
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Jan"))
            Case DesignConditionType.MonthlyCoolingWB10Feb
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Feb"))
            Case DesignConditionType.MonthlyCoolingWB10Mar
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Mar"))
            Case DesignConditionType.MonthlyCoolingWB10Apr
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Apr"))
            Case DesignConditionType.MonthlyCoolingWB10May
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_May"))
            Case DesignConditionType.MonthlyCoolingWB10Jun
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Jun"))
            Case DesignConditionType.MonthlyCoolingWB10Jul
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Jul"))
            Case DesignConditionType.MonthlyCoolingWB10Aug
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Aug"))
            Case DesignConditionType.MonthlyCoolingWB10Sep
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Sep"))
            Case DesignConditionType.MonthlyCoolingWB10Oct
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Oct"))
            Case DesignConditionType.MonthlyCoolingWB10Nov
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Nov"))
            Case DesignConditionType.MonthlyCoolingWB10Dec
                Return String.Format(RM.GetString("ASHRAEDesignCondition_MonthlyCoolingWetbulb"), 10.ToString(), RM.GetString("ASHRAEDesignCondition_Dec"))
            ' The custom entries return the RM.GetString text directly rather than through
            ' String.Format, so any braces in that text appear literally instead of being read as
            ' placeholders.
            Case DesignConditionType.CustomHeatingDesignDay
                Return RM.GetString("ASHRAEDesignCondition_CustomHeatingDesignDay")
            Case DesignConditionType.CustomCoolingDesignDay
                Return RM.GetString("ASHRAEDesignCondition_CustomCoolingDesignDay")
            ' Every declared member has its own Case, so "-" appears only for a value outside the
            ' declared members. Unlike GetMonthIntFromEnum, which throws for such a value, this
            ' method returns a placeholder string.
            Case Else
                Return "-"
        End Select
    End Function

End Module
End Namespace
