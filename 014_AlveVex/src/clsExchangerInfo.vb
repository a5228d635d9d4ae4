' Holds the heat-recovery settings of one air system: its TPD system, exchanger and optimiser,
' regulation version, climate zone, method, flow rates, and yes/no conditions packed as bits in
' one NPOExchFlags value. Each Boolean condition property reads or toggles its own bit. The flag
' setters and the ClimateZone, MethodDisplay and RegsDisplay setters rerun CheckEnableBaselineHR
' on this object when the exchangers panel is loaded, then refresh the exchangers grid.
' NonFlowCompulsion and NonFlowException test the bits against version and zone, and
' EnableBaselineExchangerDisplay turns the whole state into a grid label.
Option Explicit On

Imports AlveVex.modEnums
Imports TPD

Public Class clsExchangerInfo
    Private mySystemName As String
    Private myTPDSystem As TPD.System
    Private myTPDExch As TPD.Exchanger
    Private myTPDOpti As TPD.Optimiser
    ''' <summary>
    ''' With nothing selected, no flags and the baseline exchanger off, a new object shows the
    ''' no-exchanger label until TPDExch is assigned.
    ''' </summary>
    Private myMethod As ExchangerMethod = ExchangerMethod.NoneSelected
    Private myRegsVersion As NPORegsVersion = NPORegsVersion.NoneSelected
    Private myClimateZone As NPOClimateZone = NPOClimateZone.NoneSelected
    Private myFlags As NPOExchFlags = NPOExchFlags.eNone
    Private myDesFlowRate As Double
    Private myFreshAirRate As Double
    Private myUseExchanger As Boolean = False

    Public Sub New()
    End Sub

#Region "   Properties  "

    Public Property SystemName() As String
        Get
            Return mySystemName
        End Get
        Set(ByVal Value As String)
            mySystemName = Value
        End Set
    End Property
    Public Property TPDSystem() As TPD.System
        Get
            Return myTPDSystem
        End Get
        Set(ByVal Value As TPD.System)
            myTPDSystem = Value
        End Set
    End Property
    Public Property TPDExch() As Exchanger
        Get
            Return myTPDExch
        End Get
        Set(ByVal Value As Exchanger)
            myTPDExch = Value
        End Set
    End Property
    Public Property TPDOpti() As Optimiser
        Get
            Return myTPDOpti
        End Get
        Set(ByVal Value As Optimiser)
            myTPDOpti = Value
        End Set
    End Property
    Public Property ClimateZone() As Integer
        Get
            Return myClimateZone
        End Get
        Set(ByVal Value As Integer)
            myClimateZone = Value
            ' The null-conditional means this works before the form exists: a missing form gives
            ' Nothing, which If treats as False. So do HasCooling and HeatingTo60F, which the import sets; the other flag setters need the form.
            If theAirSideForm?.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm?.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property DAF() As Double
        Get
            Return myDesFlowRate
        End Get
        Set(ByVal Value As Double)
            myDesFlowRate = Value
        End Set
    End Property
    Public Property DehumInSeries() As Boolean
        Get
            ' And-ing with the bit yields that bit's value or 0, and the implicit Boolean
            ' conversion turns any nonzero result into True; every flag getter works this way.
            Return (myFlags And NPOExchFlags.eDehumInSeries)
        End Get
        Set(ByVal Value As Boolean)
            ' Or sets the bit and And Not clears only that bit, leaving the other conditions
            ' untouched.
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eDehumInSeries
            Else
                myFlags = myFlags And Not NPOExchFlags.eDehumInSeries
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' A plain stored Boolean with no recheck; EnableBaselineExchangerDisplay reads it only after
    ''' the exchanger, optimiser, version, method and zone checks pass.
    ''' </summary>
    Public Property EnableBaselineExchanger() As Boolean
        Get
            Return myUseExchanger
        End Get
        Set(ByVal Value As Boolean)
            myUseExchanger = Value
        End Set
    End Property
    Public ReadOnly Property EnableBaselineExchangerDisplay() As String
        Get
            ' The checks run in order and the first match wins. A missing exchanger or optimiser,
            ' no version, or an explicit override settles the label before the zone or
            ' myUseExchanger is read. A method of 0 shows no change, and a zone of 0 shows an
            ' unknown zone.
            If Not HasExchanger Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_NoExchanger")
            ElseIf Not HasOptimiser Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_NoOptimiser")
            ElseIf myRegsVersion = NPORegsVersion.NoneSelected Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_NoChange")
            ElseIf myMethod = ExchangerMethod.OverrideOff Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_Disable")
            ElseIf myMethod = 0 Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_NoChange")
            ElseIf myMethod = ExchangerMethod.OverrideOn Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_Enable")
            ElseIf ClimateZone = 0 Then
                EnableBaselineExchangerDisplay = FmtStr("LBL_UnknownClimateZone")
            ElseIf myUseExchanger Then
                ' Version and zone refine the label only when myUseExchanger is set. Under v2010
                ' or v2013, zones 1A to 2B give cooling only and zones 3C, 4C, 5B, 5C, 6B, 7 and 8
                ' give heating only; other zones and versions give enable. Example: exchanger and
                ' optimiser present, v2013, a method that is neither override nor 0, zone 5B and
                ' myUseExchanger True give heating only, and v2016 instead gives enable.
                Select Case myRegsVersion
                    Case NPORegsVersion.v2010, NPORegsVersion.v2013
                        Select Case myClimateZone
                            Case NPOClimateZone.z1A, NPOClimateZone.z1B, NPOClimateZone.z2A, NPOClimateZone.z2B
                                EnableBaselineExchangerDisplay = FmtStr("LBL_CoolingOnly")
                            Case NPOClimateZone.z3C, NPOClimateZone.z4C, NPOClimateZone.z5B, NPOClimateZone.z5C, NPOClimateZone.z6B, NPOClimateZone.z7, NPOClimateZone.z8
                                EnableBaselineExchangerDisplay = FmtStr("LBL_HeatingOnly")
                            Case Else
                                EnableBaselineExchangerDisplay = FmtStr("LBL_Enable")
                        End Select
                    Case Else
                        EnableBaselineExchangerDisplay = FmtStr("LBL_Enable")
                End Select
            Else
                EnableBaselineExchangerDisplay = FmtStr("LBL_Disable")
            End If
        End Get
    End Property
    Public Property FAR() As Double
        Get
            Return myFreshAirRate
        End Get
        Set(ByVal Value As Double)
            myFreshAirRate = Value
        End Set
    End Property
    ''' <summary>
    ''' Reads or replaces all bits at once without rerunning CheckEnableBaselineHR or refreshing the
    ''' grid, unlike the individual flag setters.
    ''' </summary>
    Public Property NPOFlags() As Integer
        Get
            Return myFlags
        End Get
        Set(ByVal Value As Integer)
            myFlags = Value
        End Set
    End Property
    Public Property GreasyKitchen() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eGreasyKitchen)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eGreasyKitchen
            Else
                myFlags = myFlags And Not NPOExchFlags.eGreasyKitchen
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property HasCooling() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eHasCooling)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eHasCooling
            Else
                myFlags = myFlags And Not NPOExchFlags.eHasCooling
            End If
            If theAirSideForm?.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm?.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public ReadOnly Property HasExchanger() As Boolean        ' has an exchanger been selected for this system
        Get
            HasExchanger = (myTPDExch IsNot Nothing)
        End Get
    End Property
    Public ReadOnly Property HasOptimiser() As Boolean        ' has an optimiser been selected for this system
        Get
            HasOptimiser = (myTPDOpti IsNot Nothing)
        End Get
    End Property
    Public Property HeatingTo60F() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eHeatingTo60F)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eHeatingTo60F
            Else
                myFlags = myFlags And Not NPOExchFlags.eHeatingTo60F
            End If
            If theAirSideForm?.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm?.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property IsLab() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eIsLab)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eIsLab
            Else
                myFlags = myFlags And Not NPOExchFlags.eIsLab
            End If

            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Method and RegsVersion store the raw Integer with no recheck or refresh; only MethodDisplay
    ''' and RegsDisplay do both after mapping the text.
    ''' </summary>
    Public Property Method() As Integer
        Get
            Return myMethod
        End Get
        Set(ByVal Value As Integer)
            myMethod = Value
        End Set
    End Property
    Public Property Over8000Hrs() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eYrly8000Hrs)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eYrly8000Hrs
            Else
                myFlags = myFlags And Not NPOExchFlags.eYrly8000Hrs
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property ProposedHasHR() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eHRInProposed)
        End Get
        Set(ByVal value As Boolean)
            If value Then
                myFlags = myFlags Or NPOExchFlags.eHRInProposed
            Else
                myFlags = myFlags And Not NPOExchFlags.eHRInProposed
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property RegsVersion() As Integer
        Get
            Return myRegsVersion
        End Get
        Set(ByVal Value As Integer)
            myRegsVersion = Value
        End Set
    End Property
    Public Property SiteHeating60PC() As Boolean
        Get
            Return (myFlags And NPOExchFlags.ePC60HtngFromSite)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.ePC60HtngFromSite
            Else
                myFlags = myFlags And Not NPOExchFlags.ePC60HtngFromSite
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property ToxicExhaust() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eToxicExhaust)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eToxicExhaust
            Else
                myFlags = myFlags And Not NPOExchFlags.eToxicExhaust
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property WeeklyHrsUnder20() As Boolean
        Get
            Return (myFlags And NPOExchFlags.eWeeklyHrsLess20)
        End Get
        Set(ByVal Value As Boolean)
            If Value Then
                myFlags = myFlags Or NPOExchFlags.eWeeklyHrsLess20
            Else
                myFlags = myFlags And Not NPOExchFlags.eWeeklyHrsLess20
            End If
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    ''' <summary>
    ''' Same conversion as the baseline system's DAFDisplay: with myUnitsSystem 1, 2 becomes
    ''' 4.23776, then 423.776 rounds to 424, shown as 4.24.
    ''' </summary>
    Public ReadOnly Property DAFDisplay() As Double
        Get
            Dim tempFlow As Double
            tempFlow = myDesFlowRate
            If myUnitsSystem = 1 Then
                tempFlow *= 2.11888
            End If

            DAFDisplay = Math.Round(tempFlow * 100) / 100
        End Get
    End Property
    Public ReadOnly Property FARDisplay() As Double
        Get
            Dim tempFlow As Double
            tempFlow = myFreshAirRate
            If myUnitsSystem = 1 Then
                tempFlow *= 2.11888
            End If

            FARDisplay = Math.Round(tempFlow * 100) / 100
        End Get
    End Property
    Public Property MethodDisplay() As String
        Get
            MethodDisplay = EnumToStringExchangerMethod(myMethod)
        End Get
        Set(ByVal Value As String)
            myMethod = StringToEnumExchangerMethod(Value)
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property
    Public Property RegsDisplay() As String
        Get
            RegsDisplay = EnumToStringNPORegsVersion(myRegsVersion)
        End Get
        Set(ByVal Value As String)
            myRegsVersion = StringToEnumNPORegsVersion(Value)
            If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
            theAirSideForm.PanelExchangers.dataGridExch.Refresh()
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Any nonzero overlap counts, so a mask of several bits returns True when at least one of them
    ''' is set.
    ''' </summary>
    Public Function HasFlag(ByVal flag As Integer) As Boolean
        Return myFlags And flag
    End Function
    ''' <summary>
    ''' True only for v2013 with the 8000-hour flag in zones 4A, 5A, 6A, 6B, 7 or 8. Every other
    ''' version, zone or flag combination reaches a False return, including v2013 without the flag,
    ''' which falls out of the Select.
    ''' </summary>
    Public Function NonFlowCompulsion() As Boolean
        Select Case myRegsVersion
            Case NPORegsVersion.v2007
                Return False
            Case NPORegsVersion.v2010
                Return False
            Case NPORegsVersion.v2013
                If HasFlag(NPOExchFlags.eYrly8000Hrs) Then
                    Select Case myClimateZone
                        Case NPOClimateZone.z4A, NPOClimateZone.z5A, NPOClimateZone.z6A, NPOClimateZone.z6B, NPOClimateZone.z7, NPOClimateZone.z8
                            Return True
                    End Select
                End If
            Case NPORegsVersion.v2016
                Return False
        End Select

        Return False
    End Function
    ''' <summary>
    ''' Returns True at the first exemption that applies to the current version, otherwise False; a
    ''' version with no Case here, or no matching condition, gives False. The conditions differ per
    ''' version, so a flag can count for one version and be ignored for another: IsLab is checked
    ''' only for v2010 and v2013.
    ''' </summary>
    Public Function NonFlowException() As Boolean
        Select Case myRegsVersion
            ' For v2007 the lack of both cooling and heating to 60F exempts. Toxic exhaust, greasy
            ' kitchen and dehumidification in series exempt only when the proposed design has no
            ' heat recovery.
            Case NPORegsVersion.v2007
                ' ASHRAE 90.1_2007 Exceptions 6.5.3.4.3
                If Not (HasFlag(NPOExchFlags.eHasCooling) OrElse HasFlag(NPOExchFlags.eHeatingTo60F)) Then Return True

                If HasFlag(NPOExchFlags.eToxicExhaust) AndAlso Not HasFlag(NPOExchFlags.eHRInProposed) Then Return True

                If HasFlag(NPOExchFlags.eGreasyKitchen) AndAlso Not HasFlag(NPOExchFlags.eHRInProposed) Then Return True

                ' Zone 3C is in both lists, so there either heating to 60F or cooling is enough to
                ' exempt.
                Select Case ClimateZone
                    Case NPOClimateZone.z1A, NPOClimateZone.z1B, NPOClimateZone.z2A, NPOClimateZone.z2B, NPOClimateZone.z3A, NPOClimateZone.z3B, NPOClimateZone.z3C 'Zone1 To 3
                        If HasFlag(NPOExchFlags.eHeatingTo60F) Then Return True
                End Select

                Select Case ClimateZone
                    Case NPOClimateZone.z3C, NPOClimateZone.z4C, NPOClimateZone.z5B, NPOClimateZone.z5C, NPOClimateZone.z6B, NPOClimateZone.z7, NPOClimateZone.z8 'Zone3 4 to 8
                        If HasFlag(NPOExchFlags.eHasCooling) Then Return True
                End Select

                If HasFlag(NPOExchFlags.eDehumInSeries) AndAlso Not HasFlag(NPOExchFlags.eHRInProposed) Then Return True

            ' v2010 has no zone conditions: any one of lab, no cooling and no heating to 60F,
            ' toxic exhaust, greasy kitchen, SiteHeating60PC, dehumidification in series or
            ' WeeklyHrsUnder20 exempts.
            Case NPORegsVersion.v2010
                ' ASHRAE 90.1_2010 Exceptions 6.5.3.4.3
                If HasFlag(NPOExchFlags.eIsLab) Then Return True

                If Not (HasFlag(NPOExchFlags.eHasCooling) OrElse HasFlag(NPOExchFlags.eHeatingTo60F)) Then Return True

                If HasFlag(NPOExchFlags.eToxicExhaust) Then Return True

                If HasFlag(NPOExchFlags.eGreasyKitchen) Then Return True

                If HasFlag(NPOExchFlags.ePC60HtngFromSite) Then Return True

                If HasFlag(NPOExchFlags.eDehumInSeries) Then Return True

                If HasFlag(NPOExchFlags.eWeeklyHrsLess20) Then Return True

            ' For v2013 the zone is tested first, depending on the 8000-hour flag: with it only 3C
            ' exempts, without it 3B, 3C, 4B, 4C and 5B do. The v2010 flag checks follow. Example:
            ' zone 4B without the flag returns True whatever else is set, while zone 4B with the
            ' flag and only HasCooling set returns False.
            Case NPORegsVersion.v2013
                ' ASHRAE 90.1_2013
                If HasFlag(NPOExchFlags.eYrly8000Hrs) Then
                    Select Case myClimateZone
                        Case NPOClimateZone.z3C
                            Return True
                    End Select
                Else
                    Select Case myClimateZone
                        Case NPOClimateZone.z3B, NPOClimateZone.z3C, NPOClimateZone.z4B, NPOClimateZone.z4C, NPOClimateZone.z5B
                            Return True
                    End Select
                End If

                If HasFlag(NPOExchFlags.eIsLab) Then Return True

                If Not (HasFlag(NPOExchFlags.eHasCooling) OrElse HasFlag(NPOExchFlags.eHeatingTo60F)) Then Return True

                If HasFlag(NPOExchFlags.eToxicExhaust) Then Return True

                If HasFlag(NPOExchFlags.eGreasyKitchen) Then Return True

                If HasFlag(NPOExchFlags.ePC60HtngFromSite) Then Return True

                If HasFlag(NPOExchFlags.eDehumInSeries) Then Return True

                If HasFlag(NPOExchFlags.eWeeklyHrsLess20) Then Return True

            ' For v2016 the lab, SiteHeating60PC and weekly-hours flags are not checked at all.
            Case NPORegsVersion.v2016
                ' ASHRAE 90.1_2016
                If Not (HasFlag(NPOExchFlags.eHasCooling) OrElse HasFlag(NPOExchFlags.eHeatingTo60F)) Then Return True

                If HasFlag(NPOExchFlags.eToxicExhaust) Then Return True

                If HasFlag(NPOExchFlags.eGreasyKitchen) Then Return True

                ' Once the earlier checks fail, zones z0 to 3C exempt unconditionally, while zones
                ' 4C, 5B, 5C, 6B, 7 and 8 exempt only with cooling.
                Select Case ClimateZone
                    Case NPOClimateZone.z0, NPOClimateZone.z1A, NPOClimateZone.z1B, NPOClimateZone.z2A, NPOClimateZone.z2B, NPOClimateZone.z3A, NPOClimateZone.z3B, NPOClimateZone.z3C
                        Return True
                    Case NPOClimateZone.z4C, NPOClimateZone.z5B, NPOClimateZone.z5C, NPOClimateZone.z6B, NPOClimateZone.z7, NPOClimateZone.z8
                        If HasCooling Then Return True
                End Select

                If HasFlag(NPOExchFlags.eDehumInSeries) Then Return True
        End Select

        Return False
    End Function
    ''' <summary>
    ''' Stores the zone and reruns CheckEnableBaselineHR when the panel is loaded. Unlike the
    ''' ClimateZone setter it skips the grid refresh and reads theAirSideForm without the
    ''' null-conditional.
    ''' </summary>
    Public Sub SetClimateZoneCalm(cz As Integer)
        myClimateZone = cz
        If theAirSideForm.PanelExchangers.PanelLoaded Then CheckEnableBaselineHR(Me)
    End Sub
End Class
