' Holds one building's U-value figures for each element group, along with its air-permeability,
' light-metering, power-factor, construction and LENI flags, and turns them into two outputs.
' WriteCheck streams the values as a keyword block: it opens with a "CHECK2" header and closes
' with a " .." line. On the way it parses the U-value text to numbers and reformats it to two
' decimals, and it passes the booleans and the enum through the small ToString helpers. Serialise
' hands the same 56 values to an XmlWrapper under keys equal to the property names, and Clone
' copies them into another instance. No method checks any value, so numeric text must be in place
' before WriteCheck runs.
Option Strict On
Option Explicit On

Imports System.IO
Imports TPDx2021
Imports SpreadsheetLight

''' <summary>
''' One instance is one set of check values, and all of its state lives in the private fields below.
''' Each field is reached through a plain get/set property with no validation, so callers can put
''' any text into the U-value strings. A bad value only surfaces later, when WriteCheck converts it.
''' </summary>
Public Class BRUKL_CHECK2
    Implements IXmlSerialise

#Region "Private Variables"

    ''' <summary>
    ''' Each element group keeps its values as text. WriteCheck parses the U_AVE and U_MAX members
    ''' with CDbl and rewrites them to two decimals, so they must hold numeric text. The plain MAX
    ''' member is copied into the output unchanged.
    ''' </summary>
    Private _WALL_U_AVE, _WALL_U_MAX, _WALL_MAX As String '100
    ''' <summary>
    ''' The MIN pair follows the same split: U_MIN is parsed and reformatted, and MIN is written
    ''' verbatim. The P_ROOF, F_ROOF, WINDOW, ROOFWINDOW and ROOFLIGHT groups have no MIN pair at
    ''' all.
    ''' </summary>
    Private _WALL_U_MIN, _WALL_MIN As String 'additional 2018
    Private _FLOOR_U_AVE, _FLOOR_U_MAX, _FLOOR_MAX As String '101
    Private _FLOOR_U_MIN, _FLOOR_MIN As String 'additional 2018
    Private _P_ROOF_U_AVE, _P_ROOF_U_MAX, _P_ROOF_MAX As String
    Private _F_ROOF_U_AVE, _F_ROOF_U_MAX, _F_ROOF_MAX As String
    Private _ROOF_U_AVE, _ROOF_U_MAX, _ROOF_MAX As String '102
    Private _ROOF_U_MIN, _ROOF_MIN As String 'additional 2018
    ''' <summary>
    ''' WriteCheck, Serialise and Clone each handle these three members and the WINROOF MIN pair
    ''' declared further down. A write with these left unset or non-numeric therefore fails at the
    ''' WINROOF lines like any other group.
    ''' </summary>
    Private _WINROOF_U_AVE, _WINROOF_U_MAX, _WINROOF_MAX As String 'NOT USED
    Private _WINDOW_U_AVE, _WINDOW_U_MAX, _WINDOW_MAX As String '103
    Private _ROOFWINDOW_U_AVE, _ROOFWINDOW_U_MAX, _ROOFWINDOW_MAX As String '104
    Private _WINROOF_U_MIN, _WINROOF_MIN As String 'additional 2018
    Private _P_DOOR_U_AVE, _P_DOOR_U_MAX, _P_DOOR_MAX As String '105
    Private _P_DOOR_U_MIN, _P_DOOR_MIN As String 'additional 2018
    Private _V_DOOR_U_AVE, _V_DOOR_U_MAX, _V_DOOR_MAX As String
    Private _V_DOOR_U_MIN, _V_DOOR_MIN As String 'additional 2018
    Private _H_DOOR_U_AVE, _H_DOOR_U_MAX, _H_DOOR_MAX As String
    Private _H_DOOR_U_MIN, _H_DOOR_MIN As String 'additional 2018
    'Skylight variables & Curing
    Private _Q50_INF As String = "5" '117
    ''' <summary>
    ''' Q50_INF starts as the text "5", so an untouched instance writes "Q50-INF = 5.00". This flag
    ''' starts True and is written as yes/no text through Q50_INF_CHECKToString.
    ''' </summary>
    Private _Q50_INF_CHECK As Boolean = True '118
    ''' <summary>
    ''' This flag is written as a factor, not as yes/no: LIGHT_METERINGToString turns True into
    ''' "0.95" and False into "1", so a new instance writes "1".
    ''' </summary>
    Private _LIGHT_METERING As Boolean = False '119
    ''' <summary>
    ''' This flag starts False and is written through ACCRED_CONSTToString under the
    ''' ACCRED-CONST-DETAILS key.
    ''' </summary>
    Private _ACCRED_CONST As Boolean = False '120
    ''' <summary>
    ''' The default is the same member that ELEC_POWER_FACTORToString falls back on. A new instance
    ''' and a value for which the helper returns no text therefore write the same line.
    ''' </summary>
    Private _ELEC_POWER_FACTOR As ElecPowerFraction = ElecPowerFraction.LessThanNoughtPointNine '121
    ''' <summary>
    ''' This flag starts False and is written as yes/no text through LENI_CALC_CRIT2ToString.
    ''' </summary>
    Private _LENI_CALC_CRIT2 As Boolean = False '123
    ''' <summary>
    ''' The rooflight triple is declared last, yet WriteCheck writes it between the roof-window and
    ''' door groups. Serialise writes its U_MAX before its U_AVE.
    ''' </summary>
    Private _ROOFLIGHT_U_AVE, _ROOFLIGHT_U_MAX, _ROOFLIGHT_MAX As String '

#End Region
    ''' <summary>
    ''' Fills the instance passed in rather than creating one, so the caller must supply a
    ''' non-Nothing target. Each of the 56 values is copied across. Strings are assigned by
    ''' reference, which is enough because .NET strings cannot be changed in place; the booleans and
    ''' the enum are plain value copies. A member added to the class must also be added here, or the
    ''' target keeps its own old value for it.
    ''' </summary>
    Public Sub Clone(newBRUKL_CHECK2 As BRUKL_CHECK2)
        newBRUKL_CHECK2.WALL_U_AVE = Me.WALL_U_AVE
        newBRUKL_CHECK2.WALL_U_MAX = Me.WALL_U_MAX
        newBRUKL_CHECK2.WALL_MAX = Me.WALL_MAX
        newBRUKL_CHECK2.WALL_U_MIN = Me.WALL_U_MIN
        newBRUKL_CHECK2.WALL_MIN = Me.WALL_MIN
        newBRUKL_CHECK2.FLOOR_U_AVE = Me.FLOOR_U_AVE
        newBRUKL_CHECK2.FLOOR_U_MAX = Me.FLOOR_U_MAX
        newBRUKL_CHECK2.FLOOR_MAX = Me.FLOOR_MAX
        newBRUKL_CHECK2.FLOOR_U_MIN = Me.FLOOR_U_MIN
        newBRUKL_CHECK2.FLOOR_MIN = Me.FLOOR_MIN
        newBRUKL_CHECK2.P_ROOF_U_AVE = Me.P_ROOF_U_AVE
        newBRUKL_CHECK2.P_ROOF_U_MAX = Me.P_ROOF_U_MAX
        newBRUKL_CHECK2.P_ROOF_MAX = Me.P_ROOF_MAX
        newBRUKL_CHECK2.F_ROOF_U_AVE = Me.F_ROOF_U_AVE
        newBRUKL_CHECK2.F_ROOF_U_MAX = Me.F_ROOF_U_MAX
        newBRUKL_CHECK2.F_ROOF_MAX = Me.F_ROOF_MAX
        newBRUKL_CHECK2.ROOF_U_AVE = Me.ROOF_U_AVE
        newBRUKL_CHECK2.ROOF_U_MAX = Me.ROOF_U_MAX
        newBRUKL_CHECK2.ROOF_MAX = Me.ROOF_MAX
        newBRUKL_CHECK2.ROOF_U_MIN = Me.ROOF_U_MIN
        newBRUKL_CHECK2.ROOF_MIN = Me.ROOF_MIN
        newBRUKL_CHECK2.WINROOF_U_AVE = Me.WINROOF_U_AVE
        newBRUKL_CHECK2.WINROOF_U_MAX = Me.WINROOF_U_MAX
        newBRUKL_CHECK2.WINROOF_MAX = Me.WINROOF_MAX
        newBRUKL_CHECK2.WINROOF_U_MIN = Me.WINROOF_U_MIN
        newBRUKL_CHECK2.WINROOF_MIN = Me.WINROOF_MIN
        newBRUKL_CHECK2.WINDOW_U_AVE = Me.WINDOW_U_AVE
        newBRUKL_CHECK2.WINDOW_U_MAX = Me.WINDOW_U_MAX
        newBRUKL_CHECK2.WINDOW_MAX = Me.WINDOW_MAX
        newBRUKL_CHECK2.ROOFWINDOW_U_AVE = Me.ROOFWINDOW_U_AVE
        newBRUKL_CHECK2.ROOFWINDOW_U_MAX = Me.ROOFWINDOW_U_MAX
        newBRUKL_CHECK2.ROOFWINDOW_MAX = Me.ROOFWINDOW_MAX
        newBRUKL_CHECK2.P_DOOR_U_AVE = Me.P_DOOR_U_AVE
        newBRUKL_CHECK2.P_DOOR_U_MAX = Me.P_DOOR_U_MAX
        newBRUKL_CHECK2.P_DOOR_MAX = Me.P_DOOR_MAX
        newBRUKL_CHECK2.P_DOOR_U_MIN = Me.P_DOOR_U_MIN
        newBRUKL_CHECK2.P_DOOR_MIN = Me.P_DOOR_MIN
        newBRUKL_CHECK2.V_DOOR_U_AVE = Me.V_DOOR_U_AVE
        newBRUKL_CHECK2.V_DOOR_U_MAX = Me.V_DOOR_U_MAX
        newBRUKL_CHECK2.V_DOOR_MAX = Me.V_DOOR_MAX
        newBRUKL_CHECK2.V_DOOR_U_MIN = Me.V_DOOR_U_MIN
        newBRUKL_CHECK2.V_DOOR_MIN = Me.V_DOOR_MIN
        newBRUKL_CHECK2.H_DOOR_U_AVE = Me.H_DOOR_U_AVE
        newBRUKL_CHECK2.H_DOOR_U_MAX = Me.H_DOOR_U_MAX
        newBRUKL_CHECK2.H_DOOR_MAX = Me.H_DOOR_MAX
        newBRUKL_CHECK2.H_DOOR_U_MIN = Me.H_DOOR_U_MIN
        newBRUKL_CHECK2.H_DOOR_MIN = Me.H_DOOR_MIN
        ' Q50_INF is copied as text, so a non-numeric value carries over and only fails when the
        ' target is written with WriteCheck.
        newBRUKL_CHECK2.Q50_INF = Me.Q50_INF
        newBRUKL_CHECK2.Q50_INF_CHECK = Me.Q50_INF_CHECK
        newBRUKL_CHECK2.LIGHT_METERING = Me.LIGHT_METERING
        newBRUKL_CHECK2.ACCRED_CONST = Me.ACCRED_CONST
        newBRUKL_CHECK2.ELEC_POWER_FACTOR = Me.ELEC_POWER_FACTOR
        newBRUKL_CHECK2.LENI_CALC_CRIT2 = Me.LENI_CALC_CRIT2
        newBRUKL_CHECK2.ROOFLIGHT_U_AVE = Me.ROOFLIGHT_U_AVE
        newBRUKL_CHECK2.ROOFLIGHT_U_MAX = Me.ROOFLIGHT_U_MAX
        newBRUKL_CHECK2.ROOFLIGHT_MAX = Me.ROOFLIGHT_MAX
    End Sub

#Region "Constructors"

#End Region 'Constructors
#Region "Properties"

    ''' <summary>
    ''' Every property in this region is a plain pass-through to its backing field with no checks. A
    ''' string property never set returns Nothing, because only Q50_INF among the string fields has
    ''' an initial value.
    ''' </summary>
    Public Property WALL_U_AVE() As String
        Get
            Return _WALL_U_AVE
        End Get
        Set(ByVal value As String)
            _WALL_U_AVE = value
        End Set
    End Property
    Public Property WALL_U_MAX() As String
        Get
            Return _WALL_U_MAX
        End Get
        Set(ByVal value As String)
            _WALL_U_MAX = value
        End Set
    End Property
    Public Property WALL_MAX() As String
        Get
            Return _WALL_MAX
        End Get
        Set(ByVal value As String)
            _WALL_MAX = value
        End Set
    End Property
    ''' <summary>
    ''' The U_MIN value must parse as a number for the MIN section of WriteCheck, while WALL_MIN
    ''' below is written verbatim.
    ''' </summary>
    Public Property WALL_U_MIN() As String
        Get
            Return _WALL_U_MIN
        End Get
        Set(ByVal value As String)
            _WALL_U_MIN = value
        End Set
    End Property
    Public Property WALL_MIN() As String
        Get
            Return _WALL_MIN
        End Get
        Set(ByVal value As String)
            _WALL_MIN = value
        End Set
    End Property

    ''' <summary>
    ''' The floor group mirrors the wall group. FLOOR_U_AVE, FLOOR_U_MAX and FLOOR_U_MIN must be
    ''' numeric text for WriteCheck, and FLOOR_MAX and FLOOR_MIN are copied into the output as they
    ''' stand.
    ''' </summary>
    Public Property FLOOR_U_AVE() As String
        Get
            Return _FLOOR_U_AVE
        End Get
        Set(ByVal value As String)
            _FLOOR_U_AVE = value
        End Set
    End Property
    Public Property FLOOR_U_MAX() As String
        Get
            Return _FLOOR_U_MAX
        End Get
        Set(ByVal value As String)
            _FLOOR_U_MAX = value
        End Set
    End Property
    Public Property FLOOR_MAX() As String
        Get
            Return _FLOOR_MAX
        End Get
        Set(ByVal value As String)
            _FLOOR_MAX = value
        End Set
    End Property
    Public Property FLOOR_U_MIN() As String
        Get
            Return _FLOOR_U_MIN
        End Get
        Set(ByVal value As String)
            _FLOOR_U_MIN = value
        End Set
    End Property
    Public Property FLOOR_MIN() As String
        Get
            Return _FLOOR_MIN
        End Get
        Set(ByVal value As String)
            _FLOOR_MIN = value
        End Set
    End Property

    ''' <summary>
    ''' The P_ROOF and F_ROOF groups carry only the AVE/MAX triple, so neither appears in the MIN
    ''' section of WriteCheck.
    ''' </summary>
    Public Property P_ROOF_U_AVE() As String
        Get
            Return _P_ROOF_U_AVE
        End Get
        Set(ByVal value As String)
            _P_ROOF_U_AVE = value
        End Set
    End Property
    Public Property P_ROOF_U_MAX() As String
        Get
            Return _P_ROOF_U_MAX
        End Get
        Set(ByVal value As String)
            _P_ROOF_U_MAX = value
        End Set
    End Property
    Public Property P_ROOF_MAX() As String
        Get
            Return _P_ROOF_MAX
        End Get
        Set(ByVal value As String)
            _P_ROOF_MAX = value
        End Set
    End Property
    Public Property F_ROOF_U_AVE() As String
        Get
            Return _F_ROOF_U_AVE
        End Get
        Set(ByVal value As String)
            _F_ROOF_U_AVE = value
        End Set
    End Property
    Public Property F_ROOF_U_MAX() As String
        Get
            Return _F_ROOF_U_MAX
        End Get
        Set(ByVal value As String)
            _F_ROOF_U_MAX = value
        End Set
    End Property
    Public Property F_ROOF_MAX() As String
        Get
            Return _F_ROOF_MAX
        End Get
        Set(ByVal value As String)
            _F_ROOF_MAX = value
        End Set
    End Property

    ''' <summary>
    ''' The ROOF group has the full five members, and its MIN pair is written in the MIN section of
    ''' WriteCheck after the floor pair.
    ''' </summary>
    Public Property ROOF_U_AVE() As String
        Get
            Return _ROOF_U_AVE
        End Get
        Set(ByVal value As String)
            _ROOF_U_AVE = value
        End Set
    End Property
    Public Property ROOF_U_MAX() As String
        Get
            Return _ROOF_U_MAX
        End Get
        Set(ByVal value As String)
            _ROOF_U_MAX = value
        End Set
    End Property
    Public Property ROOF_MAX() As String
        Get
            Return _ROOF_MAX
        End Get
        Set(ByVal value As String)
            _ROOF_MAX = value
        End Set
    End Property
    Public Property ROOF_U_MIN() As String
        Get
            Return _ROOF_U_MIN
        End Get
        Set(ByVal value As String)
            _ROOF_U_MIN = value
        End Set
    End Property
    Public Property ROOF_MIN() As String
        Get
            Return _ROOF_MIN
        End Get
        Set(ByVal value As String)
            _ROOF_MIN = value
        End Set
    End Property

    ''' <summary>
    ''' The WINROOF triple is written by WriteCheck between the flat-roof and window groups. Its U
    ''' values go through CDbl like every other group.
    ''' </summary>
    Public Property WINROOF_U_AVE() As String
        Get
            Return _WINROOF_U_AVE
        End Get
        Set(ByVal value As String)
            _WINROOF_U_AVE = value
        End Set
    End Property
    Public Property WINROOF_U_MAX() As String
        Get
            Return _WINROOF_U_MAX
        End Get
        Set(ByVal value As String)
            _WINROOF_U_MAX = value
        End Set
    End Property
    Public Property WINROOF_MAX() As String
        Get
            Return _WINROOF_MAX
        End Get
        Set(ByVal value As String)
            _WINROOF_MAX = value
        End Set
    End Property

    ''' <summary>
    ''' The window group has no MIN pair. WINDOW_U_AVE and WINDOW_U_MAX must be numeric text, and
    ''' WINDOW_MAX is written as-is.
    ''' </summary>
    Public Property WINDOW_U_AVE() As String
        Get
            Return _WINDOW_U_AVE
        End Get
        Set(ByVal value As String)
            _WINDOW_U_AVE = value
        End Set
    End Property
    Public Property WINDOW_U_MAX() As String
        Get
            Return _WINDOW_U_MAX
        End Get
        Set(ByVal value As String)
            _WINDOW_U_MAX = value
        End Set
    End Property
    Public Property WINDOW_MAX() As String
        Get
            Return _WINDOW_MAX
        End Get
        Set(ByVal value As String)
            _WINDOW_MAX = value
        End Set
    End Property

    ''' <summary>
    ''' The roof-window group is written straight after the window group and, like it, has no MIN
    ''' pair.
    ''' </summary>
    Public Property ROOFWINDOW_U_AVE() As String
        Get
            Return _ROOFWINDOW_U_AVE
        End Get
        Set(ByVal value As String)
            _ROOFWINDOW_U_AVE = value
        End Set
    End Property
    Public Property ROOFWINDOW_U_MAX() As String
        Get
            Return _ROOFWINDOW_U_MAX
        End Get
        Set(ByVal value As String)
            _ROOFWINDOW_U_MAX = value
        End Set
    End Property
    Public Property ROOFWINDOW_MAX() As String
        Get
            Return _ROOFWINDOW_MAX
        End Get
        Set(ByVal value As String)
            _ROOFWINDOW_MAX = value
        End Set
    End Property
    ''' <summary>
    ''' The WINROOF MIN pair sits here among the window members. WriteCheck writes it in the MIN
    ''' section after the roof pair, and Serialise writes it alongside the other WINROOF members.
    ''' </summary>
    Public Property WINROOF_U_MIN() As String
        Get
            Return _WINROOF_U_MIN
        End Get
        Set(ByVal value As String)
            _WINROOF_U_MIN = value
        End Set
    End Property
    Public Property WINROOF_MIN() As String
        Get
            Return _WINROOF_MIN
        End Get
        Set(ByVal value As String)
            _WINROOF_MIN = value
        End Set
    End Property

    ''' <summary>
    ''' The three door groups (P, V and H) each have the full five members and appear in that order
    ''' in both WriteCheck and Serialise.
    ''' </summary>
    Public Property P_DOOR_U_AVE() As String
        Get
            Return _P_DOOR_U_AVE
        End Get
        Set(ByVal value As String)
            _P_DOOR_U_AVE = value
        End Set
    End Property
    Public Property P_DOOR_U_MAX() As String
        Get
            Return _P_DOOR_U_MAX
        End Get
        Set(ByVal value As String)
            _P_DOOR_U_MAX = value
        End Set
    End Property
    Public Property P_DOOR_MAX() As String
        Get
            Return _P_DOOR_MAX
        End Get
        Set(ByVal value As String)
            _P_DOOR_MAX = value
        End Set
    End Property
    Public Property P_DOOR_U_MIN() As String
        Get
            Return _P_DOOR_U_MIN
        End Get
        Set(ByVal value As String)
            _P_DOOR_U_MIN = value
        End Set
    End Property
    Public Property P_DOOR_MIN() As String
        Get
            Return _P_DOOR_MIN
        End Get
        Set(ByVal value As String)
            _P_DOOR_MIN = value
        End Set
    End Property

    Public Property V_DOOR_U_AVE() As String
        Get
            Return _V_DOOR_U_AVE
        End Get
        Set(ByVal value As String)
            _V_DOOR_U_AVE = value
        End Set
    End Property
    Public Property V_DOOR_U_MAX() As String
        Get
            Return _V_DOOR_U_MAX
        End Get
        Set(ByVal value As String)
            _V_DOOR_U_MAX = value
        End Set
    End Property
    Public Property V_DOOR_MAX() As String
        Get
            Return _V_DOOR_MAX
        End Get
        Set(ByVal value As String)
            _V_DOOR_MAX = value
        End Set
    End Property
    Public Property V_DOOR_U_MIN() As String
        Get
            Return _V_DOOR_U_MIN
        End Get
        Set(ByVal value As String)
            _V_DOOR_U_MIN = value
        End Set
    End Property
    Public Property V_DOOR_MIN() As String
        Get
            Return _V_DOOR_MIN
        End Get
        Set(ByVal value As String)
            _V_DOOR_MIN = value
        End Set
    End Property

    Public Property H_DOOR_U_AVE() As String
        Get
            Return _H_DOOR_U_AVE
        End Get
        Set(ByVal value As String)
            _H_DOOR_U_AVE = value
        End Set
    End Property
    Public Property H_DOOR_U_MAX() As String
        Get
            Return _H_DOOR_U_MAX
        End Get
        Set(ByVal value As String)
            _H_DOOR_U_MAX = value
        End Set
    End Property
    Public Property H_DOOR_MAX() As String
        Get
            Return _H_DOOR_MAX
        End Get
        Set(ByVal value As String)
            _H_DOOR_MAX = value
        End Set
    End Property
    Public Property H_DOOR_U_MIN() As String
        Get
            Return _H_DOOR_U_MIN
        End Get
        Set(ByVal value As String)
            _H_DOOR_U_MIN = value
        End Set
    End Property
    Public Property H_DOOR_MIN() As String
        Get
            Return _H_DOOR_MIN
        End Get
        Set(ByVal value As String)
            _H_DOOR_MIN = value
        End Set
    End Property

    'Skylight Section values 
    Public Property Q50_INF() As String
        Get
            Return _Q50_INF
        End Get
        Set(ByVal value As String)
            _Q50_INF = value
        End Set
    End Property
    ''' <summary>
    ''' This getter and the boolean properties below return the field as stored. The text forms are
    ''' produced only by the ToString helpers when WriteCheck calls them.
    ''' </summary>
    Public Property Q50_INF_CHECK() As Boolean
        Get
            Return _Q50_INF_CHECK
        End Get
        Set(ByVal value As Boolean)
            _Q50_INF_CHECK = value
        End Set
    End Property
    Public Property LIGHT_METERING() As Boolean
        Get
            Return _LIGHT_METERING
        End Get
        Set(ByVal value As Boolean)
            _LIGHT_METERING = value
        End Set
    End Property
    Public Property ACCRED_CONST() As Boolean
        Get
            Return _ACCRED_CONST
        End Get
        Set(ByVal value As Boolean)
            _ACCRED_CONST = value
        End Set
    End Property
    ''' <summary>
    ''' This property holds an ElecPowerFraction member. WriteCheck turns it into text through
    ''' ELEC_POWER_FACTORToString, while Serialise stores it with SerialiseEnum.
    ''' </summary>
    Public Property ELEC_POWER_FACTOR() As ElecPowerFraction
        Get
            Return _ELEC_POWER_FACTOR
        End Get
        Set(ByVal value As ElecPowerFraction)
            _ELEC_POWER_FACTOR = value
        End Set
    End Property
    Public Property LENI_CALC_CRIT2() As Boolean
        Get
            Return _LENI_CALC_CRIT2
        End Get
        Set(ByVal value As Boolean)
            _LENI_CALC_CRIT2 = value
        End Set
    End Property
    ''' <summary>
    ''' The rooflight group follows the same split as the others: its U values must be numeric text
    ''' for WriteCheck, and ROOFLIGHT_MAX is written verbatim.
    ''' </summary>
    Public Property ROOFLIGHT_U_AVE() As String
        Get
            Return _ROOFLIGHT_U_AVE
        End Get
        Set(ByVal value As String)
            _ROOFLIGHT_U_AVE = value
        End Set
    End Property
    Public Property ROOFLIGHT_U_MAX() As String
        Get
            Return _ROOFLIGHT_U_MAX
        End Get
        Set(ByVal value As String)
            _ROOFLIGHT_U_MAX = value
        End Set
    End Property
    Public Property ROOFLIGHT_MAX() As String
        Get
            Return _ROOFLIGHT_MAX
        End Get
        Set(ByVal value As String)
            _ROOFLIGHT_MAX = value
        End Set
    End Property
#End Region 'Properties

#Region "ToString overrides for Booleans"

    ''' <summary>
    ''' Yes/no text for the boolean flags comes from StringHelpers.BoolToYESNOString. These wrappers
    ''' take the value as an argument rather than reading the field, so WriteCheck passes the
    ''' matching property in.
    ''' </summary>
    Public Function Q50_INF_CHECKToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function
    Public Function ACCRED_CONSTToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function
    ''' <summary>
    ''' Unlike the yes/no flags, light metering is written as a number: True gives "0.95" and False
    ''' gives "1". The starting "1" is replaced on both branches, so it never reaches the output on
    ''' its own.
    ''' </summary>
    Public Function LIGHT_METERINGToString(ByVal bVal As Boolean) As String
        Dim sVal As String = "1"
        If bVal = True Then
            sVal = "0.95"
        Else
            sVal = "1"
        End If
        Return sVal
    End Function
    ''' <summary>
    ''' Asks ElecPowerFractionHelperMethods for the full text of the given member. If that helper
    ''' returns no text, the text of LessThanNoughtPointNine, the field's default member, is used
    ''' instead.
    ''' </summary>
    Public Function ELEC_POWER_FACTORToString(ByVal eVal As ElecPowerFraction) As String
        Dim sVal As String = ElecPowerFractionHelperMethods.ToFullString(eVal)
        If sVal = "" Then sVal = ElecPowerFractionHelperMethods.ToFullString(ElecPowerFraction.LessThanNoughtPointNine)
        Return sVal
    End Function
    Public Function LENI_CALC_CRIT2ToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function
#End Region 'ToString overrides

#Region "BRUKL Methods"

    ''' <summary>
    ''' Writes one keyword block to a writer that is already open: the header, the U-value groups,
    ''' the MIN section, two fixed S-VENT lines, the remaining flags and a closing line. Each U_AVE,
    ''' U_MAX and U_MIN string, plus Q50_INF, goes through CDbl and Format(..., "0.00"), both of
    ''' which follow the current culture. So "0.3" becomes "0.30" and "1.456" becomes "1.46". A
    ''' non-numeric string makes CDbl throw partway through, after earlier lines are already
    ''' written. The writer is neither flushed nor closed here.
    ''' </summary>
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim outString_ As String = ""
        ' The doubled quotes inside the literal produce the header "CHECK2" = CHECK2, with quote
        ' marks around the first word.
        outString_ = ("""CHECK2"" = CHECK2")
        oWrite.WriteLine(outString_)

        'U-values
        outString_ = ("WALL-U-AVE = " + Format(CDbl(WALL_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("WALL-U-MAX = " + Format(CDbl(WALL_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        ' The MAX members are appended without conversion, so whatever text they hold appears
        ' unchanged after the equals sign.
        outString_ = ("WALL-MAX = " + WALL_MAX)
        oWrite.WriteLine(outString_)

        ' The floor triple follows the wall triple, each as formatted U_AVE, formatted U_MAX, then
        ' the verbatim MAX value.
        outString_ = ("FLOOR-U-AVE = " + Format(CDbl(FLOOR_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("FLOOR-U-MAX = " + Format(CDbl(FLOOR_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("FLOOR-MAX = " + FLOOR_MAX)
        oWrite.WriteLine(outString_)

        ' Roof groups are written as ROOF, then P-ROOF, then F-ROOF, which differs from the order
        ' in which their fields are declared.
        outString_ = ("ROOF-U-AVE = " + Format(CDbl(ROOF_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOF-U-MAX = " + Format(CDbl(ROOF_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOF-MAX = " + ROOF_MAX)
        oWrite.WriteLine(outString_)

        outString_ = ("P-ROOF-U-AVE = " + Format(CDbl(P_ROOF_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("P-ROOF-U-MAX = " + Format(CDbl(P_ROOF_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("P-ROOF-MAX = " + P_ROOF_MAX)
        oWrite.WriteLine(outString_)

        outString_ = ("F-ROOF-U-AVE = " + Format(CDbl(F_ROOF_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("F-ROOF-U-MAX = " + Format(CDbl(F_ROOF_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("F-ROOF-MAX = " + F_ROOF_MAX)
        oWrite.WriteLine(outString_)

        'window roof Not used
        outString_ = ("WINROOF-U-AVE = " + Format(CDbl(WINROOF_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("WINROOF-U-MAX = " + Format(CDbl(WINROOF_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("WINROOF-MAX = " + WINROOF_MAX)
        oWrite.WriteLine(outString_)

        'window rooflights
        outString_ = ("WINDOW-U-AVE = " + Format(CDbl(WINDOW_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("WINDOW-U-MAX = " + Format(CDbl(WINDOW_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("WINDOW-MAX = " + WINDOW_MAX)
        oWrite.WriteLine(outString_)

        ' The roof-window group is formatted exactly like the window group above it.
        outString_ = ("ROOFWINDOW-U-AVE = " + Format(CDbl(ROOFWINDOW_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOFWINDOW-U-MAX = " + Format(CDbl(ROOFWINDOW_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOFWINDOW-MAX = " + ROOFWINDOW_MAX)
        oWrite.WriteLine(outString_)

        ' The rooflight group is written here, after the roof-window group and before the doors,
        ' even though its fields are declared last.
        outString_ = ("ROOFLIGHT-U-AVE = " + Format(CDbl(ROOFLIGHT_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOFLIGHT-U-MAX = " + Format(CDbl(ROOFLIGHT_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOFLIGHT-MAX = " + ROOFLIGHT_MAX)
        oWrite.WriteLine(outString_)

        ' The three door groups follow in P, V, H order, each as formatted AVE and MAX followed by
        ' the verbatim MAX.
        outString_ = ("P-DOOR-U-AVE = " + Format(CDbl(P_DOOR_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("P-DOOR-U-MAX = " + Format(CDbl(P_DOOR_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("P-DOOR-MAX = " + P_DOOR_MAX)
        oWrite.WriteLine(outString_)

        outString_ = ("V-DOOR-U-AVE = " + Format(CDbl(V_DOOR_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("V-DOOR-U-MAX = " + Format(CDbl(V_DOOR_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("V-DOOR-MAX = " + V_DOOR_MAX)
        oWrite.WriteLine(outString_)

        outString_ = ("H-DOOR-U-AVE = " + Format(CDbl(H_DOOR_U_AVE), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("H-DOOR-U-MAX = " + Format(CDbl(H_DOOR_U_MAX), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("H-DOOR-MAX = " + H_DOOR_MAX)
        oWrite.WriteLine(outString_)
        'ADDITIONAL U-MIN VALUES

        outString_ = ("WALL-U-MIN = " + Format(CDbl(WALL_U_MIN), "0.00"))
        ' The MIN section lists only the seven groups that have a MIN pair: wall, floor, roof,
        ' WINROOF and the three doors. Each is written as the formatted U_MIN followed by the
        ' verbatim MIN.
        oWrite.WriteLine(outString_)
        outString_ = ("WALL-MIN = " + WALL_MIN)
        oWrite.WriteLine(outString_)
        outString_ = ("FLOOR-U-MIN = " + Format(CDbl(FLOOR_U_MIN), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("FLOOR-MIN = " + FLOOR_MIN)
        oWrite.WriteLine(outString_)
        outString_ = ("ROOF-U-MIN = " + Format(CDbl(ROOF_U_MIN), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("ROOF-MIN = " + ROOF_MIN)
        oWrite.WriteLine(outString_)
        outString_ = ("WINROOF-U-MIN = " + Format(CDbl(WINROOF_U_MIN), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("WINROOF-MIN = " + WINROOF_MIN)
        oWrite.WriteLine(outString_)
        outString_ = ("P-DOOR-U-MIN = " + Format(CDbl(P_DOOR_U_MIN), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("P-DOOR-MIN = " + P_DOOR_MIN)
        oWrite.WriteLine(outString_)
        outString_ = ("V-DOOR-U-MIN = " + Format(CDbl(V_DOOR_U_MIN), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("V-DOOR-MIN = " + V_DOOR_MIN)
        oWrite.WriteLine(outString_)
        outString_ = ("H-DOOR-U-MIN = " + Format(CDbl(H_DOOR_U_MIN), "0.00"))
        oWrite.WriteLine(outString_)
        outString_ = ("H-DOOR-MIN = " + H_DOOR_MIN)
        oWrite.WriteLine(outString_)
        'bulk storage U-values
        outString_ = ("S-VENT-U-AVE = 0.0")
        ' The two S-VENT lines are fixed text with no backing member, so every block reports 0.0
        ' for them. That is one decimal, unlike the two-decimal U values.
        oWrite.WriteLine(outString_)
        outString_ = ("S-VENT-U-MAX = 0.0")
        oWrite.WriteLine(outString_)
        'Curing
        outString_ = ("Q50-INF = " + Format(CDbl(Q50_INF), "0.00"))
        ' Q50_INF is formatted like the U values, so the default "5" is written as 5.00, and
        ' non-numeric text throws at this point.
        oWrite.WriteLine(outString_)
        ' This writes the yes/no text of the flag, not the raw boolean that Serialise stores.
        outString_ = ("Q50-INF-CHECK = " + Q50_INF_CHECKToString(Q50_INF_CHECK))
        oWrite.WriteLine(outString_)
        ' This line carries the 0.95 or 1 factor from LIGHT_METERINGToString rather than yes/no
        ' text.
        outString_ = ("LIGHT-METERING = " + LIGHT_METERINGToString(LIGHT_METERING))
        oWrite.WriteLine(outString_)
        ' This line writes the helper's full text for the enum member, with the fallback member's
        ' text used when the helper returns none.
        outString_ = ("ELEC-POWER-FACTOR = " + ELEC_POWER_FACTORToString(ELEC_POWER_FACTOR))
        oWrite.WriteLine(outString_)
        ' The output key here is ACCRED-CONST-DETAILS, which differs from the property name and
        ' from the XML key used in Serialise.
        outString_ = ("ACCRED-CONST-DETAILS = " + ACCRED_CONSTToString(ACCRED_CONST))
        oWrite.WriteLine(outString_)
        outString_ = ("LENI-CALC-CRIT2 = " + LENI_CALC_CRIT2ToString(LENI_CALC_CRIT2))
        oWrite.WriteLine(outString_)
        ' This closes the block; the leading space and the two dots are written literally.
        outString_ = (" ..")
        oWrite.WriteLine(outString_)
    End Sub

#End Region 'BRUKL Methods

#Region "IXmlSerialise Implementation"

    ''' <summary>
    ''' Passes each of the 56 values to the wrapper under a key equal to its property name, using
    ''' underscores, unlike the hyphenated keys of WriteCheck. Strings and booleans go through the
    ''' Serialise overloads and the enum through SerialiseEnum. These key strings are literals, so
    ''' renaming a property does not rename its key.
    ''' </summary>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("WALL_U_AVE", WALL_U_AVE)
        node.Serialise("WALL_U_MAX", WALL_U_MAX)
        node.Serialise("WALL_MAX", WALL_MAX)
        node.Serialise("WALL_U_MIN", WALL_U_MIN)
        node.Serialise("WALL_MIN", WALL_MIN)

        ' Floor members are stored in the same order as the wall members: the AVE/MAX triple
        ' first, then the MIN pair.
        node.Serialise("FLOOR_U_AVE", FLOOR_U_AVE)
        node.Serialise("FLOOR_U_MAX", FLOOR_U_MAX)
        node.Serialise("FLOOR_MAX", FLOOR_MAX)
        node.Serialise("FLOOR_U_MIN", FLOOR_U_MIN)
        node.Serialise("FLOOR_MIN", FLOOR_MIN)

        node.Serialise("P_ROOF_U_AVE", P_ROOF_U_AVE)
        node.Serialise("P_ROOF_U_MAX", P_ROOF_U_MAX)
        node.Serialise("P_ROOF_MAX", P_ROOF_MAX)
        node.Serialise("F_ROOF_U_AVE", F_ROOF_U_AVE)
        node.Serialise("F_ROOF_U_MAX", F_ROOF_U_MAX)
        node.Serialise("F_ROOF_MAX", F_ROOF_MAX)

        node.Serialise("ROOF_U_AVE", ROOF_U_AVE)
        node.Serialise("ROOF_U_MAX", ROOF_U_MAX)
        node.Serialise("ROOF_MAX", ROOF_MAX)
        node.Serialise("ROOF_U_MIN", ROOF_U_MIN)
        node.Serialise("ROOF_MIN", ROOF_MIN)

        ' The WINROOF MIN pair is stored here with the rest of its group, although its fields are
        ' declared among the window members.
        node.Serialise("WINROOF_U_AVE", WINROOF_U_AVE)
        node.Serialise("WINROOF_U_MAX", WINROOF_U_MAX)
        node.Serialise("WINROOF_MAX", WINROOF_MAX)
        node.Serialise("WINROOF_U_MIN", WINROOF_U_MIN)
        node.Serialise("WINROOF_MIN", WINROOF_MIN)

        node.Serialise("WINDOW_U_AVE", WINDOW_U_AVE)
        node.Serialise("WINDOW_U_MAX", WINDOW_U_MAX)
        node.Serialise("WINDOW_MAX", WINDOW_MAX)
        node.Serialise("ROOFWINDOW_U_AVE", ROOFWINDOW_U_AVE)
        node.Serialise("ROOFWINDOW_U_MAX", ROOFWINDOW_U_MAX)
        node.Serialise("ROOFWINDOW_MAX", ROOFWINDOW_MAX)

        node.Serialise("P_DOOR_U_AVE", P_DOOR_U_AVE)
        node.Serialise("P_DOOR_U_MAX", P_DOOR_U_MAX)
        node.Serialise("P_DOOR_MAX", P_DOOR_MAX)
        node.Serialise("P_DOOR_U_MIN", P_DOOR_U_MIN)
        node.Serialise("P_DOOR_MIN", P_DOOR_MIN)
        node.Serialise("V_DOOR_U_AVE", V_DOOR_U_AVE)
        node.Serialise("V_DOOR_U_MAX", V_DOOR_U_MAX)
        node.Serialise("V_DOOR_MAX", V_DOOR_MAX)
        node.Serialise("V_DOOR_U_MIN", V_DOOR_U_MIN)
        node.Serialise("V_DOOR_MIN", V_DOOR_MIN)
        node.Serialise("H_DOOR_U_AVE", H_DOOR_U_AVE)
        node.Serialise("H_DOOR_U_MAX", H_DOOR_U_MAX)
        node.Serialise("H_DOOR_MAX", H_DOOR_MAX)
        node.Serialise("H_DOOR_U_MIN", H_DOOR_U_MIN)
        node.Serialise("H_DOOR_MIN", H_DOOR_MIN)

        node.Serialise("Q50_INF", Q50_INF)
        ' Booleans are passed as Boolean, not through the yes/no or 0.95/1 text that WriteCheck
        ' uses.
        node.Serialise("Q50_INF_CHECK", Q50_INF_CHECK)
        node.Serialise("LIGHT_METERING", LIGHT_METERING)
        node.Serialise("ACCRED_CONST", ACCRED_CONST)
        ' The enum goes through the generic SerialiseEnum call, not through the text produced by
        ' ELEC_POWER_FACTORToString.
        node.SerialiseEnum(Of ElecPowerFraction)("ELEC_POWER_FACTOR", ELEC_POWER_FACTOR)
        node.Serialise("LENI_CALC_CRIT2", LENI_CALC_CRIT2)

        ' Rooflight members are stored with U_MAX before U_AVE, the reverse of every other group.
        node.Serialise("ROOFLIGHT_U_MAX", ROOFLIGHT_U_MAX)
        node.Serialise("ROOFLIGHT_U_AVE", ROOFLIGHT_U_AVE)
        node.Serialise("ROOFLIGHT_MAX", ROOFLIGHT_MAX)
    End Sub

#End Region 'IXmlSerialise Implementation

End Class
