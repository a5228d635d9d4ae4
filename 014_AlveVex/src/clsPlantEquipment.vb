' Holds one plant equipment entry (a boiler, a water-source chiller or an air-source heat pump
' subtype) with its capacities, fuel, regulation version and the minimum efficiencies computed for
' it, and formats each value as text for a grid. Integer-typed properties wrap enum fields, and
' the Display properties turn stored numbers into strings, using a label fetched through FmtStr
' wherever a value is -1 or a selection is missing. CalcPlantEff dispatches on plant type, and for
' heat pumps on the ASHP subtype, to one private routine. That routine converts capacity to
' Btu/hr, picks a tier by capacity, regulation version and fuel, and writes the efficiencies and
' identical-unit count back into the object. Changing the regulation, fuel or ASHP type through
' the display setters reruns CalcPlantEff once the plant form is loaded, then refreshes that
' form's grid.
Option Strict On
Option Explicit On


''' <summary>
''' One row of plant data: the stored inputs are capacities, fuel, type and regulation version, and
''' the derived outputs are the efficiencies and the identical-unit count that the Calc routines
''' overwrite.
''' </summary>
Public Class clsPlantEquipment


    Private myName As String
    Private myPlantType As PlantEquip
    ''' <summary>
    ''' The TPD objects are only stored and returned through their properties; nothing in this class
    ''' reads them during the efficiency calculations.
    ''' </summary>
    Private myTPDBoiler As TPD.MultiBoiler
    Private myTPDWSChiller As TPD.WaterSourceChiller
    Private myTPDASHP As TPD.AirSourceHeatPump


    ''' <summary>
    ''' Its integer value is compared directly against year numbers such as 2007 or 2013 in the Calc
    ''' routines, so the enum members must carry those numeric values for any tier to be chosen.
    ''' </summary>
    Private myRegsVersion As NPORegsVersion
    ''' <summary>
    ''' Capacities and efficiencies use -1 as a not-applicable marker; the Display properties test
    ''' for exactly -1, so a Calc routine that cannot determine a value leaves or writes -1 rather
    ''' than zero.
    ''' </summary>
    Private myHeatingCapacity As Double
    Private myCoolingCapacity As Double
    Private myHeatingEfficiency As Double
    Private myCoolingEfficiency As Double
    Private myArea As Double
    Private myBoilerFuel As PlantHeatingType
    Private myASHPType As PlantASHPType


    ''' <summary>
    ''' When set, a boiler is treated as two equal units: CalcBoilerEff halves the capacity before
    ''' choosing an efficiency tier and reports two identical units.
    ''' </summary>
    Private myLargeArea As Boolean
    ''' <summary>
    ''' Number of identical units assumed for boilers and chillers, or -1 when not computed;
    ''' CalcPlantEff resets it to -1 at the start of every run so a count from an earlier plant type
    ''' or regulation version does not survive.
    ''' </summary>
    Private myIdenticalUnits As Integer


    Public Property Name() As String
        Get
            Name = myName
        End Get
        Set(value As String)
            myName = value
        End Set
    End Property
    Public Property Area() As Double
        Get
            Area = myArea
        End Get
        Set(value As Double)
            myArea = value
        End Set
    End Property
    Public Property CoolingCapacity() As Double
        Get
            CoolingCapacity = myCoolingCapacity
        End Get
        Set(value As Double)
            myCoolingCapacity = value
        End Set
    End Property
    Public Property CoolingEfficiency() As Double
        Get
            CoolingEfficiency = myCoolingEfficiency
        End Get
        Set(value As Double)
            myCoolingEfficiency = value
        End Set
    End Property
    Public Property HeatingCapacity() As Double
        Get
            HeatingCapacity = myHeatingCapacity
        End Get
        Set(value As Double)
            myHeatingCapacity = value
        End Set
    End Property
    Public Property HeatingEfficiency() As Double
        Get
            HeatingEfficiency = myHeatingEfficiency
        End Get
        Set(value As Double)
            myHeatingEfficiency = value
        End Set
    End Property
    ''' <summary>
    ''' Exposed as Integer for binding; CType from Integer to an enum does not check the range, so
    ''' any integer is stored as given and only the Calc routines' Case Else branches react to
    ''' unknown values.
    ''' </summary>
    Public Property RegsVersion() As Integer
        Get
            RegsVersion = CInt(myRegsVersion)
        End Get
        Set(value As Integer)
            myRegsVersion = CType(value, NPORegsVersion)
        End Set
    End Property
    Public Property TPDASHP() As TPD.AirSourceHeatPump
        Get
            TPDASHP = myTPDASHP
        End Get
        Set(value As TPD.AirSourceHeatPump)
            myTPDASHP = value
        End Set
    End Property
    Public Property TPDBoiler() As TPD.MultiBoiler
        Get
            TPDBoiler = myTPDBoiler
        End Get
        Set(value As TPD.MultiBoiler)
            myTPDBoiler = value
        End Set
    End Property
    Public Property TPDWSChiller() As TPD.WaterSourceChiller
        Get
            TPDWSChiller = myTPDWSChiller
        End Get
        Set(value As TPD.WaterSourceChiller)
            myTPDWSChiller = value
        End Set
    End Property
    ''' <summary>
    ''' Same Integer-to-enum wrapping as RegsVersion; an out-of-range value reaches CalcPlantEff and
    ''' falls into its Case Else, which raises UnexpectedError("0055").
    ''' </summary>
    Public Property PlantType() As Integer
        Get
            PlantType = CInt(myPlantType)
        End Get
        Set(value As Integer)
            myPlantType = CType(value, PlantEquip)
        End Set
    End Property
    ''' <summary>
    ''' Stores a PlantHeatingType even for chillers and heat pumps, where it selects between the
    ''' ElectricOrNone and other-fuel tiers instead of a boiler fuel.
    ''' </summary>
    Public Property Fuel() As Integer
        Get
            Fuel = CInt(myBoilerFuel)
        End Get
        Set(value As Integer)
            myBoilerFuel = CType(value, PlantHeatingType)
        End Set
    End Property
    Public Property ASHPType() As Integer
        Get
            ASHPType = CInt(myASHPType)
        End Get
        Set(value As Integer)
            myASHPType = CType(value, PlantASHPType)
        End Set
    End Property
    Public Property LargeArea() As Boolean
        Get
            LargeArea = myLargeArea
        End Get
        Set(value As Boolean)
            myLargeArea = value
        End Set
    End Property
    ''' <summary>
    ''' Zero area, not -1, is the not-applicable case here, unlike the capacity displays.
    ''' </summary>
    Public ReadOnly Property AreaDisplay() As String
        Get
            If Area = 0 Then
                AreaDisplay = FmtStr("LBL_NA")
            Else
                ' When myUnitsSystem is 1, the stored area is multiplied by a fixed factor before
                ' display; otherwise it is shown as stored. Both branches round to two decimals by
                ' scaling by 100, rounding and dividing back, so 12.3456 becomes 1234.56, then
                ' 1235, then 12.35. Math.Round's default midpoint mode rounds halves to even.
                If myUnitsSystem = 1 Then
                    AreaDisplay = CStr(Math.Round(10.7639104167097 * myArea * 100) / 100)
                Else
                    AreaDisplay = CStr(Math.Round(myArea * 100) / 100)
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property CoolingCapacityDisplay() As String
        Get
            ' -1 is the not-applicable value; any other value, including zero, is formatted.
            If myCoolingCapacity = -1 Then
                CoolingCapacityDisplay = FmtStr("LBL_NA")
            Else
                ' For unit system 1, the stored capacity is multiplied by 3.41214115648838, the
                ' same factor the Calc routines use to get Btu/hr, so 100000 displays as
                ' 341214.12.
                If myUnitsSystem = 1 Then
                    CoolingCapacityDisplay = CStr(Math.Round(myCoolingCapacity * 3.41214115648838 * 100) / 100)
                Else
                    CoolingCapacityDisplay = CStr(Math.Round(myCoolingCapacity * 100) / 100)
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property CoolingEfficiencyDisplay() As String
        Get
            ' The checks run in order: with no regulation version selected, nothing is computed,
            ' so the stored value is hidden even if it is not -1.
            If myRegsVersion = NPORegsVersion.NoneSelected Then
                CoolingEfficiencyDisplay = FmtStr("LBL_NA")
            ElseIf myCoolingEfficiency = -1 Then
                CoolingEfficiencyDisplay = FmtStr("LBL_NA")
            ElseIf myPlantType = PlantEquip.ASHP _
                AndAlso (myASHPType = PlantASHPType.NoneSelected _
                OrElse ((myASHPType = PlantASHPType.RooftopAC OrElse myASHPType = PlantASHPType.RooftopHP) _
                AndAlso myBoilerFuel = PlantHeatingType.NoneSelected)) Then
                CoolingEfficiencyDisplay = FmtStr("LBL_NA")
            Else
                ' Shown unconverted and rounded to two decimals; the Calc routines already store
                ' it scaled by 100, so a computed 3.1 appears as 310.
                CoolingEfficiencyDisplay = CStr(Math.Round(myCoolingEfficiency * 100) / 100)
            End If
        End Get
    End Property
    Public ReadOnly Property HeatingCapacityDisplay() As String
        Get
            If myHeatingCapacity = -1 Then
                HeatingCapacityDisplay = FmtStr("LBL_NA")
            Else
                ' Uses the same conversion and two-decimal rounding as CoolingCapacityDisplay.
                If myUnitsSystem = 1 Then
                    HeatingCapacityDisplay = CStr(Math.Round(myHeatingCapacity * 3.41214115648838 * 100) / 100)
                Else
                    HeatingCapacityDisplay = CStr(Math.Round(myHeatingCapacity * 100) / 100)
                End If
            End If
        End Get
    End Property
    Public ReadOnly Property HeatingEfficiencyDisplay() As String
        Get
            ' As with cooling, a missing regulation version or the -1 marker wins before any
            ' plant-type rule is checked.
            If myRegsVersion = NPORegsVersion.NoneSelected Then
                HeatingEfficiencyDisplay = FmtStr("LBL_NA")
            ElseIf myHeatingEfficiency = -1 Then
                HeatingEfficiencyDisplay = FmtStr("LBL_NA")
            Else
                ' Each plant type either exits early with a label or falls out of the Select to
                ' the shared formatting line below; only the Case Else exits for every value.
                Select Case myPlantType
                    Case PlantEquip.WaterSourceChiller
                        'No heating on water source chillers
                        If myBoilerFuel = PlantHeatingType.NoneSelected Then
                            HeatingEfficiencyDisplay = FmtStr("LBL_NA")
                            Exit Property
                        End If
                    Case PlantEquip.ASHP
                        ' Mirrors the heat pump condition in CoolingEfficiencyDisplay, so both
                        ' columns switch to the label together.
                        If myASHPType = PlantASHPType.NoneSelected _
                                OrElse ((myASHPType = PlantASHPType.RooftopAC OrElse myASHPType = PlantASHPType.RooftopHP) _
                                AndAlso myBoilerFuel = PlantHeatingType.NoneSelected) Then
                            HeatingEfficiencyDisplay = FmtStr("LBL_NA")
                            Exit Property
                        End If
                    Case PlantEquip.Boiler
                        ' Electric or other heating is reported as an invalid boiler heating type
                        ' rather than not applicable. CalcBoilerEff exits for these fuels without
                        ' computing anything.
                        If myBoilerFuel = PlantHeatingType.ElectricOrNone OrElse myBoilerFuel = PlantHeatingType.AllOther Then
                            HeatingEfficiencyDisplay = FmtStr("LBL_InvalidHeatingType")
                            Exit Property
                        End If
                    Case Else
                        HeatingEfficiencyDisplay = FmtStr("LBL_NA")
                        Exit Property
                End Select
                ' Reached only by the Select cases that did not exit: a chiller with a fuel, a
                ' fully specified heat pump, or a boiler with a fuel other than the two rejected
                ' ones.
                HeatingEfficiencyDisplay = CStr(Math.Round(myHeatingEfficiency * 100) / 100)

            End If
        End Get
    End Property
    Public ReadOnly Property TypeDisplay() As String
        Get
            ' Converts the plant type enum to text through EnumToStringPlantEquip; there is no
            ' setter, so the type is changed only through PlantType.
            TypeDisplay = EnumToStringPlantEquip(myPlantType)
        End Get
    End Property
    Public Property RegsDisplay() As String
        Get
            RegsDisplay = EnumToStringNPORegsVersion(myRegsVersion)
        End Get
        Set(value As String)
            ' The text is mapped back to the enum first, so the recalculation below sees the new
            ' version. CalcPlantEff runs only after the form reports it is loaded, which keeps
            ' recalculation from running while the grid is still being filled.
            myRegsVersion = StringToEnumNPORegsVersion(value)
            If thePlantForm.FormLoaded Then CalcPlantEff()
            ' The refresh runs even when the form is not yet loaded, so thePlantForm must already
            ' exist whenever this setter is used.
            thePlantForm.dataGridPlant.Refresh()
        End Set
    End Property
    Public Property FuelDisplay() As String
        Get
            ' Chillers always display the NoneSelected label here, whatever fuel is stored,
            ' although the stored fuel still affects HeatingEfficiencyDisplay.
            If myPlantType = PlantEquip.WaterSourceChiller Then
                FuelDisplay = FmtStr("LBL_NoneSelected")
            Else
                FuelDisplay = EnumToStringBoilerFuel(myBoilerFuel)
            End If
        End Get
        Set(value As String)
            ' Same store, recalculate and refresh sequence as RegsDisplay; a new fuel can move a
            ' heat pump or boiler between tiers or out of calculation altogether.
            myBoilerFuel = StringToEnumBoilerFuel(value)
            If thePlantForm.FormLoaded Then CalcPlantEff()
            thePlantForm.dataGridPlant.Refresh()
        End Set
    End Property

    Public Property ASHPTypeDisplay() As String
        Get
            ' Non-heat-pump plants show the NoneSelected label regardless of the stored subtype,
            ' which CalcPlantEff ignores for them.
            If myPlantType <> PlantEquip.ASHP Then
                ASHPTypeDisplay = FmtStr("LBL_NoneSelected")
            Else
                ASHPTypeDisplay = EnumToStringASHPType(myASHPType)
            End If
        End Get
        Set(value As String)
            ' A new subtype changes which Calc routine CalcPlantEff chooses, so the old
            ' efficiencies are replaced only if the new subtype is one of the four handled cases.
            myASHPType = StringToEnumASHPType(value)
            If thePlantForm.FormLoaded Then CalcPlantEff()
            thePlantForm.dataGridPlant.Refresh()
        End Set
    End Property

    Public ReadOnly Property IdenticalUnitsDisplay() As String
        Get
            ' Only boilers and water-source chillers set a unit count; heat pumps always show the
            ' not-applicable label.
            Select Case myPlantType
                Case PlantEquip.Boiler, PlantEquip.WaterSourceChiller
                    If myIdenticalUnits = -1 Then
                        IdenticalUnitsDisplay = FmtStr("LBL_NA")
                    Else
                        IdenticalUnitsDisplay = CStr(myIdenticalUnits)
                    End If
                Case Else
                    IdenticalUnitsDisplay = FmtStr("LBL_NA")
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Entry point for recomputing required efficiencies from the current type, subtype, fuel,
    ''' capacity and regulation version. Efficiencies are not reset here: when a branch exits early,
    ''' earlier values remain and the Display properties decide whether to mask them.
    ''' </summary>
    Public Sub CalcPlantEff()

        ' Cleared before the regulation check so that even an early exit leaves no stale count.
        myIdenticalUnits = -1

        ' RegsVersion returns the Integer form of the enum, compared here with the NoneSelected
        ' member.
        If RegsVersion = NPORegsVersion.NoneSelected Then Exit Sub

        Select Case PlantType
            Case PlantEquip.ASHP
                ' Only the four listed subtypes are calculated; any other subtype exits, leaving
                ' the efficiencies untouched.
                Select Case myASHPType
                    Case PlantASHPType.PTAC
                        CalcPTACEff()
                    Case PlantASHPType.PTHP
                        CalcPTHPEff()
                    Case PlantASHPType.RooftopAC
                        CalcRooftopACEff()
                    Case PlantASHPType.RooftopHP
                        CalcRooftopHPEff()
                    Case Else
                        Exit Sub
                End Select
            Case PlantEquip.Boiler
                CalcBoilerEff()
            Case PlantEquip.WaterSourceChiller
                CalcChillerEff()
            Case Else
                ' A plant type outside the three handled ones is reported through UnexpectedError
                ' with its own code, distinct from the "0063" used for an unknown regulation
                ' version.
                UnexpectedError("0055")
        End Select
    End Sub

    ''' <summary>
    ''' Computes the minimum boiler efficiency from heating capacity, fuel and regulation version,
    ''' and sets the identical-unit count. Example: HeatingCapacity 1000000 gives 3412141 Btu/hr;
    ''' with LargeArea that becomes two units of 1706071, which falls in the 300000 to 2500000 tier,
    ''' so version 2016 gives 75.
    ''' </summary>
    Private Sub CalcBoilerEff()
        Dim tempEff As Double
        Dim tempBlrCapacity_Btuhr As Double
        tempEff = -1
        ' Converts the stored capacity to Btu/hr, the unit used by the tier thresholds.
        tempBlrCapacity_Btuhr = HeatingCapacity * 3.41214115648838

        Select Case Fuel
            ' Without a combustion fuel nothing is computed; HeatingEfficiency keeps its earlier
            ' value and the unit count stays at the -1 set by CalcPlantEff.
            Case PlantHeatingType.NoneSelected, PlantHeatingType.ElectricOrNone, PlantHeatingType.AllOther
                Exit Sub
            Case Else
                Select Case RegsVersion
                    Case 2007, 2010
                        myIdenticalUnits = 1
                        'PNNL does not actually state a specfic area cut off for >2 boilers. 
                        'Need a boiler at least 75% of total heating capacity in ResStd 2010, assume 150,000sqft as needed size
                        If LargeArea Then
                            myIdenticalUnits = 2
                            ' The tier is chosen from the per-unit capacity, so a large-area plant
                            ' can drop into a lower tier than its total capacity would give.
                            tempBlrCapacity_Btuhr /= 2
                        End If

                        ' Gas and other fuels have separate tier values in this version; the first
                        ' two gas tiers share the value 80.
                        If Fuel = PlantHeatingType.Gas Then
                            If tempBlrCapacity_Btuhr < 300000 Then
                                tempEff = 80
                            ElseIf tempBlrCapacity_Btuhr <= 2500000 Then
                                tempEff = 80
                            Else
                                tempEff = 82
                            End If
                        Else
                            If tempBlrCapacity_Btuhr < 300000 Then
                                tempEff = 80
                            ElseIf tempBlrCapacity_Btuhr <= 2500000 Then
                                tempEff = 82
                            Else
                                tempEff = 84
                            End If
                        End If
                    ' Same structure as the 2007 and 2010 case, with different values in each
                    ' tier.
                    Case 2013
                        myIdenticalUnits = 1
                        'PNNL does not actually state a specfic area cut off for >2 boilers. 
                        'Need a boiler at least 75% of total heating capacity in ResStd 2013, assume 150,000sqft as needed size
                        If LargeArea Then
                            myIdenticalUnits = 2
                            tempBlrCapacity_Btuhr /= 2
                        End If

                        If Fuel = PlantHeatingType.Gas Then
                            If tempBlrCapacity_Btuhr < 300000 Then
                                tempEff = 82
                            ElseIf tempBlrCapacity_Btuhr <= 2500000 Then
                                tempEff = 80
                            Else
                                tempEff = 82
                            End If
                        Else
                            If tempBlrCapacity_Btuhr < 300000 Then
                                tempEff = 84
                            ElseIf tempBlrCapacity_Btuhr <= 2500000 Then
                                tempEff = 82
                            Else
                                tempEff = 84
                            End If
                        End If
                    ' These versions do not distinguish by fuel; only the per-unit capacity picks
                    ' the value.
                    Case 2016, 2019, 2022
                        myIdenticalUnits = 1

                        'PNNL does not actually state a specfic area cut off for >2 boilers. 
                        'Need a boiler at least 75% of total heating capacity in ResStd 2013, assume 150,000sqft as needed size
                        If LargeArea Then
                            myIdenticalUnits = 2
                            tempBlrCapacity_Btuhr /= 2
                        End If

                        If tempBlrCapacity_Btuhr < 300000 Then
                            tempEff = 80
                        ElseIf tempBlrCapacity_Btuhr <= 2500000 Then
                            tempEff = 75
                        Else
                            tempEff = 80
                        End If
                    Case Else
                        ' An unrecognized version leaves tempEff at -1, so if UnexpectedError
                        ' returns, the -1 written below displays as not applicable.
                        UnexpectedError("0063")
                End Select
                ' Written only for combustion fuels; the early exit above skips this line.
                HeatingEfficiency = tempEff
        End Select
    End Sub

    ''' <summary>
    ''' Computes the required chiller cooling efficiency and unit count from cooling capacity in
    ''' tons and the regulation version. HeatingEfficiency and Fuel are not consulted. Example:
    ''' CoolingCapacity 1000000 gives 3412141 Btu/hr and 284.3 tons, which for version 2007 is one
    ''' unit requiring 490.
    ''' </summary>
    Private Sub CalcChillerEff()
        Dim tempTons As Double
        Dim tempRequired As Double

        ' Converts to Btu/hr with the shared factor, then divides by 12000 Btu/hr per ton.
        tempTons = CoolingCapacity * 3.41214115648838 / 12000
        tempRequired = -1

        Dim tempIdentical As Double
        Select Case RegsVersion
            Case 2007
                'for ResStd 2007, specfic identical unit values given per cooling capacity
                If tempTons < 150 Then
                    myIdenticalUnits = 1
                    tempRequired = 445
                ElseIf tempTons <= 300 Then
                    myIdenticalUnits = 1
                    tempRequired = 490
                ElseIf tempTons < 600 Then
                    myIdenticalUnits = 2
                    tempRequired = 490
                Else
                    ' At 600 tons or more, the count starts at two and increases until the
                    ' per-unit size is no more than 800 tons. Example: 2000 tons gives 1000 per
                    ' unit at two units, then 666.7 at three, so the count is 3.
                    tempIdentical = tempTons / 2
                    myIdenticalUnits = 2
                    Do While tempIdentical > 800
                        myIdenticalUnits += 1
                        tempIdentical = tempTons / myIdenticalUnits
                    Loop
                    tempRequired = 610
                End If

            Case 2010
                If tempTons < 75 Then
                    tempRequired = 450.8786324358974
                    myIdenticalUnits = 1
                ElseIf tempTons < 150 Then
                    tempRequired = 453.7875268387096
                    myIdenticalUnits = 1
                ElseIf tempTons <= 300 Then
                    tempRequired = 517.1843136764705
                    myIdenticalUnits = 1
                ElseIf tempTons < 600 Then
                    tempRequired = 517.1843136764705
                    myIdenticalUnits = 2
                Else
                    tempIdentical = tempTons / 2
                    myIdenticalUnits = 2
                    Do While tempIdentical > 800
                        myIdenticalUnits += 1
                        tempIdentical = tempTons / myIdenticalUnits
                    Loop
                    ' In 2010, the per-unit size left by the loop, rather than the total tonnage,
                    ' chooses between the two large-plant values.
                    If tempIdentical < 600 Then
                        tempRequired = 610.5648147569444
                    Else
                        tempRequired = 616.9918128070176
                    End If
                End If

            ' For 2013 and 2016, the 300-ton boundary is strict (< 300), unlike the <= 300 used in
            ' 2007 and 2010.
            Case 2013, 2016
                If tempTons < 75 Then
                    tempRequired = 468.9137777333333
                    myIdenticalUnits = 1
                ElseIf tempTons < 150 Then
                    tempRequired = 488.4518518055555
                    myIdenticalUnits = 1
                ElseIf tempTons < 300 Then
                    tempRequired = 532.8565656060605
                    myIdenticalUnits = 1
                ElseIf tempTons < 600 Then
                    tempRequired = 532.8565656060605
                    myIdenticalUnits = 2
                Else
                    tempIdentical = tempTons / 2
                    myIdenticalUnits = 2
                    Do While tempIdentical > 800
                        myIdenticalUnits += 1
                        tempIdentical = tempTons / myIdenticalUnits
                    Loop
                    ' Both branches assign the same value, so the per-unit size does not change
                    ' the result for these versions.
                    If tempIdentical < 600 Then
                        tempRequired = 628.0095237499999
                    Else
                        tempRequired = 628.0095237499999
                    End If
                End If

            Case 2019
                If tempTons < 150 Then
                    tempRequired = 445.1713079746835
                    myIdenticalUnits = 1
                ElseIf tempTons < 300 Then
                    tempRequired = 489.8124419220055
                    myIdenticalUnits = 1
                ElseIf tempTons < 600 Then
                    tempRequired = 489.8124419220055
                    myIdenticalUnits = 2
                Else
                    tempIdentical = tempTons / 2
                    myIdenticalUnits = 2
                    Do While tempIdentical > 800
                        myIdenticalUnits += 1
                        tempIdentical = tempTons / myIdenticalUnits
                    Loop
                    ' Inside this branch tempTons is already at least 600, so the two lower
                    ' tonnage tests cannot be met and the final value is the one assigned.
                    If tempTons < 150 Then
                        tempRequired = 500.2636320056899
                    ElseIf tempTons < 300 Then
                        tempRequired = 554.7087276025236
                    Else
                        tempRequired = 610.5648147569444
                    End If
                End If

            Case 2022
                If tempTons < 150 Then
                    tempRequired = 445.0023197519929
                    myIdenticalUnits = 1
                ElseIf tempTons < 300 Then
                    tempRequired = 489.9489179437169
                    myIdenticalUnits = 1
                ElseIf tempTons < 600 Then
                    tempRequired = 489.9489179437169
                    myIdenticalUnits = 2
                Else
                    tempIdentical = tempTons / 2
                    myIdenticalUnits = 2
                    Do While tempIdentical > 800
                        myIdenticalUnits += 1
                        tempIdentical = tempTons / myIdenticalUnits
                    Loop
                    ' The same tonnage tests as 2019: with at least 600 tons here, the final Else
                    ' value is the one used.
                    If tempTons < 150 Then
                        tempRequired = 499.97914884845034
                    ElseIf tempTons < 300 Then
                        tempRequired = 554.9713323339118
                    Else
                        tempRequired = 609.9294715574055
                    End If
                End If
            Case Else
                UnexpectedError("0063")
        End Select

        ' Stored as computed; an unknown version leaves -1 if UnexpectedError returns.
        CoolingEfficiency = tempRequired
    End Sub

    ''' <summary>
    ''' Computes both the cooling and heating requirements for a rooftop heat pump from cooling
    ''' capacity in Btu/hr, fuel and regulation version. The fuel check comes first, so with no fuel
    ''' both efficiencies keep their earlier values, which the Display properties then mask.
    ''' </summary>
    Private Sub CalcRooftopHPEff()
        If Fuel = PlantHeatingType.NoneSelected Then Exit Sub

        'ASHRAE uses 94.0 deg F and PNNL uses 95.0 deg F but these DX curves do not change with outdoor
        '   temp therefore they can be used
        Dim tempCoolBtuhr As Double
        Dim tempReqHeatEff As Double
        Dim tempReqCoolEff As Double

        tempCoolBtuhr = CoolingCapacity * 3.41214115648838
        tempReqHeatEff = -1
        tempReqCoolEff = -1

        Select Case RegsVersion
            Case 2007
                'For ResStd 2007 DX Cooling is a curve w/ 4 data points
                If tempCoolBtuhr < 65000 Then
                    ' The smallest tier stores 11.18 scaled by 100 and divided by the Btu/hr
                    ' factor: 1118 / 3.41214 is about 327.65.
                    tempReqCoolEff = 11.180000000000003
                    tempReqCoolEff *= 100
                    tempReqCoolEff /= 3.41214115648838
                    tempReqHeatEff = 225.66475555555527
                ElseIf tempCoolBtuhr < 135000 Then
                    ' Above 65000 Btu/hr, ElectricOrNone units get a slightly higher cooling
                    ' requirement than units with any other fuel, in every tier for this version.
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 322.37822222222184
                    Else
                        tempReqCoolEff = 316.5167999999996
                    End If
                    tempReqHeatEff = 330
                ElseIf tempCoolBtuhr < 240000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 310.6553777777774
                    Else
                        tempReqCoolEff = 304.79395555555516
                    End If
                    tempReqHeatEff = 320
                Else
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 278.4175555555552
                    Else
                        tempReqCoolEff = 272.556133333333
                    End If
                    tempReqHeatEff = 320
                End If

            ' This case repeats the 2007 values exactly.
            Case 2010
                If tempCoolBtuhr < 65000 Then
                    tempReqCoolEff = 11.180000000000003
                    tempReqCoolEff *= 100
                    tempReqCoolEff /= 3.41214115648838
                    tempReqHeatEff = 225.66475555555527
                ElseIf tempCoolBtuhr < 135000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 322.37822222222184
                    Else
                        tempReqCoolEff = 316.5167999999996
                    End If
                    tempReqHeatEff = 330
                ElseIf tempCoolBtuhr < 240000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 310.6553777777774
                    Else
                        tempReqCoolEff = 304.79395555555516
                    End If
                    tempReqHeatEff = 320
                Else
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 278.4175555555552
                    Else
                        tempReqCoolEff = 272.556133333333
                    End If
                    tempReqHeatEff = 320
                End If

            Case 2013, 2016
                If tempCoolBtuhr < 65000 Then
                    tempReqCoolEff = 382.48
                    tempReqHeatEff = 385.9576
                ElseIf tempCoolBtuhr < 135000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        ' From 2013 on, the middle tiers are straight lines in Btu/hr, scaled by
                        ' 100. Example: 100000 Btu/hr with ElectricOrNone gives 0.08624 + 3.718 =
                        ' 3.80424, stored as about 380.42.
                        tempReqCoolEff = 100 * (0.0000008624 * tempCoolBtuhr + 3.7180000000000004)
                    Else
                        tempReqCoolEff = 100 * (0.00000084672000000000009 * tempCoolBtuhr + 3.6504000000000003)
                    End If
                    tempReqHeatEff = 100 * (0.0000004884 * tempCoolBtuhr + 3.5046)
                ElseIf tempCoolBtuhr < 240000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 100 * (0.00000083104 * tempCoolBtuhr + 3.5828)
                    Else
                        tempReqCoolEff = 100 * (0.00000081536 * tempCoolBtuhr + 3.5152000000000005)
                    End If
                    tempReqHeatEff = 100 * (0.0000004736 * tempCoolBtuhr + 3.3984000000000005)
                Else
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 100 * (0.0000007448 * tempCoolBtuhr + 3.2110000000000003)
                    Else
                        tempReqCoolEff = 100 * (0.00000072912000000000009 * tempCoolBtuhr + 3.1434000000000006)
                    End If
                    ' The largest tier reuses the heating line of the 135000 to 240000 tier.
                    tempReqHeatEff = 100 * (0.0000004736 * tempCoolBtuhr + 3.3984000000000005)
                End If

            Case 2019, 2022
                'only constant values used at 20c (68F) temperate for the following ranges.
                If tempCoolBtuhr < 65000 Then
                    ' These versions use fixed values per tier, already scaled by 100; heating is
                    ' 340 in every tier.
                    tempReqCoolEff = 300
                    tempReqHeatEff = 340
                ElseIf tempCoolBtuhr < 135000 Then
                    tempReqCoolEff = 340
                    tempReqHeatEff = 340
                ElseIf tempCoolBtuhr < 240000 Then
                    tempReqCoolEff = 320
                    tempReqHeatEff = 340
                Else
                    tempReqCoolEff = 310
                    tempReqHeatEff = 340
                End If

            Case Else
                UnexpectedError("0063")
        End Select

        ' Both efficiencies are written together; an unknown version leaves -1 in both if
        ' UnexpectedError returns.
        HeatingEfficiency = tempReqHeatEff
        CoolingEfficiency = tempReqCoolEff
    End Sub

    ''' <summary>
    ''' Computes the cooling requirement for a rooftop air conditioner, which has no heating
    ''' requirement. Its tiers run up to 760000 Btu/hr, one more than the heat pump table.
    ''' </summary>
    Private Sub CalcRooftopACEff()
        ' Set before the fuel check, so heating shows as not applicable even when cooling is not
        ' computed.
        HeatingEfficiency = -1

        ' With no fuel selected, CoolingEfficiency keeps its earlier value;
        ' CoolingEfficiencyDisplay masks it for rooftop units without a fuel.
        If Fuel = PlantHeatingType.NoneSelected Then Exit Sub

        Dim tempCoolBtuhr As Double
        Dim tempReqCoolEff As Double
        tempCoolBtuhr = CoolingCapacity * 3.41214115648838
        tempReqCoolEff = -1

        Select Case RegsVersion
            Case 2007, 2010
                If tempCoolBtuhr < 65000 Then
                    ' Same smallest-tier conversion as the heat pump: about 327.65 after scaling.
                    tempReqCoolEff = 11.180000000000003
                    tempReqCoolEff *= 100
                    tempReqCoolEff /= 3.41214115648838
                ElseIf tempCoolBtuhr < 135000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 328.239644444444
                    Else
                        tempReqCoolEff = 322.37822222222184
                    End If
                ElseIf tempCoolBtuhr < 240000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 322.37822222222184
                    Else
                        tempReqCoolEff = 316.5167999999996
                    End If
                ElseIf tempCoolBtuhr < 760000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 293.0711111111108
                    Else
                        tempReqCoolEff = 287.20968888888854
                    End If
                Else
                    'greater than 760000
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 284.2789777777774
                    Else
                        tempReqCoolEff = 278.4175555555552
                    End If
                End If

            Case 2013, 2016
                If tempCoolBtuhr < 65000 Then
                    tempReqCoolEff = 365.04
                ElseIf tempCoolBtuhr < 135000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        ' Linear in Btu/hr, as in the heat pump routine. Several coefficient pairs
                        ' here equal the heat pump's pairs for neighbouring tiers and fuels.
                        tempReqCoolEff = 100 * (0.00000087808 * tempCoolBtuhr + 3.7856)
                    Else
                        tempReqCoolEff = 100 * (0.0000008624 * tempCoolBtuhr + 3.7180000000000004)
                    End If
                ElseIf tempCoolBtuhr < 240000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 100 * (0.0000008624 * tempCoolBtuhr + 3.7180000000000004)
                    Else
                        tempReqCoolEff = 100 * (0.00000084672000000000009 * tempCoolBtuhr + 3.6504000000000003)
                    End If
                ElseIf tempCoolBtuhr < 760000 Then
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 100 * (0.000000784 * tempCoolBtuhr + 3.3800000000000003)
                    Else
                        tempReqCoolEff = 100 * (0.00000076832 * tempCoolBtuhr + 3.3124000000000007)
                    End If
                Else
                    'greater than 760000
                    If Fuel = PlantHeatingType.ElectricOrNone Then
                        tempReqCoolEff = 100 * (0.00000076047999999999991 * tempCoolBtuhr + 3.2786)
                    Else
                        tempReqCoolEff = 100 * (0.0000007448 * tempCoolBtuhr + 3.2110000000000003)
                    End If
                End If

            Case 2019, 2022
                'only constant values used at 20c (68F) temperate for the following ranges.
                If tempCoolBtuhr < 65000 Then
                    ' Written as the per-unit value times 100 to match the stored scale; for
                    ' example, 3.5 becomes 350.
                    tempReqCoolEff = 3 * 100
                ElseIf tempCoolBtuhr < 135000 Then
                    tempReqCoolEff = 3.5 * 100
                ElseIf tempCoolBtuhr < 240000 Then
                    tempReqCoolEff = 3.4 * 100
                ElseIf tempCoolBtuhr < 760000 Then
                    tempReqCoolEff = 3.5 * 100
                Else
                    tempReqCoolEff = 3.6 * 100
                End If

            Case Else
                UnexpectedError("0063")
        End Select

        ' Only cooling is written here; heating was already set to -1 above.
        CoolingEfficiency = tempReqCoolEff
    End Sub

    ''' <summary>
    ''' Computes heating and cooling requirements for a packaged terminal heat pump from cooling
    ''' capacity, and stores both scaled by 100. Example for 2007 at 10000 Btu/hr: cooling is 12.3 -
    ''' 2.13 = 10.17, divided by the factor gives 2.9806, stored as 298.06; heating is 3.2 - 0.26 =
    ''' 2.94, stored as 294.
    ''' </summary>
    Private Sub CalcPTHPEff()
        Dim tempCoolBtuhr As Double
        Dim tempReqCoolEff As Double
        Dim tempReqHeatEff As Double
        Dim tempReqCoolEff_EER As Double

        tempCoolBtuhr = CoolingCapacity * 3.41214115648838
        tempReqCoolEff = -1
        tempReqHeatEff = -1
        tempReqCoolEff_EER = -1

        'All numbers copied from cPTHPData from cTPD

        Select Case RegsVersion
            Case 2007
                ' Capacity is clamped to 7000 to 15000 Btu/hr before the linear formulas, so units
                ' outside that range get the end-point values.
                If tempCoolBtuhr < 7000 Then tempCoolBtuhr = 7000
                If tempCoolBtuhr > 15000 Then tempCoolBtuhr = 15000
                tempReqCoolEff = 12.3 - 0.213 * tempCoolBtuhr * 0.001
                tempReqCoolEff_EER = tempReqCoolEff / 3.41214115648838
                tempReqHeatEff = 3.2 - 0.026 * tempCoolBtuhr * 0.001

            Case 2010
                If tempCoolBtuhr < 7000 Then tempCoolBtuhr = 7000
                If tempCoolBtuhr > 15000 Then tempCoolBtuhr = 15000
                tempReqCoolEff = 14 - 0.3 * tempCoolBtuhr * 0.001
                tempReqCoolEff_EER = tempReqCoolEff / 3.41214115648838
                tempReqHeatEff = 3.7 - 0.052 * tempCoolBtuhr * 0.001

            Case 2013, 2016
                If tempCoolBtuhr < 7000 Then tempCoolBtuhr = 7000
                If tempCoolBtuhr > 15000 Then tempCoolBtuhr = 15000
                tempReqCoolEff = 14 - 0.3 * tempCoolBtuhr * 0.001
                ' For 2013 and 2016, the conversion is a capacity-dependent expression instead of
                ' division by the Btu/hr factor.
                tempReqCoolEff_EER = 0.0000000784 * tempReqCoolEff * tempCoolBtuhr + 0.338 * tempReqCoolEff
                tempReqHeatEff = 3.7 - 0.052 * tempCoolBtuhr * 0.001
            Case 2019, 2022
                ' Fixed values with no capacity dependence; both become 310 after scaling.
                tempReqCoolEff_EER = 3.1
                tempReqHeatEff = 3.1
            Case Else
                UnexpectedError("0063")
        End Select

        ' Both results are multiplied by 100 here, so an unknown version stores -100 rather than
        ' the -1 marker if UnexpectedError returns.
        HeatingEfficiency = tempReqHeatEff * 100
        CoolingEfficiency = tempReqCoolEff_EER * 100
    End Sub

    ''' <summary>
    ''' Computes only the cooling requirement for a packaged terminal air conditioner, using the
    ''' same formula shapes as CalcPTHPEff without capacity clamping. Heating is marked not
    ''' applicable before the calculation.
    ''' </summary>
    Private Sub CalcPTACEff()
        Dim tempCoolBtuhr As Double
        Dim tempReqCoolEff As Double
        Dim tempReqCoolEff_EER As Double

        HeatingEfficiency = -1
        tempCoolBtuhr = CoolingCapacity * 3.41214115648838
        tempReqCoolEff = -1
        tempReqCoolEff_EER = -1

        'All numbers copied from cPTACAirRepDefaults
        Select Case RegsVersion
            Case 2007
                ' In 2007 and 2010, the result is divided by the Btu/hr factor; for example, 10000
                ' Btu/hr in 2007 gives 12.5 - 2.13 = 10.37, then 3.0392, stored as 303.92.
                tempReqCoolEff = 12.5 - 0.213 * tempCoolBtuhr * 0.001
                tempReqCoolEff_EER = tempReqCoolEff / 3.41214115648838
            Case 2010
                tempReqCoolEff = 13.8 - 0.3 * tempCoolBtuhr * 0.001
                tempReqCoolEff_EER = tempReqCoolEff / 3.41214115648838
            Case 2013, 2016
                tempReqCoolEff = 14 - 0.3 * tempCoolBtuhr * 0.001
                tempReqCoolEff_EER = 0.0000000784 * tempReqCoolEff * tempCoolBtuhr + 0.338 * tempReqCoolEff
            Case 2019, 2022
                ' A fixed 3.2, stored as 320.
                tempReqCoolEff_EER = 3.2
            Case Else
                UnexpectedError("0063")
        End Select
        ' Scaled by 100 like every other stored efficiency; an unknown version yields -100 if
        ' UnexpectedError returns.
        CoolingEfficiency = tempReqCoolEff_EER * 100
    End Sub

End Class
