' Holds two groups of building-check results, CHECK1 and CHECK2, as numeric text, Boolean flags
' and one enumerated value, and turns each group into keyed text lines and into named entries for
' an XML wrapper. Callers fill the properties and then call WriteCheck with an open StreamWriter.
' Each block it writes opens with a quoted header line and closes with a " .." line. Numbers are
' stored as strings and parsed only inside WriteCheck, so a bad value is accepted when set and
' only fails as a conversion error during the write. WriteCheck, Serialise and Clone each walk the
' fields separately, so a new field has to be added to all three.
Option Strict On
Option Explicit On
#Region " CHECK1 "
''' <summary>
''' Keeps nine CHECK1 results as numeric text. A setter never validates its value, so text that is
''' not a number is stored without complaint until WriteCheck converts it.
''' </summary>
Public Class BRUKL_CHECK1
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Every value except MODULAR_TER_FACTOR starts as "0.0", which writes as 0.00 if it is never
    ''' set.
    ''' </summary>
    Private KG_CO2_NOT_per_M2Field As String = "0.0"
    Public Property KG_CO2_NOT_per_M2() As String
        Get
            Return Me.KG_CO2_NOT_per_M2Field
        End Get
        Set(value As String)
            Me.KG_CO2_NOT_per_M2Field = value
        End Set
    End Property

    Private BERField As String = "0.0"
    Public Property BER() As String
        Get
            Return Me.BERField
        End Get
        Set(value As String)
            Me.BERField = value
        End Set
    End Property

    Private TERField As String = "0.0"
    Public Property TER() As String
        Get
            Return Me.TERField
        End Get
        Set(ByVal value As String)
            Me.TERField = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named strIF but written under the text key IF, while Serialise uses the name
    ''' strIF, so the text key and the XML name differ.
    ''' </summary>
    Private strIFField As String = "0.0"
    Public Property strIF() As String
        Get
            Return Me.strIFField
        End Get
        Set(ByVal value As String)
            Me.strIFField = value
        End Set
    End Property

    Private RBField As String = "0.0"
    Public Property RB() As String
        Get
            Return Me.RBField
        End Get
        Set(ByVal value As String)
            Me.RBField = value
        End Set
    End Property

    ''' <summary>
    ''' The default is "1" rather than "0.0", so an unset factor writes as MODULAR-TER-FACTOR =
    ''' 1.00.
    ''' </summary>
    Private MODULAR_TER_FACTORField As String = "1"
    Public Property MODULAR_TER_FACTOR() As String
        Get
            Return Me.MODULAR_TER_FACTORField
        End Get
        Set(ByVal value As String)
            Me.MODULAR_TER_FACTORField = value
        End Set
    End Property

    Private KWH_PRIM_NOT_per_M2Field As String = "0.0"
    Public Property KWH_PRIM_NOT_per_M2() As String
        Get
            Return Me.KWH_PRIM_NOT_per_M2Field
        End Get
        Set(ByVal value As String)
            Me.KWH_PRIM_NOT_per_M2Field = value
        End Set
    End Property

    Private BPECField As String = "0.0"
    Public Property BPEC() As String
        Get
            Return Me.BPECField
        End Get
        Set(ByVal value As String)
            Me.BPECField = value
        End Set
    End Property

    Private TPECField As String = "0.0"
    Public Property TPEC() As String
        Get
            Return Me.TPECField
        End Get
        Set(ByVal value As String)
            Me.TPECField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the header, nine keyed lines in fixed order and the terminator. Each value goes
    ''' through CDbl and then Format with "0.00", both using the current culture. Output is rounded
    ''' to two places, so "0.276" becomes 0.28 and "1.5" becomes 1.50. If a value does not parse,
    ''' CDbl throws part way through and the lines already written stay in the stream.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        ' The doubled quotes produce literal quotation marks, so the header line reads "CHECK1" =
        ' CHECK1.
        sLine = """CHECK1"" = CHECK1"
        oWrite.WriteLine(sLine)

        ' Text keys use hyphens and a slash where the property names use underscores and _per_.
        ' Renaming a property must leave these literal key strings unchanged.
        sLine = "KG-CO2-NOT/M2 = " & Format(CDbl(KG_CO2_NOT_per_M2), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "BER = " & Format(CDbl(BER), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "TER = " & Format(CDbl(TER), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "IF = " & Format(CDbl(strIF), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "RB = " & Format(CDbl(RB), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "MODULAR-TER-FACTOR = " & Format(CDbl(MODULAR_TER_FACTOR), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "KWH-PRIM-NOT/M2 = " & Format(CDbl(KWH_PRIM_NOT_per_M2), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "BPEC = " & Format(CDbl(BPEC), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "TPEC = " & Format(CDbl(TPEC), "0.00")
        oWrite.WriteLine(sLine)
        ' Every block this class writes ends with this line, after its last key.
        sLine = " .."
        oWrite.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' Hands each backing field to the wrapper under its property-style name. The XML therefore
    ''' uses these names, not the hyphenated text keys, and renaming one changes the stored name.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("KG_CO2_NOT_per_M2", Me.KG_CO2_NOT_per_M2Field)
        node.Serialise("BER", Me.BERField)
        node.Serialise("TER", Me.TERField)
        node.Serialise("strIF", Me.strIFField)
        node.Serialise("RB", Me.RBField)
        node.Serialise("MODULAR_TER_FACTOR", Me.MODULAR_TER_FACTORField)
        node.Serialise("KWH_PRIM_NOT_per_M2", Me.KWH_PRIM_NOT_per_M2Field)
        node.Serialise("BPEC", Me.BPECField)
        node.Serialise("TPEC", Me.TPECField)
    End Sub

    ''' <summary>
    ''' Copies every field into an instance the caller has already created instead of returning a
    ''' new one, so the argument must not be Nothing. Strings are immutable, so sharing them between
    ''' source and copy cannot let a change to one show in the other.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_CHECK1 As BRUKL_CHECK1)
        newBRUKL_CHECK1.KG_CO2_NOT_per_M2Field = Me.KG_CO2_NOT_per_M2Field
        newBRUKL_CHECK1.BERField = Me.BERField

        newBRUKL_CHECK1.TERField = Me.TERField
        newBRUKL_CHECK1.strIFField = Me.strIFField
        newBRUKL_CHECK1.RBField = Me.RBField
        newBRUKL_CHECK1.MODULAR_TER_FACTORField = Me.MODULAR_TER_FACTORField
        newBRUKL_CHECK1.KWH_PRIM_NOT_per_M2Field = Me.KWH_PRIM_NOT_per_M2Field

        newBRUKL_CHECK1.BPECField = Me.BPECField
        newBRUKL_CHECK1.TPECField = Me.TPECField


    End Sub

End Class
#End Region

#Region " CHECK2 "
''' <summary>
''' Holds per-element results for walls, floors, roofs, roof windows and the P, V and H door groups,
''' plus Q50 infiltration text, four flags and one enumerated power-factor band. Unlike CHECK1, the
''' element string fields have no initial value and start as Nothing.
''' </summary>
Public Class BRUKL_CHECK2
    Implements TPDx.IXmlSerialise

    ''' <summary>
    ''' Each element has five fields. U_AVE, U_MAX and U_MIN are numeric text that WriteCheck
    ''' formats, while MAX and MIN are written exactly as stored and so can hold any text.
    ''' </summary>
    Private WALL_U_AVEField As String
    Public Property WALL_U_AVE() As String
        Get
            Return Me.WALL_U_AVEField
        End Get
        Set(value As String)
            Me.WALL_U_AVEField = value
        End Set
    End Property

    Private WALL_U_MAXField As String
    Public Property WALL_U_MAX() As String
        Get
            Return Me.WALL_U_MAXField
        End Get
        Set(value As String)
            Me.WALL_U_MAXField = value
        End Set
    End Property

    Private WALL_MAXField As String
    Public Property WALL_MAX() As String
        Get
            Return Me.WALL_MAXField
        End Get
        Set(value As String)
            Me.WALL_MAXField = value
        End Set
    End Property

    Private WALL_U_MINField As String
    Public Property WALL_U_MIN() As String
        Get
            Return Me.WALL_U_MINField
        End Get
        Set(value As String)
            Me.WALL_U_MINField = value
        End Set
    End Property

    Private WALL_MINField As String
    Public Property WALL_MIN() As String
        Get
            Return Me.WALL_MINField
        End Get
        Set(value As String)
            Me.WALL_MINField = value
        End Set
    End Property


    Private FLOOR_U_AVEField As String
    Public Property FLOOR_U_AVE() As String
        Get
            Return Me.FLOOR_U_AVEField
        End Get
        Set(value As String)
            Me.FLOOR_U_AVEField = value
        End Set
    End Property

    Private FLOOR_U_MAXField As String
    Public Property FLOOR_U_MAX() As String
        Get
            Return Me.FLOOR_U_MAXField
        End Get
        Set(value As String)
            Me.FLOOR_U_MAXField = value
        End Set
    End Property

    Private FLOOR_MAXField As String
    Public Property FLOOR_MAX() As String
        Get
            Return Me.FLOOR_MAXField
        End Get
        Set(value As String)
            Me.FLOOR_MAXField = value
        End Set
    End Property

    Private FLOOR_U_MINField As String
    Public Property FLOOR_U_MIN() As String
        Get
            Return Me.FLOOR_U_MINField
        End Get
        Set(value As String)
            Me.FLOOR_U_MINField = value
        End Set
    End Property

    Private FLOOR_MINField As String
    Public Property FLOOR_MIN() As String
        Get
            Return Me.FLOOR_MINField
        End Get
        Set(value As String)
            Me.FLOOR_MINField = value
        End Set
    End Property

    Private ROOF_U_AVEField As String
    Public Property ROOF_U_AVE() As String
        Get
            Return Me.ROOF_U_AVEField
        End Get
        Set(value As String)
            Me.ROOF_U_AVEField = value
        End Set
    End Property

    Private ROOF_U_MAXField As String
    Public Property ROOF_U_MAX() As String
        Get
            Return Me.ROOF_U_MAXField
        End Get
        Set(value As String)
            Me.ROOF_U_MAXField = value
        End Set
    End Property

    Private ROOF_MAXField As String
    Public Property ROOF_MAX() As String
        Get
            Return Me.ROOF_MAXField
        End Get
        Set(value As String)
            Me.ROOF_MAXField = value
        End Set
    End Property

    Private ROOF_U_MINField As String
    Public Property ROOF_U_MIN() As String
        Get
            Return Me.ROOF_U_MINField
        End Get
        Set(value As String)
            Me.ROOF_U_MINField = value
        End Set
    End Property

    Private ROOF_MINField As String
    Public Property ROOF_MIN() As String
        Get
            Return Me.ROOF_MINField
        End Get
        Set(value As String)
            Me.ROOF_MINField = value
        End Set
    End Property

    Private WINROOF_U_AVEField As String
    Public Property WINROOF_U_AVE() As String
        Get
            Return Me.WINROOF_U_AVEField
        End Get
        Set(value As String)
            Me.WINROOF_U_AVEField = value
        End Set
    End Property

    Private WINROOF_U_MAXField As String
    Public Property WINROOF_U_MAX() As String
        Get
            Return Me.WINROOF_U_MAXField
        End Get
        Set(value As String)
            Me.WINROOF_U_MAXField = value
        End Set
    End Property

    Private WINROOF_MAXField As String
    Public Property WINROOF_MAX() As String
        Get
            Return Me.WINROOF_MAXField
        End Get
        Set(value As String)
            Me.WINROOF_MAXField = value
        End Set
    End Property

    Private WINROOF_U_MINField As String
    Public Property WINROOF_U_MIN() As String
        Get
            Return Me.WINROOF_U_MINField
        End Get
        Set(value As String)
            Me.WINROOF_U_MINField = value
        End Set
    End Property

    Private WINROOF_MINField As String
    Public Property WINROOF_MIN() As String
        Get
            Return Me.WINROOF_MINField
        End Get
        Set(value As String)
            Me.WINROOF_MINField = value
        End Set
    End Property

    Private P_DOOR_U_AVEField As String
    Public Property P_DOOR_U_AVE() As String
        Get
            Return Me.P_DOOR_U_AVEField
        End Get
        Set(value As String)
            Me.P_DOOR_U_AVEField = value
        End Set
    End Property

    Private P_DOOR_U_MAXField As String
    Public Property P_DOOR_U_MAX() As String
        Get
            Return Me.P_DOOR_U_MAXField
        End Get
        Set(value As String)
            Me.P_DOOR_U_MAXField = value
        End Set
    End Property

    Private P_DOOR_MAXField As String
    Public Property P_DOOR_MAX() As String
        Get
            Return Me.P_DOOR_MAXField
        End Get
        Set(value As String)
            Me.P_DOOR_MAXField = value
        End Set
    End Property

    Private P_DOOR_U_MINField As String
    Public Property P_DOOR_U_MIN() As String
        Get
            Return Me.P_DOOR_U_MINField
        End Get
        Set(value As String)
            Me.P_DOOR_U_MINField = value
        End Set
    End Property

    Private P_DOOR_MINField As String
    Public Property P_DOOR_MIN() As String
        Get
            Return Me.P_DOOR_MINField
        End Get
        Set(value As String)
            Me.P_DOOR_MINField = value
        End Set
    End Property

    Private V_DOOR_U_AVEField As String
    Public Property V_DOOR_U_AVE() As String
        Get
            Return Me.V_DOOR_U_AVEField
        End Get
        Set(value As String)
            Me.V_DOOR_U_AVEField = value
        End Set
    End Property

    Private V_DOOR_U_MAXField As String
    Public Property V_DOOR_U_MAX() As String
        Get
            Return Me.V_DOOR_U_MAXField
        End Get
        Set(value As String)
            Me.V_DOOR_U_MAXField = value
        End Set
    End Property

    Private V_DOOR_MAXField As String
    Public Property V_DOOR_MAX() As String
        Get
            Return Me.V_DOOR_MAXField
        End Get
        Set(value As String)
            Me.V_DOOR_MAXField = value
        End Set
    End Property

    Private V_DOOR_U_MINField As String
    Public Property V_DOOR_U_MIN() As String
        Get
            Return Me.V_DOOR_U_MINField
        End Get
        Set(value As String)
            Me.V_DOOR_U_MINField = value
        End Set
    End Property

    Private V_DOOR_MINField As String
    Public Property V_DOOR_MIN() As String
        Get
            Return Me.V_DOOR_MINField
        End Get
        Set(value As String)
            Me.V_DOOR_MINField = value
        End Set
    End Property

    Private H_DOOR_U_AVEField As String
    Public Property H_DOOR_U_AVE() As String
        Get
            Return Me.H_DOOR_U_AVEField
        End Get
        Set(value As String)
            Me.H_DOOR_U_AVEField = value
        End Set
    End Property

    Private H_DOOR_U_MAXField As String
    Public Property H_DOOR_U_MAX() As String
        Get
            Return Me.H_DOOR_U_MAXField
        End Get
        Set(value As String)
            Me.H_DOOR_U_MAXField = value
        End Set
    End Property

    Private H_DOOR_MAXField As String
    Public Property H_DOOR_MAX() As String
        Get
            Return Me.H_DOOR_MAXField
        End Get
        Set(value As String)
            Me.H_DOOR_MAXField = value
        End Set
    End Property

    Private H_DOOR_U_MINField As String
    Public Property H_DOOR_U_MIN() As String
        Get
            Return Me.H_DOOR_U_MINField
        End Get
        Set(value As String)
            Me.H_DOOR_U_MINField = value
        End Set
    End Property

    Private H_DOOR_MINField As String
    Public Property H_DOOR_MIN() As String
        Get
            Return Me.H_DOOR_MINField
        End Get
        Set(value As String)
            Me.H_DOOR_MINField = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as "5", so an unset value writes as Q50-INF = 5.00.
    ''' </summary>
    Private Q50_INFField As String = "5"
    Public Property Q50_INF() As String
        Get
            Return Me.Q50_INFField
        End Get
        Set(value As String)
            Me.Q50_INFField = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so an untouched instance writes Q50-INF-CHECK = YES.
    ''' </summary>
    Private Q50_INF_CHECKField As Boolean = True
    Public Property Q50_INF_CHECK() As Boolean
        Get
            Return Me.Q50_INF_CHECKField
        End Get
        Set(value As Boolean)
            Me.Q50_INF_CHECKField = value
        End Set
    End Property
    ''' <summary>
    ''' Takes the flag as an argument instead of reading the field; WriteCheck passes Q50_INF_CHECK.
    ''' Both branches replace the starting "YES", so the result depends only on bVal.
    ''' </summary>
    Public Function Q50_INF_CHECKToString(ByVal bVal As Boolean) As String
        Dim strOut As String = "YES"
        If bVal Then

            strOut = "YES"
        Else
            strOut = "NO"
        End If
        Q50_INF_CHECKToString = strOut
    End Function

    ''' <summary>
    ''' Defaults to False, which LIGHT_METERINGToString turns into 1 in the written line.
    ''' </summary>
    Private LIGHT_METERINGField As Boolean = False
    Public Property LIGHT_METERING() As Boolean
        Get
            Return Me.LIGHT_METERINGField
        End Get
        Set(value As Boolean)
            Me.LIGHT_METERINGField = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to False, which writes as ACCRED-CONST-DETAILS = NO.
    ''' </summary>
    Private ACCRED_CONSTField As Boolean = False
    Public Property ACCRED_CONST() As Boolean
        Get
            Return Me.ACCRED_CONSTField
        End Get
        Set(value As Boolean)
            Me.ACCRED_CONSTField = value
        End Set
    End Property
    ''' <summary>
    ''' Uses the same True to YES and False to NO mapping as Q50_INF_CHECKToString. Only the
    ''' starting value differs, and both branches replace it.
    ''' </summary>
    Public Function ACCRED_CONSTToString(ByVal bVal As Boolean) As String
        Dim strOut As String = "NO"
        If bVal Then
            strOut = "YES"
        Else
            strOut = "NO"
        End If
        ACCRED_CONSTToString = strOut
    End Function

    ''' <summary>
    ''' Starts at lessThanNoughtPointNine, which writes as &lt;0.9.
    ''' </summary>
    Private ELEC_POWER_FACTORField As enumElecPowerFraction = enumElecPowerFraction.lessThanNoughtPointNine
    Public Property ELEC_POWER_FACTOR() As enumElecPowerFraction
        Get
            Return Me.ELEC_POWER_FACTORField
        End Get
        Set(value As enumElecPowerFraction)
            Me.ELEC_POWER_FACTORField = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other flag helpers, this one returns a number instead of YES or NO. True gives
    ''' 0.95 and False gives 1, so the LIGHT-METERING line always carries one of those two numbers.
    ''' </summary>
    Public Function LIGHT_METERINGToString(ByVal bVal As Boolean) As String
        Dim strOut As String = "1"
        If bVal Then
            strOut = "0.95"
        Else
            strOut = "1"
        End If
        LIGHT_METERINGToString = strOut
    End Function
    ''' <summary>
    ''' Maps each of the three enum members to its range text. A value outside those three matches
    ''' no Case and keeps the starting "&lt;0.9".
    ''' </summary>
    Public Function ELEC_POWER_FACTORToString(ByVal eVal As enumElecPowerFraction) As String
        Dim strOut As String = "<0.9"
        Select Case eVal
            Case enumElecPowerFraction.lessThanNoughtPointNine
                strOut = "<0.9"
            Case enumElecPowerFraction.noughtPointNinetoNoughtPointNineFive
                strOut = "0.9 to 0.95"
            Case enumElecPowerFraction.greaterThanNoughtPointNineFive
                strOut = ">0.95"
        End Select
        ELEC_POWER_FACTORToString = strOut
    End Function

    Private LENI_CALC_CRIT2Field As Boolean = False
    Public Property LENI_CALC_CRIT2() As Boolean
        Get
            Return Me.LENI_CALC_CRIT2Field
        End Get
        Set(value As Boolean)
            Me.LENI_CALC_CRIT2Field = value
        End Set
    End Property

    ''' <summary>
    ''' Maps True to YES and False to NO for the LENI-CALC-CRIT2 line, with the argument supplied by
    ''' WriteCheck.
    ''' </summary>
    Public Function LENI_CALC_CRIT2ToString(ByVal bVal As Boolean) As String
        Dim strOut As String = "YES"
        If bVal Then
            strOut = "YES"
        Else
            strOut = "NO"
        End If
        LENI_CALC_CRIT2ToString = strOut
    End Function

    ''' <summary>
    ''' Writes the header, then the U-AVE, U-MAX and MAX lines for each element in turn. After those
    ''' come all U-MIN and MIN pairs, two fixed S-VENT lines, Q50, the flag lines and the
    ''' terminator. This order differs from the field order in Serialise, so the two methods must be
    ''' edited separately. A U value that is not numeric text makes CDbl throw, and the lines
    ''' already written stay in the stream.
    ''' </summary>
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        sLine = """CHECK2"" = CHECK2"
        oWrite.WriteLine(sLine)

        ' A U value is rounded to two places, so "0.276" writes as WALL-U-AVE = 0.28.
        sLine = "WALL-U-AVE = " & Format(CDbl(WALL_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "WALL-U-MAX = " & Format(CDbl(WALL_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        ' MAX values are joined without conversion. A field still Nothing is joined as an empty
        ' string, giving the line WALL-MAX = with no value.
        sLine = "WALL-MAX = " & WALL_MAX
        oWrite.WriteLine(sLine)

        sLine = "FLOOR-U-AVE = " & Format(CDbl(FLOOR_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "FLOOR-U-MAX = " & Format(CDbl(FLOOR_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "FLOOR-MAX = " & FLOOR_MAX
        oWrite.WriteLine(sLine)

        sLine = "ROOF-U-AVE = " & Format(CDbl(ROOF_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "ROOF-U-MAX = " & Format(CDbl(ROOF_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "ROOF-MAX = " & ROOF_MAX
        oWrite.WriteLine(sLine)

        sLine = "WINROOF-U-AVE = " & Format(CDbl(WINROOF_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "WINROOF-U-MAX = " & Format(CDbl(WINROOF_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "WINROOF-MAX = " & WINROOF_MAX
        oWrite.WriteLine(sLine)

        sLine = "P-DOOR-U-AVE = " & Format(CDbl(P_DOOR_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "P-DOOR-U-MAX = " & Format(CDbl(P_DOOR_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "P-DOOR-MAX = " & P_DOOR_MAX
        oWrite.WriteLine(sLine)

        sLine = "V-DOOR-U-AVE = " & Format(CDbl(V_DOOR_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "V-DOOR-U-MAX = " & Format(CDbl(V_DOOR_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "V-DOOR-MAX = " & V_DOOR_MAX
        oWrite.WriteLine(sLine)


        sLine = "H-DOOR-U-AVE = " & Format(CDbl(H_DOOR_U_AVE), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "H-DOOR-U-MAX = " & Format(CDbl(H_DOOR_U_MAX), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "H-DOOR-MAX = " & H_DOOR_MAX
        oWrite.WriteLine(sLine)

        ' The minimum pairs come only after every element's average and maximum lines, in the same
        ' element order: wall, floor, roof, roof window, then the P, V and H doors.
        sLine = "WALL-U-MIN = " & Format(CDbl(WALL_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "WALL-MIN = " & WALL_MIN
        oWrite.WriteLine(sLine)

        sLine = "FLOOR-U-MIN = " & Format(CDbl(FLOOR_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "FLOOR-MIN = " & FLOOR_MIN
        oWrite.WriteLine(sLine)


        sLine = "ROOF-U-MIN = " & Format(CDbl(ROOF_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "ROOF-MIN = " & ROOF_MIN
        oWrite.WriteLine(sLine)

        sLine = "WINROOF-U-MIN = " & Format(CDbl(WINROOF_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "WINROOF-MIN = " & WINROOF_MIN
        oWrite.WriteLine(sLine)

        sLine = "P-DOOR-U-MIN = " & Format(CDbl(P_DOOR_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "P-DOOR-MIN = " & P_DOOR_MIN
        oWrite.WriteLine(sLine)


        sLine = "V-DOOR-U-MIN = " & Format(CDbl(V_DOOR_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "V-DOOR-MIN = " & V_DOOR_MIN
        oWrite.WriteLine(sLine)

        sLine = "H-DOOR-U-MIN = " & Format(CDbl(H_DOOR_U_MIN), "0.00")
        oWrite.WriteLine(sLine)
        sLine = "H-DOOR-MIN = " & H_DOOR_MIN
        oWrite.WriteLine(sLine)

        ' Both S-VENT values are fixed at 0.0 and have no backing field, so they are neither
        ' serialised nor cloned.
        sLine = "S-VENT-U-AVE = 0.0"
        oWrite.WriteLine(sLine)

        sLine = "S-VENT-U-MAX = 0.0"
        oWrite.WriteLine(sLine)

        ' Formatted to two places like the U values, so the default "5" writes as 5.00.
        sLine = "Q50-INF = " & Format(CDbl(Q50_INF), "0.00")
        oWrite.WriteLine(sLine)

        sLine = "Q50-INF-CHECK = " & Q50_INF_CHECKToString(Q50_INF_CHECK)
        oWrite.WriteLine(sLine)

        ' Each helper is given the current property value and returns the text for its line.
        ' LIGHT-METERING therefore gets 0.95 or 1, and the other flags get YES or NO.
        sLine = "LIGHT-METERING = " & LIGHT_METERINGToString(LIGHT_METERING)
        oWrite.WriteLine(sLine)
        sLine = "ELEC-POWER-FACTOR = " & ELEC_POWER_FACTORToString(ELEC_POWER_FACTOR)
        oWrite.WriteLine(sLine)
        sLine = "ACCRED-CONST-DETAILS = " & ACCRED_CONSTToString(ACCRED_CONST)
        oWrite.WriteLine(sLine)


        sLine = "LENI-CALC-CRIT2 = " & LENI_CALC_CRIT2ToString(LENI_CALC_CRIT2)
        oWrite.WriteLine(sLine)
        ' Closes the block with the same terminator as CHECK1.
        sLine = " .."
        oWrite.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' Passes each element's five fields in U_AVE, U_MAX, MAX, U_MIN, MIN order, then Q50 and the
    ''' flags. The flags go in as Boolean fields, not as the YES, NO or numeric text that WriteCheck
    ''' produces.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise

        node.Serialise("WALL_U_AVE", WALL_U_AVEField)
        node.Serialise("WALL_U_MAX", WALL_U_MAXField)
        node.Serialise("WALL_MAX", WALL_MAXField)
        node.Serialise("WALL_U_MIN", WALL_U_MINField)
        node.Serialise("WALL_MIN", WALL_MINField)

        node.Serialise("FLOOR_U_AVE", FLOOR_U_AVEField)
        node.Serialise("FLOOR_U_MAX", FLOOR_U_MAXField)
        node.Serialise("FLOOR_MAX", FLOOR_MAXField)
        node.Serialise("FLOOR_U_MIN", FLOOR_U_MINField)
        node.Serialise("FLOOR_MIN", FLOOR_MINField)


        node.Serialise("ROOF_U_AVE", ROOF_U_AVEField)
        node.Serialise("ROOF_U_MAX", ROOF_U_MAXField)
        node.Serialise("ROOF_MAX", ROOF_MAXField)
        node.Serialise("ROOF_U_MIN", ROOF_U_MINField)
        node.Serialise("ROOF_MIN", ROOF_MINField)

        node.Serialise("WINROOF_U_AVE", WINROOF_U_AVEField)
        node.Serialise("WINROOF_U_MAX", WINROOF_U_MAXField)
        node.Serialise("WINROOF_MAX", WINROOF_MAXField)
        node.Serialise("WINROOF_U_MIN", WINROOF_U_MINField)
        node.Serialise("WINROOF_MIN", WINROOF_MINField)

        node.Serialise("P_DOOR_U_AVE", P_DOOR_U_AVEField)
        node.Serialise("P_DOOR_U_MAX", P_DOOR_U_MAXField)
        node.Serialise("P_DOOR_MAX", P_DOOR_MAXField)
        node.Serialise("P_DOOR_U_MIN", P_DOOR_U_MINField)
        node.Serialise("P_DOOR_MIN", P_DOOR_MINField)

        node.Serialise("V_DOOR_U_AVE", V_DOOR_U_AVEField)
        node.Serialise("V_DOOR_U_MAX", V_DOOR_U_MAXField)
        node.Serialise("V_DOOR_MAX", V_DOOR_MAXField)
        node.Serialise("V_DOOR_U_MIN", V_DOOR_U_MINField)
        node.Serialise("V_DOOR_MIN", V_DOOR_MINField)

        node.Serialise("H_DOOR_U_AVE", H_DOOR_U_AVEField)
        node.Serialise("H_DOOR_U_MAX", H_DOOR_U_MAXField)
        node.Serialise("H_DOOR_MAX", H_DOOR_MAXField)
        node.Serialise("H_DOOR_U_MIN", H_DOOR_U_MINField)
        node.Serialise("H_DOOR_MIN", H_DOOR_MINField)

        node.Serialise("Q50_INF", Q50_INFField)
        node.Serialise("Q50_INF_CHECK", Q50_INF_CHECKField)
        node.Serialise("LIGHT_METERING", LIGHT_METERINGField)
        node.Serialise("ACCRED_CONST", ACCRED_CONSTField)
        ' The enum goes through the generic SerialiseEnum with its type given explicitly. Every
        ' other field here uses a Serialise overload.
        node.SerialiseEnum(Of enumElecPowerFraction)("ELEC_POWER_FACTOR", ELEC_POWER_FACTORField)


        node.Serialise("LENI_CALC_CRIT2", LENI_CALC_CRIT2Field)


    End Sub

    ''' <summary>
    ''' Copies all forty-one fields into an existing instance. As with CHECK1's Clone, the caller
    ''' creates the target, and it must not be Nothing.
    ''' </summary>
    Public Sub Clone(ByVal newBRUKL_CHECK2 As BRUKL_CHECK2)
        newBRUKL_CHECK2.WALL_U_AVEField = Me.WALL_U_AVEField
        newBRUKL_CHECK2.WALL_U_MAXField = Me.WALL_U_MAXField
        newBRUKL_CHECK2.WALL_MAXField = Me.WALL_MAXField
        newBRUKL_CHECK2.WALL_U_MINField = Me.WALL_U_MINField
        newBRUKL_CHECK2.WALL_MINField = Me.WALL_MINField

        newBRUKL_CHECK2.FLOOR_U_AVEField = Me.FLOOR_U_AVEField
        newBRUKL_CHECK2.FLOOR_U_MAXField = Me.FLOOR_U_MAXField
        newBRUKL_CHECK2.FLOOR_MAXField = Me.FLOOR_MAXField
        newBRUKL_CHECK2.FLOOR_U_MINField = Me.FLOOR_U_MINField
        newBRUKL_CHECK2.FLOOR_MINField = Me.FLOOR_MINField

        newBRUKL_CHECK2.ROOF_U_AVEField = Me.ROOF_U_AVEField
        newBRUKL_CHECK2.ROOF_U_MAXField = Me.ROOF_U_MAXField
        newBRUKL_CHECK2.ROOF_MAXField = Me.ROOF_MAXField
        newBRUKL_CHECK2.ROOF_U_MINField = Me.ROOF_U_MINField
        newBRUKL_CHECK2.ROOF_MINField = Me.ROOF_MINField

        newBRUKL_CHECK2.WINROOF_U_AVEField = Me.WINROOF_U_AVEField
        newBRUKL_CHECK2.WINROOF_U_MAXField = Me.WINROOF_U_MAXField
        newBRUKL_CHECK2.WINROOF_MAXField = Me.WINROOF_MAXField
        newBRUKL_CHECK2.WINROOF_U_MINField = Me.WINROOF_U_MINField
        newBRUKL_CHECK2.WINROOF_MINField = Me.WINROOF_MINField

        newBRUKL_CHECK2.P_DOOR_U_AVEField = Me.P_DOOR_U_AVEField
        newBRUKL_CHECK2.P_DOOR_U_MAXField = Me.P_DOOR_U_MAXField
        newBRUKL_CHECK2.P_DOOR_MAXField = Me.P_DOOR_MAXField
        newBRUKL_CHECK2.P_DOOR_U_MINField = Me.P_DOOR_U_MINField
        newBRUKL_CHECK2.P_DOOR_MINField = Me.P_DOOR_MINField

        newBRUKL_CHECK2.V_DOOR_U_AVEField = Me.V_DOOR_U_AVEField
        newBRUKL_CHECK2.V_DOOR_U_MAXField = Me.V_DOOR_U_MAXField
        newBRUKL_CHECK2.V_DOOR_MAXField = Me.V_DOOR_MAXField
        newBRUKL_CHECK2.V_DOOR_U_MINField = Me.V_DOOR_U_MINField
        newBRUKL_CHECK2.V_DOOR_MINField = Me.V_DOOR_MINField

        newBRUKL_CHECK2.H_DOOR_U_AVEField = Me.H_DOOR_U_AVEField
        newBRUKL_CHECK2.H_DOOR_U_MAXField = Me.H_DOOR_U_MAXField
        newBRUKL_CHECK2.H_DOOR_MAXField = Me.H_DOOR_MAXField
        newBRUKL_CHECK2.H_DOOR_U_MINField = Me.H_DOOR_U_MINField
        newBRUKL_CHECK2.H_DOOR_MINField = Me.H_DOOR_MINField

        ' The non-element values are copied last. The Booleans and the enum are value types, so
        ' the copy does not change when the source changes.
        newBRUKL_CHECK2.Q50_INFField = Me.Q50_INFField
        newBRUKL_CHECK2.Q50_INF_CHECKField = Me.Q50_INF_CHECKField
        newBRUKL_CHECK2.LIGHT_METERINGField = Me.LIGHT_METERINGField
        newBRUKL_CHECK2.ACCRED_CONSTField = Me.ACCRED_CONSTField
        newBRUKL_CHECK2.ELEC_POWER_FACTORField = Me.ELEC_POWER_FACTORField
        newBRUKL_CHECK2.LENI_CALC_CRIT2Field = Me.LENI_CALC_CRIT2Field
    End Sub
End Class
#End Region
