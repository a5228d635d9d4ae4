''' <summary>
''' One glazing element of a storey. Its yearly air-conditioning energy is Area × (GValueCurrent ×
''' (A × heating multiplier + B × cooling multiplier) + C × UValueCurrent). A, B and C depend on the
''' climate zone and this element's sector, and the two multipliers come from shading tables.
''' Nothing is cached: every read of AirConEnergy recomputes all five factors from the current
''' fields and the current myJ2Building.ClimateZone.
''' </summary>
Public Class clsJ2GlassBE

    ''' <summary>
    ''' Only the Name property reads or writes this; no energy or shading calculation in this class
    ''' uses it.
    ''' </summary>
    Private NameField As String
    ''' <summary>
    ''' Neither height is read by any calculation here. The shading methods use the ShadingPoverH
    ''' field, so changing a height does not change that ratio or AirConEnergy.
    ''' </summary>
    Private HeightOriginalField As Single
    Private HeightCurrentField As Single
    ''' <summary>
    ''' The Original U and G values are only stored. ACEnergyValue reads the Current pair alone, so
    ''' editing either Original value leaves AirConEnergy unchanged.
    ''' </summary>
    Private UValueOriginalField As Single
    Private GValueOriginalField As Single
    ''' <summary>
    ''' Multiplied only by EnergyConstantC, outside the G term, so neither shading multiplier
    ''' touches it. With G at 0 the total reduces to Area × C × U, for example zone 1 with Area 10
    ''' and U 5 gives 10 × 0.02 × 5 = 1.0.
    ''' </summary>
    Private UValueCurrentField As Single
    ''' <summary>
    ''' Scales the heating and cooling terms together, so both shading multipliers only matter
    ''' through it. A G of 0 removes both terms, and a negative G reverses their combined sign.
    ''' </summary>
    Private GValueCurrentField As Single
    ''' <summary>
    ''' ShadingG picks the table family in both multiplier methods. 1.8 and above means multiplier
    ''' 1, above 1.2 uses the 1.5 tables, above 0.5 the 0.7 tables, and above 0.1 the 0.3 tables.
    ''' Anything lower, including the default 0 and negative values, uses the 0.1 tables. There is
    ''' no blending between families: G 1.0 reads the 0.7 tables exactly as G 0.6 does.
    ''' </summary>
    Private ShadingGField As Single
    ''' <summary>
    ''' Stored and exposed, but neither multiplier method reads it. Only ShadingG and ShadingPoverH
    ''' pick the tables.
    ''' </summary>
    Private ShadingPField As Single
    ''' <summary>
    ''' Used to interpolate within a table family in 0.2 steps from 0.0 to 2.0. Values above 2.0 or
    ''' below 0.0 are extrapolated from the end rows, not capped.
    ''' </summary>
    Private ShadingPoverHField As Single
    ''' <summary>
    ''' Carried through the TBDBEGUID property only; no calculation in this class reads it.
    ''' </summary>
    Private TBDBEGUIDField As String
    ''' <summary>
    ''' Stored as the enum but exposed as Integer through Sector. The eight compass sectors index
    ''' table columns 0 to 7, from North through NorthEast, East and onward to NorthWest. Internal
    ''' takes fixed shading multipliers and shares South's energy constants.
    ''' </summary>
    Private SectorField As modEnums.OrientationSector
    ''' <summary>
    ''' Only StoreyName reads this. The energy methods take the climate zone from myJ2Building, not
    ''' from the storey.
    ''' </summary>
    Private ParentStoreyField As clsJ2Storey
    ''' <summary>
    ''' A linear factor on the whole total: doubling Area doubles the value before Rnd3. A negative
    ''' Area flips the sign, so a total that would be positive ends below 0 and is returned as 0.
    ''' </summary>
    Private AreaField As Single

    Public Property Area As Single
        Get
            Return AreaField
        End Get
        Set(value As Single)
            ' No validation: zero and negative areas are accepted and are handled only by the
            ' clamp in ACEnergyValue.
            AreaField = value
        End Set
    End Property

    Public Property ParentStorey As clsJ2Storey
        Get
            Return ParentStoreyField
        End Get
        Set(value As clsJ2Storey)
            ' The reference is kept as given, and StoreyName reads its Name on every call, so
            ' renaming the storey shows through without reassigning it here.
            ParentStoreyField = value
        End Set
    End Property

    ''' <summary>
    ''' No range check: any Integer is cast into the enum. A value matching none of the listed
    ''' sectors falls out of the per-sector Select blocks, so those energy constants come back as 0
    ''' (zone 1's C stays 0.02 for any sector). The same value makes the heating multiplier 0 in
    ''' zones 4 to 8 and makes the cooling multiplier read the North column.
    ''' </summary>
    Public Property Sector As Integer
        Get
            ' Callers see the enum's underlying number. Which number stands for which sector is
            ' set in modEnums, not in this class.
            Return CInt(SectorField)
        End Get
        Set(value As Integer)
            ' The multiplier and constant methods read SectorField directly, so a new sector takes
            ' effect on the next AirConEnergy read. All five factors can change at once, because
            ' each looks the sector up itself.
            SectorField = CType(value, modEnums.OrientationSector)
        End Set
    End Property

    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    ''' <summary>
    ''' Plain stored value. Only ShadingPoverH, never a height, enters the shading lookup, so
    ''' callers that change a height have to set the ratio themselves.
    ''' </summary>
    Public Property HeightOriginal As Single
        Get
            Return HeightOriginalField
        End Get
        Set(value As Single)
            HeightOriginalField = value
        End Set
    End Property

    Public Property HeightCurrent As Single
        Get
            Return HeightCurrentField
        End Get
        Set(value As Single)
            HeightCurrentField = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with UValueCurrent. Only the Current value reaches ACEnergyValue, so this one can
    ''' hold a reference value without affecting the result.
    ''' </summary>
    Public Property UValueOriginal As Single
        Get
            Return UValueOriginalField
        End Get
        Set(value As Single)
            UValueOriginalField = value
        End Set
    End Property

    ''' <summary>
    ''' Paired with GValueCurrent and, like it, not used as the shading G. The table family comes
    ''' from ShadingG, a separate field.
    ''' </summary>
    Public Property GValueOriginal As Single
        Get
            Return GValueOriginalField
        End Get
        Set(value As Single)
            GValueOriginalField = value
        End Set
    End Property

    Public Property UValueCurrent As Single
        Get
            Return UValueCurrentField
        End Get
        Set(value As Single)
            ' No range check. A negative U with a positive C lowers the total, and with a negative
            ' C it raises it.
            UValueCurrentField = value
        End Set
    End Property

    Public Property GValueCurrent As Single
        Get
            Return GValueCurrentField
        End Get
        Set(value As Single)
            ' No range check. A negative G turns the normally positive cooling contribution
            ' negative, which the final clamp in ACEnergyValue may then turn into 0.
            GValueCurrentField = value
        End Set
    End Property

    Public Property ShadingG As Single
        Get
            Return ShadingGField
        End Get
        Set(value As Single)
            ' A change that crosses 1.8, 1.2, 0.5 or 0.1 swaps whole tables in both multiplier
            ' methods, so AirConEnergy can step rather than move smoothly. Within one family,
            ' ShadingG has no further effect on the result.
            ShadingGField = value
        End Set
    End Property

    ''' <summary>
    ''' Changing this alone leaves AirConEnergy unchanged, because no shading method reads it.
    ''' </summary>
    Public Property ShadingP As Single
        Get
            Return ShadingPField
        End Get
        Set(value As Single)
            ShadingPField = value
        End Set
    End Property

    Public Property ShadingPoverH As Single
        Get
            Return ShadingPoverHField
        End Get
        Set(value As Single)
            ' Not checked against ShadingP or either height. The ratio is used exactly as stored,
            ' including values outside 0 to 2.
            ShadingPoverHField = value
        End Set
    End Property

    Public Property TBDBEGUID As String
        Get
            Return TBDBEGUIDField
        End Get
        Set(value As String)
            TBDBEGUIDField = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through ParentStorey, which has to be assigned first; there is no fallback when it is
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property StoreyName As String
        Get
            Return Me.ParentStorey.Name
        End Get
    End Property

    Public ReadOnly Property SectorName As String
        Get
            ' Passes the raw enum value, including any number cast in through Sector that matches
            ' no listed sector.
            Return EnumToStringOrientationSector(Me.SectorField)
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on each read by ACEnergyValue and narrowed from Decimal back to Single.
    ''' </summary>
    Public ReadOnly Property AirConEnergy As Single
        Get
            ' Each read calls ACEnergyValue, which calls each of the five factor methods once, so
            ' the table selection is redone on every access.
            Return CSng(Me.ACEnergyValue)
        End Get
    End Property

    ''' <summary>
    ''' Worked example for zone 4, North (A = -0.16, B = 1.25, C = 0), Area 10, GValueCurrent 0.5,
    ''' UValueCurrent 5, ShadingG 1.0 and ShadingPoverH 0.5. The heating multiplier is 0.985 and the
    ''' cooling multiplier 0.855, so 10 × (0.5 × (-0.16 × 0.985 + 1.25 × 0.855) + 0 × 5) ≈ 4.556
    ''' before Rnd3. With ShadingG at 1.8 or more both multipliers are 1, and the same element gives
    ''' 10 × 0.5 × 1.09 = 5.45.
    ''' </summary>
    Public Function ACEnergyValue() As Decimal
        ' The whole expression is Single arithmetic. A is zero or negative in every zone, so the
        ' heating term lowers the total, and a smaller heating multiplier (more shading) raises
        ' it. B is positive, so more shading lowers the cooling term. Only the Current U and G
        ' values are read here.
        Dim sngAEnergy As Single = (Me.AreaField * (Me.GValueCurrentField * (Me.EnergyConstantA * Me.HeatingShadingMultipler + Me.EnergyConstantB * Me.CoolingShadingMultipler) + Me.EnergyConstantC * Me.UValueCurrentField))
        ' Negative totals become 0. Example: zone 8 South with both multipliers 1, Area 10, G 0.8
        ' and U 1 gives 10 × (0.8 × (-0.73 + 0.1) + 0.2 × 1) = -3.04, which is returned as 0. An
        ' Area of 0 also gives 0.
        If sngAEnergy < 0 Then
            ' This also catches a sign flipped by a negative Area or G. For zone 4 North with both
            ' multipliers 1, Area -10, G 0.5 and U 5, the total is -10 × 0.5 × (-0.16 + 1.25) =
            ' -5.45, which returns 0.
            Return 0
        End If
        ' Only totals of zero or more reach Rnd3. Its Decimal result is what AirConEnergy narrows
        ' back to Single.
        Return Rnd3(sngAEnergy)
    End Function

    ''' <summary>
    ''' Heating shading multiplier for this element. Internal elements get a fixed value per zone.
    ''' Zones 1 to 3 always give 1, matching EnergyConstantA being 0 there. Zones 4 to 8 pick a G
    ''' family, then a 0.2-wide P/H band, then the sector column, and interpolate between the two
    ''' rows bounding the band. The result is never below 0 but has no upper cap.
    ''' </summary>
    Public Function HeatingShadingMultipler() As Single

        ' Lower edge of the chosen 0.2 band. The fraction (P/H − target) / 0.2 stays between 0 and
        ' 1 for P/H from 0 to 2. It goes below 0 for negative P/H in the lowest band and above 1
        ' past 2.0 in the top band.
        Dim fltTargetPoverH As Single       'G and (Pmax/H) toward which values are linearly interpolated

        ' Receives the After-row value for the sector in every G family, not only the 1.5 one. It
        ' is the interpolation's start point, reached when the fraction is 0.
        Dim sngS15 As Single            'for GshadinG=1.5
        ' Receives the Before-row value in every G family. It is the end point, reached when the
        ' fraction is 1.
        Dim sngS07 As Single            'for GshadinG=0.7

        ' Result of the interpolation before the lower clamp. It is Single, like every other
        ' factor ACEnergyValue multiplies.
        Dim ShadingMultiplierN As Single

        ' Both arrays are rebuilt from literals on every call, each holding eight entries in
        ' sector column order. On every path that returns early they stay unassigned, and the
        ' sector lookup is never reached.
        Dim ShadingMultiplierBefore() As Single
        Dim ShadingMultiplierAfter() As Single

        ' Checked before the zone tables because Internal has no column in them. These values do
        ' not depend on ShadingG or ShadingPoverH.
        If (Me.SectorField = modEnums.OrientationSector.Internal) Then
            ' The fixed Internal values fall from 1 in zones 1 to 3 to 0.64, 0.55 and 0.51 as the
            ' zone rises from 4 to 8. They are combined with South's A, B and C.
            Select Case myJ2Building.ClimateZone
                Case 1, 2, 3
                    ' Zones 1 to 3 have A = 0, so this 1 does not change the total. Only cooling
                    ' and U affect an Internal element there.
                    Return 1
                Case 4, 5
                    Return 0.64
                Case 6, 7
                    Return 0.55
                Case 8
                    Return 0.51
                ' Any other zone number gives 1, the same as the main Case Else below.
                Case Else
                    Return 1
            End Select
        End If

        ' The zone comes from myJ2Building, not from this element or its storey. A zone change
        ' therefore moves every factor method the same way on the next read.
        Select Case myJ2Building.ClimateZone
            Case 1, 2, 3

                Return 1

            ' Zones 4 and 5 share one set of heating tables, and the cooling method groups them
            ' the same way. The two zones differ only through EnergyConstantA, B and C.
            Case 4, 5

                ' A G of 1.8 or more skips the tables and P/H entirely. The later tests use strict
                ' >, so G exactly 1.2 falls to the 0.7 family and exactly 0.5 to the 0.3 family.
                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then 'Use G = 1.5
                    ' Bands use strict >, so a P/H exactly on a step such as 1.6 goes to the band
                    ' below (target 1.4) with fraction 1. That yields the band's Before row, the
                    ' same value the band above yields at its start. Single values widen to Double
                    ' for these tests, so a stored 1.8 lands in the band below 1.8, and the result
                    ' differs only by rounding.
                    If Me.ShadingPoverHField > 1.8 Then
                        ' P/H above 1.8, including any value past the last tabulated point at 2.0,
                        ' lands here. Fractions above 1 then continue the slope between the 1.8
                        ' and 2.0 rows.
                        fltTargetPoverH = 1.8
                        ' In every heating table, After is the multiplier at P/H = target and
                        ' Before is the multiplier at target + 0.2. Each band's Before row must
                        ' equal the After row of the band above it; here this After row reappears
                        ' as the 1.6 band's Before. Changing one without its twin makes the
                        ' multiplier jump at that 0.2 boundary.
                        ShadingMultiplierBefore = {0.56, 0.66, 0.66, 0.73, 0.84, 0.77, 0.67, 0.71}
                        ShadingMultiplierAfter = {0.66, 0.73, 0.71, 0.77, 0.86, 0.79, 0.72, 0.77}
                    ElseIf Me.ShadingPoverHField > 1.6 Then
                        ' Same pattern one step lower. Every band in every family and zone sets
                        ' the target first, then the Before row for target + 0.2, then the After
                        ' row for the target.
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.66, 0.73, 0.71, 0.77, 0.86, 0.79, 0.72, 0.77}
                        ShadingMultiplierAfter = {0.77, 0.8, 0.77, 0.8, 0.87, 0.82, 0.77, 0.83}
                    ElseIf Me.ShadingPoverHField > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.77, 0.8, 0.77, 0.8, 0.87, 0.82, 0.77, 0.83}
                        ShadingMultiplierAfter = {0.88, 0.87, 0.83, 0.83, 0.89, 0.85, 0.83, 0.88}
                    ElseIf Me.ShadingPoverHField > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.88, 0.87, 0.83, 0.83, 0.89, 0.85, 0.83, 0.88}
                        ShadingMultiplierAfter = {0.94, 0.92, 0.88, 0.87, 0.91, 0.88, 0.87, 0.93}
                    ElseIf Me.ShadingPoverHField > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.94, 0.92, 0.88, 0.87, 0.91, 0.88, 0.87, 0.93}
                        ShadingMultiplierAfter = {0.97, 0.95, 0.92, 0.9, 0.93, 0.91, 0.91, 0.95}
                    ElseIf Me.ShadingPoverHField > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.97, 0.95, 0.92, 0.9, 0.93, 0.91, 0.91, 0.95}
                        ShadingMultiplierAfter = {0.98, 0.97, 0.95, 0.93, 0.95, 0.93, 0.94, 0.97}
                    ElseIf Me.ShadingPoverHField > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.98, 0.97, 0.95, 0.93, 0.95, 0.93, 0.94, 0.97}
                        ShadingMultiplierAfter = {0.99, 0.98, 0.97, 0.96, 0.97, 0.96, 0.97, 0.98}
                    ElseIf Me.ShadingPoverHField > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.99, 0.98, 0.97, 0.96, 0.97, 0.96, 0.97, 0.98}
                        ShadingMultiplierAfter = {1.0, 0.99, 0.99, 0.98, 0.99, 0.98, 0.98, 0.99}
                    ElseIf Me.ShadingPoverHField > 0.2 Then
                        ' In this family only, the 0.2 band's After row is all 1.0. The multiplier
                        ' is therefore exactly 1 at P/H 0.2, which joins smoothly with the Else
                        ' below.
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {1.0, 0.99, 0.99, 0.98, 0.99, 0.98, 0.98, 0.99}
                        ' Columns with 1.0 in the Before row stay at 1 across the whole band.
                        ' NorthEast at P/H 0.3 gives 1.0 + (0.99 − 1.0) × 0.5 = 0.995.
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    Else
                        ' In this zone pair's 1.5 family, any P/H of 0.2 or less, negative values
                        ' included, returns exactly 1 with no extrapolation. The other families
                        ' here interpolate down to 0 instead.
                        Return 1
                    End If
                ElseIf Me.ShadingG > 0.5 Then 'Use G = 0.7
                    ' The family is chosen by the ShadingG property on the ElseIf above. Its
                    ' getter returns the field unchanged, so the test matches the field-based
                    ' tests.
                    If Me.ShadingPoverHField > 1.8 Then
                        fltTargetPoverH = 1.8
                        ' North falls to 0.0 at P/H 2.0 in this family. Any P/H above about 2.0
                        ' therefore extrapolates below zero for North and is clamped to 0.
                        ShadingMultiplierBefore = {0.0, 0.3, 0.42, 0.62, 0.77, 0.67, 0.49, 0.35}
                        ShadingMultiplierAfter = {0.22, 0.44, 0.51, 0.66, 0.79, 0.71, 0.56, 0.48}
                    ElseIf Me.ShadingPoverHField > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.22, 0.44, 0.51, 0.66, 0.79, 0.71, 0.56, 0.48}
                        ShadingMultiplierAfter = {0.45, 0.58, 0.6, 0.7, 0.81, 0.74, 0.64, 0.62}
                    ElseIf Me.ShadingPoverHField > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.45, 0.58, 0.6, 0.7, 0.81, 0.74, 0.64, 0.62}
                        ShadingMultiplierAfter = {0.67, 0.71, 0.7, 0.73, 0.84, 0.78, 0.71, 0.75}
                    ElseIf Me.ShadingPoverHField > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.67, 0.71, 0.7, 0.73, 0.84, 0.78, 0.71, 0.75}
                        ShadingMultiplierAfter = {0.82, 0.82, 0.78, 0.78, 0.86, 0.82, 0.78, 0.84}
                    ElseIf Me.ShadingPoverHField > 1.0 Then
                        ' Example: zone 4, G 0.7, East, P/H 1.1 gives target 1.0, After 0.84 and
                        ' Before 0.78 with fraction 0.5. That is 0.84 + (0.78 − 0.84) × 0.5 =
                        ' 0.81.
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.82, 0.82, 0.78, 0.78, 0.86, 0.82, 0.78, 0.84}
                        ShadingMultiplierAfter = {0.91, 0.89, 0.84, 0.83, 0.89, 0.85, 0.84, 0.9}
                    ElseIf Me.ShadingPoverHField > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.91, 0.89, 0.84, 0.83, 0.89, 0.85, 0.84, 0.9}
                        ShadingMultiplierAfter = {0.95, 0.94, 0.9, 0.88, 0.92, 0.89, 0.9, 0.94}
                    ElseIf Me.ShadingPoverHField > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.95, 0.94, 0.9, 0.88, 0.92, 0.89, 0.9, 0.94}
                        ShadingMultiplierAfter = {0.98, 0.97, 0.94, 0.92, 0.95, 0.93, 0.94, 0.97}
                    ElseIf Me.ShadingPoverHField > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.98, 0.97, 0.94, 0.92, 0.95, 0.93, 0.94, 0.97}
                        ShadingMultiplierAfter = {0.99, 0.98, 0.97, 0.97, 0.97, 0.96, 0.97, 0.99}
                    ElseIf Me.ShadingPoverHField > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.99, 0.98, 0.97, 0.97, 0.97, 0.96, 0.97, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                    Else
                        ' The lowest band takes P/H of 0.2 and below, including negative values.
                        ' At P/H = 0 the result is exactly the all-1.0 After row. A negative P/H
                        ' gives a negative fraction and extrapolates above 1; for East, P/H -0.2
                        ' gives 1.0 + (0.99 - 1.0) × (-1) = 1.01.
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {1.0, 1.0, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                ElseIf Me.ShadingG > 0.1! Then 'Use G = 0.3
                    ' Both lower families test the ShadingPoverH property rather than the field.
                    ' The value is the same, so the band chosen does not differ.
                    If Me.ShadingPoverH > 1.8 Then
                        fltTargetPoverH = 1.8
                        ' North, NorthEast and NorthWest are 0 at P/H 2.0 in this family, so for
                        ' those columns any larger P/H is clamped to 0.
                        ShadingMultiplierBefore = {0.0, 0.0, 0.03, 0.49, 0.7, 0.51, 0.15, 0.0}
                        ShadingMultiplierAfter = {0.01, 0.09, 0.14, 0.52, 0.72, 0.55, 0.25, 0.1}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.01, 0.09, 0.14, 0.52, 0.72, 0.55, 0.25, 0.1}
                        ShadingMultiplierAfter = {0.02, 0.19, 0.25, 0.56, 0.74, 0.59, 0.34, 0.21}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.02, 0.19, 0.25, 0.56, 0.74, 0.59, 0.34, 0.21}
                        ShadingMultiplierAfter = {0.03, 0.28, 0.35, 0.59, 0.75, 0.63, 0.44, 0.31}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        ' Example: zone 4, G 0.3, West, P/H 1.3 gives target 1.2, After 0.54 and
                        ' Before 0.44. That is 0.54 + (0.44 − 0.54) × 0.5 = 0.49.
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.03, 0.28, 0.35, 0.59, 0.75, 0.63, 0.44, 0.31}
                        ShadingMultiplierAfter = {0.27, 0.45, 0.48, 0.63, 0.78, 0.68, 0.54, 0.5}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.27, 0.45, 0.48, 0.63, 0.78, 0.68, 0.54, 0.5}
                        ShadingMultiplierAfter = {0.59, 0.63, 0.62, 0.67, 0.8, 0.73, 0.65, 0.69}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.59, 0.63, 0.62, 0.67, 0.8, 0.73, 0.65, 0.69}
                        ShadingMultiplierAfter = {0.79, 0.78, 0.73, 0.7, 0.84, 0.79, 0.75, 0.81}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.79, 0.78, 0.73, 0.7, 0.84, 0.79, 0.75, 0.81}
                        ShadingMultiplierAfter = {0.91, 0.88, 0.84, 0.81, 0.88, 0.85, 0.85, 0.9}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.91, 0.88, 0.84, 0.81, 0.88, 0.85, 0.85, 0.9}
                        ShadingMultiplierAfter = {0.97, 0.95, 0.92, 0.89, 0.93, 0.91, 0.92, 0.96}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.97, 0.95, 0.92, 0.89, 0.93, 0.91, 0.92, 0.96}
                        ShadingMultiplierAfter = {0.99, 0.99, 0.98, 0.97, 0.98, 0.97, 0.98, 0.99}
                    Else
                        ' Same lowest-band rule as the 0.7 family: P/H 0 gives exactly 1, and
                        ' negative P/H extrapolates above 1. North at P/H 0.1 gives 1.0 + (0.99 −
                        ' 1.0) × 0.5 = 0.995.
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.99, 0.99, 0.98, 0.97, 0.98, 0.97, 0.98, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                Else 'Use G = 0.1
                    ' G of 0.1 or less lands here. In this family North is 0 from P/H 1.0 upward,
                    ' and NorthEast and NorthWest from 1.2. At 0 the heating term disappears and
                    ' only the cooling and U terms remain.
                    If Me.ShadingPoverH > 1.8 Then
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.0, 0.0, 0.0, 0.39, 0.64, 0.39, 0.0, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.01, 0.42, 0.66, 0.43, 0.04, 0.0}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.0, 0.0, 0.01, 0.42, 0.66, 0.43, 0.04, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.02, 0.45, 0.67, 0.46, 0.08, 0.0}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.0, 0.0, 0.02, 0.45, 0.67, 0.46, 0.08, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.04, 0.48, 0.69, 0.5, 0.12, 0.0}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.0, 0.0, 0.04, 0.48, 0.69, 0.5, 0.12, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.08, 0.52, 0.71, 0.54, 0.21, 0.0}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.0, 0.0, 0.08, 0.52, 0.71, 0.54, 0.21, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.08, 0.22, 0.56, 0.74, 0.6, 0.35, 0.15}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        ' Example: zone 4, G 0.05, East, P/H 0.9 gives target 0.8, After 0.43 and
                        ' Before 0.22. That is 0.43 + (0.22 − 0.43) × 0.5 = 0.325.
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.0, 0.08, 0.22, 0.56, 0.74, 0.6, 0.35, 0.15}
                        ShadingMultiplierAfter = {0.3, 0.41, 0.43, 0.62, 0.77, 0.66, 0.5, 0.47}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.3, 0.41, 0.43, 0.62, 0.77, 0.66, 0.5, 0.47}
                        ShadingMultiplierAfter = {0.66, 0.65, 0.63, 0.69, 0.81, 0.74, 0.66, 0.7}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.66, 0.65, 0.63, 0.69, 0.81, 0.74, 0.66, 0.7}
                        ShadingMultiplierAfter = {0.86, 0.83, 0.79, 0.78, 0.87, 0.83, 0.8, 0.85}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.86, 0.83, 0.79, 0.78, 0.87, 0.83, 0.8, 0.85}
                        ShadingMultiplierAfter = {0.96, 0.95, 0.92, 0.9, 0.94, 0.92, 0.92, 0.95}
                    Else
                        ' This is the steepest lowest band in zones 4 and 5. South at P/H 0.1
                        ' gives 1.0 + (0.94 − 1.0) × 0.5 = 0.97.
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.96, 0.95, 0.92, 0.9, 0.94, 0.92, 0.92, 0.95}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                End If

            ' Zones 6 and 7 share one set of tables, and zone 8 has its own. The G and P/H band
            ' rules match zones 4 and 5. The difference is that the 1.5 family here interpolates
            ' down to P/H = 0 instead of returning 1.
            Case 6, 7

                ' Same G thresholds and return value as zones 4 and 5. G of 1.8 or more never
                ' reaches the zone 6 and 7 tables.
                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then 'Use G = 1.5
                    If Me.ShadingPoverHField > 1.8 Then
                        ' Example: zone 6, G 1.5, South, P/H 1.9 gives target 1.8, After 0.83 and
                        ' Before 0.81. That is 0.83 + (0.81 − 0.83) × 0.5 = 0.82.
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.57, 0.69, 0.67, 0.72, 0.81, 0.74, 0.64, 0.62}
                        ShadingMultiplierAfter = {0.67, 0.75, 0.72, 0.75, 0.83, 0.77, 0.69, 0.69}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        ' From this band down, this family tests the ShadingPoverH property, while
                        ' the top band tested the field. Both read the same stored value.
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.67, 0.75, 0.72, 0.75, 0.83, 0.77, 0.69, 0.69}
                        ShadingMultiplierAfter = {0.76, 0.81, 0.77, 0.79, 0.85, 0.8, 0.74, 0.77}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.76, 0.81, 0.77, 0.79, 0.85, 0.8, 0.74, 0.77}
                        ShadingMultiplierAfter = {0.85, 0.87, 0.82, 0.82, 0.87, 0.83, 0.8, 0.84}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.85, 0.87, 0.82, 0.82, 0.87, 0.83, 0.8, 0.84}
                        ShadingMultiplierAfter = {0.92, 0.91, 0.87, 0.86, 0.9, 0.86, 0.84, 0.89}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.92, 0.91, 0.87, 0.86, 0.9, 0.86, 0.84, 0.89}
                        ShadingMultiplierAfter = {0.96, 0.94, 0.91, 0.89, 0.92, 0.9, 0.89, 0.93}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.96, 0.94, 0.91, 0.89, 0.92, 0.9, 0.89, 0.93}
                        ShadingMultiplierAfter = {0.98, 0.96, 0.94, 0.93, 0.94, 0.93, 0.93, 0.96}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.98, 0.96, 0.94, 0.93, 0.94, 0.93, 0.93, 0.96}
                        ShadingMultiplierAfter = {0.99, 0.98, 0.97, 0.96, 0.96, 0.95, 0.96, 0.98}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.99, 0.98, 0.97, 0.96, 0.96, 0.95, 0.96, 0.98}
                        ShadingMultiplierAfter = {0.99, 0.99, 0.98, 0.98, 0.98, 0.98, 0.98, 0.99}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.99, 0.99, 0.98, 0.98, 0.98, 0.98, 0.98, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 0.99, 0.99, 1.0}
                    Else
                        ' Unlike zones 4 and 5, P/H of 0.2 or less interpolates here. Only
                        ' SouthWest and West have 0.99 in the Before row, so at P/H 0.1 they give
                        ' 0.995, while the other columns stay exactly 1. Negative P/H lifts only
                        ' those two above 1.
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {1.0, 1.0, 1.0, 1.0, 1.0, 0.99, 0.99, 1.0}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                ElseIf Me.ShadingG > 0.5 Then 'Use G = 0.7
                    If Me.ShadingPoverHField > 1.8 Then
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.13, 0.42, 0.47, 0.63, 0.74, 0.62, 0.48, 0.33}
                        ShadingMultiplierAfter = {0.3, 0.53, 0.54, 0.66, 0.76, 0.66, 0.55, 0.45}
                    ElseIf Me.ShadingPoverHField > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.3, 0.53, 0.54, 0.66, 0.76, 0.66, 0.55, 0.45}
                        ShadingMultiplierAfter = {0.48, 0.63, 0.62, 0.69, 0.79, 0.7, 0.61, 0.57}
                    ElseIf Me.ShadingPoverHField > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.48, 0.63, 0.62, 0.69, 0.79, 0.7, 0.61, 0.57}
                        ShadingMultiplierAfter = {0.66, 0.73, 0.69, 0.73, 0.82, 0.75, 0.68, 0.69}
                    ElseIf Me.ShadingPoverHField > 1.2 Then
                        ' Example: zone 6, G 0.7, SouthEast, P/H 1.3 gives target 1.2, After 0.77
                        ' and Before 0.73. That is 0.77 + (0.73 − 0.77) × 0.5 = 0.75.
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.66, 0.73, 0.69, 0.73, 0.82, 0.75, 0.68, 0.69}
                        ShadingMultiplierAfter = {0.79, 0.82, 0.77, 0.77, 0.85, 0.79, 0.75, 0.79}
                    ElseIf Me.ShadingPoverHField > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.79, 0.82, 0.77, 0.77, 0.85, 0.79, 0.75, 0.79}
                        ShadingMultiplierAfter = {0.88, 0.88, 0.83, 0.82, 0.87, 0.83, 0.81, 0.86}
                    ElseIf Me.ShadingPoverHField > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.88, 0.88, 0.83, 0.82, 0.87, 0.83, 0.81, 0.86}
                        ShadingMultiplierAfter = {0.94, 0.93, 0.89, 0.87, 0.91, 0.88, 0.87, 0.92}
                    ElseIf Me.ShadingPoverHField > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.94, 0.93, 0.89, 0.87, 0.91, 0.88, 0.87, 0.92}
                        ShadingMultiplierAfter = {0.97, 0.96, 0.93, 0.92, 0.94, 0.92, 0.92, 0.96}
                    ElseIf Me.ShadingPoverHField > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.97, 0.96, 0.93, 0.92, 0.94, 0.92, 0.92, 0.96}
                        ShadingMultiplierAfter = {0.99, 0.98, 0.97, 0.96, 0.97, 0.96, 0.96, 0.98}
                    ElseIf Me.ShadingPoverHField > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.99, 0.98, 0.97, 0.96, 0.97, 0.96, 0.96, 0.98}
                        ShadingMultiplierAfter = {1.0, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {1.0, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                ElseIf Me.ShadingG > 0.1! Then 'Use G = 0.3
                    If Me.ShadingPoverHField > 1.8 Then
                        fltTargetPoverH = 1.8
                        ' North, NorthEast and NorthWest are 0 at P/H 2.0 here too, so any larger
                        ' P/H clamps those columns to 0.
                        ShadingMultiplierBefore = {0.0, 0.0, 0.17, 0.5, 0.64, 0.48, 0.21, 0.0}
                        ShadingMultiplierAfter = {0.05, 0.12, 0.25, 0.53, 0.67, 0.51, 0.29, 0.1}
                    ElseIf Me.ShadingPoverHField > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.05, 0.12, 0.25, 0.53, 0.67, 0.51, 0.29, 0.1}
                        ShadingMultiplierAfter = {0.1, 0.25, 0.33, 0.57, 0.69, 0.55, 0.36, 0.2}
                    ElseIf Me.ShadingPoverHField > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.1, 0.25, 0.33, 0.57, 0.69, 0.55, 0.36, 0.2}
                        ShadingMultiplierAfter = {0.14, 0.37, 0.42, 0.6, 0.72, 0.59, 0.44, 0.3}
                    ElseIf Me.ShadingPoverHField > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.14, 0.37, 0.42, 0.6, 0.72, 0.59, 0.44, 0.3}
                        ShadingMultiplierAfter = {0.33, 0.51, 0.51, 0.64, 0.75, 0.63, 0.52, 0.44}
                    ElseIf Me.ShadingPoverHField > 1.0 Then
                        ' Example: zone 7, G 0.3, NorthEast, P/H 1.1 gives target 1.0, After 0.66
                        ' and Before 0.51. That is 0.66 + (0.51 − 0.66) × 0.5 = 0.585.
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.33, 0.51, 0.51, 0.64, 0.75, 0.63, 0.52, 0.44}
                        ShadingMultiplierAfter = {0.57, 0.66, 0.62, 0.68, 0.78, 0.69, 0.61, 0.6}
                    ElseIf Me.ShadingPoverHField > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.57, 0.66, 0.62, 0.68, 0.78, 0.69, 0.61, 0.6}
                        ShadingMultiplierAfter = {0.75, 0.78, 0.73, 0.7, 0.83, 0.76, 0.71, 0.75}
                    ElseIf Me.ShadingPoverHField > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.75, 0.78, 0.73, 0.7, 0.83, 0.76, 0.71, 0.75}
                        ShadingMultiplierAfter = {0.88, 0.87, 0.83, 0.82, 0.87, 0.84, 0.82, 0.86}
                    ElseIf Me.ShadingPoverHField > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.88, 0.87, 0.83, 0.82, 0.87, 0.84, 0.82, 0.86}
                        ShadingMultiplierAfter = {0.96, 0.94, 0.91, 0.89, 0.93, 0.91, 0.91, 0.94}
                    ElseIf Me.ShadingPoverHField > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.96, 0.94, 0.91, 0.89, 0.93, 0.91, 0.91, 0.94}
                        ShadingMultiplierAfter = {0.99, 0.99, 0.98, 0.97, 0.97, 0.97, 0.97, 0.98}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.99, 0.99, 0.98, 0.97, 0.97, 0.97, 0.97, 0.98}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                Else 'Use G = 0.1
                    ' In this family North is 0 from P/H 1.2 upward, and NorthEast and NorthWest
                    ' from 1.4. At those points the heating term of ACEnergyValue is 0.
                    If Me.ShadingPoverH > 1.8 Then
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.0, 0.0, 0.01, 0.37, 0.55, 0.38, 0.05, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.05, 0.41, 0.58, 0.41, 0.11, 0.0}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.0, 0.0, 0.05, 0.41, 0.58, 0.41, 0.11, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.1, 0.45, 0.6, 0.44, 0.16, 0.0}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.0, 0.0, 0.1, 0.45, 0.6, 0.44, 0.16, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.0, 0.14, 0.49, 0.63, 0.47, 0.22, 0.0}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.0, 0.0, 0.14, 0.49, 0.63, 0.47, 0.22, 0.0}
                        ShadingMultiplierAfter = {0.0, 0.04, 0.23, 0.53, 0.66, 0.51, 0.3, 0.02}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        ' Example: zone 6, G 0.05, East, P/H 1.1 gives target 1.0, After 0.35 and
                        ' Before 0.23. That is 0.35 + (0.23 − 0.35) × 0.5 = 0.29.
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.0, 0.04, 0.23, 0.53, 0.66, 0.51, 0.3, 0.02}
                        ShadingMultiplierAfter = {0.02, 0.23, 0.35, 0.58, 0.7, 0.56, 0.4, 0.17}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.02, 0.23, 0.35, 0.58, 0.7, 0.56, 0.4, 0.17}
                        ShadingMultiplierAfter = {0.31, 0.46, 0.49, 0.63, 0.74, 0.63, 0.52, 0.41}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.31, 0.46, 0.49, 0.63, 0.74, 0.63, 0.52, 0.41}
                        ShadingMultiplierAfter = {0.61, 0.66, 0.64, 0.7, 0.8, 0.71, 0.64, 0.62}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.61, 0.66, 0.64, 0.7, 0.8, 0.71, 0.64, 0.62}
                        ShadingMultiplierAfter = {0.82, 0.82, 0.78, 0.79, 0.86, 0.81, 0.78, 0.8}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.82, 0.82, 0.78, 0.79, 0.86, 0.81, 0.78, 0.8}
                        ShadingMultiplierAfter = {0.95, 0.93, 0.91, 0.9, 0.93, 0.91, 0.91, 0.93}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.95, 0.93, 0.91, 0.9, 0.93, 0.91, 0.91, 0.93}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                End If

            ' Zone 8 has its own heating tables in every family. G above 1.2 still interpolates
            ' down to P/H 0, as in zones 6 and 7.
            Case 8

                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then 'Use G = 1.5
                    ' In this family the SouthEast column stays between 0.86 and 0.88 from P/H 1.2
                    ' to 2.0, so added shading barely changes it in that range.
                    If Me.ShadingPoverHField > 1.8 Then
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.45, 0.6, 0.67, 0.86, 0.79, 0.74, 0.68, 0.58}
                        ShadingMultiplierAfter = {0.54, 0.67, 0.71, 0.86, 0.82, 0.77, 0.72, 0.65}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.54, 0.67, 0.71, 0.86, 0.82, 0.77, 0.72, 0.65}
                        ShadingMultiplierAfter = {0.63, 0.74, 0.75, 0.87, 0.84, 0.8, 0.77, 0.72}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.63, 0.74, 0.75, 0.87, 0.84, 0.8, 0.77, 0.72}
                        ShadingMultiplierAfter = {0.72, 0.8, 0.78, 0.87, 0.86, 0.83, 0.81, 0.78}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.72, 0.8, 0.78, 0.87, 0.86, 0.83, 0.81, 0.78}
                        ShadingMultiplierAfter = {0.8, 0.86, 0.84, 0.88, 0.89, 0.86, 0.86, 0.84}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.8, 0.86, 0.84, 0.88, 0.89, 0.86, 0.86, 0.84}
                        ShadingMultiplierAfter = {0.88, 0.91, 0.89, 0.91, 0.91, 0.89, 0.9, 0.89}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.88, 0.91, 0.89, 0.91, 0.91, 0.89, 0.9, 0.89}
                        ShadingMultiplierAfter = {0.93, 0.94, 0.92, 0.94, 0.94, 0.91, 0.93, 0.93}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.93, 0.94, 0.92, 0.94, 0.94, 0.91, 0.93, 0.93}
                        ShadingMultiplierAfter = {0.96, 0.97, 0.96, 0.96, 0.96, 0.95, 0.96, 0.96}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.96, 0.97, 0.96, 0.96, 0.96, 0.95, 0.96, 0.96}
                        ShadingMultiplierAfter = {0.98, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.98, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98}
                        ShadingMultiplierAfter = {1.0, 1.0, 0.99, 0.99, 1.0, 0.99, 0.99, 0.99}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {1.0, 1.0, 0.99, 0.99, 1.0, 0.99, 0.99, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                ElseIf Me.ShadingG > 0.5 Then 'Use G = 0.7
                    If Me.ShadingPoverHField > 1.8 Then
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.2, 0.39, 0.58, 0.72, 0.7, 0.63, 0.54, 0.39}
                        ShadingMultiplierAfter = {0.31, 0.48, 0.62, 0.76, 0.73, 0.66, 0.6, 0.47}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.31, 0.48, 0.62, 0.76, 0.73, 0.66, 0.6, 0.47}
                        ShadingMultiplierAfter = {0.42, 0.56, 0.66, 0.81, 0.76, 0.7, 0.65, 0.55}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.42, 0.56, 0.66, 0.81, 0.76, 0.7, 0.65, 0.55}
                        ShadingMultiplierAfter = {0.54, 0.65, 0.69, 0.85, 0.79, 0.73, 0.71, 0.64}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.54, 0.65, 0.69, 0.85, 0.79, 0.73, 0.71, 0.64}
                        ShadingMultiplierAfter = {0.65, 0.73, 0.74, 0.86, 0.82, 0.78, 0.77, 0.72}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.65, 0.73, 0.74, 0.86, 0.82, 0.78, 0.77, 0.72}
                        ShadingMultiplierAfter = {0.75, 0.82, 0.79, 0.86, 0.86, 0.82, 0.83, 0.8}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.75, 0.82, 0.79, 0.86, 0.86, 0.82, 0.83, 0.8}
                        ShadingMultiplierAfter = {0.85, 0.89, 0.87, 0.88, 0.9, 0.86, 0.88, 0.87}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        ' Example: zone 8, G 0.7, NorthWest, P/H 0.7 gives target 0.6, After 0.92
                        ' and Before 0.87. That is 0.92 + (0.87 − 0.92) × 0.5 = 0.895.
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.85, 0.89, 0.87, 0.88, 0.9, 0.86, 0.88, 0.87}
                        ShadingMultiplierAfter = {0.93, 0.94, 0.92, 0.92, 0.93, 0.91, 0.93, 0.92}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.93, 0.94, 0.92, 0.92, 0.93, 0.91, 0.93, 0.92}
                        ShadingMultiplierAfter = {0.97, 0.97, 0.96, 0.95, 0.96, 0.95, 0.96, 0.97}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.97, 0.97, 0.96, 0.95, 0.96, 0.95, 0.96, 0.97}
                        ShadingMultiplierAfter = {0.99, 0.99, 0.99, 0.98, 0.99, 0.99, 0.99, 0.99}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.99, 0.99, 0.99, 0.98, 0.99, 0.99, 0.99, 0.99}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                ElseIf Me.ShadingG > 0.1! Then 'Use G = 0.3
                    If Me.ShadingPoverHField > 1.8 Then
                        ' This top band drops sharply for several sectors. SouthEast at P/H 1.9
                        ' gives 0.57 + (0.1 − 0.57) × 0.5 = 0.335. At P/H 2.1 it gives 0.57 − 0.47
                        ' × 1.5 = −0.135, which is clamped to 0.
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.0, 0.0, 0.0, 0.1, 0.5, 0.5, 0.0, 0.0}
                        ShadingMultiplierAfter = {0.03, 0.13, 0.39, 0.57, 0.62, 0.61, 0.4, 0.22}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.03, 0.13, 0.39, 0.57, 0.62, 0.61, 0.4, 0.22}
                        ShadingMultiplierAfter = {0.1, 0.22, 0.46, 0.62, 0.64, 0.62, 0.44, 0.28}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.1, 0.22, 0.46, 0.62, 0.64, 0.62, 0.44, 0.28}
                        ShadingMultiplierAfter = {0.17, 0.32, 0.52, 0.67, 0.67, 0.63, 0.49, 0.35}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.17, 0.32, 0.52, 0.67, 0.67, 0.63, 0.49, 0.35}
                        ShadingMultiplierAfter = {0.27, 0.45, 0.59, 0.74, 0.71, 0.66, 0.55, 0.43}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.27, 0.45, 0.59, 0.74, 0.71, 0.66, 0.55, 0.43}
                        ShadingMultiplierAfter = {0.42, 0.56, 0.64, 0.79, 0.75, 0.69, 0.63, 0.54}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.42, 0.56, 0.64, 0.79, 0.75, 0.69, 0.63, 0.54}
                        ShadingMultiplierAfter = {0.57, 0.67, 0.7, 0.81, 0.79, 0.73, 0.72, 0.66}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.57, 0.67, 0.7, 0.81, 0.79, 0.73, 0.72, 0.66}
                        ShadingMultiplierAfter = {0.73, 0.79, 0.78, 0.87, 0.85, 0.81, 0.81, 0.78}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.73, 0.79, 0.78, 0.87, 0.85, 0.81, 0.81, 0.78}
                        ShadingMultiplierAfter = {0.87, 0.89, 0.87, 0.91, 0.9, 0.87, 0.89, 0.88}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.87, 0.89, 0.87, 0.91, 0.9, 0.87, 0.89, 0.88}
                        ShadingMultiplierAfter = {0.96, 0.96, 0.95, 0.95, 0.96, 0.95, 0.96, 0.96}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.96, 0.96, 0.95, 0.95, 0.96, 0.95, 0.96, 0.96}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                Else 'Use G = 0.1
                    ' Here North is 0 from P/H 1.4 upward. NorthEast reaches 0 only at 2.0, with
                    ' 0.04 at 1.8.
                    If Me.ShadingPoverH > 1.8 Then
                        fltTargetPoverH = 1.8
                        ShadingMultiplierBefore = {0.0, 0.0, 0.16, 0.38, 0.51, 0.48, 0.27, 0.04}
                        ShadingMultiplierAfter = {0.0, 0.04, 0.23, 0.43, 0.53, 0.52, 0.31, 0.09}
                    ElseIf Me.ShadingPoverH > 1.6 Then
                        fltTargetPoverH = 1.6
                        ShadingMultiplierBefore = {0.0, 0.04, 0.23, 0.43, 0.53, 0.52, 0.31, 0.09}
                        ShadingMultiplierAfter = {0.0, 0.08, 0.29, 0.48, 0.56, 0.56, 0.34, 0.15}
                    ElseIf Me.ShadingPoverH > 1.4 Then
                        fltTargetPoverH = 1.4
                        ShadingMultiplierBefore = {0.0, 0.08, 0.29, 0.48, 0.56, 0.56, 0.34, 0.15}
                        ShadingMultiplierAfter = {0.0, 0.12, 0.36, 0.53, 0.59, 0.59, 0.38, 0.21}
                    ElseIf Me.ShadingPoverH > 1.2 Then
                        fltTargetPoverH = 1.2
                        ShadingMultiplierBefore = {0.0, 0.12, 0.36, 0.53, 0.59, 0.59, 0.38, 0.21}
                        ShadingMultiplierAfter = {0.07, 0.22, 0.44, 0.6, 0.62, 0.62, 0.43, 0.29}
                    ElseIf Me.ShadingPoverH > 1.0 Then
                        fltTargetPoverH = 1.0
                        ShadingMultiplierBefore = {0.07, 0.22, 0.44, 0.6, 0.62, 0.62, 0.43, 0.29}
                        ShadingMultiplierAfter = {0.19, 0.35, 0.53, 0.67, 0.66, 0.64, 0.49, 0.37}
                    ElseIf Me.ShadingPoverH > 0.8 Then
                        fltTargetPoverH = 0.8
                        ShadingMultiplierBefore = {0.19, 0.35, 0.53, 0.67, 0.66, 0.64, 0.49, 0.37}
                        ShadingMultiplierAfter = {0.37, 0.5, 0.61, 0.75, 0.71, 0.67, 0.57, 0.48}
                    ElseIf Me.ShadingPoverH > 0.6 Then
                        fltTargetPoverH = 0.6
                        ShadingMultiplierBefore = {0.37, 0.5, 0.61, 0.75, 0.71, 0.67, 0.57, 0.48}
                        ShadingMultiplierAfter = {0.55, 0.63, 0.68, 0.83, 0.77, 0.72, 0.68, 0.62}
                    ElseIf Me.ShadingPoverH > 0.4 Then
                        ' Example: zone 8, G 0.05, West, P/H 0.5 gives target 0.4, After 0.8 and
                        ' Before 0.68. That is 0.8 + (0.68 − 0.8) × 0.5 = 0.74.
                        fltTargetPoverH = 0.4
                        ShadingMultiplierBefore = {0.55, 0.63, 0.68, 0.83, 0.77, 0.72, 0.68, 0.62}
                        ShadingMultiplierAfter = {0.73, 0.77, 0.77, 0.89, 0.85, 0.8, 0.8, 0.77}
                    ElseIf Me.ShadingPoverH > 0.2 Then
                        fltTargetPoverH = 0.2
                        ShadingMultiplierBefore = {0.73, 0.77, 0.77, 0.89, 0.85, 0.8, 0.8, 0.77}
                        ShadingMultiplierAfter = {0.9, 0.91, 0.9, 0.93, 0.93, 0.91, 0.92, 0.91}
                    Else
                        fltTargetPoverH = 0.0
                        ShadingMultiplierBefore = {0.9, 0.91, 0.9, 0.93, 0.93, 0.91, 0.92, 0.91}
                        ShadingMultiplierAfter = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    End If
                End If

            ' Any zone other than 1 to 8 returns 1 before the sector lookup, so the arrays are
            ' never read unassigned.
            Case Else
                'ERROR-should not be here
                Return 1
        End Select

        ' Picks one column from the two chosen rows. sngS15 takes the After value (P/H = target)
        ' and sngS07 takes the Before value (target + 0.2). A sector matching none of these cases
        ' leaves both at 0, so the method returns 0 for it.
        Select Case Me.SectorField
            ' Both values come from the same column index. Every Before and After row must
            ' therefore keep the same sector order, North at 0 through NorthWest at 7.
            Case modEnums.OrientationSector.North
                sngS15 = ShadingMultiplierAfter(0)
                sngS07 = ShadingMultiplierBefore(0)
            Case modEnums.OrientationSector.NorthEast
                sngS15 = ShadingMultiplierAfter(1)
                sngS07 = ShadingMultiplierBefore(1)
            Case modEnums.OrientationSector.East
                sngS15 = ShadingMultiplierAfter(2)
                sngS07 = ShadingMultiplierBefore(2)
            Case modEnums.OrientationSector.SouthEast
                sngS15 = ShadingMultiplierAfter(3)
                sngS07 = ShadingMultiplierBefore(3)
            Case modEnums.OrientationSector.South
                sngS15 = ShadingMultiplierAfter(4)
                sngS07 = ShadingMultiplierBefore(4)
            Case modEnums.OrientationSector.SouthWest
                sngS15 = ShadingMultiplierAfter(5)
                sngS07 = ShadingMultiplierBefore(5)
            Case modEnums.OrientationSector.West
                sngS15 = ShadingMultiplierAfter(6)
                sngS07 = ShadingMultiplierBefore(6)
            Case modEnums.OrientationSector.NorthWest
                sngS15 = ShadingMultiplierAfter(7)
                sngS07 = ShadingMultiplierBefore(7)
        End Select

        ' Linear interpolation from the After value at the target toward the Before value 0.2
        ' higher. Example: zone 4, G 1.0 (0.7 family), North, P/H 0.5 gives target 0.4, After
        ' 0.99, Before 0.98 and fraction 0.5, so 0.99 + (0.98 - 0.99) × 0.5 = 0.985. Above 2.0 the
        ' top band keeps extrapolating: zone 4, G 1.5, North, P/H 3.0 gives 0.66 + (0.56 - 0.66) ×
        ' 6 = 0.06.
        ShadingMultiplierN = CSng(sngS15 + (sngS07 - sngS15) * ((Me.ShadingPoverHField - fltTargetPoverH) / 0.2))
        ' Only the lower end is clamped. The same glazing at P/H 4.0 would give 0.66 - 1.1 = -0.44
        ' and returns 0, while values above 1 from a negative P/H are returned as they are.
        If ShadingMultiplierN < 0 Then
            ' A result clamped to 0 removes the heating term, so ACEnergyValue reduces to Area ×
            ' (G × B × cooling multiplier + C × U).
            Return 0
        Else
            Return ShadingMultiplierN
        End If

    End Function

    ''' <summary>
    ''' Heating energy constant per zone and sector. Zones 1 to 3 give 0, which removes the heating
    ''' term, and zones 4 to 8 give negative values. Internal uses the South value. A sector outside
    ''' the listed cases falls out of the inner Select, and the function returns the Single default,
    ''' 0.
    ''' </summary>
    Public Function EnergyConstantA() As Single
        ' Called once per ACEnergyValue evaluation. The zone comes from myJ2Building, and the
        ' sector is looked at only in zones 4 to 8.
        Select Case myJ2Building.ClimateZone
            ' Zones 1 to 3 return 0 before the sector is examined, so a sector matching no case
            ' also gives 0 here, the same as a listed one.
            Case 1
                Return 0
            Case 2
                Return 0
            Case 3
                Return 0

            Case 4
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.16
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.18
                    Case modEnums.OrientationSector.East
                        Return -0.3
                    Case modEnums.OrientationSector.SouthEast
                        Return -0.44
                    ' Example for an Internal element in zone 4 (heating 0.64, cooling 0.54, A
                    ' −0.45, B 0.35, C 0.09) with Area 10, G 0.5 and U 5: 10 × (0.5 × (−0.45 ×
                    ' 0.64 + 0.35 × 0.54) + 0.09 × 5) ≈ 4.005.
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return -0.45
                    Case modEnums.OrientationSector.SouthWest
                        Return -0.46
                    Case modEnums.OrientationSector.West
                        Return -0.4
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.26
                End Select

            ' Zone 5 uses zone 4's shading tables, so these A values, with B and C, are all that
            ' separate the two zones.
            Case 5
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.06
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.09
                    Case modEnums.OrientationSector.East
                        Return -0.18
                    Case modEnums.OrientationSector.SouthEast
                        Return -0.41
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return -0.47
                    Case modEnums.OrientationSector.SouthWest
                        Return -0.43
                    Case modEnums.OrientationSector.West
                        Return -0.28
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.14
                End Select

            ' Zones 6 and 7 share their shading tables in both multiplier methods but keep
            ' separate A, B and C values.
            Case 6
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.37
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.38
                    Case modEnums.OrientationSector.East
                        Return -0.59
                    Case modEnums.OrientationSector.SouthEast
                        Return -0.82
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return -0.87
                    Case modEnums.OrientationSector.SouthWest
                        Return -0.9
                    Case modEnums.OrientationSector.West
                        Return -0.85
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.61
                End Select

            Case 7
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.41
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.43
                    Case modEnums.OrientationSector.East
                        Return -0.7
                    Case modEnums.OrientationSector.SouthEast
                        Return -0.76
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return -0.74
                    Case modEnums.OrientationSector.SouthWest
                        Return -0.85
                    Case modEnums.OrientationSector.West
                        Return -0.92
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.71
                End Select

            ' Zone 8's North (−0.87) and NorthWest (−0.92) values are larger in size than in any
            ' other zone. Zone 8 North with both multipliers 1, Area 10, G 0.5 and U 1 gives 10 ×
            ' (0.5 × (−0.87 + 0.55) + 0.13) = −0.3, which ACEnergyValue returns as 0.
            Case 8
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.87
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.81
                    Case modEnums.OrientationSector.East
                        Return -0.75
                    Case modEnums.OrientationSector.SouthEast
                        Return -0.61
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return -0.73
                    Case modEnums.OrientationSector.SouthWest
                        Return -0.75
                    Case modEnums.OrientationSector.West
                        Return -0.87
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.92
                End Select

            ' An unknown zone gives 0 here, while both shading multipliers give 1 for it.
            Case Else
                'ERROR-should not be here
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Cooling energy constant per zone and sector. It is positive in every listed case, so for a
    ''' non-negative G the cooling term never lowers the total. Internal shares South's value, and
    ''' an unlisted sector falls through to 0.
    ''' </summary>
    Public Function EnergyConstantB() As Single
        Select Case myJ2Building.ClimateZone
            ' Zones 1 to 3 have sector-specific B even though A is 0. Their total is therefore
            ' Area × (G × B × cooling multiplier + C × U).
            Case 1
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 0.8
                    Case modEnums.OrientationSector.NorthEast
                        Return 0.92
                    Case modEnums.OrientationSector.East
                        Return 0.91
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.67
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.48
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.67
                    Case modEnums.OrientationSector.West
                        Return 0.88
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.91
                End Select

            ' Example: zone 2, North, G of 1.8 or more (multiplier 1), Area 10, G 0.5, U 5 gives
            ' 10 × (0.5 × 1.2 + (−0.01) × 5) = 5.5.
            Case 2
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 1.2
                    Case modEnums.OrientationSector.NorthEast
                        Return 1.4
                    Case modEnums.OrientationSector.East
                        Return 1.31
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.84
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.48
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.7
                    Case modEnums.OrientationSector.West
                        Return 1.03
                    Case modEnums.OrientationSector.NorthWest
                        Return 1.17
                End Select

            Case 3
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 1.01
                    Case modEnums.OrientationSector.NorthEast
                        Return 1.16
                    Case modEnums.OrientationSector.East
                        Return 1.08
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.69
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.41
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.67
                    Case modEnums.OrientationSector.West
                        Return 1.01
                    Case modEnums.OrientationSector.NorthWest
                        Return 1.09
                End Select

            Case 4
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 1.25
                    Case modEnums.OrientationSector.NorthEast
                        Return 1.37
                    Case modEnums.OrientationSector.East
                        Return 1.18
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.68
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.35
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.6
                    Case modEnums.OrientationSector.West
                        Return 0.98
                    Case modEnums.OrientationSector.NorthWest
                        Return 1.2
                End Select

            Case 5
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 1.46
                    Case modEnums.OrientationSector.NorthEast
                        Return 1.55
                    Case modEnums.OrientationSector.East
                        Return 1.32
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.75
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.41
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.68
                    Case modEnums.OrientationSector.West
                        Return 1.13
                    Case modEnums.OrientationSector.NorthWest
                        Return 1.38
                End Select

            Case 6
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 1.53
                    Case modEnums.OrientationSector.NorthEast
                        Return 1.66
                    Case modEnums.OrientationSector.East
                        Return 1.39
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.8
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.38
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.66
                    Case modEnums.OrientationSector.West
                        Return 1.07
                    Case modEnums.OrientationSector.NorthWest
                        Return 1.34
                End Select

            Case 7
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 1.32
                    Case modEnums.OrientationSector.NorthEast
                        Return 1.39
                    Case modEnums.OrientationSector.East
                        Return 1.09
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.59
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.25
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.47
                    Case modEnums.OrientationSector.West
                        Return 0.81
                    Case modEnums.OrientationSector.NorthWest
                        Return 1.09
                End Select

            ' Every zone 8 value is below the value for the same sector in every other zone,
            ' ranging from South's 0.1 to NorthEast's 0.61.
            Case 8
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 0.55
                    Case modEnums.OrientationSector.NorthEast
                        Return 0.61
                    Case modEnums.OrientationSector.East
                        Return 0.52
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.28
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.1
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.26
                    Case modEnums.OrientationSector.West
                        Return 0.46
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.54
                End Select

            ' With an unknown zone A, B and C are all 0, so ACEnergyValue returns 0 whatever the
            ' glazing.
            Case Else
                'ERROR-should not be here
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' U-value coefficient per zone and sector; it multiplies UValueCurrent directly, outside the G
    ''' and shading factors. Zone 1 uses 0.02 for every sector, including values no other zone
    ''' lists. It is negative in some cases in zones 2, 5 and 6, so there a higher U can lower the
    ''' total.
    ''' </summary>
    Public Function EnergyConstantC() As Single
        ' Zone 1 returns one value before the sector is examined. Zones 2 to 8 look the sector up,
        ' and an unlisted sector falls out of the inner Select as 0.
        Select Case myJ2Building.ClimateZone
            Case 1
                Return 0.02
            Case 2
                ' The values for North, NorthEast, East, West and NorthWest are negative. With G
                ' at 0 the total is then negative and is clamped: North, Area 10, U 5 gives 10 ×
                ' (−0.01 × 5) = −0.5, returned as 0.
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.01
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.01
                    Case modEnums.OrientationSector.East
                        Return -0.01
                    Case modEnums.OrientationSector.SouthEast
                        Return 0
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0
                    Case modEnums.OrientationSector.SouthWest
                        Return 0
                    Case modEnums.OrientationSector.West
                        Return -0.01
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.01
                End Select

            ' Every zone 3 value is 0.01 or 0.02, so U contributes at most 0.02 × U per unit area
            ' here.
            Case 3
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 0.01
                    Case modEnums.OrientationSector.NorthEast
                        Return 0.01
                    Case modEnums.OrientationSector.East
                        Return 0.01
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.02
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.01
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.01
                    Case modEnums.OrientationSector.West
                        Return 0.01
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.01
                End Select

            ' North and NorthEast are 0 in zone 4, so U has no effect on those sectors there. The
            ' worked example on ACEnergyValue depends on this.
            Case 4
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 0
                    Case modEnums.OrientationSector.NorthEast
                        Return 0
                    Case modEnums.OrientationSector.East
                        Return 0.03
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.07
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.09
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.08
                    Case modEnums.OrientationSector.West
                        Return 0.04
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.02
                End Select

            ' Zone 5 ranges from −0.02 for North to 0.07 for South. Whether a higher U raises or
            ' lowers the total depends on the sector.
            Case 5
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.02
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.01
                    Case modEnums.OrientationSector.East
                        Return 0
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.05
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.07
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.05
                    Case modEnums.OrientationSector.West
                        Return 0.02
                    Case modEnums.OrientationSector.NorthWest
                        Return -0.01
                End Select

            ' North and NorthEast are negative in zone 6. South's 0.15 also applies to Internal
            ' elements.
            Case 6
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return -0.01
                    Case modEnums.OrientationSector.NorthEast
                        Return -0.01
                    Case modEnums.OrientationSector.East
                        Return 0.03
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.11
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.15
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.13
                    Case modEnums.OrientationSector.West
                        Return 0.08
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.03
                End Select

            ' Zone 7 has no negative values. They rise from 0 for North to 0.16 for South.
            Case 7
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 0
                    Case modEnums.OrientationSector.NorthEast
                        Return 0.01
                    Case modEnums.OrientationSector.East
                        Return 0.06
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.13
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.16
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.15
                    Case modEnums.OrientationSector.West
                        Return 0.11
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.05
                End Select

            ' Zone 8 holds the largest listed value, 0.22 for West. U therefore weighs more here
            ' than in any other zone for the same sector.
            Case 8
                Select Case Me.SectorField
                    Case modEnums.OrientationSector.North
                        Return 0.13
                    Case modEnums.OrientationSector.NorthEast
                        Return 0.12
                    Case modEnums.OrientationSector.East
                        Return 0.14
                    Case modEnums.OrientationSector.SouthEast
                        Return 0.17
                    Case modEnums.OrientationSector.South, modEnums.OrientationSector.Internal
                        Return 0.2
                    Case modEnums.OrientationSector.SouthWest
                        Return 0.19
                    Case modEnums.OrientationSector.West
                        Return 0.22
                    Case modEnums.OrientationSector.NorthWest
                        Return 0.15
                End Select

            ' An unknown zone gives 0 here. Zone 1's 0.02, by contrast, applies to any sector
            ' value at all.
            Case Else
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Cooling shading multiplier for this element. Internal gets a fixed value per zone. Otherwise
    ''' the G family is chosen with the same bands as the heating method. Unlike heating, zones 1 to
    ''' 3 have their own tables here, and every family interpolates down to P/H = 0. Each family
    ''' holds eleven rows, one per 0.2 step of P/H from 0.0 to 2.0.
    ''' </summary>
    Public Function CoolingShadingMultipler() As Single
        ' Lower edge of the chosen band. As in the heating method, the fraction (P/H − target) /
        ' 0.2 lies between 0 and 1 for P/H from 0 to 2.
        Dim fltTargetPoverH As Single           'G and (Pmax/H) toward which values are linearly interpolated

        ' Stays 0 when the sector matches no case below, so such an element reads the North column
        ' instead of failing.
        Dim intSector As Integer        'look-up O and S arrays at appropriate element

        ' Holds the interpolation result before the lower clamp.
        Dim dblSMultiplierN As Single

        ' Set to the row 0.2 above the band's target. It is the value reached when the fraction is
        ' 1.
        Dim dblSAfterG As Single        'multiplier with G plus (Pmax/H)
        ' Set to the row at the band's target. It is the interpolation's start point, reached when
        ' the fraction is 0.
        Dim dblSBeforeG As Single       'multiplier without G plus (Pmax/H)

        'multipliers at (Pmax/H) = 0.0, 0.2, 0.4 ... 2.0
        Dim O15() As Single
        Dim O11() As Single
        Dim O07() As Single
        Dim S15() As Single
        Dim S11() As Single
        Dim S07() As Single
        ' Every family branch assigns all eleven arrays together, so each P/H band below can read
        ' any two neighbouring rows without a missing array.
        Dim ShadingMultiplierN1() As Single
        Dim ShadingMultiplierN2() As Single
        Dim ShadingMultiplierN3() As Single
        Dim ShadingMultiplierN4() As Single
        Dim ShadingMultiplierN5() As Single

        ' Checked first because Internal has no column in the tables. These values do not depend
        ' on ShadingG or ShadingPoverH.
        If (Me.SectorField = modEnums.OrientationSector.Internal) Then
            Select Case myJ2Building.ClimateZone
                Case 1, 2, 3
                    ' With A = 0 in zones 1 to 3, an Internal element there totals Area × (G ×
                    ' South's B × 0.49 + C × U). Zone 1 with Area 10, G 0.5 and U 5 gives 10 ×
                    ' (0.5 × 0.48 × 0.49 + 0.02 × 5) = 2.176.
                    Return 0.49
                Case 4, 5
                    Return 0.54
                Case 6, 7
                    Return 0.55
                Case 8
                    Return 0.53
                ' An unknown zone gives 1, the same as the main Case Else.
                Case Else
                    Return 1
            End Select
        End If

        ' Unlike the heating method, every listed zone goes through G families and tables here.
        ' Only G of 1.8 or more and unknown zones return before the sector lookup.
        Select Case myJ2Building.ClimateZone
            ' Zones 1 to 3 have cooling tables even though the heating method returns 1 for them.
            Case 1, 2, 3

                ' A G of 1.8 or more returns 1 before any table is chosen. Strict > below means G
                ' exactly 1.2 uses the 0.7 family and exactly 0.5 the 0.3 family.
                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then 'Use G = 1.5
                    ' Row order by P/H is O15 = 0.0, O11 = 0.2, O07 = 0.4, S15 = 0.6, S11 = 0.8,
                    ' S07 = 1.0, and ShadingMultiplierN1 to N5 = 1.2 to 2.0. O15 is all 1.0 in
                    ' every family, so a P/H of 0 gives exactly 1. Each P/H value appears once, so
                    ' there is no duplicated row to keep in step as in the heating tables.
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.98, 0.99, 0.99, 0.99, 0.98, 0.99, 0.99, 0.99}
                    O07 = {0.94, 0.96, 0.97, 0.96, 0.94, 0.96, 0.96, 0.95}
                    S15 = {0.86, 0.92, 0.93, 0.92, 0.9, 0.91, 0.92, 0.9}
                    ' Example: zone 1, G 1.5, North, P/H 0.7 gives target 0.6, Before S15 0.86 and
                    ' After S11 0.73. That is 0.86 + (0.73 − 0.86) × 0.5 = 0.795.
                    S11 = {0.73, 0.85, 0.88, 0.86, 0.86, 0.86, 0.87, 0.83}
                    S07 = {0.59, 0.78, 0.83, 0.8, 0.82, 0.81, 0.81, 0.76}
                    ShadingMultiplierN1 = {0.51, 0.7, 0.76, 0.75, 0.79, 0.76, 0.75, 0.69}
                    ShadingMultiplierN2 = {0.44, 0.63, 0.71, 0.7, 0.76, 0.71, 0.7, 0.62}
                    ShadingMultiplierN3 = {0.38, 0.57, 0.65, 0.64, 0.73, 0.67, 0.64, 0.56}
                    ShadingMultiplierN4 = {0.34, 0.52, 0.6, 0.6, 0.7, 0.63, 0.6, 0.51}
                    ShadingMultiplierN5 = {0.3, 0.46, 0.55, 0.56, 0.67, 0.6, 0.55, 0.46}
                ElseIf Me.ShadingG > 0.5 Then 'Use G = 0.7
                    ' Example: zone 2, G 0.7, SouthWest, P/H 1.1 gives target 1.0, Before S07 0.73
                    ' and After N1 0.68. That is 0.73 + (0.68 − 0.73) × 0.5 = 0.705.
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.97, 0.98, 0.98, 0.98, 0.96, 0.98, 0.98, 0.98}
                    O07 = {0.89, 0.93, 0.94, 0.93, 0.91, 0.93, 0.94, 0.92}
                    S15 = {0.74, 0.85, 0.88, 0.86, 0.86, 0.86, 0.87, 0.84}
                    S11 = {0.59, 0.76, 0.81, 0.79, 0.81, 0.8, 0.8, 0.74}
                    S07 = {0.49, 0.66, 0.73, 0.72, 0.77, 0.73, 0.72, 0.66}
                    ShadingMultiplierN1 = {0.41, 0.58, 0.66, 0.65, 0.73, 0.68, 0.66, 0.58}
                    ShadingMultiplierN2 = {0.35, 0.51, 0.59, 0.59, 0.69, 0.63, 0.6, 0.51}
                    ShadingMultiplierN3 = {0.31, 0.44, 0.53, 0.54, 0.66, 0.59, 0.55, 0.46}
                    ShadingMultiplierN4 = {0.28, 0.39, 0.48, 0.5, 0.64, 0.55, 0.5, 0.41}
                    ShadingMultiplierN5 = {0.25, 0.35, 0.43, 0.46, 0.61, 0.51, 0.45, 0.37}
                ElseIf Me.ShadingG > 0.1! Then 'Use G = 0.3
                    ' Example: zone 3, G 0.3, NorthEast, P/H 0.3 gives target 0.2, Before O11 0.94
                    ' and After O07 0.81. That is 0.94 + (0.81 − 0.94) × 0.5 = 0.875.
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.92, 0.94, 0.95, 0.94, 0.93, 0.94, 0.95, 0.94}
                    O07 = {0.72, 0.81, 0.85, 0.83, 0.84, 0.84, 0.85, 0.81}
                    S15 = {0.54, 0.68, 0.73, 0.72, 0.77, 0.75, 0.74, 0.68}
                    S11 = {0.42, 0.56, 0.63, 0.57, 0.71, 0.66, 0.64, 0.56}
                    S07 = {0.34, 0.46, 0.54, 0.54, 0.66, 0.59, 0.56, 0.47}
                    ShadingMultiplierN1 = {0.29, 0.38, 0.46, 0.48, 0.62, 0.54, 0.49, 0.41}
                    ShadingMultiplierN2 = {0.25, 0.32, 0.4, 0.43, 0.6, 0.5, 0.44, 0.35}
                    ShadingMultiplierN3 = {0.23, 0.29, 0.35, 0.4, 0.57, 0.46, 0.39, 0.31}
                    ShadingMultiplierN4 = {0.21, 0.26, 0.32, 0.37, 0.56, 0.42, 0.36, 0.28}
                    ShadingMultiplierN5 = {0.2, 0.24, 0.29, 0.34, 0.54, 0.39, 0.32, 0.25}
                Else 'Use G = 0.1
                    ' Example: zone 1, G 0.05, South, P/H 2.0 gives target 1.8, Before N4 0.5 and
                    ' After N5 0.49 with fraction 1. The result is 0.49.
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.79, 0.84, 0.86, 0.85, 0.87, 0.87, 0.87, 0.84}
                    O07 = {0.57, 0.66, 0.71, 0.7, 0.76, 0.73, 0.72, 0.67}
                    S15 = {0.41, 0.52, 0.58, 0.58, 0.68, 0.62, 0.6, 0.53}
                    S11 = {0.32, 0.4, 0.47, 0.48, 0.62, 0.54, 0.5, 0.43}
                    S07 = {0.26, 0.32, 0.39, 0.42, 0.58, 0.48, 0.43, 0.35}
                    ShadingMultiplierN1 = {0.22, 0.28, 0.33, 0.38, 0.56, 0.43, 0.37, 0.3}
                    ShadingMultiplierN2 = {0.2, 0.24, 0.29, 0.34, 0.53, 0.39, 0.33, 0.25}
                    ShadingMultiplierN3 = {0.19, 0.22, 0.26, 0.32, 0.52, 0.36, 0.29, 0.22}
                    ShadingMultiplierN4 = {0.18, 0.2, 0.23, 0.3, 0.5, 0.33, 0.26, 0.2}
                    ShadingMultiplierN5 = {0.17, 0.18, 0.21, 0.28, 0.49, 0.31, 0.24, 0.18}
                End If

            ' Zones 4 and 5 share these tables, as they do in the heating method, so only A, B and
            ' C tell them apart.
            Case 4, 5

                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then 'Use G = 1.5
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.98, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                    O07 = {0.94, 0.97, 0.97, 0.96, 0.97, 0.96, 0.97, 0.96}
                    S15 = {0.88, 0.92, 0.93, 0.93, 0.94, 0.92, 0.93, 0.91}
                    ' Example: zone 4, G 1.5, South, P/H exactly 1.0 falls in the 0.8 band with
                    ' fraction 1. That gives 0.91 + (0.88 − 0.91) × 1 = 0.88, the S07 value
                    ' itself.
                    S11 = {0.82, 0.87, 0.88, 0.88, 0.91, 0.88, 0.88, 0.85}
                    S07 = {0.72, 0.8, 0.83, 0.82, 0.88, 0.83, 0.82, 0.77}
                    ShadingMultiplierN1 = {0.63, 0.72, 0.77, 0.77, 0.85, 0.78, 0.76, 0.7}
                    ShadingMultiplierN2 = {0.53, 0.65, 0.72, 0.73, 0.82, 0.74, 0.71, 0.63}
                    ShadingMultiplierN3 = {0.45, 0.59, 0.67, 0.67, 0.79, 0.7, 0.66, 0.56}
                    ShadingMultiplierN4 = {0.4, 0.53, 0.62, 0.63, 0.77, 0.66, 0.61, 0.5}
                    ShadingMultiplierN5 = {0.36, 0.48, 0.57, 0.59, 0.74, 0.62, 0.56, 0.45}
                ElseIf Me.ShadingG > 0.5 Then 'Use G = 0.7
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.97, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98}
                    O07 = {0.9, 0.94, 0.94, 0.94, 0.95, 0.94, 0.94, 0.93}
                    S15 = {0.81, 0.86, 0.88, 0.87, 0.91, 0.88, 0.88, 0.85}
                    S11 = {0.7, 0.77, 0.81, 0.81, 0.87, 0.81, 0.8, 0.75}
                    S07 = {0.58, 0.68, 0.74, 0.74, 0.82, 0.76, 0.73, 0.66}
                    ShadingMultiplierN1 = {0.47, 0.6, 0.67, 0.68, 0.79, 0.7, 0.66, 0.58}
                    ShadingMultiplierN2 = {0.4, 0.52, 0.61, 0.62, 0.75, 0.65, 0.6, 0.5}
                    ShadingMultiplierN3 = {0.35, 0.46, 0.55, 0.58, 0.73, 0.61, 0.55, 0.44}
                    ShadingMultiplierN4 = {0.31, 0.41, 0.5, 0.54, 0.7, 0.57, 0.5, 0.39}
                    ShadingMultiplierN5 = {0.27, 0.36, 0.45, 0.5, 0.68, 0.54, 0.46, 0.35}
                ElseIf Me.ShadingG > 0.1! Then 'Use G = 0.3
                    ' Example: zone 5, G 0.3, SouthEast, P/H 1.9 gives target 1.8, Before N4 0.42
                    ' and After N5 0.39. That is 0.42 + (0.39 − 0.42) × 0.5 = 0.405.
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.93, 0.95, 0.96, 0.95, 0.96, 0.95, 0.95, 0.95}
                    O07 = {0.77, 0.83, 0.86, 0.85, 0.89, 0.86, 0.85, 0.82}
                    S15 = {0.62, 0.7, 0.74, 0.74, 0.82, 0.77, 0.74, 0.68}
                    S11 = {0.48, 0.58, 0.64, 0.6, 0.76, 0.68, 0.64, 0.56}
                    S07 = {0.37, 0.48, 0.55, 0.58, 0.72, 0.61, 0.56, 0.46}
                    ShadingMultiplierN1 = {0.32, 0.4, 0.48, 0.52, 0.68, 0.56, 0.5, 0.39}
                    ShadingMultiplierN2 = {0.28, 0.35, 0.43, 0.48, 0.66, 0.52, 0.44, 0.34}
                    ShadingMultiplierN3 = {0.25, 0.3, 0.39, 0.45, 0.64, 0.48, 0.4, 0.3}
                    ShadingMultiplierN4 = {0.23, 0.27, 0.35, 0.42, 0.62, 0.45, 0.37, 0.27}
                    ShadingMultiplierN5 = {0.21, 0.25, 0.32, 0.39, 0.6, 0.42, 0.34, 0.25}
                Else 'Use G = 0.1
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.81, 0.85, 0.87, 0.86, 0.9, 0.88, 0.87, 0.84}
                    ' Example: zone 4, G 0.05, West, P/H 0.3 gives target 0.2, Before O11 0.87 and
                    ' After O07 0.72. That is 0.87 + (0.72 − 0.87) × 0.5 = 0.795.
                    O07 = {0.61, 0.68, 0.72, 0.72, 0.81, 0.75, 0.72, 0.67}
                    S15 = {0.46, 0.54, 0.59, 0.61, 0.74, 0.64, 0.6, 0.53}
                    S11 = {0.35, 0.42, 0.49, 0.53, 0.68, 0.57, 0.51, 0.42}
                    S07 = {0.28, 0.34, 0.42, 0.47, 0.64, 0.5, 0.44, 0.34}
                    ShadingMultiplierN1 = {0.24, 0.29, 0.37, 0.43, 0.62, 0.46, 0.38, 0.29}
                    ShadingMultiplierN2 = {0.22, 0.26, 0.33, 0.39, 0.59, 0.42, 0.34, 0.26}
                    ShadingMultiplierN3 = {0.2, 0.23, 0.3, 0.36, 0.57, 0.39, 0.31, 0.24}
                    ShadingMultiplierN4 = {0.2, 0.21, 0.27, 0.34, 0.56, 0.37, 0.29, 0.22}
                    ShadingMultiplierN5 = {0.19, 0.2, 0.25, 0.32, 0.54, 0.34, 0.26, 0.21}
                End If

            ' The thresholds and family order match the other zones. From the top, the branches
            ' are the 1.5, 0.7, 0.3 and 0.1 families.
            Case 6, 7

                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.99, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                    O07 = {0.95, 0.97, 0.97, 0.96, 0.97, 0.96, 0.97, 0.96}
                    ' Example: zone 6, G 1.5, South, P/H 1.5 gives target 1.4, Before N2 0.8 and
                    ' After N3 0.77. That is 0.8 + (0.77 − 0.8) × 0.5 = 0.785.
                    S15 = {0.89, 0.93, 0.93, 0.93, 0.94, 0.92, 0.93, 0.91}
                    S11 = {0.82, 0.87, 0.88, 0.88, 0.9, 0.88, 0.87, 0.85}
                    S07 = {0.75, 0.81, 0.83, 0.83, 0.87, 0.83, 0.82, 0.78}
                    ShadingMultiplierN1 = {0.67, 0.74, 0.78, 0.79, 0.83, 0.78, 0.76, 0.7}
                    ShadingMultiplierN2 = {0.59, 0.68, 0.72, 0.74, 0.8, 0.74, 0.71, 0.63}
                    ShadingMultiplierN3 = {0.52, 0.61, 0.67, 0.7, 0.77, 0.7, 0.66, 0.57}
                    ShadingMultiplierN4 = {0.47, 0.56, 0.63, 0.66, 0.75, 0.66, 0.61, 0.52}
                    ShadingMultiplierN5 = {0.43, 0.51, 0.58, 0.62, 0.73, 0.63, 0.57, 0.47}
                ElseIf Me.ShadingG > 0.5 Then
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.97, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98, 0.98}
                    O07 = {0.91, 0.94, 0.94, 0.94, 0.94, 0.94, 0.94, 0.93}
                    S15 = {0.82, 0.87, 0.88, 0.88, 0.9, 0.88, 0.87, 0.85}
                    S11 = {0.72, 0.79, 0.81, 0.82, 0.85, 0.81, 0.8, 0.75}
                    S07 = {0.62, 0.7, 0.74, 0.76, 0.81, 0.75, 0.73, 0.66}
                    ShadingMultiplierN1 = {0.53, 0.62, 0.67, 0.7, 0.77, 0.7, 0.67, 0.58}
                    ShadingMultiplierN2 = {0.47, 0.55, 0.62, 0.65, 0.74, 0.65, 0.61, 0.51}
                    ShadingMultiplierN3 = {0.42, 0.49, 0.56, 0.61, 0.72, 0.61, 0.56, 0.46}
                    ShadingMultiplierN4 = {0.38, 0.44, 0.51, 0.57, 0.69, 0.57, 0.51, 0.42}
                    ShadingMultiplierN5 = {0.35, 0.4, 0.47, 0.54, 0.67, 0.54, 0.47, 0.38}
                ElseIf Me.ShadingG > 0.1! Then
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.93, 0.95, 0.95, 0.95, 0.95, 0.95, 0.95, 0.95}
                    O07 = {0.79, 0.84, 0.86, 0.86, 0.88, 0.86, 0.85, 0.82}
                    S15 = {0.64, 0.71, 0.75, 0.76, 0.81, 0.76, 0.74, 0.68}
                    S11 = {0.52, 0.6, 0.65, 0.63, 0.75, 0.68, 0.65, 0.57}
                    S07 = {0.43, 0.51, 0.57, 0.61, 0.71, 0.61, 0.57, 0.48}
                    ' Example: zone 7, G 0.3, North, P/H 1.7 gives target 1.6, Before N3 0.33 and
                    ' After N4 0.32. That is 0.33 + (0.32 − 0.33) × 0.5 = 0.325.
                    ShadingMultiplierN1 = {0.38, 0.44, 0.5, 0.56, 0.68, 0.56, 0.5, 0.42}
                    ShadingMultiplierN2 = {0.35, 0.39, 0.45, 0.52, 0.65, 0.52, 0.46, 0.38}
                    ShadingMultiplierN3 = {0.33, 0.35, 0.41, 0.49, 0.63, 0.49, 0.42, 0.35}
                    ShadingMultiplierN4 = {0.32, 0.33, 0.38, 0.47, 0.62, 0.46, 0.39, 0.33}
                    ShadingMultiplierN5 = {0.31, 0.31, 0.36, 0.45, 0.6, 0.44, 0.36, 0.32}
                Else
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.82, 0.86, 0.87, 0.87, 0.9, 0.88, 0.87, 0.84}
                    O07 = {0.63, 0.69, 0.72, 0.74, 0.8, 0.74, 0.72, 0.67}
                    ' Example: zone 6, G 0.05, NorthEast, P/H 0.5 gives target 0.4, Before S15
                    ' 0.56 and After S11 0.46. That is 0.56 + (0.46 − 0.56) × 0.5 = 0.51.
                    S15 = {0.49, 0.56, 0.6, 0.64, 0.73, 0.64, 0.61, 0.54}
                    S11 = {0.4, 0.46, 0.51, 0.56, 0.68, 0.57, 0.52, 0.44}
                    S07 = {0.35, 0.38, 0.44, 0.51, 0.64, 0.51, 0.45, 0.38}
                    ShadingMultiplierN1 = {0.32, 0.34, 0.39, 0.48, 0.61, 0.47, 0.41, 0.39}
                    ShadingMultiplierN2 = {0.41, 0.38, 0.39, 0.46, 0.56, 0.46, 0.4, 0.35}
                    ShadingMultiplierN3 = {0.3, 0.3, 0.33, 0.42, 0.57, 0.42, 0.34, 0.31}
                    ShadingMultiplierN4 = {0.3, 0.29, 0.31, 0.41, 0.56, 0.4, 0.32, 0.3}
                    ShadingMultiplierN5 = {0.3, 0.28, 0.29, 0.39, 0.55, 0.38, 0.31, 0.29}
                End If

            ' Zone 8 has its own cooling tables in every family, and the same G thresholds apply.
            Case 8

                If Me.ShadingGField >= 1.8! Then
                    Return 1
                ElseIf Me.ShadingGField > 1.2! Then 'Use G = 1.5
                    ' Example: zone 8, G 1.5, North, P/H 0.1 falls in the lowest band with Before
                    ' O15 1.0 and After O11 0.98. That is 1.0 + (0.98 − 1.0) × 0.5 = 0.99.
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.98, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99, 0.99}
                    O07 = {0.93, 0.96, 0.96, 0.96, 0.95, 0.96, 0.96, 0.95}
                    S15 = {0.86, 0.91, 0.93, 0.91, 0.91, 0.91, 0.92, 0.9}
                    S11 = {0.78, 0.84, 0.87, 0.86, 0.87, 0.86, 0.87, 0.83}
                    S07 = {0.69, 0.77, 0.82, 0.8, 0.82, 0.81, 0.81, 0.76}
                    ShadingMultiplierN1 = {0.6, 0.69, 0.75, 0.75, 0.78, 0.76, 0.76, 0.68}
                    ShadingMultiplierN2 = {0.54, 0.62, 0.69, 0.7, 0.74, 0.72, 0.7, 0.62}
                    ShadingMultiplierN3 = {0.49, 0.55, 0.65, 0.65, 0.71, 0.68, 0.66, 0.56}
                    ShadingMultiplierN4 = {0.47, 0.5, 0.6, 0.62, 0.69, 0.64, 0.61, 0.52}
                    ShadingMultiplierN5 = {0.45, 0.46, 0.55, 0.58, 0.67, 0.61, 0.57, 0.48}
                ElseIf Me.ShadingG > 0.5 Then 'Use G = 0.7
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.97, 0.98, 0.98, 0.98, 0.97, 0.98, 0.98, 0.97}
                    O07 = {0.88, 0.93, 0.94, 0.93, 0.93, 0.93, 0.93, 0.92}
                    ' Example: zone 8, G 0.7, East, P/H 0.9 gives target 0.8, Before S11 0.79 and
                    ' After S07 0.71. That is 0.79 + (0.71 − 0.79) × 0.5 = 0.75.
                    S15 = {0.78, 0.84, 0.87, 0.86, 0.87, 0.86, 0.87, 0.83}
                    S11 = {0.66, 0.74, 0.79, 0.79, 0.81, 0.8, 0.8, 0.74}
                    S07 = {0.56, 0.64, 0.71, 0.72, 0.75, 0.73, 0.73, 0.64}
                    ShadingMultiplierN1 = {0.49, 0.56, 0.65, 0.66, 0.71, 0.68, 0.66, 0.57}
                    ShadingMultiplierN2 = {0.46, 0.5, 0.59, 0.61, 0.68, 0.64, 0.61, 0.51}
                    ShadingMultiplierN3 = {0.44, 0.45, 0.54, 0.57, 0.66, 0.6, 0.56, 0.47}
                    ShadingMultiplierN4 = {0.43, 0.42, 0.49, 0.54, 0.63, 0.57, 0.52, 0.44}
                    ShadingMultiplierN5 = {0.42, 0.4, 0.46, 0.52, 0.61, 0.53, 0.49, 0.42}
                ElseIf Me.ShadingG > 0.1! Then 'Use G = 0.3
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.91, 0.94, 0.95, 0.94, 0.94, 0.95, 0.95, 0.94}
                    O07 = {0.74, 0.81, 0.84, 0.83, 0.85, 0.84, 0.85, 0.8}
                    S15 = {0.58, 0.66, 0.73, 0.73, 0.77, 0.75, 0.74, 0.67}
                    S11 = {0.48, 0.55, 0.62, 0.6, 0.7, 0.66, 0.65, 0.56}
                    S07 = {0.44, 0.47, 0.54, 0.58, 0.65, 0.6, 0.57, 0.48}
                    ShadingMultiplierN1 = {0.43, 0.42, 0.49, 0.54, 0.62, 0.55, 0.51, 0.44}
                    ShadingMultiplierN2 = {0.42, 0.4, 0.45, 0.51, 0.6, 0.52, 0.47, 0.41}
                    ' North holds 0.41 in N3, N4 and N5. Every P/H above 1.6, including values
                    ' past 2.0, therefore gives exactly 0.41 for North in this family.
                    ShadingMultiplierN3 = {0.41, 0.39, 0.42, 0.49, 0.58, 0.49, 0.44, 0.39}
                    ShadingMultiplierN4 = {0.41, 0.38, 0.4, 0.47, 0.57, 0.48, 0.42, 0.38}
                    ShadingMultiplierN5 = {0.41, 0.37, 0.38, 0.46, 0.56, 0.46, 0.4, 0.38}
                Else 'Use G = 0.1
                    O15 = {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
                    O11 = {0.78, 0.83, 0.86, 0.85, 0.87, 0.86, 0.86, 0.83}
                    O07 = {0.58, 0.65, 0.7, 0.71, 0.75, 0.73, 0.71, 0.65}
                    S15 = {0.47, 0.52, 0.58, 0.61, 0.67, 0.63, 0.6, 0.53}
                    S11 = {0.43, 0.44, 0.49, 0.54, 0.62, 0.56, 0.52, 0.45}
                    S07 = {0.42, 0.4, 0.44, 0.5, 0.59, 0.51, 0.47, 0.41}
                    ShadingMultiplierN1 = {0.41, 0.39, 0.41, 0.48, 0.57, 0.48, 0.43, 0.39}
                    ShadingMultiplierN2 = {0.41, 0.38, 0.39, 0.46, 0.56, 0.46, 0.4, 0.38}
                    ShadingMultiplierN3 = {0.4, 0.37, 0.37, 0.45, 0.55, 0.45, 0.39, 0.37}
                    ShadingMultiplierN4 = {0.4, 0.37, 0.36, 0.44, 0.54, 0.44, 0.38, 0.37}
                    ' North, NorthEast and East have equal N4 and N5 values, so past P/H 1.8 those
                    ' columns stay flat at 0.4, 0.37 and 0.36 however far P/H extrapolates.
                    ShadingMultiplierN5 = {0.4, 0.37, 0.36, 0.43, 0.53, 0.44, 0.37, 0.37}

                End If

            ' An unknown zone returns 1 before the sector and P/H lookup, so the arrays are never
            ' read unassigned.
            Case Else
                'ERROR-should not be here
                Return 1
        End Select

        ' Column order matches the heating method, North 0 to NorthWest 7.
        Select Case Me.SectorField
            ' intSector is the only link from the sector to the tables. The P/H bands below read
            ' every row through it.
            Case modEnums.OrientationSector.North
                intSector = 0
            Case modEnums.OrientationSector.NorthEast
                intSector = 1
            Case modEnums.OrientationSector.East
                intSector = 2
            Case modEnums.OrientationSector.SouthEast
                intSector = 3
            Case modEnums.OrientationSector.South
                intSector = 4
            Case modEnums.OrientationSector.SouthWest
                intSector = 5
            Case modEnums.OrientationSector.West
                intSector = 6
            Case modEnums.OrientationSector.NorthWest
                intSector = 7
        End Select

        'find closest target value less than glazing value
        If Me.ShadingPoverH > 1.8 Then
            ' Each band reads the row at its target as dblSBeforeG and the row 0.2 higher as
            ' dblSAfterG. This is the reverse of the heating method, where After is the value at
            ' the target. Strict > puts an exact step value such as 1.0 in the band below with
            ' fraction 1, which gives the same value the band above gives at its start.
            fltTargetPoverH = 1.8
            dblSAfterG = ShadingMultiplierN5(intSector)
            dblSBeforeG = ShadingMultiplierN4(intSector)
        ElseIf Me.ShadingPoverH > 1.6 Then
            fltTargetPoverH = 1.6
            dblSAfterG = ShadingMultiplierN4(intSector)
            dblSBeforeG = ShadingMultiplierN3(intSector)
        ElseIf Me.ShadingPoverH > 1.4 Then
            fltTargetPoverH = 1.4
            dblSAfterG = ShadingMultiplierN3(intSector)
            dblSBeforeG = ShadingMultiplierN2(intSector)
        ElseIf Me.ShadingPoverH > 1.2 Then
            fltTargetPoverH = 1.2
            dblSAfterG = ShadingMultiplierN2(intSector)
            dblSBeforeG = ShadingMultiplierN1(intSector)
        ElseIf Me.ShadingPoverH > 1.0 Then
            ' This is the one band that pairs a named row with an N row: S07 is the P/H 1.0 point
            ' and N1 the 1.2 point.
            fltTargetPoverH = 1.0
            dblSAfterG = ShadingMultiplierN1(intSector)
            dblSBeforeG = S07(intSector)
        ElseIf Me.ShadingPoverH > 0.8 Then
            fltTargetPoverH = 0.8
            dblSAfterG = S07(intSector)
            dblSBeforeG = S11(intSector)
        ElseIf Me.ShadingPoverH > 0.6 Then
            fltTargetPoverH = 0.6
            dblSAfterG = S11(intSector)
            dblSBeforeG = S15(intSector)
        ElseIf Me.ShadingPoverH > 0.4 Then
            fltTargetPoverH = 0.4
            dblSAfterG = S15(intSector)
            dblSBeforeG = O07(intSector)
        ElseIf Me.ShadingPoverH > 0.2 Then
            ' Example: zone 4, G 0.7, NorthEast, P/H 0.3 gives target 0.2, Before O11 0.98 and
            ' After O07 0.94. That is 0.98 + (0.94 − 0.98) × 0.5 = 0.96.
            fltTargetPoverH = 0.2
            dblSAfterG = O07(intSector)
            dblSBeforeG = O11(intSector)
        Else
            ' The lowest band also takes negative P/H, which extrapolates above 1. Zone 4, G 0.7,
            ' North at P/H -0.2 gives 1.0 + (0.97 - 1.0) × (-1) = 1.03.
            fltTargetPoverH = 0.0
            dblSAfterG = O11(intSector)
            dblSBeforeG = O15(intSector)
        End If

        ' Example: zone 4, G 1.0 (0.7 family), North, P/H 0.5 gives target 0.4, O07 0.9 and S15
        ' 0.81, so 0.9 + (0.81 - 0.9) × 0.5 = 0.855. Beyond 2.0 it extrapolates from N4 through
        ' N5: the same glazing at P/H 3.0 gives 0.31 + (0.27 - 0.31) × 6 = 0.07.
        dblSMultiplierN = CSng(dblSBeforeG + (dblSAfterG - dblSBeforeG) * ((Me.ShadingPoverHField - fltTargetPoverH) / 0.2))
        ' Only negative results are clamped. At P/H 4.0 the same glazing gives 0.31 - 0.44 = -0.13
        ' and returns 0; results above 1 pass through unchanged.
        If dblSMultiplierN < 0 Then
            ' A result clamped to 0 removes the cooling term, so ACEnergyValue reduces to Area ×
            ' (G × A × heating multiplier + C × U).
            Return 0
        Else
            Return dblSMultiplierN
        End If

    End Function

End Class
