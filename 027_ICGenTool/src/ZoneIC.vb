''' <summary>
''' Holds one zone's internal-condition inputs for the main form's zone grid: occupancy, equipment,
''' lighting, ventilation, infiltration, pollutant, hot-water and emitter values, plus named
''' schedule profiles with their GUIDs. Numeric values are stored as Doubles but exposed as String
''' properties, so each setter converts the text and drops input it cannot convert. Many getters and
''' setters pass values through Converter unless noConvert is set, and many getters round with Rnd4.
''' Several setters keep linked values consistent: persons and area per person, DHW per person and
''' per area, and lights per area from light level and efficiency. Profile setters loop on the main
''' form's name checks and prompts until the name is accepted or pasting aborts, and ValuesAreOK
''' screens every Double field before the zone is used.
''' </summary>
Public Class ZoneIC
    Private IgnoreField As Boolean = False
    Private ZoneNameField As String
    Private ZoneGUIDField As String
    Private ZoneAreaField As Double
    Private ZoneVolumeField As Double
    Private NumPeopleField As Double = 0.0#
    ''' <summary>
    ''' Per-occupant gains start at 75 sensible and 55 latent in the stored basis, and the getters
    ''' convert them for display like any value a user enters.
    ''' </summary>
    Private SensGainPerOccField As Double = 75.0#
    Private LatnGainPerOccField As Double = 55.0#
    Private EquipLatentField As Double = 0.0#
    Private EquipSensibleField As Double = 0.0#
    Private EquipLatentAreaField As Double = 0.0#
    Private EquipSensibleAreaField As Double = 0.0#
    Private LightAdditionalGainField As Double = 0.0#
    Private LightLevelField As Double = 0.0#
    Private LightGainField As Double = 0.0#
    Private FreshAirField As Double = 0.0#
    Private FreshAirACHField As Double = 0.0#
    Private InfiltrationField As Double = 0.0#
    Private PollutantPerAreaField As Double = 0.0#
    Private PollutantPerPersonField As Double = 0.0#
    ''' <summary>
    ''' Has no initializer, so it starts False, and pollutant values are read and written on the
    ''' non-volume path until PollutantByVolume is set.
    ''' </summary>
    Private PollutantByVolumeField As Boolean
    'OIT
    Private CoolEmitterRadPropField As Double = 0.0#
    ''' <summary>
    ''' The view coefficients start at fixed non-zero defaults while the radiant proportions start
    ''' at 0. All four setters keep the values within 0 to 1 inclusive.
    ''' </summary>
    Private CoolEmitterViewCoeffField As Double = 0.519
    Private HeatEmitterRadPropField As Double = 0.0#
    Private HeatEmitterViewCoeffField As Double = 0.248
    'Profiles
    Private OccProfileField As String = FmtStr("LBL_9to5")
    Private OccProfileGUIDField As String = Nothing
    Private EqSensProfileField As String = FmtStr("LBL_9to5")
    Private EqSensProfileGUIDField As String = Nothing
    Private EqLatProfileField As String = FmtStr("LBL_9to5")
    Private EqLatProfileGUIDField As String = Nothing
    Private LightsProfileField As String = FmtStr("LBL_9to5")
    Private LightsProfileGUIDField As String = Nothing
    Private VentProfileField As String = FmtStr("LBL_8to6")
    Private VentProfileGUIDField As String = Nothing
    Private PollProfileField As String = FmtStr("LBL_9to5")
    Private PollProfileGUIDField As String = Nothing
    ''' <summary>
    ''' Both thermostat defaults are formatted with 24 and 20. The constructors replace these with
    ''' 75 and 68 when myUnitsSystem is 1.
    ''' </summary>
    Private ThermULProfileField As String = FmtStr("FMT_ExampleCooling", 24)
    Private ThermULProfileGUIDField As String = Nothing
    Private ThermLLProfileField As String = FmtStr("FMT_ExampleHeating", 20)
    Private ThermLLProfileGUIDField As String = Nothing
    Private HumProfileField As String = FmtStr("LBL_NoHumidification")
    Private HumProfileGUIDField As String = Nothing
    Private DehumProfileField As String = FmtStr("LBL_NoDehumidification")
    Private DehumProfileGUIDField As String = Nothing
#Region "Derived Variables"
    ''' <summary>
    ''' The setters keep these linked values consistent. PersonsPerAreaField and AreaPerPersonField
    ''' are either reciprocals or both 0, and DHWPerAreaField follows DHWPerPersonField through
    ''' them.
    ''' </summary>
    Private AreaPerPersonField As Double = 0.0#
    Private PersonsPerAreaField As Double = 0.0#
    Private LightsPerAreaField As Double = 0.0#
    Private DHWPerPersonField As Double = 0.0#
    Private DHWPerAreaField As Double = 0.0#
    Private MZICField As Boolean = False
#End Region
    ''' <summary>
    ''' Getter returns the raw Double, implicitly converted to String, with no unit conversion or
    ''' rounding. A negative value is rejected with a message and the field is left unchanged.
    ''' </summary>
    Public Property LightAdditionalGain As String
        Get
            Return LightAdditionalGainField
        End Get
        Set(ByVal value As String)
            Try
                ' Comparing the String with 0 forces a numeric conversion. Text that is not a
                ' number throws here, and the Catch leaves the field as it was without any
                ' message.
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    LightAdditionalGainField = value
                End If
            Catch
                Return
            End Try

        End Set
    End Property
    ''' <summary>
    ''' The getter converts the stored value with code 71, the same code used by LightsPerArea and
    ''' the per-area equipment gains. It then rounds with Rnd4.
    ''' </summary>
    Public Property PersonsPerArea As String
        Get
            Dim val As Double
            If noConvert Then
                val = PersonsPerAreaField
            Else
                val = Converter.GetValueByValue(PersonsPerAreaField, 71, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                ' A negative value is clamped to 0 after the message, rather than rejected, so a
                ' negative entry clears the occupancy pair instead of leaving it unchanged.
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                    value = 0
                End If
                ' Zeroing clears both directions of the pair. DHWPerAreaField is cleared only when
                ' a per-person DHW rate exists, so a DHW value entered directly per area survives
                ' clearing occupancy.
                If value = 0 Then
                    PersonsPerAreaField = 0
                    AreaPerPersonField = 0
                    If DHWPerPersonField <> 0 Then DHWPerAreaField = 0
                Else
                    If noConvert Then
                        PersonsPerAreaField = value
                    Else
                        PersonsPerAreaField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                    ' This guard avoids dividing by a converted value of 0. Example with
                    ' noConvert: 0.1 gives AreaPerPerson 10, and with DHWPerPerson 5, DHWPerArea
                    ' becomes 5 × 0.1 = 0.5.
                    If PersonsPerAreaField = 0 Then
                        AreaPerPersonField = 0
                    Else
                        AreaPerPersonField = 1.0# / PersonsPerAreaField
                        DHWPerAreaField = DHWPerPersonField * PersonsPerAreaField
                    End If
                End If

                ' Refreshes the grid so the linked AreaPerPerson and DHW columns show their
                ' recomputed values. The refresh is skipped while theMainForm.isPasting is True.
                If theMainForm.isPasting = False Then theMainForm.dgvZones.Refresh()
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Mirror of PersonsPerArea, using conversion code 81 instead of 71. Writing either property
    ''' recomputes the other as its reciprocal.
    ''' </summary>
    Public Property AreaPerPerson As String
        Get
            Dim val As Double
            If noConvert Then
                val = AreaPerPersonField
            Else
                val = Converter.GetValueByValue(AreaPerPersonField, 81, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                ' Negative values are clamped to 0, which sends the input down the zero branch and
                ' clears both members of the pair.
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                    value = 0
                End If
                If value = 0 Then
                    PersonsPerAreaField = 0
                    AreaPerPersonField = 0
                    If DHWPerPersonField <> 0 Then DHWPerAreaField = 0
                Else
                    If noConvert Then
                        AreaPerPersonField = value
                    Else
                        AreaPerPersonField = Converter.GetValueByValue(value, 81, -1, 0)
                    End If
                    ' Example with noConvert: 20 gives PersonsPerArea 0.05. With DHWPerPerson 4,
                    ' DHWPerArea becomes 4 × 0.05 = 0.2.
                    PersonsPerAreaField = 1.0# / AreaPerPersonField
                    DHWPerAreaField = DHWPerPersonField * PersonsPerAreaField
                End If
                If theMainForm.isPasting = False Then theMainForm.dgvZones.Refresh()
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Stored directly from user input. A later write to LightLevel or LightEfficiency overwrites
    ''' this field whenever the efficiency value is non-zero.
    ''' </summary>
    Public Property LightsPerArea As String
        Get
            Dim val As Double
            If noConvert Then
                val = LightsPerAreaField
            Else
                val = Converter.GetValueByValue(LightsPerAreaField, 71, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                    value = 0
                End If
                If noConvert Then
                    LightsPerAreaField = value
                Else
                    LightsPerAreaField = Converter.GetValueByValue(value, 71, -1, 0)
                End If
                If theMainForm.isPasting = False Then theMainForm.dgvZones.Refresh()
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The per-person hot-water rate is converted with code 102. Setting it recomputes the per-area
    ''' rate from the current PersonsPerArea.
    ''' </summary>
    Public Property DHWPerPerson As String
        Get
            Dim val As Double
            If noConvert Then
                val = DHWPerPersonField
            Else
                val = Converter.GetValueByValue(DHWPerPersonField, 102, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                    value = 0
                End If
                ' The value is converted before it is stored, so both DHW fields stay in the
                ' stored basis.
                If noConvert = False Then
                    value = Converter.GetValueByValue(value, 102, -1, 0)
                End If
                DHWPerPersonField = value
                If value = 0 Then
                    DHWPerAreaField = 0
                Else
                    ' Example: 40 with PersonsPerArea 0.1 gives DHWPerArea 4. When PersonsPerArea
                    ' is 0, DHWPerArea becomes 0 while the per-person value is kept.
                    DHWPerAreaField = value * PersonsPerAreaField
                End If
                If theMainForm.isPasting = False Then theMainForm.dgvZones.Refresh()
            Catch
                Return
            End Try
        End Set
    End Property
    Public Property DHWPerArea As String
        Get
            Dim val As Double
            If noConvert Then
                val = DHWPerAreaField
            Else
                ' Converts the volume part with code 102, then divides by one area unit converted
                ' with code 81, which turns the stored per-area rate into the displayed per-area
                ' units.
                val = Converter.GetValueByValue(DHWPerAreaField, 102, 0, -1) / Converter.GetValueByValue(1, 81, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                    value = 0
                End If
                If noConvert = False Then
                    ' Reverses the getter's conversion by converting the volume part back and
                    ' multiplying by one converted area unit, so that a read after a write returns
                    ' the entered value.
                    value = Converter.GetValueByValue(value, 102, -1, 0) * Converter.GetValueByValue(1, 81, 0, -1)
                End If
                DHWPerAreaField = value
                If value = 0 Then
                    DHWPerPersonField = 0
                Else
                    ' Example: 0.5 with AreaPerPerson 10 gives DHWPerPerson 5. When AreaPerPerson
                    ' is 0, DHWPerPerson becomes 0 and DHWPerArea keeps the entered value.
                    DHWPerPersonField = value * AreaPerPersonField
                End If
                If theMainForm.isPasting = False Then theMainForm.dgvZones.Refresh()
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' The name is stored only once UsedHumidistatProfileName accepts it. Otherwise LoadProfOption
    ''' is shown with a formatted message and the check runs again.
    ''' </summary>
    Public Property HumProfile As String
        Get
            Return HumProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            ' The value is not changed inside the loop. It ends only when the main form's check
            ' starts accepting the same name, or when abortPasting is set, in which case the
            ' property exits without storing anything.
            Do While acceptable = False
                If theMainForm.UsedHumidistatProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidHumidProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    HumProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store, independent of HumProfile. Setting one does not update the other.
    ''' </summary>
    Public Property HumGUID As String
        Get
            Return HumProfileGUIDField
        End Get
        Set(ByVal value As String)
            HumProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Same loop as HumProfile, checking the same humidistat name list and using the same
    ''' invalid-name message.
    ''' </summary>
    Public Property DehumProfile As String
        Get
            Return DehumProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedHumidistatProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidHumidProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    DehumProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the dehumidification profile GUID. It is not synchronised with DehumProfile.
    ''' </summary>
    Public Property DehumGUID As String
        Get
            Return DehumProfileGUIDField
        End Get
        Set(ByVal value As String)
            DehumProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Same accept-or-prompt loop, but checked against the thermostat profile names.
    ''' SetClngProfNoCheck writes this same field without the check.
    ''' </summary>
    Public Property ThermULProfile As String
        Get
            Return ThermULProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedThermostatProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidThermProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    ThermULProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the upper-limit thermostat GUID.
    ''' </summary>
    Public Property ThermULGUID As String
        Get
            Return ThermULProfileGUIDField
        End Get
        Set(ByVal value As String)
            ThermULProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Thermostat-name loop for the lower-limit profile. SetHtngProfNoCheck writes this same field
    ''' without the check.
    ''' </summary>
    Public Property ThermLLProfile As String
        Get
            Return ThermLLProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedThermostatProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidThermProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    ThermLLProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the lower-limit thermostat GUID.
    ''' </summary>
    Public Property ThermLLGUID As String
        Get
            Return ThermLLProfileGUIDField
        End Get
        Set(ByVal value As String)
            ThermLLProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' This setter and the equipment, lights, ventilation and pollutant profile setters all check
    ''' against the gain profile name list with the same prompt-and-abort loop.
    ''' </summary>
    Public Property OccProfile As String
        Get
            Return OccProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedGainProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidGainProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    OccProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the occupancy profile GUID.
    ''' </summary>
    Public Property OccGUID As String
        Get
            Return OccProfileGUIDField
        End Get
        Set(ByVal value As String)
            OccProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Gain-list check for the sensible equipment profile name.
    ''' </summary>
    Public Property EqSensProfile As String
        Get
            Return EqSensProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedGainProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidGainProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    EqSensProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the sensible equipment profile GUID.
    ''' </summary>
    Public Property EqSensGUID As String
        Get
            Return EqSensProfileGUIDField
        End Get
        Set(ByVal value As String)
            EqSensProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Gain-list check for the latent equipment profile name.
    ''' </summary>
    Public Property EqLatProfile As String
        Get
            Return EqLatProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedGainProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidGainProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    EqLatProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the latent equipment profile GUID.
    ''' </summary>
    Public Property EqLatGUID As String
        Get
            Return EqLatProfileGUIDField
        End Get
        Set(ByVal value As String)
            EqLatProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Gain-list check for the lighting profile name.
    ''' </summary>
    Public Property LightsProfile As String
        Get
            Return LightsProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedGainProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidGainProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    LightsProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the lighting profile GUID.
    ''' </summary>
    Public Property LightsGUID As String
        Get
            Return LightsProfileGUIDField
        End Get
        Set(ByVal value As String)
            LightsProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' The ventilation profile is also validated against the gain profile names, not a separate
    ''' list.
    ''' </summary>
    Public Property VentProfile As String
        Get
            Return VentProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedGainProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidGainProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    VentProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the ventilation profile GUID.
    ''' </summary>
    Public Property VentGUID As String
        Get
            Return VentProfileGUIDField
        End Get
        Set(ByVal value As String)
            VentProfileGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' The pollutant profile is likewise validated against the gain profile names.
    ''' </summary>
    Public Property PollProfile As String
        Get
            Return PollProfileField
        End Get
        Set(ByVal value As String)
            Dim acceptable As Boolean = False
            Do While acceptable = False
                If theMainForm.UsedGainProfileName(value) = False Then
                    theMainForm.LoadProfOption(FmtStr("FMT_InvalidGainProfileName", value))
                    If theMainForm.abortPasting Then
                        acceptable = True
                        Exit Property
                    End If
                Else
                    acceptable = True
                    PollProfileField = value
                End If
            Loop
        End Set
    End Property
    ''' <summary>
    ''' Plain store for the pollutant profile GUID.
    ''' </summary>
    Public Property PollGUID As String
        Get
            Return PollProfileGUIDField
        End Get
        Set(ByVal value As String)
            PollProfileGUIDField = value
        End Set
    End Property
    Public Property Ignore As Boolean
        Get
            Return IgnoreField
        End Get
        Set(value As Boolean)
            IgnoreField = value
        End Set
    End Property
    Public Property ZoneName As String
        Get
            Return ZoneNameField
        End Get
        Set(ByVal value As String)
            ZoneNameField = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only value that is set only by the four-argument constructor. It is converted with code
    ''' 81 and formatted with the fixed-point "F" format rather than Rnd4.
    ''' </summary>
    Public ReadOnly Property Area As String
        Get
            If noConvert Then
                Return ZoneAreaField.ToString("F")
            Else
                Return Converter.GetValueByValue(ZoneAreaField, 81, 0, -1).ToString("F")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Read-only value converted with code 82 and formatted like Area.
    ''' </summary>
    Public ReadOnly Property Volume As String
        Get
            If noConvert Then
                Return ZoneVolumeField.ToString("F")
            Else
                Return Converter.GetValueByValue(ZoneVolumeField, 82, 0, -1).ToString("F")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Read-only value filled only by the four-argument constructor. It stays Nothing after the
    ''' parameterless constructor.
    ''' </summary>
    Public ReadOnly Property ZoneGUID As String
        Get
            Return ZoneGUIDField
        End Get
    End Property
    ''' <summary>
    ''' No unit conversion or rounding is applied. A negative value is rejected with a message and
    ''' the previous count is kept, unlike PersonsPerArea, which clamps to 0.
    ''' </summary>
    Public Property NumPeople As String
        Get
            Return NumPeopleField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    NumPeopleField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Converted with code 101 in both directions. A negative value is rejected and the field is
    ''' left unchanged.
    ''' </summary>
    Public Property SensibleGainPerOccupant As String
        Get
            Dim val As Double
            If noConvert Then
                val = SensGainPerOccField
            Else
                val = Converter.GetValueByValue(SensGainPerOccField, 101, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        SensGainPerOccField = value
                    Else
                        SensGainPerOccField = Converter.GetValueByValue(value, 101, -1, 0)
                    End If
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same handling as SensibleGainPerOccupant, applied to the latent field.
    ''' </summary>
    Public Property LatentGainPerOccupant As String
        Get
            Dim val As Double
            If noConvert Then
                val = LatnGainPerOccField
            Else
                val = Converter.GetValueByValue(LatnGainPerOccField, 101, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        LatnGainPerOccField = value
                    Else
                        LatnGainPerOccField = Converter.GetValueByValue(value, 101, -1, 0)
                    End If
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Absolute equipment gain with no conversion or rounding. A negative value is rejected.
    ''' </summary>
    Public Property EquipmentSensibleGain As String
        Get
            Return EquipSensibleField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    EquipSensibleField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Absolute latent equipment gain, handled like EquipmentSensibleGain.
    ''' </summary>
    Public Property EquipmentLatentGain As String
        Get
            Return EquipLatentField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    EquipLatentField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Per-area equipment gain converted with code 71, like the other per-area values.
    ''' </summary>
    Public Property EquipmentSensibleGainArea As String
        Get
            Dim val As Double
            If noConvert Then
                val = EquipSensibleAreaField
            Else
                val = Converter.GetValueByValue(EquipSensibleAreaField, 71, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        EquipSensibleAreaField = value
                    Else
                        EquipSensibleAreaField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Per-area latent equipment gain, handled like EquipmentSensibleGainArea.
    ''' </summary>
    Public Property EquipmentLatentGainArea As String
        Get
            Dim val As Double
            If noConvert Then
                val = EquipLatentAreaField
            Else
                val = Converter.GetValueByValue(EquipLatentAreaField, 71, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        EquipLatentAreaField = value
                    Else
                        EquipLatentAreaField = Converter.GetValueByValue(value, 71, -1, 0)
                    End If
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Converted with code 111. Setting it recomputes LightsPerArea from the stored efficiency.
    ''' </summary>
    Public Property LightLevel As String
        Get
            Dim val As Double
            If noConvert Then
                val = LightLevelField
            Else
                val = Converter.GetValueByValue(LightLevelField, 111, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        LightLevelField = value
                    Else
                        LightLevelField = Converter.GetValueByValue(value, 111, -1, 0)
                    End If
                End If
                ' Runs even after a negative value is rejected, recomputing from the unchanged
                ' fields. Example: efficiency 2.5 and level 400 give LightsPerArea 2.5 × 400 / 100
                ' = 10. A zero efficiency leaves LightsPerArea as it was.
                If LightGainField <> 0.0# Then LightsPerAreaField = LightGainField * LightLevelField / 100.0#
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Backed by LightGainField and converted with code 113. Setting it applies the same
    ''' LightsPerArea recomputation as LightLevel.
    ''' </summary>
    Public Property LightEfficiency As String
        Get
            Dim val As Double
            If noConvert Then
                val = LightGainField
            Else
                val = Converter.GetValueByValue(LightGainField, 113, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        LightGainField = value
                    Else
                        LightGainField = Converter.GetValueByValue(value, 113, -1, 0)
                    End If
                End If
                If LightGainField <> 0.0# Then LightsPerAreaField = LightGainField * LightLevelField / 100.0#
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Converted with code 103 in both directions, with negative values rejected.
    ''' </summary>
    Public Property FreshAir As String
        Get
            Dim val As Double
            If noConvert Then
                val = FreshAirField
            Else
                val = Converter.GetValueByValue(FreshAirField, 103, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert Then
                        FreshAirField = value
                    Else
                        FreshAirField = Converter.GetValueByValue(value, 103, -1, 0)
                    End If
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Air change rate with no unit conversion, rounded on read.
    ''' </summary>
    Public Property FreshAirACH As String
        Get
            Return Rnd4(FreshAirACHField)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    FreshAirACHField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Stored without conversion and rounded on read, with negative values rejected.
    ''' </summary>
    Public Property Infiltration As String
        Get
            Return Rnd4(InfiltrationField)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    InfiltrationField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' In volume mode the stored value is scaled by the fixed ratio 0.02405526 / 0.0440095, roughly
    ''' 0.5466. It is then converted with code 122, or 121 otherwise, and divided by one converted
    ''' area unit. Example: a stored value of 1.0 read in volume mode with noConvert gives about
    ''' 0.5466.
    ''' </summary>
    Public Property PollutantPerArea As String
        Get
            Dim val As Double = PollutantPerAreaField
            If PollutantByVolume Then
                val = val * 0.02405526 / 0.0440095
            End If
            If noConvert = False Then
                val = Converter.GetValueByValue(val, If(PollutantByVolume, 122, 121), 0, -1) / Converter.GetValueByValue(1, 81, 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    If noConvert = False Then
                        ' Reverses the getter's steps in the opposite order. The value is
                        ' converted back and multiplied by one area unit, then the volume-mode
                        ' ratio is inverted, so the stored field always holds the non-volume
                        ' basis.
                        value = Converter.GetValueByValue(value, If(PollutantByVolume, 122, 121), -1, 0) * Converter.GetValueByValue(1, 81, 0, -1)
                    End If
                    If PollutantByVolume Then
                        PollutantPerAreaField = 0.0440095 * value / 0.02405526
                    Else
                        PollutantPerAreaField = value
                    End If
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same mode-dependent scaling and conversion as PollutantPerArea, but with no area division.
    ''' </summary>
    Public Property PollutantPerPerson As String
        Get
            Dim val As Double = PollutantPerPersonField
            If PollutantByVolume Then
                val = val * 0.02405526 / 0.0440095
            End If
            If noConvert = False Then
                val = Converter.GetValueByValue(val, If(PollutantByVolume, 122, 121), 0, -1)
            End If
            Return Rnd4(val)
        End Get
        Set(ByVal value As String)
            Try
                ' Unlike PollutantPerArea, this conversion runs before the negative check, so the
                ' check applies to the converted value.
                If noConvert = False Then
                    value = Converter.GetValueByValue(value, If(PollutantByVolume, 122, 121), -1, 0)
                End If
                If value < 0 Then
                    MsgBox(FmtStr("STR_ValueCannotBeNegative"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                ElseIf PollutantByVolume Then
                    PollutantPerPersonField = 0.0440095 * value / 0.02405526
                Else
                    PollutantPerPersonField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Toggling the mode does not rewrite the stored pollutant fields. It only changes how they are
    ''' scaled on the next read or write, so the same stored 1.0 reads as 1.0 or about 0.5466.
    ''' </summary>
    Public Property PollutantByVolume As Boolean
        Get
            Return PollutantByVolumeField
        End Get
        Set(ByVal value As Boolean)
            PollutantByVolumeField = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts only values from 0 to 1 inclusive. Out-of-range values trigger a message and leave
    ''' the field unchanged. The getter returns the raw Double with no rounding.
    ''' </summary>
    Public Property HeatEmitterRadProp As String
        Get
            Return HeatEmitterRadPropField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0.0# OrElse value > 1.0# Then
                    MsgBox(FmtStr("STR_RadPropMustBeInRange"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    HeatEmitterRadPropField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same 0 to 1 range check, using the view-coefficient message.
    ''' </summary>
    Public Property HeatEmitterViewCoeff As String
        Get
            Return HeatEmitterViewCoeffField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0.0# OrElse value > 1.0# Then
                    MsgBox(FmtStr("STR_ViewCoeffMustBeInRange"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    HeatEmitterViewCoeffField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same 0 to 1 range check as HeatEmitterRadProp, applied to the cooling emitter.
    ''' </summary>
    Public Property CoolEmitterRadProp As String
        Get
            Return CoolEmitterRadPropField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0.0# OrElse value > 1.0# Then
                    MsgBox(FmtStr("STR_RadPropMustBeInRange"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    CoolEmitterRadPropField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Same 0 to 1 inclusive range, written with integer bounds. Values compare the same way as the
    ''' 0.0# and 1.0# bounds used by the other emitter setters.
    ''' </summary>
    Public Property CoolEmitterViewCoeff As String
        Get
            Return CoolEmitterViewCoeffField
        End Get
        Set(ByVal value As String)
            Try
                If value < 0 OrElse value > 1 Then
                    MsgBox(FmtStr("STR_ViewCoeffMustBeInRange"), MsgBoxStyle.OkOnly, FmtStr("LBL_InternalConditionGenerationTool"))
                Else
                    CoolEmitterViewCoeffField = value
                End If
            Catch
                Return
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Plain flag with no validation and no linked fields.
    ''' </summary>
    Public Property isMZIC As Boolean
        Get
            Return MZICField
        End Get
        Set(ByVal value As Boolean)
            MZICField = value
        End Set
    End Property
    ''' <summary>
    ''' Writes the lower-limit thermostat profile name directly. This bypasses the
    ''' UsedThermostatProfileName loop, so no prompt appears and any string is stored.
    ''' </summary>
    Public Sub SetHtngProfNoCheck(ByVal value As String)
        ThermLLProfileField = value
    End Sub
    ''' <summary>
    ''' Writes the upper-limit thermostat profile name directly, without the name check or prompt
    ''' loop.
    ''' </summary>
    Public Sub SetClngProfNoCheck(ByVal value As String)
        ThermULProfileField = value
    End Sub
    ''' <summary>
    ''' Leaves the name, GUID, area and volume unset, because only the other constructor fills them
    ''' and Area, Volume and ZoneGUID have no setters.
    ''' </summary>
    Public Sub New()
        If myUnitsSystem = 1 Then
            'default thermostat temps
            ThermULProfileField = FmtStr("FMT_ExampleCooling", 75)
            ThermLLProfileField = FmtStr("FMT_ExampleHeating", 68)
        End If
    End Sub
    ''' <summary>
    ''' The only way to give a zone its name, GUID, area and volume. The thermostat labels are then
    ''' adjusted for myUnitsSystem 1, the same as in the parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal guid As String, ByVal area As Double, ByVal volume As Double)
        ZoneNameField = name
        ZoneGUIDField = guid
        ZoneAreaField = area
        ZoneVolumeField = volume
        If myUnitsSystem = 1 Then
            'default thermostat temps
            ThermULProfileField = FmtStr("FMT_ExampleCooling", 75)
            ThermLLProfileField = FmtStr("FMT_ExampleHeating", 68)
        End If
    End Sub
    ''' <summary>
    ''' Checks each Double field, including the five linked derived fields, with DoubleUnGood in a
    ''' fixed order. It returns False at the first one flagged and True only when none are flagged.
    ''' Strings, Booleans and profile names are not checked.
    ''' </summary>
    Public Function ValuesAreOK() As Boolean
        If DoubleUnGood(ZoneAreaField) Then
            Return False
        ElseIf DoubleUnGood(ZoneVolumeField) Then
            Return False
        ElseIf DoubleUnGood(NumPeopleField) Then
            Return False
        ElseIf DoubleUnGood(SensGainPerOccField) Then
            Return False
        ElseIf DoubleUnGood(LatnGainPerOccField) Then
            Return False
        ElseIf DoubleUnGood(EquipLatentField) Then
            Return False
        ElseIf DoubleUnGood(EquipSensibleField) Then
            Return False
        ElseIf DoubleUnGood(EquipLatentAreaField) Then
            Return False
        ElseIf DoubleUnGood(EquipSensibleAreaField) Then
            Return False
        ElseIf DoubleUnGood(LightAdditionalGainField) Then
            Return False
        ElseIf DoubleUnGood(LightLevelField) Then
            Return False
        ElseIf DoubleUnGood(LightGainField) Then
            Return False
        ElseIf DoubleUnGood(FreshAirField) Then
            Return False
        ElseIf DoubleUnGood(FreshAirACHField) Then
            Return False
        ElseIf DoubleUnGood(InfiltrationField) Then
            Return False
        ElseIf DoubleUnGood(PollutantPerAreaField) Then
            Return False
        ElseIf DoubleUnGood(PollutantPerPersonField) Then
            Return False
        ElseIf DoubleUnGood(CoolEmitterRadPropField) Then
            Return False
        ElseIf DoubleUnGood(CoolEmitterViewCoeffField) Then
            Return False
        ElseIf DoubleUnGood(HeatEmitterRadPropField) Then
            Return False
        ElseIf DoubleUnGood(HeatEmitterViewCoeffField) Then
            Return False
        ElseIf DoubleUnGood(AreaPerPersonField) Then
            Return False
        ElseIf DoubleUnGood(PersonsPerAreaField) Then
            Return False
        ElseIf DoubleUnGood(LightsPerAreaField) Then
            Return False
        ElseIf DoubleUnGood(DHWPerPersonField) Then
            Return False
        ElseIf DoubleUnGood(DHWPerAreaField) Then
            Return False
        End If
        Return True
    End Function
End Class
