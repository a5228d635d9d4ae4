' Holds U-value figures for walls, floors, roofs, roof windows and three kinds of door, along with
' infiltration, lighting-metering, power-factor and accredited-construction settings. For each
' element it keeps an average, a maximum and a minimum U-value, plus a companion text for the
' maximum and minimum. WriteCheck renders these as a "CHECK2" block of KEY = value lines. It
' reformats the numeric strings to two decimals and maps the Boolean and enum settings through the
' ToString helpers. Serialise instead passes each property unchanged to an XmlWrapper under its
' underscore name, so the two outputs differ in key spelling, order and value formatting.
Imports TPDx
Public Class BRUKL_CHECK2
    Implements IXmlSerialise
#Region "Properties"
    ''' <summary>
    ''' U-values are stored as text. The _U_ ones must parse as numbers by the time WriteCheck runs,
    ''' because it passes them through CDbl, while the plain _MAX and _MIN texts are written as they
    ''' stand.
    ''' </summary>
    Public Property WALL_U_AVE As String
    Public Property WALL_U_MAX As String
    Public Property WALL_MAX As String
    Public Property WALL_U_MIN As String
    Public Property WALL_MIN As String
    Public Property FLOOR_U_AVE As String
    Public Property FLOOR_U_MAX As String
    Public Property FLOOR_MAX As String
    Public Property FLOOR_U_MIN As String
    Public Property FLOOR_MIN As String
    Public Property ROOF_U_AVE As String
    Public Property ROOF_U_MAX As String
    Public Property ROOF_MAX As String
    Public Property ROOF_U_MIN As String
    Public Property ROOF_MIN As String
    Public Property WINROOF_U_AVE As String
    Public Property WINROOF_U_MAX As String
    Public Property WINROOF_MAX As String
    Public Property WINROOF_U_MIN As String
    Public Property WINROOF_MIN As String
    Public Property P_DOOR_U_AVE As String
    Public Property P_DOOR_U_MAX As String
    Public Property P_DOOR_MAX As String
    Public Property P_DOOR_U_MIN As String
    Public Property P_DOOR_MIN As String
    Public Property V_DOOR_U_AVE As String
    Public Property V_DOOR_U_MAX As String
    Public Property V_DOOR_MAX As String
    Public Property V_DOOR_U_MIN As String
    Public Property V_DOOR_MIN As String
    Public Property H_DOOR_U_AVE As String
    Public Property H_DOOR_U_MAX As String
    Public Property H_DOOR_MAX As String
    Public Property H_DOOR_U_MIN As String
    Public Property H_DOOR_MIN As String
    ''' <summary>
    ''' These defaults give a fresh instance an infiltration value of "5", a passing check flag, no
    ''' light metering, no accredited details and the lowest power-factor band, so the last five
    ''' setting lines always have a value even if never assigned.
    ''' </summary>
    Public Property Q50_INF As String = "5"
    Public Property Q50_INF_CHECK As Boolean = True
    Public Property LIGHT_METERING As Boolean = False
    Public Property ACCRED_CONST As Boolean = False
    Public Property ELEC_POWER_FACTOR As enumElecPowerFraction = enumElecPowerFraction.lessThanNoughtPointNine

#End Region

#Region "ToString Functions"
    ''' <summary>
    ''' Maps True to "YES" and False to "NO" for the Q50-INF-CHECK line.
    ''' </summary>
    Public Function Q50_INF_CHECKToString(bVal As Boolean) As String
        Dim strVal As String = "YES"

        If bVal Then
            strVal = "YES"
        Else
            strVal = "NO"
        End If
        Return strVal
    End Function
    ''' <summary>
    ''' Maps True to "YES" and False to "NO" for the ACCRED-CONST-DETAILS line.
    ''' </summary>
    Public Function ACCRED_CONSTToString(bVal As Boolean) As String
        Dim strVal As String = "NO"

        If bVal Then
            strVal = "YES"
        Else
            strVal = "NO"
        End If
        Return strVal
    End Function
    ''' <summary>
    ''' Produces a factor rather than a yes/no word: True becomes "0.95" and False becomes "1".
    ''' </summary>
    Public Function LIGHT_METERINGToString(bVal As Boolean) As String
        Dim strVal As String = "1"

        If bVal Then
            strVal = "0.95"
        Else
            strVal = "1"
        End If
        Return strVal
    End Function
    ''' <summary>
    ''' Turns the band into its printed range. A value outside the three named cases matches no
    ''' branch and keeps the "&lt;0.9" start value.
    ''' </summary>
    Public Function ELEC_POWER_FACTORToString(eVal As enumElecPowerFraction) As String
        Dim strVal As String = "<0.9"

        Select Case eVal
            Case enumElecPowerFraction.lessThanNoughtPointNine
                strVal = "<0.9"
            Case enumElecPowerFraction.noughtPointNinetoNoughtPointNineFive
                strVal = "0.9 to 0.95"
            Case enumElecPowerFraction.greaterThanNoughtPointNineFive
                strVal = ">0.95"
        End Select
        Return strVal
    End Function
#End Region
    ''' <summary>
    ''' Writes to a writer the caller has already opened, and leaves it open. Each line is written
    ''' as soon as it is built, so if a CDbl conversion throws partway through, the lines before it
    ''' are already in the stream.
    ''' </summary>
    Public Sub WriteCheck(oWrite As IO.StreamWriter)
        Dim strLine As String = ""

        ' Chr(34) wraps the block name in double quotes, giving the header "CHECK2" = CHECK2.
        strLine = Chr(34) & "CHECK2" & Chr(34) & " = CHECK2"
        oWrite.WriteLine(strLine)
        ' CDbl parses with the current culture, then Format pads to two decimals, so "0.3" becomes
        ' 0.30 and "1.234" becomes 1.23. Empty or non-numeric text makes CDbl throw.
        strLine = "WALL-U-AVE = " & Format(CDbl(WALL_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "WALL-U-MAX = " & Format(CDbl(WALL_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        ' The companion _MAX text is written exactly as stored, with no parsing or padding.
        strLine = "WALL-MAX = " & WALL_MAX
        oWrite.WriteLine(strLine)
        strLine = "FLOOR-U-AVE = " & Format(CDbl(FLOOR_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "FLOOR-U-MAX = " & Format(CDbl(FLOOR_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "FLOOR-MAX = " & FLOOR_MAX
        oWrite.WriteLine(strLine)
        strLine = "ROOF-U-AVE = " & Format(CDbl(ROOF_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "ROOF-U-MAX = " & Format(CDbl(ROOF_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "ROOF-MAX = " & ROOF_MAX
        oWrite.WriteLine(strLine)
        strLine = "WINROOF-U-AVE = " & Format(CDbl(WINROOF_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "WINROOF-U-MAX = " & Format(CDbl(WINROOF_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "WINROOF-MAX = " & WINROOF_MAX
        oWrite.WriteLine(strLine)
        strLine = "P-DOOR-U-AVE = " & Format(CDbl(P_DOOR_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "P-DOOR-U-MAX = " & Format(CDbl(P_DOOR_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "P-DOOR-MAX = " & P_DOOR_MAX
        oWrite.WriteLine(strLine)
        strLine = "V-DOOR-U-AVE = " & Format(CDbl(V_DOOR_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "V-DOOR-U-MAX = " & Format(CDbl(V_DOOR_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "V-DOOR-MAX = " & V_DOOR_MAX
        oWrite.WriteLine(strLine)
        strLine = "H-DOOR-U-AVE = " & Format(CDbl(H_DOOR_U_AVE), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "H-DOOR-U-MAX = " & Format(CDbl(H_DOOR_U_MAX), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "H-DOOR-MAX = " & H_DOOR_MAX
        oWrite.WriteLine(strLine)
        ' The average and maximum lines for all seven element kinds come first, and the minimum
        ' pairs follow in a second pass. The output order therefore differs from the property
        ' order.
        strLine = "WALL-U-MIN = " & Format(CDbl(WALL_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "WALL-MIN = " & WALL_MIN
        oWrite.WriteLine(strLine)
        strLine = "FLOOR-U-MIN = " & Format(CDbl(FLOOR_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "FLOOR-MIN = " & FLOOR_MIN
        oWrite.WriteLine(strLine)
        strLine = "ROOF-U-MIN = " & Format(CDbl(ROOF_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "ROOF-MIN = " & ROOF_MIN
        oWrite.WriteLine(strLine)
        strLine = "WINROOF-U-MIN = " & Format(CDbl(WINROOF_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "WINROOF-MIN = " & WINROOF_MIN
        oWrite.WriteLine(strLine)
        strLine = "P-DOOR-U-MIN = " & Format(CDbl(P_DOOR_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "P-DOOR-MIN = " & P_DOOR_MIN
        oWrite.WriteLine(strLine)
        strLine = "V-DOOR-U-MIN = " & Format(CDbl(V_DOOR_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "V-DOOR-MIN = " & V_DOOR_MIN
        oWrite.WriteLine(strLine)
        strLine = "H-DOOR-U-MIN = " & Format(CDbl(H_DOOR_U_MIN), "0.00")
        oWrite.WriteLine(strLine)
        strLine = "H-DOOR-MIN = " & H_DOOR_MIN
        oWrite.WriteLine(strLine)
        ' Both S-VENT lines are fixed at 0.0 and read no property.
        strLine = "S-VENT-U-AVE = 0.0"
        oWrite.WriteLine(strLine)
        strLine = "S-VENT-U-MAX = 0.0"
        oWrite.WriteLine(strLine)

        ' Unlike the U-values, Q50_INF is written raw, so it keeps whatever text was stored, "5"
        ' by default.
        strLine = "Q50-INF = " & Q50_INF
        oWrite.WriteLine(strLine)
        strLine = "Q50-INF-CHECK = " & Q50_INF_CHECKToString(Q50_INF_CHECK)
        oWrite.WriteLine(strLine)
        strLine = "LIGHT-METERING = " & LIGHT_METERINGToString(LIGHT_METERING)
        oWrite.WriteLine(strLine)
        strLine = "ELEC-POWER-FACTOR = " & ELEC_POWER_FACTORToString(ELEC_POWER_FACTOR)
        oWrite.WriteLine(strLine)
        strLine = "ACCRED-CONST-DETAILS = " & ACCRED_CONSTToString(ACCRED_CONST)
        oWrite.WriteLine(strLine)
        ' The " .." line closes the block after the last setting.
        strLine = " .."
        oWrite.WriteLine(strLine)
    End Sub
    ''' <summary>
    ''' Keys here use underscores and follow property order. Values go in unconverted: the U-values
    ''' as their original strings and the three flags as Booleans, not the YES/NO or 0.95/1 text
    ''' that WriteCheck produces.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("WALL_U_AVE", WALL_U_AVE)
        node.Serialise("WALL_U_MAX", WALL_U_MAX)
        node.Serialise("WALL_MAX", WALL_MAX)
        node.Serialise("WALL_U_MIN", WALL_U_MIN)
        node.Serialise("WALL_MIN", WALL_MIN)
        node.Serialise("FLOOR_U_AVE", FLOOR_U_AVE)
        node.Serialise("FLOOR_U_MAX", FLOOR_U_MAX)
        node.Serialise("FLOOR_MAX", FLOOR_MAX)
        node.Serialise("FLOOR_U_MIN", FLOOR_U_MIN)
        node.Serialise("FLOOR_MIN", FLOOR_MIN)
        node.Serialise("ROOF_U_AVE", ROOF_U_AVE)
        node.Serialise("ROOF_U_MAX", ROOF_U_MAX)
        node.Serialise("ROOF_MAX", ROOF_MAX)
        node.Serialise("ROOF_U_MIN", ROOF_U_MIN)
        node.Serialise("ROOF_MIN", ROOF_MIN)
        node.Serialise("WINROOF_U_AVE", WINROOF_U_AVE)
        node.Serialise("WINROOF_U_MAX", WINROOF_U_MAX)
        node.Serialise("WINROOF_MAX", WINROOF_MAX)
        node.Serialise("WINROOF_U_MIN", WINROOF_U_MIN)
        node.Serialise("WINROOF_MIN", WINROOF_MIN)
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
        node.Serialise("Q50_INF_CHECK", Q50_INF_CHECK)
        node.Serialise("LIGHT_METERING", LIGHT_METERING)
        node.Serialise("ACCRED_CONST", ACCRED_CONST)
        ' The power factor goes through the enum overload with an explicit type argument, unlike
        ' the plain Serialise calls above.
        node.SerialiseEnum(Of enumElecPowerFraction)("ELEC_POWER_FACTOR", ELEC_POWER_FACTOR)
    End Sub
End Class
