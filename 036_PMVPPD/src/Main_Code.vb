''' <summary>
''' Computes thermal comfort values and holds one zone's hourly results for a year. PMV turns
''' clothing, activity, air and radiant temperature, air speed and vapour pressure into a comfort
''' vote. It does this by iterating for clothing surface temperature and then subtracting heat-loss
''' terms. SVP gives a saturation vapour pressure from a temperature, and CumFreq and FmtStr help
''' with bin totals and resource-based messages. ZoneLoads fills its hourly dry-bulb, radiant,
''' humidity and occupancy series one day of 24 values at a time, while its PMV, PPD, frequency and
''' extreme-value members are plain storage assigned through setters.
''' </summary>
Public Module Main_Code

    ''' <summary>
    ''' Returns the project's resource manager, through which FmtStr reads its format strings.
    ''' </summary>
    Public ReadOnly Property RM As System.Resources.ResourceManager
        Get
            Return My.Resources.ResourceManager
        End Get
    End Property

    ''' <summary>
    ''' Offset that PMV adds to Celsius radiant and air temperatures to get Kelvin.
    ''' </summary>
    Public Const T0C As Double = 273.15

    ''' <summary>
    ''' Metabolic inputs are scaled by 58 per met. The result is the net heat production minus all
    ''' heat losses, multiplied by the sensitivity factor TS, so zero means the losses exactly
    ''' balance production.
    ''' </summary>
    Public Function PMV(ByVal clothing_clo As Double, _
                        ByVal metRate_met As Double, _
                        ByVal extWork_met As Double, _
                        ByVal dryBulb_oC As Double, _
                        ByVal MRT_oC As Double, _
                        ByVal relativeAirVelocity_MOverS As Double, _
                        ByVal partialVapourPressure_Pa As Double) As Double

        'Sub-routine for calculating Predicted Mean Vote

        'This program will solve Predicted Mean Vote equation for different combinations of air temperature, radiant temperature, humidity,
        'air velocities, activity levels and clothing.

        Dim iclo As Double
        Dim fcl As Double
        Dim M As Double
        Dim Mechanical As Double
        Dim MW As Double
        Dim TAA As Double
        Dim TDB As Double
        Dim TRA As Double
        Dim TCLA As Double
        Dim Pa As Double
        Dim hcf As Double
        Dim iclFcl As Double
        Dim iclFclTCLA As Double
        Dim xn As Double
        Dim xf As Double
        Const eps As Double = 0.001
        Dim hcn As Double
        Dim hc As Double
        Dim TCLT As Double
        Dim HL2 As Double
        Dim HL3 As Double
        Dim HL4 As Double
        Dim HL5 As Double
        Dim HL6 As Double
        Dim TS As Double
        Dim PMVResult As Double

        'Calculate clothing insulation and area factor from user defined clothing value
        iclo = 0.155 * clothing_clo

        ' The clothing area factor has a steeper slope for light clothing: 0.5 clo gives iclo
        ' 0.0775 and fcl 1.099975, while 1 clo gives iclo 0.155 and fcl 1.149975.
        If iclo <= 0.078 Then
            fcl = 1.0# + 1.29 * iclo
        Else
            fcl = 1.05 + 0.645 * iclo
        End If


        'Assumes that 'metabolic rate' and 'external work' quantities are per unit of
        'DuBois body surface area.  These can be supplied by user.

        M = metRate_met * 58.0#
        Mechanical = extWork_met * 58.0#
        ' MW is the net production after external work; 1.2 met with no work gives M = MW = 69.6.
        MW = M - Mechanical
        TAA = MRT_oC
        TDB = dryBulb_oC

        ' TCLA holds the air temperature in Kelvin despite its name, and the clothing surface
        ' iteration measures against it.
        TRA = TAA + T0C
        TCLA = TDB + T0C
        ' Forced-convection coefficient from air speed, for example about 3.83 at 0.1 m/s. A
        ' negative speed makes Math.Pow return NaN, which ends the loop at once and gives a NaN
        ' result.
        hcf = 12.1 * Math.Pow(relativeAirVelocity_MOverS, 0.5)
        Pa = partialVapourPressure_Pa      'Water vapor at dry bulb temp, TDB
        iclFcl = iclo * fcl
        iclFclTCLA = iclFcl * TCLA
        ' HL2 and HL3 are clothing factors reused on every pass. HL2 is overwritten after the loop
        ' with the sweating loss.
        HL2 = iclFcl * 3.96
        HL3 = iclFcl * 100.0
        ' Loop-invariant part of the heat-balance numerator; temperatures are divided by 100 so
        ' their fourth powers stay small.
        HL4 = 308.7 - 0.028 * MW + HL2 * Math.Pow((TRA / 100.0), 4)
        ' Starting guess in hundreds of Kelvin: at 22 °C and 1 clo it is (295.15 +
        ' 13.5/3.849)/100, about 2.987.
        xn = (TCLA + (35.5 - TDB) / (3.5 * (6.45 * iclo + 0.1))) / 100.0
        xf = xn
        Do
            ' Averaging the new estimate with the previous one damps oscillation; on the first
            ' pass both are equal, so the guess is unchanged.
            xf = (xf + xn) / 2
            ' The natural-convection coefficient grows with the surface-to-air temperature gap;
            ' the larger of it and hcf wins.
            hcn = 2.38 * Math.Pow(Math.Abs((xf * 100 - TCLA)), 0.25)
            hc = hcf
            If hcn > hcf Then
                hc = hcn
            End If
            ' Solves the heat balance for surface temperature, taking hc and the radiation term
            ' from the current guess.
            xn = (HL4 + iclFclTCLA * hc - HL2 * Math.Pow(xf, 4)) / (100 + HL3 * hc)
        Loop While Math.Abs(xn - xf) > eps

        ' The loop stops once successive estimates differ by at most 0.001, which is 0.1 K. hc
        ' keeps its last-pass value for HL6.
        TCLT = 100 * xn - T0C

        'heat loss by radiation
        HL5 = 3.96 * fcl * (Math.Pow(xn, 4) - Math.Pow((TRA / 100.0), 4))
        'Heat loss by convection
        HL6 = fcl * hc * (TCLT - TDB)

        ' The sensitivity factor falls with metabolic rate: M = 58 gives 0.303*exp(-2.088)+0.028,
        ' about 0.0655.
        TS = 0.303 * Math.Exp(-0.036 * M) + 0.028
        'Heat loss through sweating
        HL2 = 0.42 * (MW - 58.15)

        'Skin diffusion, sweating, latent and dry respiration, radiation and convection heat losses
        PMVResult = TS * (MW - 3.05 * 0.001 * (5733 - 6.99 * MW - Pa) - HL2 - 0.000017 * M * (5867 - Pa) - 0.0014 * M * (34 - TDB) - HL5 - HL6)

        Return PMVResult
    End Function


    ''' <summary>
    ''' Uses one fit at or above zero and another below. At t = 0, ln is 16.776 - 17.269 = -0.493,
    ''' giving about 0.610; at t = -10 it is about -1.347, giving about 0.260.
    ''' </summary>
    Public Function SVP(ByVal t As Double) As Double

        Const A1 As Double = 4098.02581925615
        Const b1 As Double = 16.7759672378777
        Const A2 As Double = 6133.87945507777
        Const b2 As Double = 21.962286184711

        Const T0 As Double = 273.15
        Dim lnSVP As Double = 0.0
        Dim returnResult As Double

        If t >= 0 Then
            lnSVP = b1 - A1 / (t + 237.3)
        Else
            lnSVP = b2 - A2 / (t + T0)
        End If

        ' Clamping the log to ±20 keeps Exp finite, between about 2.1e-9 and 4.9e8. It also
        ' catches the negative infinity produced at t = -273.15.
        If lnSVP < -20.0 Then lnSVP = -20.0
        If lnSVP > 20.0 Then lnSVP = 20.0
        returnResult = Math.Exp(lnSVP)

        Return returnResult

    End Function

    ''' <summary>
    ''' Adds freqArray items startIndex through endIndex inclusive onto whatever the target slot
    ''' already holds, without resetting it. Values 2, 4 and 1 added to a slot holding 3 leave 10.
    ''' If startIndex exceeds endIndex, nothing changes. Access is late-bound, so both arrays need
    ''' numeric items.
    ''' </summary>
    Public Sub CumFreq(ByRef CummArray As System.Array, ByVal freqArray As System.Array, ByVal CummArrayIndex As Integer, ByVal startIndex As Integer, ByVal endIndex As Integer)


        'call subprogram to calculate cummulative frequencies
        'cumFreq(cumm array, val array, cumm subscript, start, end)
        'by adding the frequency values at the low end of the bin zone e.g. -5 to 5 frequency is 
        'calculated from 5 to 0 and added to the high end of the bin zone (-1)

        For I As Integer = startIndex To endIndex
            CummArray(CummArrayIndex) = CummArray(CummArrayIndex) + freqArray(I)
        Next

    End Sub

    ''' <summary>
    ''' Fills placeholder {0} of a named resource format string. An unknown name makes GetString
    ''' return Nothing, and String.Format then throws ArgumentNullException.
    ''' </summary>
    Public Function FmtStr(ByVal ResourceString As String, _
                            ByVal InsertString1 As String) As String

        Dim FormatString As String

        FormatString = RM.GetString(ResourceString)
        Return String.Format(FormatString, InsertString1)
    End Function

    ''' <summary>
    ''' Two-value overload that fills {0} and {1}.
    ''' </summary>
    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString1 As String, ByVal InsertString2 As String) As String
        Dim FormatString As String

        FormatString = RM.GetString(ResourceString)
        Return String.Format(FormatString, InsertString1, InsertString2)
    End Function

End Module

Public Class ZoneLoads

    ''' <summary>
    ''' Each hourly array has 8761 slots, 0 to 8760. The addTo methods fill hours 1 to 8760 and
    ''' never touch slot 0.
    ''' </summary>
    Private DBArrayField(8760) As Double
    Private MRTArrayField(8760) As Double
    Private RHArrayField(8760) As Double
    Private OccArrayField(8760) As Boolean
    Private PMVArrayField(8760) As Double
    Private PPDArrayField(8760) As Double

    ''' <summary>
    ''' The frequency arrays have 12, 6, 10 and 10 slots, and nothing in this class fills them.
    ''' </summary>
    Private PMVFreqArrayField(11) As Integer
    Private PMVCumFreqArrayField(5) As Integer
    Private PPDFreqArrayField(9) As Integer
    Private PPDCumFreqArrayField(9) As Integer

    Private ZoneNameField As String
    Private GuidField As String
    Private IndexField As Integer
    ''' <summary>
    ''' Each extreme pairs a value with an hour index, and only the property setters assign them.
    ''' </summary>
    Private HighPMVValueField As Double
    Private HighPMVHourField As Integer
    Private LowPMVValueField As Double
    Private LowPMVHourField As Integer
    Private BestPMVValueField As Double
    Private BestPMVHourField As Integer
    Private WorstPMVValueField As Double
    Private WorstPMVHourField As Integer
    Private HighPPDValueField As Double
    Private HighPPDHourField As Integer
    Private LowPPDValueField As Double
    Private LowPPDHourField As Integer
    Private _FloorArea As Double
    Private _AveragePPD As Double

    Public Property FloorArea As Double
        Get
            Return _FloorArea
        End Get
        Set(value As Double)
            _FloorArea = value
        End Set
    End Property

    Public Property AveragePPD As Double
        Get
            Return _AveragePPD
        End Get
        Set(value As Double)
            _AveragePPD = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the field array itself, so callers can change elements but cannot replace the array.
    ''' </summary>
    Public ReadOnly Property DBArray As System.Array
        Get
            Return DBArrayField
        End Get
    End Property

    Public ReadOnly Property MRTArray As System.Array
        Get
            Return MRTArrayField
        End Get
    End Property

    Public ReadOnly Property RHArray As System.Array
        Get
            Return RHArrayField
        End Get
    End Property

    Public ReadOnly Property OccArray As System.Array

        Get
            Return OccArrayField
        End Get
    End Property

    Public Property ZoneName() As String
        Get
            Return ZoneNameField
        End Get
        Set(ByVal Value As String)
            ZoneNameField = Value
        End Set
    End Property

    Public Property [GUID]() As String

        Get
            Return GuidField
        End Get
        Set(ByVal Value As String)
            GuidField = Value
        End Set
    End Property

    Public Property Index() As Integer

        Get
            Return IndexField
        End Get
        Set(ByVal Value As Integer)
            IndexField = Value
        End Set
    End Property

    ''' <summary>
    ''' The stored field is a Double array, so any other kind of array fails the implicit cast with
    ''' InvalidCastException.
    ''' </summary>
    Public Property PMVArray() As System.Array
        Get
            Return PMVArrayField
        End Get
        Set(ByVal Value As System.Array)
            PMVArrayField = Value
        End Set
    End Property

    Public Property PPDArray() As System.Array
        Get
            Return PPDArrayField
        End Get
        Set(ByVal Value As System.Array)
            PPDArrayField = Value
        End Set
    End Property

    Public Property PMVFreqArray() As System.Array
        Get
            Return PMVFreqArrayField
        End Get
        Set(ByVal Value As System.Array)
            PMVFreqArrayField = Value
        End Set
    End Property

    Public Property PMVCumFreqArray() As System.Array
        Get
            Return PMVCumFreqArrayField
        End Get
        Set(ByVal Value As System.Array)
            PMVCumFreqArrayField = Value
        End Set
    End Property

    Public Property PPDFreqArray() As System.Array
        Get
            Return PPDFreqArrayField
        End Get
        Set(ByVal Value As System.Array)
            PPDFreqArrayField = Value
        End Set
    End Property

    Public Property PPDCumFreqArray() As System.Array
        Get
            Return PPDCumFreqArrayField
        End Get
        Set(ByVal Value As System.Array)
            PPDCumFreqArrayField = Value
        End Set
    End Property

    Public Property HighPMVValue() As Double
        Get
            Return HighPMVValueField
        End Get
        Set(ByVal Value As Double)
            HighPMVValueField = Value
        End Set
    End Property

    Public Property HighPMVHour() As Integer
        Get
            Return HighPMVHourField
        End Get
        Set(ByVal Value As Integer)
            HighPMVHourField = Value
        End Set
    End Property

    Public Property LowPMVValue() As Double
        Get
            Return LowPMVValueField
        End Get
        Set(ByVal Value As Double)
            LowPMVValueField = Value
        End Set
    End Property

    Public Property LowPMVHour() As Integer
        Get
            Return LowPMVHourField
        End Get
        Set(ByVal Value As Integer)
            LowPMVHourField = Value
        End Set
    End Property

    Public Property BestPMVValue() As Double
        Get
            Return BestPMVValueField
        End Get
        Set(ByVal Value As Double)
            BestPMVValueField = Value
        End Set
    End Property

    Public Property BestPMVHour() As Integer
        Get
            Return BestPMVHourField
        End Get
        Set(ByVal Value As Integer)
            BestPMVHourField = Value
        End Set
    End Property

    Public Property WorstPMVValue() As Double
        Get
            Return WorstPMVValueField
        End Get
        Set(ByVal Value As Double)
            WorstPMVValueField = Value
        End Set
    End Property

    Public Property WorstPMVHour() As Integer
        Get
            Return WorstPMVHourField
        End Get
        Set(ByVal Value As Integer)
            WorstPMVHourField = Value
        End Set
    End Property

    Public Property HighPPDValue() As Double
        Get
            Return HighPPDValueField
        End Get
        Set(ByVal Value As Double)
            HighPPDValueField = Value
        End Set
    End Property

    Public Property HighPPDHour() As Integer
        Get
            Return HighPPDHourField
        End Get
        Set(ByVal Value As Integer)
            HighPPDHourField = Value
        End Set
    End Property

    Public Property LowPPDValue() As Double
        Get
            Return LowPPDValueField
        End Get
        Set(ByVal Value As Double)
            LowPPDValueField = Value
        End Set
    End Property

    Public Property LowPPDHour() As Integer
        Get
            Return LowPPDHourField
        End Get
        Set(ByVal Value As Integer)
            LowPPDHourField = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies indices 1 to 24 of the input into hours (day*24)-23 through day*24. Day 1 fills hours
    ''' 1 to 24 and day 365 fills 8737 to 8760. Day 0, or any day above 365, throws
    ''' IndexOutOfRangeException, and so does an input shorter than index 24.
    ''' </summary>
    Sub addToDBArray(ByVal array As System.Array, ByVal day As Integer)

        Dim hourFrom As Integer
        Dim hourTo As Integer
        Dim arrayCount As Integer

        hourFrom = (day * 24) - 23
        hourTo = hourFrom + 23


        arrayCount = 1

        For I As Integer = hourFrom To hourTo

            DBArrayField(I) = array(arrayCount)
            arrayCount = arrayCount + 1

        Next

    End Sub

    ''' <summary>
    ''' Uses the same day-to-hour mapping as addToDBArray, for the radiant series.
    ''' </summary>
    Sub addToMRTArray(ByVal array As System.Array, ByVal day As Integer)

        Dim hourFrom As Integer
        Dim hourTo As Integer
        Dim arrayCount As Integer

        hourFrom = (day * 24) - 23
        hourTo = hourFrom + 23


        arrayCount = 1

        For I As Integer = hourFrom To hourTo

            MRTArrayField(I) = array(arrayCount)
            arrayCount = arrayCount + 1

        Next

    End Sub

    ''' <summary>
    ''' Uses the same day-to-hour mapping, for the humidity series.
    ''' </summary>
    Sub addToRHArray(ByVal array As System.Array, ByVal day As Integer)

        Dim hourFrom As Integer
        Dim hourTo As Integer
        Dim arrayCount As Integer

        hourFrom = (day * 24) - 23
        hourTo = hourFrom + 23

        arrayCount = 1

        For I As Integer = hourFrom To hourTo

            RHArrayField(I) = array(arrayCount)
            arrayCount = arrayCount + 1

        Next
    End Sub

    ''' <summary>
    ''' Uses the same mapping, but stores a flag: any value above zero, even 0.1, marks the hour
    ''' occupied, while zero or a negative value marks it unoccupied.
    ''' </summary>
    Sub addtoOccArray(ByVal array As System.Array, ByVal day As Integer)

        Dim hourFrom As Integer
        Dim hourTo As Integer
        Dim arrayCount As Integer

        hourFrom = (day * 24) - 23
        hourTo = hourFrom + 23


        arrayCount = 1

        For I As Integer = hourFrom To hourTo
            If array(arrayCount) > 0 Then
                OccArrayField(I) = True
            Else
                OccArrayField(I) = False
            End If
            arrayCount = arrayCount + 1

        Next

    End Sub


End Class
