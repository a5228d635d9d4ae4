''' <summary>
''' Holds one zone's illuminance-control settings, checks and clamps each value as it is set, and
''' turns the settings into a comma-separated function string. Numeric settings are kept in Single
''' fields but exposed as String properties. Unless noConvert is set, Converter transforms each
''' value on the way in and again on the way out, so a field can hold a different form from what
''' callers read. Under the gain method, efficiency and minimum percentage are derived from the
''' gains and the target illuminance; under the efficiency method, the gains are derived from
''' efficiency, target and minimum percentage instead. GenerateFunctionString picks its layout from
''' the mnemonic, so UpdateMnemonic has to run after the control type or calculation method changes.
''' </summary>
Public Class clsLCTIC
    ' identification of line in geometry file
    Private NameField As String
    ' Local variables of Illuminance Controls of zone
    Private ControlTypeField As String = FmtStr("LBL_NoControl")
    Private CalculationMethodField As String = FmtStr("LBL_GainMethod")
    ''' <summary>
    ''' Numeric fields hold values after the setters have converted them, or raw values when
    ''' noConvert is set; GenerateFunctionString and the ...Value functions read these fields
    ''' directly.
    ''' </summary>
    Private MinIlluminanceField As Single
    Private TargetIlluminanceField As Single
    Private EfficacyField As Single
    Private AreaCutOffField As Single
    Private PIRFactorField As Single
    Private MaintenanceFactorField As Single
    Private MaxGainField As Single
    Private MinGainField As Single
    Private EfficiencyField As Single
    Private TimerClockField As Boolean
    ''' <summary>
    ''' Kept between 0 and 100 by its setter; it is the share of MaxGainField that MinGainField
    ''' represents, so 20 with a max gain of 10 means a min gain of 2.
    ''' </summary>
    Private MinPercentageGainField As Single
    Private DisplayLightingGainField As Single
    Private ParasiticPowerField As Single
    Private UnoccupiedGainField As Single
    Private SkipField As Boolean
    Private MnemonicField As String
    Private LFuncStringField As String

    ' copy of converter
    Dim Converter As New TasConv.TasConverter

    Public Property Name As String
        Set(value As String)
            NameField = value
        End Set
        Get
            Return NameField
        End Get
    End Property

    Public Property ControlType As String
        Set(value As String)
            ' A value that isValidControlType rejects is dropped without any error, and the
            ' previous control type stays.
            If isValidControlType(value) Then
                ControlTypeField = value
            End If
        End Set
        Get
            Return ControlTypeField
        End Get
    End Property

    Public Property CalculationMethod As String
        Set(value As String)
            ' As with ControlType, a rejected value is ignored. Changing the method does not
            ' recompute gains or efficiency; they only change on the next set of a dependent
            ' property.
            If isValidCalcMethod(value) Then
                CalculationMethodField = value
            End If
        End Set
        Get
            Return CalculationMethodField
        End Get
    End Property

    Public Property MinIlluminance As String
        Get
            If noConvert Then
                Return MinIlluminanceField
            Else
                ' The getter passes code 111 with arguments 0, -1, the reverse of the setter's -1,
                ' 0, so stored and returned values go through opposite directions of the same
                ' conversion code.
                Return Converter.GetValueByValue(MinIlluminanceField, 111, 0, -1)
            End If
        End Get

        Set(value As String)
            Try
                ' value is a String compared with a number, so it is converted implicitly. A
                ' non-numeric string throws, the empty Catch swallows it, and the field keeps its
                ' old value. Negative input is stored as 0 without conversion; the other numeric
                ' setters follow the same pattern.
                If value < 0 Then
                    MinIlluminanceField = 0
                Else
                    If noConvert Then
                        MinIlluminanceField = value
                    Else
                        MinIlluminanceField = Converter.GetValueByValue(value, 111, -1, 0)
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property TargetIlluminance As String
        Get
            If noConvert Then
                Return TargetIlluminanceField
            Else
                Return Converter.GetValueByValue(TargetIlluminanceField, 111, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    TargetIlluminanceField = 0
                Else
                    If noConvert Then
                        TargetIlluminanceField = value
                    Else
                        TargetIlluminanceField = Converter.GetValueByValue(value, 111, -1, 0)
                    End If
                End If

                ' update efficiency
                If CalculationMethodField = FmtStr("LBL_GainMethod") Then
                    ' Under the gain method, efficiency is max gain per 100 units of target
                    ' illuminance: max gain 10 and target 500 give 10*100/500 = 2. A zero target
                    ' yields 0 instead of dividing by zero.
                    If TargetIlluminanceField = 0 Then
                        EfficiencyField = 0
                    Else
                        EfficiencyField = MaxGainField * 100 / TargetIlluminanceField
                    End If
                    ' update max gain
                ElseIf CalculationMethodField = FmtStr("LBL_EfficiencyMethod") Then
                    ' Under the efficiency method a new target flows into the gains: efficiency 2
                    ' and target 500 give max gain 2*500/100 = 10, and a min percentage of 20 then
                    ' gives min gain 10*20/100 = 2. Max gain must be set first because min gain is
                    ' computed from it.
                    MaxGainField = EfficiencyField * TargetIlluminanceField / 100
                    MinGainField = MaxGainField * MinPercentageGainField / 100
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property Efficacy As String
        Get
            If noConvert Then
                Return EfficacyField
            Else
                ' Efficacy uses conversion code 112, a different code from the illuminance values.
                Return Converter.GetValueByValue(EfficacyField, 112, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    EfficacyField = 0
                Else
                    If noConvert Then
                        EfficacyField = value
                    Else
                        EfficacyField = Converter.GetValueByValue(value, 112, -1, 0)
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property AreaCutOff As String
        Get
            If noConvert Then
                Return AreaCutOffField
            Else
                ' Area cut-off uses conversion code 81 and appears only in the mlclg and mlcle
                ' function strings.
                Return Converter.GetValueByValue(AreaCutOffField, 81, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    AreaCutOffField = 0
                Else
                    If noConvert Then
                        AreaCutOffField = value
                    Else
                        AreaCutOffField = Converter.GetValueByValue(value, 81, -1, 0)
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property PIRFactor As String
        Get
            ' PIRFactor is never unit-converted; the Single field is returned as a String by
            ' implicit conversion.
            Return PIRFactorField
        End Get

        Set(value As String)
            Try
                ' Clamped to the range 0 to 1, so "1.5" stores 1 and "-0.2" stores 0.
                If value < 0 Then
                    PIRFactorField = 0
                ElseIf value > 1 Then
                    PIRFactorField = 1
                Else
                    PIRFactorField = value
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property MaintenanceFactor As String
        Get
            Return MaintenanceFactorField
        End Get
        Set(value As String)
            Try
                ' Clamped to 0–1 the same way as PIRFactor, with no unit conversion.
                If value < 0 Then
                    MaintenanceFactorField = 0
                ElseIf value > 1 Then
                    MaintenanceFactorField = 1
                Else
                    MaintenanceFactorField = value
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property MaxGain As String
        Get
            If noConvert Then
                Return MaxGainField
            Else
                Return Converter.GetValueByValue(MaxGainField, 71, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    ' A negative max gain stores 0 and, under the gain method, also zeroes min
                    ' percentage and efficiency. This matches what the other branch produces for a
                    ' max gain of exactly 0.
                    MaxGainField = 0
                    ' update min percentage gain and efficiency
                    If CalculationMethodField = FmtStr("LBL_GainMethod") Then
                        MinPercentageGainField = 0
                        EfficiencyField = 0
                    End If
                Else
                    If noConvert Then
                        MaxGainField = value
                    Else
                        ' Code 71 is shared by max gain, min gain, display lighting gain,
                        ' parasitic power and unoccupied gain.
                        MaxGainField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                    ' update min percentage gain and efficiency
                    If CalculationMethodField = FmtStr("LBL_GainMethod") Then
                        If MaxGainField = 0 Then
                            MinPercentageGainField = 0
                        Else
                            ' This assigns through the MinPercentageGain property rather than the
                            ' field, so the result is clamped to 0–100: min gain 15 and max gain
                            ' 10 give 150, which is stored as 100.
                            MinPercentageGain = MinGainField * 100 / MaxGainField
                        End If

                        If TargetIlluminanceField = 0 Then
                            EfficiencyField = 0
                        Else
                            ' Efficiency is recomputed from the new max gain and the current
                            ' target. Under the efficiency method, setting max gain directly
                            ' leaves efficiency and min gain unchanged.
                            EfficiencyField = MaxGainField * 100 / TargetIlluminanceField
                        End If
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property MinGain As String
        Get
            If noConvert Then
                Return MinGainField
            Else
                Return Converter.GetValueByValue(MinGainField, 71, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    MinGainField = 0
                Else
                    If noConvert Then
                        MinGainField = value
                    Else
                        MinGainField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                End If

                '  update min percentage gain
                If CalculationMethodField = FmtStr("LBL_GainMethod") Then
                    ' Only the gain method derives min percentage from min gain. Under the
                    ' efficiency method, min gain is overwritten whenever efficiency, target or
                    ' min percentage is set.
                    If MaxGainField = 0 Then
                        MinPercentageGainField = 0
                    Else
                        MinPercentageGain = MinGainField * 100 / MaxGainField
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property Efficiency As String
        Get
            If noConvert Then
                Return EfficiencyField
            Else
                ' Efficiency uses conversion code 113.
                Return Converter.GetValueByValue(EfficiencyField, 113, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    EfficiencyField = 0
                Else
                    If noConvert Then
                        EfficiencyField = value
                    Else
                        EfficiencyField = Converter.GetValueByValue(value, 113, -1, 0)
                    End If
                End If

                ' update max gain and min gain if necessary
                If CalculationMethodField = FmtStr("LBL_EfficiencyMethod") Then
                    ' Setting efficiency under the efficiency method derives both gains again, max
                    ' gain first and then min gain from it: efficiency 3, target 400 and min
                    ' percentage 50 give max gain 12 and min gain 6.
                    MaxGainField = EfficiencyField * TargetIlluminanceField / 100
                    MinGainField = MaxGainField * MinPercentageGainField / 100
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property TimerClock As Boolean
        Get
            Return TimerClockField
        End Get
        Set(value As Boolean)
            TimerClockField = value
        End Set
    End Property

    Public Property MinPercentageGain As String
        Get
            ' Returned unconverted, as a plain percentage.
            Return MinPercentageGainField
        End Get
        Set(value As String)
            Try
                ' A percentage of max gain, clamped to 0–100: "120" stores 100.
                If value < 0 Then
                    MinPercentageGainField = 0
                ElseIf value > 100 Then
                    MinPercentageGainField = 100
                Else
                    MinPercentageGainField = value
                End If

                ' update max gain and min gain if necessary
                If CalculationMethodField = FmtStr("LBL_EfficiencyMethod") Then
                    ' Keeps min gain equal to the stored percentage of max gain after the
                    ' percentage changes.
                    If TargetIlluminanceField = 0 Then
                        MaxGainField = 0
                    Else
                        MaxGainField = EfficiencyField * TargetIlluminanceField / 100
                    End If
                    MinGainField = MaxGainField * MinPercentageGainField / 100
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property DisplayLightingGain As String
        Get
            If noConvert Then
                Return DisplayLightingGainField
            Else
                ' Display lighting gain is written into the nlcle, mlcle and plcle function
                ' strings.
                Return Converter.GetValueByValue(DisplayLightingGainField, 71, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    DisplayLightingGainField = 0
                Else
                    If noConvert Then
                        DisplayLightingGainField = value
                    Else
                        DisplayLightingGainField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property ParasiticPower As String
        Get
            If noConvert Then
                Return ParasiticPowerField
            Else
                ' Parasitic power appears only in the mlcle and plcle function strings.
                Return Converter.GetValueByValue(ParasiticPowerField, 71, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    ParasiticPowerField = 0
                Else
                    If noConvert Then
                        ParasiticPowerField = value
                    Else
                        ParasiticPowerField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                End If
            Catch
            End Try
        End Set
    End Property

    Public Property UnoccupiedGain As String
        Get
            If noConvert Then
                Return UnoccupiedGainField
            Else
                ' Unoccupied gain is used only by the plclg function string.
                Return Converter.GetValueByValue(UnoccupiedGainField, 71, 0, -1)
            End If
        End Get
        Set(value As String)
            Try
                If value < 0 Then
                    UnoccupiedGainField = 0
                Else
                    If noConvert Then
                        UnoccupiedGainField = value
                    Else
                        UnoccupiedGainField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If


                End If
            Catch
            End Try
        End Set
    End Property
    Public Property Skip As Boolean
        Get
            Return SkipField
        End Get
        Set(value As Boolean)
            SkipField = value
        End Set
    End Property
    Public Property Mnemonic As String
        Get
            Return MnemonicField
        End Get
        Set(value As String)
            MnemonicField = value
        End Set
    End Property

    Public Property LFuncString As String
        Get
            Return LFuncStringField
        End Get
        Set(value As String)
            LFuncStringField = value
        End Set
    End Property

    ''' <summary>
    ''' Sets the mnemonic that GenerateFunctionString switches on, using GetMnemonic with the stored
    ''' control type and calculation method.
    ''' </summary>
    Public Sub UpdateMnemonic()
        ' mnemonic is set according to combinaiton of control type and calculation method
        MnemonicField = GetMnemonic(ControlTypeField, CalculationMethodField)
    End Sub

    ''' <summary>
    ''' Builds LFuncString as the mnemonic, then ",0,", then that mnemonic's parameters in a fixed
    ''' order, using the stored fields rather than the converted property values. For example, nlcle
    ''' with PIR 1, efficacy 60, target 500, display gain 0, maintenance 1 and the 2010 efficacy
    ''' method gives "nlcle,0,1,60,500,0,1,0".
    ''' </summary>
    Public Sub GenerateFunctionString()
        Dim fs As String = ""
        Dim method As String = ""

        ' use calculation method for efficacy
        If CalculationMethodField = FmtStr("LBL_EfficacyNCM2010") Then
            ' method stays empty when the calculation method matches none of the four efficacy
            ' labels, so nlcle, mlcle and plcle strings would then end in a bare comma.
            method = "0"
        ElseIf CalculationMethodField = FmtStr("LBL_EfficacyNCMEng2013") Then
            method = "1"
        ElseIf CalculationMethodField = FmtStr("LBL_EfficacyNCMWal2014") Then
            method = "2"
        ElseIf CalculationMethodField = FmtStr("LBL_EfficacyNCM2021") Then
            method = "3"
        End If

        Dim daylightSwitch As String = "0"
        ' The timer clock flag becomes "1" or "0" and is written only into the plcle string.
        If TimerClockField Then
            daylightSwitch = "1"
        End If


        Select Case MnemonicField
            ' The "aaaaa" mnemonic produces an empty function string.
            Case "aaaaa"
                fs = ""
            Case "nlcle"
                fs = "nlcle"
                fs = fs & ",0," & PIRFactorField
                fs = fs & "," & EfficacyField
                fs = fs & "," & TargetIlluminanceField
                fs = fs & "," & DisplayLightingGainField
                fs = fs & "," & MaintenanceFactorField
                fs = fs & "," & method
            Case "mlclg"
                fs = "mlclg"
                ' The gain layouts mlclg and plclg share their first four parameters (min
                ' illuminance, target, max gain, min gain) and differ only in the last one.
                fs = fs & ",0," & MinIlluminanceField
                fs = fs & "," & TargetIlluminanceField
                fs = fs & "," & MaxGainField
                fs = fs & "," & MinGainField
                fs = fs & "," & AreaCutOffField
            Case "mlcle"
                fs = "mlcle"
                fs = fs & ",0," & PIRFactorField
                fs = fs & "," & EfficacyField
                fs = fs & "," & MinPercentageGainField
                fs = fs & "," & TargetIlluminanceField
                fs = fs & "," & AreaCutOffField
                fs = fs & "," & DisplayLightingGainField
                fs = fs & "," & ParasiticPowerField
                fs = fs & "," & MaintenanceFactorField
                fs = fs & "," & method
            Case "plclg"
                fs = "plclg"
                fs = fs & ",0," & MinIlluminanceField
                fs = fs & "," & TargetIlluminanceField
                fs = fs & "," & MaxGainField
                fs = fs & "," & MinGainField
                fs = fs & "," & UnoccupiedGainField
            Case "plcle"

                fs = "plcle"
                fs = fs & ",0," & PIRFactorField
                fs = fs & "," & EfficacyField
                fs = fs & "," & MinPercentageGainField
                fs = fs & "," & TargetIlluminanceField
                fs = fs & "," & MinIlluminanceField
                fs = fs & "," & ParasiticPowerField
                fs = fs & "," & daylightSwitch
                fs = fs & "," & DisplayLightingGainField
                fs = fs & "," & MaintenanceFactorField
                fs = fs & "," & method
            Case Else
                ' Any other mnemonic goes to ErrorAndExit, including one that is still Nothing
                ' because UpdateMnemonic was never called.
                ErrorAndExit()
        End Select

        LFuncStringField = fs
    End Sub

    ' this function used by both ic view and geo view
    Public Function MaxGainValue() As Single
        ' Returns the stored Single without unit conversion, unlike the MaxGain property.
        Return MaxGainField
    End Function

    Public Function MinGainValue() As Single
        ' Raw stored min gain, bypassing Converter.
        Return MinGainField
    End Function
    Public Function TargetIlluminanceValue() As Single
        ' Raw stored target illuminance, bypassing Converter.
        Return TargetIlluminanceField
    End Function
    Public Function MinIlluminanceValue() As Single
        ' Raw stored min illuminance, bypassing Converter.
        Return MinIlluminanceField
    End Function

End Class
