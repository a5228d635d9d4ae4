''' <summary>
''' Holds psychrometric helpers and the localisation lookup. Saturation vapour pressure underlies
''' the humidity-ratio conversions. WETBULB_FROM_HUMRAT inverts HUMRAT_FROM_WETBULB numerically by
''' calling XIter in a loop, starting from a closed-form guess built on ENTHALPY_FROM_HUMRAT. FmtStr
''' sets the thread UI culture from OurLanguage before each resource lookup, and OurLanguage reads
''' the registry only once and caches the culture name in LangString.
''' </summary>
Module modMisc
    Public rm As Resources.ResourceManager = My.Resources.ResourceManager

    Private Const g_PATMOS = 101.325
    Const ML = 2450.0         ' latent heat of vaporization (kJ/kg)
    Const CP = 1012.0         ' specific heat of dry air (J/kg.K)
    Const CPVAP = 1805.0      ' specific heat of vapor (J/kg.K)
    Const CPWAT = 4184.0      ' specific heat of liquid at 20 deg C (J/kg.K)

    Function HUMRAT_FROM_WETBULB(ByVal db As Double, ByVal wb As Double) As Double

        Dim humratwb, humrat25, humrat20 As Double

        ' At or below 90 the formula is applied directly. Above 90 the result is extrapolated
        ' linearly from the values at 85 and 90, e.g. wb = 92 gives h85 + 7 × (h90 − h85) / 5.
        If wb <= 90.0 Then
            humrat25 = SATURATED_VAPOUR_PRESSURE(wb)
            humratwb = 0.621945 * humrat25 / (g_PATMOS - humrat25)
            Dim hfg As Double
            Dim numerator As Double
            Dim denominator As Double
            ' ML is given per kJ, so it is multiplied by 1000 to match the J-based heat
            ' capacities.
            hfg = (ML * 1000.0 + (CPVAP - CPWAT) * wb)
            numerator = hfg * humratwb - CP * (db - wb)
            denominator = ML * 1000.0 + CPVAP * db - CPWAT * wb

            HUMRAT_FROM_WETBULB = numerator / denominator
        Else
            humrat20 = HUMRAT_FROM_WETBULB(db, 85.0)
            humrat25 = HUMRAT_FROM_WETBULB(db, 90.0)
            HUMRAT_FROM_WETBULB = humrat20 + (wb - 85.0) * (humrat25 - humrat20) / 5.0
        End If

    End Function
    ' enthalpy as a function of humidity ratio 
    Function ENTHALPY_FROM_HUMRAT(ByVal db As Double, ByVal humrat As Double) As Double
        Dim num, denom As Double

        ' Example: db = 20 and humrat = 0.01 give 20240 + 0.01 × (2450000 + 36100) = 45101.
        num = CP * db
        denom = ML * 1000.0 + CPVAP * db

        ENTHALPY_FROM_HUMRAT = num + humrat * denom


    End Function
    Function SATURATED_VAPOUR_PRESSURE(ByVal t As Double) As Double
        Dim C1 As Double
        Dim C2 As Double
        Dim C3 As Double
        Dim C4 As Double
        Dim C5 As Double
        Dim C6 As Double
        Dim C7 As Double
        Dim Tk As Double   ' kelvins
        Dim pws As Double  ' saturation pressure of water

        '  First convert temperature to kelvins
        Tk = t + 273.15
        ' Returns 0 at or below 0 K so that Math.Log never gets a non-positive argument;
        ' RELATIVE_HUMIDITY_FROM_HUMRAT checks for this zero before dividing.
        If Tk <= 0.0 Then
            SATURATED_VAPOUR_PRESSURE = 0.0
            Exit Function
        End If

        '  Next calculate saturation vapour pressure
        '  If temperature is below freezing, then the saturation vapour pressure
        '  over ice must be used (from equation 5 and table 1 from ASHRAE HoF 2005, p6.2)
        '  Otherwise, saturation vapour pressure over liquid water (ASHRAE Eqn 6)
        If (t < 0.0) Then
            '  Over ice
            C1 = -5674.5359E0
            C2 = 6.3925247E0
            C3 = -0.009677843E0
            C4 = 0.00000062215701E0
            C5 = 0.0000000020747825E0
            C6 = -0.0000000000009484024E0
            C7 = 4.1635019E0

            ' The polynomial is nested in Horner form; the two branches differ only in their
            ' coefficients and polynomial degree.
            pws = Math.Exp(C1 / Tk + C2 + Tk * (C3 + Tk * (C4 + Tk * (C5 + C6 * Tk))) + C7 * Math.Log(Tk))

        Else
            '  Over liquid water
            C1 = -5800.2206E0
            C2 = 1.3914993E0
            C3 = -0.048640239E0
            C4 = 0.000041764678E0
            C5 = -0.000000014452093E0
            C6 = 6.5459673E0

            pws = Math.Exp(C1 / Tk + C2 + Tk * (C3 + Tk * (C4 + C5 * Tk)) + C6 * Math.Log(Tk))

        End If


        ' Scaled by 0.001 so the result is on the same scale as g_PATMOS, from which callers
        ' subtract it.
        SATURATED_VAPOUR_PRESSURE = pws * 0.001

    End Function
    Function HUMRAT_FROM_RH(ByVal db As Double, ByVal rh As Double) As Double

        Dim pws As Double = SATURATED_VAPOUR_PRESSURE(db)
        Dim pv As Double = rh * 0.01 * pws
        Dim pdry As Double = g_PATMOS - pv
        ' Clamps the dry-air part so the ratio stays finite and positive when pv reaches or passes
        ' g_PATMOS.
        If pdry < 0.01 Then
            pdry = 0.01
        End If
        Return 0.621945 * pv / pdry

    End Function
    ' try an adjustment of the bounds to deal with curtailed humidities
    Function WETBULB_FROM_HUMRAT(ByVal db As Double, ByVal humrat As Double) As Double

        Dim l_wetbulb As Double
        WETBULB_FROM_HUMRAT = 0
        Dim it As Integer = 1
        Dim h As Double
        Dim discrim As Double
        Dim sqrt_discrim As Double
        Dim tmpAns As Double
        Dim aa, bb, cc As Double
        Dim u1, u2 As Double
        Dim r, s As Double

        h = ENTHALPY_FROM_HUMRAT(db, humrat)

        ' The starting guess comes from a cube-root formula on the enthalpy h; the constants are
        ' used as given.
        aa = 0.98855
        bb = (9362.5 - h) / aa
        bb = bb - 6802.7
        cc = 0.0 - 3.82572

        discrim = bb * bb / 4# + 202900000.0
        sqrt_discrim = Math.Sqrt(discrim)
        u1 = -(bb / 2) + sqrt_discrim
        ' Math.Pow returns NaN for a negative base with a fractional exponent, so a negative cube
        ' root is taken as minus the root of the magnitude.
        If (u1 < 0) Then r = 0 - Math.Pow(-u1, 1.0 / 3.0) Else r = Math.Pow(u1, 1.0 / 3.0)
        u2 = -(bb / 2) - sqrt_discrim
        If (u2 < 0) Then s = 0 - Math.Pow(-u2, 1.0 / 3.0) Else s = Math.Pow(u2, 1.0 / 3.0)
        tmpAns = r + s + cc

        Dim y0, y1, x0, x1 As Double

        ' Each pass gives XIter the humidity-ratio error at the current wet bulb, while y1 and x1
        ' start at 0 and carry the previous point between calls. The loop ends when XIter returns
        ' its input unchanged, which is its convergence signal, or after 1000 passes.
        Do
            l_wetbulb = tmpAns
            y0 = HUMRAT_FROM_WETBULB(db, l_wetbulb)
            tmpAns = XIter(humrat - y0, l_wetbulb, y1, x1, it)
            it = it + 1
        Loop Until l_wetbulb = tmpAns OrElse it > 1000
        WETBULB_FROM_HUMRAT = tmpAns

    End Function

    Function RELATIVE_HUMIDITY_FROM_HUMRAT(ByVal db As Double, ByVal humrat As Double) As Double

        '  First calculate vapour pressure for ts
        Dim vs As Double   ' vapour density
        Dim ps As Double   ' vapour pressure
        Dim pv As Double   ' vapour pressure
        Dim rh As Double   ' relative humidity

        vs = SATURATED_VAPOUR_PRESSURE(db)
        If (vs = 0) Then RELATIVE_HUMIDITY_FROM_HUMRAT = 0 : Exit Function
        ps = g_PATMOS * humrat / (0.621945 + humrat)
        rh = 100 * ps / vs
        RELATIVE_HUMIDITY_FROM_HUMRAT = rh

    End Function
    Function XIter(ByVal f0 As Double, ByVal x0 As Double, ByRef f1 As Double, _
                        ByRef x1 As Double, ByVal it As Integer) As Double
        Dim FNEW As Double
        Dim RTHAT As Double
        Dim slope As Double
        Dim tmp As Double
        Dim DERIV As Double

        RTHAT = 0.00001
        DERIV = 0.000000001
        tmp = 0.1

        ' Counts as converged when the step is below 1e-5 of |x0|, or of 1e-9 near zero. On the
        ' first call this applies only if f0 is already 0, since x1 holds no real previous point
        ' yet. Returning x0 itself lets the caller's equality test end its loop.
        If Math.Abs(x0 - x1) < RTHAT * Math.Max(Math.Abs(x0), DERIV) Then
            If it > 1 OrElse f0 = 0 Then
                x1 = x0 : f1 = f0
                XIter = x0
                Exit Function
            End If
        End If

        Select Case it
            Case Is > 1

                ' obtain a new approximation using secant method

                slope = (f1 - f0) / (x1 - x0)
                ' A flat secant falls back to the first-call step; because it is ByVal, this reset
                ' stays local.
                If slope = 0 Then
                    it = 1
                Else
                    FNEW = x0 - f0 / slope
                End If
        End Select

        ' First call: step 10% away from x0 (x0 = 20 gives 22), or use 0.1 when x0 is essentially
        ' zero.
        If it = 1 Then

            '  if we have no information yet, use a bracketing technique

            If Math.Abs(x0) > DERIV Then
                FNEW = x0 * (1 + tmp)
            Else
                FNEW = tmp
            End If
        End If

        ' Saves this point for the next call's secant.
        x1 = x0 : f1 = f0
        XIter = FNEW

    End Function
    Function YD_Day_From_Hour(h As Integer) As Integer

        ' Hours are 1-based within 24-hour days: h = 24 gives day 1, and h = 25 gives day 2.
        YD_Day_From_Hour = CInt(Math.Floor((h - 1) / 24) + 1)

    End Function
    Function YD_Hour_From_Hour(h As Integer) As Integer

        Dim ad As Integer = YD_Day_From_Hour(h)
        ' h = 25 gives 25 − 24 = 1 and h = 48 gives 24, so results run from 1 to 24.
        YD_Hour_From_Hour = h - (ad - 1) * 24

    End Function
    ' localization routines
    Public Function FmtStr(ByVal ResourceString As String) As String

        ' ResourceManager.GetString without a culture argument uses the thread's CurrentUICulture,
        ' which is why that is set first.
        SetLanguage()
        Return rm.GetString(ResourceString)

    End Function
    Public Function FmtStr(ByVal ResourceString As String, ByVal InsertString As String) As String

        SetLanguage()
        Return String.Format(rm.GetString(ResourceString), InsertString)

    End Function
    Public Sub SetLanguage()

        System.Threading.Thread.CurrentThread.CurrentUICulture = Globalization.CultureInfo.GetCultureInfo(OurLanguage())

    End Sub
    Private LangString As String

    Public Function OurLanguage() As String

        ' The registry is read only on the first call; later calls return the cached LangString.
        If String.IsNullOrEmpty(LangString) Then

            ' TASLanguageEnum
            ' 0x04 - Chinese SIMPLIFIED
            ' 0x09 - English (United Kingdom)
            ' 0x07 - German
            ' 0x19 - Russian
            ' 0x10 - Italian

            ' default to English
            Dim l_lng As Integer = 0

            ' CreateSubKey opens the key, or creates it if it is absent. A missing Language value
            ' yields 0, which falls through to the en-GB default.
            Dim mRegKey As Microsoft.Win32.RegistryKey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\CYDAFEN\TasManager\Language")
            If Not mRegKey Is Nothing Then
                l_lng = mRegKey.GetValue("Language", 0)
                mRegKey.Close()
            End If

            ' Only the low byte selects the language; for example, &H107 masks to 7 and gives
            ' de-DE.
            Select Case (l_lng And &HFF)
                Case 4
                    LangString = "zh-CHS"
                Case &H9
                    LangString = "en-GB"
                Case &H7
                    LangString = "de-DE"
                Case &H19
                    LangString = "ru-RU"
                Case &H10
                    LangString = "it-IT"
                Case Else
                    LangString = "en-GB"
            End Select

        End If

        OurLanguage = LangString

    End Function


End Module
