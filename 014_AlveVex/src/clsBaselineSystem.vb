' Holds one baseline air system's fan settings and its links to a TPD system, zones, fans, dampers
' and economisers, and exposes them to a data grid through display properties. Numeric fields use
' -1 to mean not available, and the matching String properties turn that into the localised N/A
' label and back. Setting the type, fan-power option, fan-efficiency method or PDA through its
' property stores the value. It then reruns CalcAshraeSFP on this object when the fans panel is
' loaded, and refreshes the systems grid so the new SFP shows.
Option Explicit On

Imports AlveVex.modEnums

Public Class clsBaselineSystem
    Private myName As String
    ''' <summary>
    ''' The TPD lists start empty and are reached only through read-only properties that return the
    ''' list itself, so callers fill them in place.
    ''' </summary>
    Private myTPDEconomisers As New List(Of TPD.Optimiser)
    Private myTPDExtractDampers As New List(Of TPD.Damper)
    Private myTPDFans As New List(Of TPD.Fan)
    Private myTPDSupplyDampers As New List(Of TPD.Damper)
    Private myTPDSystem As TPD.System
    Private myTPDZones As New List(Of TPD.SystemZone)

    ''' <summary>
    ''' Fields the constructor does not set (DAF, SFP, total fan power and both capacities) start at
    ''' 0, not -1, so SFP and TotalFanPower show 0 rather than N/A until assigned.
    ''' </summary>
    Private myDAF As Double
    Private myEff As Double
    Private myExtractFanIndex As Integer
    Private myFanEffMethod As modEnums.FanEffMethod
    Private myHP As Double
    Private myOpt As modEnums.FanHPOption
    Private myPDA As Double
    Private mySFP As Double

    Private myTotalFanPower As Double
    Private myBLType As modEnums.BaselineSystemType
    Private myHeatCap As Double, myCoolCap As Double

#Region " Properties "

    Public Property Name() As String
        Get
            Return myName
        End Get
        Set(ByVal Value As String)
            myName = Value
        End Set
    End Property
    Public Property DAF() As Double
        Get
            Return myDAF
        End Get
        Set(ByVal Value As Double)
            myDAF = Value
        End Set
    End Property
    Public ReadOnly Property DAFDisplay() As Double
        Get
            ' Multiplied by 2.11888 only when myUnitsSystem is 1, then rounded to two decimals:
            ' 1.5 becomes 3.17832, then 317.832 rounds to 318, giving 3.18. Math.Round sends exact
            ' halves to even, so an unconverted 0.125 gives 12.5, then 12, then 0.12.
            Dim dispSAF As Double
            dispSAF = myDAF
            If myUnitsSystem = 1 Then dispSAF *= 2.11888
            Return Math.Round(dispSAF * 100) / 100
        End Get
    End Property
    Public Property Eff() As String
        Get
            ' -1 is the N/A sentinel: the getter returns the localised N/A label for it and
            ' otherwise the number as text, so a genuine value of -1 cannot be told apart from
            ' N/A.
            If myEff = -1 Then
                Eff = FmtStr("LBL_NA")
            Else
                Eff = myEff
            End If
        End Get
        Set(ByVal Value As String)
            ' Any text other than the N/A label is converted to Double implicitly, so non-numeric
            ' text throws here instead of being stored.
            If Value = FmtStr("LBL_NA") Then
                myEff = -1
            Else
                myEff = Value
            End If
        End Set
    End Property
    Public Property ExtractFanIndex() As Integer
        Get
            Return myExtractFanIndex
        End Get
        Set(ByVal Value As Integer)
            myExtractFanIndex = Value
        End Set
    End Property
    ''' <summary>
    ''' Like Opt and BLType, this accepts any Integer and stores it in the enum field unchecked; the
    ''' Display property is the path that maps grid text through the string-to-enum helper.
    ''' </summary>
    Public Property FanEffMethod() As Integer
        Get
            Return myFanEffMethod
        End Get
        Set(ByVal Value As Integer)
            myFanEffMethod = Value
        End Set
    End Property
    Public Property FanEffMethodDisplay() As String
        Get
            FanEffMethodDisplay = EnumToStringFanEffMethod(myFanEffMethod)
        End Get
        Set(ByVal Value As String)
            ' Any of the six enter-value labels opens EnterEffValue, seeded with the current Eff
            ' and the system name. On "CANCEL" Eff returns to N/A and Value is swapped for the
            ' none-selected label, so the enum is mapped from that label instead; otherwise the
            ' entered text becomes Eff.
            If Value = FmtStr("LBL_EnterValue2007") OrElse Value = FmtStr("LBL_EnterValue2010") _
                    OrElse Value = FmtStr("LBL_EnterValue2013") OrElse Value = FmtStr("LBL_EnterValue2016") _
                    OrElse Value = FmtStr("LBL_EnterValue2019") OrElse Value = FmtStr("LBL_EnterValue2022") Then
                ' user wants to enter a value so allow them to do that here.
                Dim CustomEff As String
                CustomEff = EnterEffValue(Eff, Name)
                If CustomEff = "CANCEL" Then
                    Eff = FmtStr("LBL_NA")
                    Value = FmtStr("LBL_NoneSelected")
                Else
                    Eff = CustomEff
                End If
            End If
            ' The enum is stored after Eff, so CalcAshraeSFP, which receives Me, sees the new
            ' method and any custom efficiency together. The refresh runs whether or not the panel
            ' is loaded, so this setter needs theAirSideForm to exist.
            myFanEffMethod = StringToEnumFanEffMethod(Value)

            If theAirSideForm.PanelFans.PanelLoaded Then CalcAshraeSFP(Me)
            theAirSideForm.PanelFans.datagridSys.Refresh()
        End Set
    End Property
    Public Property HP() As String
        Get
            If myHP = -1 Then
                HP = FmtStr("LBL_NA")
            Else
                HP = myHP
            End If
        End Get
        Set(ByVal Value As String)
            If Value = FmtStr("LBL_NA") Then
                myHP = -1
            Else
                myHP = Value
            End If
        End Set
    End Property
    Public Property Opt() As Integer
        Get
            Return myOpt
        End Get
        Set(ByVal Value As Integer)
            myOpt = Value
        End Set
    End Property
    Public Property OptDisplay() As String
        Get
            OptDisplay = EnumToStringFanHP(myOpt)
        End Get
        Set(ByVal Value As String)
            ' Same pattern as FanEffMethodDisplay with one enter-value label and EnterHPValue;
            ' cancelling resets HP to N/A and maps the none-selected label.
            If Value = FmtStr("LBL_EnterValue") Then
                ' user wants to enter a value so allow them to do that here.
                Dim CustomHP As String
                CustomHP = EnterHPValue(HP, Name)
                If CustomHP = "CANCEL" Then
                    HP = FmtStr("LBL_NA")
                    Value = FmtStr("LBL_NoneSelected")
                Else
                    HP = CustomHP
                End If
            End If
            myOpt = StringToEnumFanHP(Value)

            If theAirSideForm.PanelFans.PanelLoaded Then CalcAshraeSFP(Me)
            theAirSideForm.PanelFans.datagridSys.Refresh()
        End Set
    End Property
    Public Property PDA() As String
        Get
            Return myPDA
        End Get
        Set(ByVal Value As String)
            ' The Try covers the implicit String-to-Double conversion as well as the recalculation
            ' and refresh: non-numeric text leaves myPDA unchanged, and any exception from
            ' CalcAshraeSFP or the grid is swallowed.
            Try
                myPDA = Value
                If theAirSideForm.PanelFans.PanelLoaded Then CalcAshraeSFP(Me)
                theAirSideForm.PanelFans.datagridSys.Refresh()
            Catch ex As Exception
                'do nothing
            End Try
        End Set
    End Property
    Public Property SFP() As String
        Get
            If mySFP = -1 Then
                SFP = FmtStr("LBL_NA")
            Else
                SFP = mySFP
            End If
        End Get
        Set(ByVal Value As String)
            If Value = FmtStr("LBL_NA") Then
                mySFP = -1
            Else
                mySFP = Value
            End If
        End Set
    End Property
    Public ReadOnly Property SFPDisplay() As String
        Get
            Dim temp As Double
            temp = mySFP
            ' The sentinel is tested before conversion so N/A is never scaled; otherwise the value
            ' is divided by 2.11888 when myUnitsSystem is 1 and rounded to six decimals.
            If temp = -1 Then
                SFPDisplay = FmtStr("LBL_NA")
            Else
                If myUnitsSystem = 1 Then
                    temp /= 2.11888
                End If
                SFPDisplay = Math.Round(temp * 1000000) / 1000000
            End If
        End Get
    End Property
    Public ReadOnly Property TPDEconomisers() As List(Of TPD.Optimiser)
        Get
            Return myTPDEconomisers
        End Get
    End Property
    Public ReadOnly Property TPDExtractDampers() As List(Of TPD.Damper)
        Get
            Return myTPDExtractDampers
        End Get
    End Property
    Public ReadOnly Property TPDFans() As List(Of TPD.Fan)
        Get
            Return myTPDFans
        End Get
    End Property
    Public ReadOnly Property TPDSupplyDampers() As List(Of TPD.Damper)
        Get
            Return myTPDSupplyDampers
        End Get
    End Property
    Public Property TPDSystem() As TPD.System
        Get
            Return myTPDSystem
        End Get
        Set(ByVal Value As TPD.System)
            myTPDSystem = Value
        End Set
    End Property
    Public ReadOnly Property TPDZones() As List(Of TPD.SystemZone)
        Get
            Return myTPDZones
        End Get
    End Property
    Public Property TotalFanPower() As String
        Get
            If myTotalFanPower = -1 Then
                TotalFanPower = FmtStr("LBL_NA")
            Else
                TotalFanPower = myTotalFanPower
            End If
        End Get
        Set(ByVal Value As String)
            If Value = FmtStr("LBL_NA") Then
                myTotalFanPower = -1
            Else
                myTotalFanPower = Value
            End If
        End Set
    End Property
    Public ReadOnly Property TotalFanPowerDisplay() As String
        Get
            If myTotalFanPower = -1 Then
                TotalFanPowerDisplay = FmtStr("LBL_NA")
            Else
                ' Three decimals with no unit conversion: 12.34567 gives 12345.67, rounded to
                ' 12346, shown as 12.346.
                TotalFanPowerDisplay = Math.Round(myTotalFanPower * 1000) / 1000
            End If
        End Get
    End Property
    Public Property BLType() As Integer
        Get
            Return myBLType
        End Get
        Set(ByVal Value As Integer)
            myBLType = Value
        End Set
    End Property
    Public Property TypeDisplay() As String
        Get
            TypeDisplay = EnumToStringBLSys(myBLType)
        End Get
        Set(ByVal Value As String)
            ' Recalculating right after mapping the text shows a change of baseline type in the
            ' grid at once; the refresh again needs theAirSideForm.
            myBLType = StringToEnumBLSys(Value)

            If theAirSideForm.PanelFans.PanelLoaded Then CalcAshraeSFP(Me)
            theAirSideForm.PanelFans.datagridSys.Refresh()
        End Set
    End Property
    Public ReadOnly Property NoFansDisplay() As String
        Get
            Return myTPDFans.Count
        End Get
    End Property
    Public Property HeatCap() As Double
        Get
            Return myHeatCap
        End Get
        Set(ByVal value As Double)
            myHeatCap = value
        End Set
    End Property
    Public Property CoolCap() As Double
        Get
            Return myCoolCap
        End Get
        Set(ByVal value As Double)
            myCoolCap = value
        End Set
    End Property

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Sets the seven fields the grid edits; passing -1 for custHP or custEff starts that value as
    ''' N/A.
    ''' </summary>
    Public Sub New(ByVal nm As String, ByVal ty As Integer, ByVal op As Integer, ByVal pda As Double,
                   ByVal fem As Integer, ByVal custHP As Double, ByVal custEff As Double)

        myName = nm
        myBLType = ty
        myOpt = op
        myPDA = pda
        myFanEffMethod = fem
        myHP = custHP
        myEff = custEff

    End Sub

#End Region

End Class
