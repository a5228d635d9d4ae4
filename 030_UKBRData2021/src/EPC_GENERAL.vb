' Holds the general project, building and certifier details of an EPC record and emits them in two
' forms. WriteComponent writes them to a stream as a "GENERAL" block of KEY = value lines, with
' some lines and formats chosen by country type. Serialise sends the same properties to an
' XmlWrapper under their property names. Clone copies them onto another instance. WriteComponent
' also stores default dates back into blank date properties, so a Clone or Serialise run after it
' sees those defaults rather than blanks.
Imports TPDx2021
Public Class EPC_GENERAL
    Implements IXmlSerialise

    Public Property INTERFACE_VERSION As String
    ''' <summary>
    ''' This default is 12 characters long, so for non-Scottish output WriteComponent writes it as a
    ''' "UPRN-" line.
    ''' </summary>
    Public Property UPRN As String = "123456789012"
#Region " General BR Data Fields "
    ''' <summary>
    ''' Nothing on a Date is its minimum value, not null; WriteComponent treats that value as unset
    ''' and replaces it with today.
    ''' </summary>
    Public Property B_INSP_DATE As Date = Nothing
    ''' <summary>
    ''' Held as text, but WriteComponent passes it through CInt into epcRenewableMain, so it must
    ''' contain an integer; non-numeric text makes that conversion throw.
    ''' </summary>
    Public Property RENEWABLE_MAIN As String
    Public Property B_ADDRESS_0 As String
    Public Property B_ADDRESS_1 As String
    Public Property B_ADDRESS_2 As String
    Public Property B_ADDRESS_3 As String
    Public Property B_ADDRESS_4 As String
    Public Property B_ADDRESS_5 As String
    Public Property B_LOC_DESCRIPTION As String
    ''' <summary>
    ''' Written rounded to a whole number, so 152.6 appears as 153; Serialise keeps the full value.
    ''' </summary>
    Public Property BUILDING_AREA As Double

    Public Property C_ACCRED_SCHEME As String
    Public Property C_REG_NUMBER As String
    Public Property C_EMP_TRAD_NAME As String
    Public Property C_EMP_TRAD_ADDRESS As String
    Public Property C_REL_PART_DISC As epcRelPartDisc = epcRelPartDisc.NOT_RELATED
    Public Property C_QUALIFICATIONS As epcQualifications = epcQualifications.NOS5
    Public Property C_INSURER As String
    Public Property C_INS_POL_NUMBER As String
    ''' <summary>
    ''' Unset insurance dates are replaced in WriteComponent: the effective date becomes today and
    ''' the expiry date a year after today.
    ''' </summary>
    Public Property C_INS_EFF_DATE As Date = Nothing
    Public Property C_INS_EXP_DATE As Date = Nothing
    Public Property C_INS_PI_LIMIT As Integer

#End Region


    Public Property PATH_FILE_INTERFACE As String
    Public Property PATH_FILE_ENGINE As String

    Public Property P_Name As String
    Public Property B_Type As BuildingType = BuildingType.B1
    Public Property C_EMAIL As String
    Public Property C_PROTOCOL_ORG As String
    Public Property C_PROTOCOL_ORG_WEB As String
    Public Property C_NAME As String
    Public Property C_TELEPHONE As String
    Public Property C_ADDRESS As String
    Public Property C_CITY As String
    Public Property C_POSTCODE As String

    ''' <summary>
    ''' WriteComponent writes literal version strings rather than CENGINE_VERSION or
    ''' INTERFACE_VERSION, so those two values reach only Clone and Serialise.
    ''' </summary>
    Public Property CENGINE As String = "TAS"
    Public Property CENGINE_VERSION As String = "v9.5.7"
    Public Property strINTERFACE As String = "TAS"
    ''' <summary>
    ''' Both flags are written unquoted, so their text goes into the output exactly as stored.
    ''' </summary>
    Public Property PAUSE_KNOWN_ERRORS As String = "YES"
    Public Property PRODUCE_MESSAGES As String = "YES"


    ''' <summary>
    ''' Fills a caller-supplied instance instead of returning a new one, so the argument must not be
    ''' Nothing. Every property here is a string, number, date or enum, so the target shares no
    ''' mutable state with the source afterwards.
    ''' </summary>
    Public Sub Clone(newEPC_GENERAL As EPC_GENERAL)
        newEPC_GENERAL.P_Name = Me.P_Name
        newEPC_GENERAL.B_Type = Me.B_Type
        newEPC_GENERAL.C_NAME = Me.C_NAME
        newEPC_GENERAL.C_TELEPHONE = Me.C_TELEPHONE
        newEPC_GENERAL.C_ADDRESS = Me.C_ADDRESS
        newEPC_GENERAL.C_CITY = Me.C_CITY
        newEPC_GENERAL.C_POSTCODE = Me.C_POSTCODE
        newEPC_GENERAL.CENGINE = Me.CENGINE
        newEPC_GENERAL.CENGINE_VERSION = Me.CENGINE_VERSION
        newEPC_GENERAL.strINTERFACE = Me.strINTERFACE
        newEPC_GENERAL.PAUSE_KNOWN_ERRORS = Me.PAUSE_KNOWN_ERRORS
        newEPC_GENERAL.PRODUCE_MESSAGES = Me.PRODUCE_MESSAGES
        newEPC_GENERAL.UPRN = Me.UPRN
        newEPC_GENERAL.B_INSP_DATE = Me.B_INSP_DATE
        newEPC_GENERAL.RENEWABLE_MAIN = Me.RENEWABLE_MAIN
        newEPC_GENERAL.B_ADDRESS_0 = Me.B_ADDRESS_0
        newEPC_GENERAL.B_ADDRESS_1 = Me.B_ADDRESS_1
        newEPC_GENERAL.B_ADDRESS_2 = Me.B_ADDRESS_2
        newEPC_GENERAL.B_ADDRESS_3 = Me.B_ADDRESS_3
        newEPC_GENERAL.B_ADDRESS_4 = Me.B_ADDRESS_4
        newEPC_GENERAL.B_ADDRESS_5 = Me.B_ADDRESS_5
        newEPC_GENERAL.B_LOC_DESCRIPTION = Me.B_LOC_DESCRIPTION
        newEPC_GENERAL.BUILDING_AREA = Me.BUILDING_AREA
        newEPC_GENERAL.C_ACCRED_SCHEME = Me.C_ACCRED_SCHEME
        newEPC_GENERAL.C_REG_NUMBER = Me.C_REG_NUMBER
        newEPC_GENERAL.C_EMP_TRAD_NAME = Me.C_EMP_TRAD_NAME
        newEPC_GENERAL.C_EMP_TRAD_ADDRESS = Me.C_EMP_TRAD_ADDRESS
        newEPC_GENERAL.C_REL_PART_DISC = Me.C_REL_PART_DISC
        newEPC_GENERAL.C_QUALIFICATIONS = Me.C_QUALIFICATIONS
        newEPC_GENERAL.C_INSURER = Me.C_INSURER
        newEPC_GENERAL.C_INS_POL_NUMBER = Me.C_INS_POL_NUMBER
        newEPC_GENERAL.C_INS_EFF_DATE = Me.C_INS_EFF_DATE
        newEPC_GENERAL.C_INS_EXP_DATE = Me.C_INS_EXP_DATE
        newEPC_GENERAL.C_INS_PI_LIMIT = Me.C_INS_PI_LIMIT
        newEPC_GENERAL.PATH_FILE_INTERFACE = Me.PATH_FILE_INTERFACE
        newEPC_GENERAL.PATH_FILE_ENGINE = Me.PATH_FILE_ENGINE
        newEPC_GENERAL.INTERFACE_VERSION = Me.INTERFACE_VERSION
        newEPC_GENERAL.C_EMAIL = Me.C_EMAIL
        newEPC_GENERAL.C_PROTOCOL_ORG = Me.C_PROTOCOL_ORG
        newEPC_GENERAL.C_PROTOCOL_ORG_WEB = Me.C_PROTOCOL_ORG_WEB
    End Sub

    ''' <summary>
    ''' Lines are opened by the "EPC-PROJECT" = GENERAL header and closed by the " .." line, and
    ''' their order is fixed by the sequence below. EPCCountryType adds C-EMAIL, C-PROTOCOL-ORG and
    ''' C-PROTOCOL-ORG-WEB for Scottish output and switches UPRN handling. Blank date properties are
    ''' overwritten here as well as written.
    ''' </summary>
    Public Overridable Sub WriteComponent(oWrite As IO.StreamWriter, EPCCountryType As epcType)
        Dim strLine As String = ""
        strLine = Chr(34) & "EPC-PROJECT" & Chr(34) & " = GENERAL"
        oWrite.WriteLine(strLine)

        strLine = "P-NAME = " & Chr(34) & P_Name & Chr(34)
        oWrite.WriteLine(strLine)
        ' Scottish output writes the UPRN as stored, with no prefix and no length check.
        If EPCCountryType = epcType.Scottish Then
            strLine = "UPRN = " & Chr(34) & UPRN & Chr(34)
            oWrite.WriteLine(strLine)
        Else
            ' Other countries choose the key by length. With 10 or 12 characters, "123456789012"
            ' becomes UPRN = "UPRN-123456789012". With 24 characters the value is written as
            ' RRN-EPC-PREVIOUS with an "RRN-" prefix. Any other length writes neither line, and a
            ' Nothing UPRN throws at .Length.
            If UPRN.Length = 10 Or UPRN.Length = 12 Then
                strLine = "UPRN = " & Chr(34) & "UPRN-" & UPRN & Chr(34)
                oWrite.WriteLine(strLine)
            ElseIf UPRN.Length = 24 Then
                strLine = "RRN-EPC-PREVIOUS = " & Chr(34) & "RRN-" & UPRN & Chr(34)
                oWrite.WriteLine(strLine)
            End If
        End If

        ' The default is stored back into the property, not only written, so a later Serialise or
        ' Clone carries today's date.
        If B_INSP_DATE = Nothing Then B_INSP_DATE = Today
        ' Parts are written without zero padding, so month 3, day 5 appear as ,3,5 inside the
        ' braces.
        strLine = "B-INSP-DATE = {" & B_INSP_DATE.Year.ToString & "," & B_INSP_DATE.Month.ToString & "," & B_INSP_DATE.Day.ToString & "}"
        oWrite.WriteLine(strLine)


        ' ToFullString is an extension on BuildingType that gives the written text. The value is
        ' not quoted.
        strLine = "B-TYPE = " & B_Type.ToFullString
        oWrite.WriteLine(strLine)

        ' The stored text becomes an integer, then an epcRenewableMain value, then the text from
        ' Functions.
        strLine = "RENEWABLE-MAIN = " & Functions.RENEWABLE_MAINToString(CType(CInt(RENEWABLE_MAIN), epcRenewableMain))
        oWrite.WriteLine(strLine)
        strLine = "B-ADDRESS-0 = " & Chr(34) & B_ADDRESS_0 & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "B-ADDRESS-1 = " & Chr(34) & B_ADDRESS_1 & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "B-ADDRESS-2 = " & Chr(34) & B_ADDRESS_2 & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "B-ADDRESS-3 = " & Chr(34) & B_ADDRESS_3 & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "B-ADDRESS-4 = " & Chr(34) & B_ADDRESS_4 & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "B-ADDRESS-5 = " & Chr(34) & B_ADDRESS_5 & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "B-LOC-DESCRIPTION = " & Chr(34) & B_LOC_DESCRIPTION & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "BUILDING-AREA = " & Format(BUILDING_AREA, "0")
        oWrite.WriteLine(strLine)
        strLine = "C-NAME = " & Chr(34) & C_NAME & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "C-TELEPHONE = " & Chr(34) & C_TELEPHONE & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "C-ADDRESS = " & Chr(34) & C_ADDRESS & Chr(34)
        oWrite.WriteLine(strLine)
        ' Email appears only for Scottish output, between C-ADDRESS and C-CITY.
        If EPCCountryType = epcType.Scottish Then
            strLine = "C-EMAIL = " & Chr(34) & C_EMAIL & Chr(34)
            oWrite.WriteLine(strLine)
        End If
        strLine = "C-CITY = " & Chr(34) & C_CITY & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "C-POSTCODE = " & Chr(34) & C_POSTCODE & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "C-ACCRED-SCHEME = " & Chr(34) & C_ACCRED_SCHEME & Chr(34)
        oWrite.WriteLine(strLine)
        ' The two protocol organisation lines are Scottish-only and sit between C-ACCRED-SCHEME
        ' and C-REG-NUMBER.
        If EPCCountryType = epcType.Scottish Then
            strLine = "C-PROTOCOL-ORG = " & Chr(34) & C_PROTOCOL_ORG & Chr(34)
            oWrite.WriteLine(strLine)

            strLine = "C-PROTOCOL-ORG-WEB = " & Chr(34) & C_PROTOCOL_ORG_WEB & Chr(34)
            oWrite.WriteLine(strLine)
        End If
        ' The registration number is upper-cased on output only; the stored property keeps its
        ' original case.
        strLine = "C-REG-NUMBER = " & Chr(34) & UCase(C_REG_NUMBER) & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "C-EMP-TRAD-NAME = " & Chr(34) & C_EMP_TRAD_NAME & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "C-EMP-TRAD-ADDRESS = " & Chr(34) & C_EMP_TRAD_ADDRESS & Chr(34)
        oWrite.WriteLine(strLine)

        ' Both enum fields are written through their Functions converters without quotes, unlike
        ' the free-text fields around them.
        strLine = "C-REL-PART-DISC = " & Functions.C_REL_PART_DISCToString(C_REL_PART_DISC)
        oWrite.WriteLine(strLine)

        strLine = "C-QUALIFICATIONS = " & Functions.C_QUALIFICATIONSToString(C_QUALIFICATIONS)
        oWrite.WriteLine(strLine)


        strLine = "C-INSURER = " & Chr(34) & C_INSURER & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "C-INS-POL-NUMBER = " & Chr(34) & C_INS_POL_NUMBER & Chr(34)
        oWrite.WriteLine(strLine)
        ' Unlike B-INSP-DATE, the insurance dates are quoted and written as yyyy-MM-dd with zero
        ' padding.
        If C_INS_EFF_DATE = Nothing Then C_INS_EFF_DATE = Today
        strLine = "C-INS-EFF-DATE = " & Chr(34) & Format(C_INS_EFF_DATE, "yyyy-MM-dd") & Chr(34)
        oWrite.WriteLine(strLine)
        ' The expiry default is computed when this line runs, one year after today, and is
        ' independent of the effective date.
        If C_INS_EXP_DATE = Nothing Then C_INS_EXP_DATE = Today.AddYears(1)
        strLine = "C-INS-EXP-DATE = " & Chr(34) & Format(C_INS_EXP_DATE, "yyyy-MM-dd") & Chr(34)
        oWrite.WriteLine(strLine)

        ' The integer limit is quoted even though it is numeric.
        strLine = "C-INS-PI-LIMIT = " & Chr(34) & CStr(C_INS_PI_LIMIT) & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "CENGINE = " & Chr(34) & CENGINE & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "CENGINE-VERSION = " & Chr(34) & "v9.5.7" & Chr(34)
        oWrite.WriteLine(strLine)

        ' CENGINE-VAL and SOFT-COMP-NAME are fixed text and ignore every property.
        strLine = "CENGINE-VAL = TAS"
        oWrite.WriteLine(strLine)
        strLine = "INTERFACE = " & Chr(34) & strINTERFACE & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "INTERFACE-VERSION = " & Chr(34) & "v9.5.7" & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "SOFT-COMP-NAME = EDSL"
        oWrite.WriteLine(strLine)
        strLine = "PATH-FILE-INTERFACE = " & Chr(34) & PATH_FILE_INTERFACE & Chr(34)
        oWrite.WriteLine(strLine)
        strLine = "PATH-FILE-ENGINE = " & Chr(34) & PATH_FILE_ENGINE & Chr(34)
        oWrite.WriteLine(strLine)

        strLine = "PAUSE-KNOWN-ERRORS = " & PAUSE_KNOWN_ERRORS
        oWrite.WriteLine(strLine)

        strLine = "PRODUCE-MESSAGES = " & PRODUCE_MESSAGES
        oWrite.WriteLine(strLine)

        ' This line closes the GENERAL block opened by the header line at the top of this method.
        strLine = " .."
        oWrite.WriteLine(strLine)
    End Sub

    ''' <summary>
    ''' Every property is written under its own name. B_Type, C_REL_PART_DISC and C_QUALIFICATIONS
    ''' go through SerialiseEnum. No defaults are applied here, so unset dates go out as the minimum
    ''' Date unless WriteComponent ran first.
    ''' </summary>
    Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("P_Name", P_Name)
        node.SerialiseEnum("B_Type", B_Type)
        node.Serialise("C_NAME", C_NAME)
        node.Serialise("C_TELEPHONE", C_TELEPHONE)
        node.Serialise("C_ADDRESS", C_ADDRESS)
        node.Serialise("C_CITY", C_CITY)
        node.Serialise("C_POSTCODE", C_POSTCODE)

        node.Serialise("CENGINE", CENGINE)
        node.Serialise("CENGINE_VERSION", CENGINE_VERSION)
        node.Serialise("strINTERFACE", strINTERFACE)
        node.Serialise("PAUSE_KNOWN_ERRORS", PAUSE_KNOWN_ERRORS)
        node.Serialise("PRODUCE_MESSAGES", PRODUCE_MESSAGES)
        node.Serialise("UPRN", UPRN)
        node.Serialise("B_INSP_DATE", B_INSP_DATE)
        node.Serialise("RENEWABLE_MAIN", RENEWABLE_MAIN)
        node.Serialise("B_ADDRESS_0", B_ADDRESS_0)
        node.Serialise("B_ADDRESS_1", B_ADDRESS_1)
        node.Serialise("B_ADDRESS_2", B_ADDRESS_2)
        node.Serialise("B_ADDRESS_3", B_ADDRESS_3)
        node.Serialise("B_ADDRESS_4", B_ADDRESS_4)
        node.Serialise("B_ADDRESS_5", B_ADDRESS_5)
        node.Serialise("B_LOC_DESCRIPTION", B_LOC_DESCRIPTION)
        node.Serialise("BUILDING_AREA", BUILDING_AREA)
        node.Serialise("C_ACCRED_SCHEME", C_ACCRED_SCHEME)
        node.Serialise("C_REG_NUMBER", C_REG_NUMBER)
        node.Serialise("C_EMP_TRAD_NAME", C_EMP_TRAD_NAME)
        node.Serialise("C_EMP_TRAD_ADDRESS", C_EMP_TRAD_ADDRESS)
        node.SerialiseEnum("C_REL_PART_DISC", C_REL_PART_DISC)
        node.SerialiseEnum("C_QUALIFICATIONS", C_QUALIFICATIONS)
        node.Serialise("C_INSURER", C_INSURER)
        node.Serialise("C_INS_POL_NUMBER", C_INS_POL_NUMBER)
        node.Serialise("C_INS_EFF_DATE", C_INS_EFF_DATE)
        node.Serialise("C_INS_EXP_DATE", C_INS_EXP_DATE)
        node.Serialise("C_INS_PI_LIMIT", C_INS_PI_LIMIT)
        node.Serialise("PATH_FILE_INTERFACE", PATH_FILE_INTERFACE)
        node.Serialise("PATH_FILE_ENGINE", PATH_FILE_ENGINE)
        node.Serialise("INTERFACE_VERSION", INTERFACE_VERSION)
        node.Serialise("C_EMAIL", C_EMAIL)
        node.Serialise("C_PROTOCOL_ORG", C_PROTOCOL_ORG)
        node.Serialise("C_PROTOCOL_ORG_WEB", C_PROTOCOL_ORG_WEB)
    End Sub
End Class
