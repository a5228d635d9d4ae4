' Holds the project, building, assessor, insurance and calculation-engine settings for one
' project, each in a backing field behind a plain property. WriteComponent turns them into the
' "EPC-PROJECT" = GENERAL block of a key = value interface file, closed by a " .." line. Along the
' way it maps enums to text through B_TypeToString and the Functions helpers, and it fills unset
' dates with defaults. Serialise hands every backing field to a TPDx.XmlWrapper node under its own
' name. WriteComponent stores the defaulted dates back into the properties, so calling it before
' Serialise changes the dates that Serialise passes on.
Imports System.IO
Imports System.Xml.Serialization

Public Class EPC_GENERAL : Implements TPDx.IXmlSerialise
    ' *****************************************************************************************************
    ' ***** Routine to control installation level details as well as other constant throughout project ****
    ' *****************************************************************************************************
    Dim P_NameField As String
    ''' <summary>
    ''' The building type starts as B1, so B_TypeToString yields the offices text unless a caller
    ''' changes it.
    ''' </summary>
    Dim B_TypeField As buildingType = buildingType.B1
    Dim O_NAMEField As String
    Dim O_TELEPHONEField As String
    Dim O_ADDRESSField As String
    Dim O_CITYField As String
    Dim O_POSTCODEField As String
    Dim C_NAMEField As String
    Dim C_TELEPHONEField As String
    Dim C_ADDRESSField As String
    Dim C_CITYField As String
    Dim C_POSTCODEField As String
    ''' <summary>
    ''' The engine, interface and pause-errors defaults below are what WriteComponent emits when
    ''' nothing overrides them. PAUSE_KNOWN_ERRORS is written without quotes.
    ''' </summary>
    Dim CENGINEField As String = "TAS"
    Dim CENGINE_VERSIONField As String = "v9.5.6"
    Dim strINTERFACEField As String = "TAS"
    Dim PAUSE_KNOWN_ERRORSField As String = "YES"
    ''' <summary>
    ''' The length of this value decides which key WriteComponent writes. The default has 12
    ''' characters, so it goes out as UPRN = "UPRN-123456789012".
    ''' </summary>
    Dim UPRNField As String = "123456789012"

    ''' <summary>
    ''' A DateTime set to Nothing holds DateTime.MinValue. WriteComponent treats that value as unset
    ''' and replaces it with today's date.
    ''' </summary>
    Dim B_INSP_DATEField As DateTime = Nothing
    Dim RENEWABLE_MAINField As String
    Dim B_ADDRESS_0Field As String
    Dim B_ADDRESS_1Field As String
    Dim B_ADDRESS_2Field As String
    Dim B_ADDRESS_3Field As String
    Dim B_ADDRESS_4Field As String
    Dim B_ADDRESS_5Field As String
    Dim B_LOC_DESCRIPTIONField As String
    ''' <summary>
    ''' Stored as a Double but written rounded to a whole number by the "0" format.
    ''' </summary>
    Dim BUILDING_AREAField As Double
    Dim C_ACCRED_SCHEMEField As String
    Dim C_REG_NUMBERField As String
    Dim C_EMP_TRAD_NAMEField As String
    Dim C_EMP_TRAD_ADDRESSField As String
    ''' <summary>
    ''' Written as text through Functions.C_REL_PART_DISCToString, not as the enum name.
    ''' </summary>
    Dim C_REL_PART_DISCField As epcRelPartDisc = epcRelPartDisc.NOT_RELATED
    Dim C_QUALIFICATIONSField As epcQualifications = epcQualifications.NOS5
    Dim C_INSURERField As String
    Dim C_INS_POL_NUMBERField As String
    ''' <summary>
    ''' Both insurance dates use the MinValue sentinel. WriteComponent defaults the effective date
    ''' to today and the expiry date to one year from today.
    ''' </summary>
    Dim C_INS_EFF_DATEField As DateTime = Nothing
    Dim C_INS_EXP_DATEField As DateTime = Nothing
    ''' <summary>
    ''' Written inside quotes via CStr, so a value of 0 appears as "0".
    ''' </summary>
    Dim C_INS_PI_LIMITField As Integer
    Dim PATH_FILE_INTERFACEField As String
    Dim PATH_FILE_ENGINEField As String
    Dim HTTP_PROXY_SERVERField As String
    Dim HTTP_PROXY_PORTField As Integer
    Dim INTERFACE_VERSIONField As String
    Dim C_EMAILField As String
    Dim C_PROTOCOL_ORGField As String
    Dim C_PROTOCOL_ORG_WEBField As String

    Property INTERFACE_VERSION() As String
        Get
            Return INTERFACE_VERSIONField
        End Get
        Set(ByVal value As String)
            INTERFACE_VERSIONField = value
        End Set
    End Property
    ''' <summary>
    ''' Only lengths 10, 12 and 24 reach the output. Any other length, including an empty string,
    ''' makes WriteComponent skip both UPRN-related keys.
    ''' </summary>
    Property UPRN() As String
        Get
            Return UPRNField
        End Get
        Set(ByVal value As String)
            UPRNField = value
        End Set
    End Property
    ''' <summary>
    ''' Compared with Nothing in WriteComponent, so a caller who never sets it gets today's date in
    ''' the file and in this property afterwards.
    ''' </summary>
    Property B_INSP_DATE() As DateTime
        Get
            Return B_INSP_DATEField
        End Get
        Set(ByVal value As DateTime)
            B_INSP_DATEField = value
        End Set
    End Property
    Property RENEWABLE_MAIN() As String
        Get
            Return RENEWABLE_MAINField
        End Get
        Set(ByVal value As String)
            RENEWABLE_MAINField = value
        End Set
    End Property
    Property B_ADDRESS_0() As String
        Get
            Return B_ADDRESS_0Field
        End Get
        Set(ByVal value As String)
            B_ADDRESS_0Field = value
        End Set
    End Property
    Property B_ADDRESS_1() As String
        Get
            Return B_ADDRESS_1Field
        End Get
        Set(ByVal value As String)
            B_ADDRESS_1Field = value
        End Set
    End Property
    Property B_ADDRESS_2() As String
        Get
            Return B_ADDRESS_2Field
        End Get
        Set(ByVal value As String)
            B_ADDRESS_2Field = value
        End Set
    End Property
    Property B_ADDRESS_3() As String
        Get
            Return B_ADDRESS_3Field
        End Get
        Set(ByVal value As String)
            B_ADDRESS_3Field = value
        End Set
    End Property
    Property B_ADDRESS_4() As String
        Get
            Return B_ADDRESS_4Field
        End Get
        Set(ByVal value As String)
            B_ADDRESS_4Field = value
        End Set
    End Property
    Property B_ADDRESS_5() As String
        Get
            Return B_ADDRESS_5Field
        End Get
        Set(ByVal value As String)
            B_ADDRESS_5Field = value
        End Set
    End Property
    Property B_LOC_DESCRIPTION() As String
        Get
            Return B_LOC_DESCRIPTIONField
        End Get
        Set(ByVal value As String)
            B_LOC_DESCRIPTIONField = value
        End Set
    End Property
    ''' <summary>
    ''' WriteComponent formats this value with "0", so 1234.6 is written as 1235.
    ''' </summary>
    Property BUILDING_AREA() As Double
        Get
            Return BUILDING_AREAField
        End Get
        Set(ByVal value As Double)
            BUILDING_AREAField = value
        End Set
    End Property
    Property C_ACCRED_SCHEME() As String
        Get
            Return C_ACCRED_SCHEMEField
        End Get
        Set(ByVal value As String)
            C_ACCRED_SCHEMEField = value
        End Set
    End Property
    Property C_REG_NUMBER() As String
        Get
            Return C_REG_NUMBERField
        End Get
        Set(ByVal value As String)
            C_REG_NUMBERField = value
        End Set
    End Property
    Property C_EMP_TRAD_NAME() As String
        Get
            Return C_EMP_TRAD_NAMEField
        End Get
        Set(ByVal value As String)
            C_EMP_TRAD_NAMEField = value
        End Set
    End Property
    Property C_EMP_TRAD_ADDRESS() As String
        Get
            Return C_EMP_TRAD_ADDRESSField
        End Get
        Set(ByVal value As String)
            C_EMP_TRAD_ADDRESSField = value
        End Set
    End Property
    Property C_REL_PART_DISC() As epcRelPartDisc
        Get
            Return C_REL_PART_DISCField
        End Get
        Set(ByVal value As epcRelPartDisc)
            C_REL_PART_DISCField = value
        End Set
    End Property
    Property C_QUALIFICATIONS() As epcQualifications
        Get
            Return C_QUALIFICATIONSField
        End Get
        Set(ByVal value As epcQualifications)
            C_QUALIFICATIONSField = value
        End Set
    End Property
    Property C_INSURER() As String
        Get
            Return C_INSURERField
        End Get
        Set(ByVal value As String)
            C_INSURERField = value
        End Set
    End Property
    Property C_INS_POL_NUMBER() As String
        Get
            Return C_INS_POL_NUMBERField
        End Get
        Set(ByVal value As String)
            C_INS_POL_NUMBERField = value
        End Set
    End Property
    Property C_INS_EFF_DATE() As DateTime
        Get
            Return C_INS_EFF_DATEField
        End Get
        Set(ByVal value As DateTime)
            C_INS_EFF_DATEField = value
        End Set
    End Property
    Property C_INS_EXP_DATE() As DateTime
        Get
            Return C_INS_EXP_DATEField
        End Get
        Set(ByVal value As DateTime)
            C_INS_EXP_DATEField = value
        End Set
    End Property
    Property C_INS_PI_LIMIT() As Integer
        Get
            Return C_INS_PI_LIMITField
        End Get
        Set(ByVal value As Integer)
            C_INS_PI_LIMITField = value
        End Set
    End Property
    Property PATH_FILE_INTERFACE() As String
        Get
            Return PATH_FILE_INTERFACEField
        End Get
        Set(ByVal value As String)
            PATH_FILE_INTERFACEField = value
        End Set
    End Property
    Property PATH_FILE_ENGINE() As String
        Get
            Return PATH_FILE_ENGINEField
        End Get
        Set(ByVal value As String)
            PATH_FILE_ENGINEField = value
        End Set
    End Property
    Property P_Name() As String
        Get
            Return P_NameField
        End Get
        Set(ByVal value As String)
            P_NameField = value
        End Set
    End Property
    ''' <summary>
    ''' Converted to the output text by B_TypeToString, never written as the enum value.
    ''' </summary>
    Property B_Type() As buildingType
        Get
            Return B_TypeField
        End Get
        Set(ByVal value As buildingType)
            B_TypeField = value
        End Set
    End Property
    Property C_EMAIL() As String
        Get
            Return C_EMAILField
        End Get
        Set(ByVal value As String)
            C_EMAILField = value
        End Set
    End Property
    Property C_PROTOCOL_ORG() As String
        Get
            Return C_PROTOCOL_ORGField
        End Get
        Set(ByVal value As String)
            C_PROTOCOL_ORGField = value
        End Set
    End Property
    Property C_PROTOCOL_ORG_WEB() As String
        Get
            Return C_PROTOCOL_ORG_WEBField
        End Get
        Set(ByVal value As String)
            C_PROTOCOL_ORG_WEBField = value
        End Set
    End Property

    ' *****************************************************************************************************
    ' ***** Routine to convert building type from index to string as per building type enumeration ********
    ' *****************************************************************************************************
    Function B_TypeToString(value As buildingType) As String
        ' Each enum member maps to a fixed descriptive label. The result is written unquoted after
        ' "B-TYPE = ", so the label text itself must match what the reader of the interface file
        ' expects.
        Dim retrunValue As String = ""
        Select Case value
            Case buildingType.A1A2
                retrunValue = "A1/A2 Retail and Financial/Professional services"
            Case buildingType.A3A4A5
                retrunValue = "A3/A4/A5 Restaurant and Cafes/Drinking Establishments and Hot Food takeaways"
            Case buildingType.B1
                retrunValue = "B1 Offices and Workshop businesses"
            Case buildingType.B2B7
                retrunValue = "B2 to B7 General Industrial and Special Industrial Groups"
            Case buildingType.B8
                retrunValue = "B8 Storage or Distribution"
            Case buildingType.C1
                retrunValue = "C1 Hotels"
            Case buildingType.C2Hosp
                retrunValue = "C2 Residential Institutions - Hospitals and Care Homes"
            Case buildingType.C2Res
                retrunValue = "C2 Residential Institutions - Residential schools"
            Case buildingType.C2Uni
                retrunValue = "C2 Residential Institutions - Universities and colleges"
            Case buildingType.C2A
                retrunValue = "C2A Secure Residential Institutions"
            Case buildingType.Rs
                retrunValue = "Residential spaces"
            Case buildingType.D1Com
                retrunValue = "D1 Non-residential Institutions - Community/Day Centre"
            Case buildingType.D1Lib
                retrunValue = "D1 Non-residential Institutions - Libraries Museums and Galleries"
            Case buildingType.D1Edu
                retrunValue = "D1 Non-residential Institutions - Education"
            Case buildingType.D1Prim
                retrunValue = "D1 Non-residential Institutions - Primary Health Care Building"
            Case buildingType.D1Crown
                retrunValue = "D1 Non-residential Institutions - Crown and County Courts"
            Case buildingType.D2
                retrunValue = "D2 General Assembly and Leisure plus Night Clubs and Theatres"
            Case buildingType.OtherPass
                retrunValue = "Others - Passenger terminals"
            Case buildingType.OtherEmerg
                retrunValue = "Others - Emergency services"
            Case buildingType.OtherTel
                retrunValue = "Others - Telephone exchanges (NO LONGER IN USE)"
            Case buildingType.OtherMisc
                retrunValue = "Others - Miscellaneous 24hr activities"
            Case buildingType.OtherCar
                retrunValue = "Others - Car Parks 24 hrs"
            Case buildingType.OtherStand
                retrunValue = "Others - Stand alone utility block"
            ' Any value outside the listed members gives an empty string, which leaves "B-TYPE = "
            ' with nothing after it.
            Case Else
                retrunValue = ""
        End Select
        Return retrunValue
    End Function
    Property C_NAME() As String
        Get
            Return C_NAMEField
        End Get
        Set(ByVal value As String)
            C_NAMEField = value
        End Set
    End Property
    Property C_TELEPHONE() As String
        Get
            Return C_TELEPHONEField
        End Get
        Set(ByVal value As String)
            C_TELEPHONEField = value
        End Set
    End Property
    Property C_ADDRESS() As String
        Get
            Return C_ADDRESSField
        End Get
        Set(ByVal value As String)
            C_ADDRESSField = value
        End Set
    End Property
    Property C_CITY() As String
        Get
            Return C_CITYField
        End Get
        Set(ByVal value As String)
            C_CITYField = value
        End Set
    End Property
    Property C_POSTCODE() As String
        Get
            Return C_POSTCODEField
        End Get
        Set(ByVal value As String)
            C_POSTCODEField = value
        End Set
    End Property
    Property CENGINE() As String
        Get
            Return CENGINEField
        End Get
        Set(ByVal value As String)
            CENGINEField = value
        End Set
    End Property
    Property CENGINE_VERSION() As String
        Get
            Return CENGINE_VERSIONField
        End Get
        Set(ByVal value As String)
            CENGINE_VERSIONField = value
        End Set
    End Property
    Property strINTERFACE() As String
        Get
            Return strINTERFACEField
        End Get
        Set(ByVal value As String)
            strINTERFACEField = value
        End Set
    End Property
    Property PAUSE_KNOWN_ERRORS() As String
        Get
            Return PAUSE_KNOWN_ERRORSField
        End Get
        Set(ByVal value As String)
            PAUSE_KNOWN_ERRORSField = value
        End Set
    End Property

    ' *****************************************************************************************************
    ' ***** Routine to write General Variable to output file ***********************************************
    ' *****************************************************************************************************
    Sub WriteComponent(ByVal oWrite As System.IO.StreamWriter)
        ' The lines below are written in a fixed order, opening with the GENERAL header and ending
        ' with the " .." terminator line. String values are wrapped in Chr(34) quotes.
        ' Concatenating a property left at Nothing with & gives an empty string, so an unset text
        ' field is written as "".
        Dim oWriteline As String = ""
        ' *****************************************************************
        ' ***** Logic to generate interface file **************************
        ' *****************************************************************
        oWriteline = chr(34) & "EPC-PROJECT" & chr(34) & " = GENERAL"
        ' The header names the block. Every following key up to the " .." line belongs to it.
        oWrite.Writeline(oWriteline)
        oWriteline = "P-NAME = " & Chr(34) & (P_Name) & Chr(34)
        oWrite.Writeline(oWriteline)
        ' A 10- or 12-character value is emitted as a UPRN with a "UPRN-" prefix. A 24-character
        ' value is emitted instead as the previous certificate reference with an "RRN-" prefix.
        If UPRN.Length = 10 Or UPRN.Length = 12 Then
            oWriteline = "UPRN = " & Chr(34) & "UPRN-" & UPRN & Chr(34)
            oWrite.Writeline(oWriteline)
        ElseIf UPRN.Length = 24 Then
            oWriteline = "RRN-EPC-PREVIOUS = " & Chr(34) & "RRN-" & UPRN & Chr(34)
            oWrite.Writeline(oWriteline)
        End If

        ' This assignment goes through the property, so the default persists in the object after
        ' the write. It is not limited to the output line.
        If B_INSP_DATE = Nothing Then B_INSP_DATE = Today
        ' The date is written as an unquoted brace list of year, month and day using plain
        ' ToString. A single-digit month or day appears as one digit, unlike the zero-padded
        ' insurance dates further down.
        oWriteline = "B-INSP-DATE = {" & B_INSP_DATE.Year.ToString() & "," & B_INSP_DATE.Month.ToString() & "," & B_INSP_DATE.Day.ToString() & "}"
        oWrite.Writeline(oWriteline)

        ' Uses the class's own mapping, so an unknown building type produces an empty value rather
        ' than an error.
        oWriteline = "B-TYPE = " & B_TypeToString(B_Type)
        oWrite.Writeline(oWriteline)
        ' The RENEWABLE_MAIN string is passed through a helper in Functions before being written,
        ' and the helper's result is written unquoted.
        oWriteline = "RENEWABLE-MAIN = " & Functions.RENEWABLE_MAINToString(RENEWABLE_MAIN)
        oWrite.Writeline(oWriteline)

        ' The six building address lines are written in index order 0 to 5, each quoted even when
        ' empty.
        oWriteline = "B-ADDRESS-0 = " & Chr(34) & (B_ADDRESS_0) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "B-ADDRESS-1 = " & Chr(34) & (B_ADDRESS_1) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "B-ADDRESS-2 = " & Chr(34) & (B_ADDRESS_2) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "B-ADDRESS-3 = " & Chr(34) & (B_ADDRESS_3) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "B-ADDRESS-4 = " & Chr(34) & (B_ADDRESS_4) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "B-ADDRESS-5 = " & Chr(34) & (B_ADDRESS_5) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "B-LOC-DESCRIPTION = " & Chr(34) & (B_LOC_DESCRIPTION) & Chr(34)
        oWrite.Writeline(oWriteline)
        ' Format with "0" drops any fractional area after rounding.
        oWriteline = "BUILDING-AREA = " & Format(BUILDING_AREA, "0")
        oWrite.Writeline(oWriteline)

        ' These assessor contact fields are written straight from their properties, and only these
        ' C_ keys have properties among the contact fields. The O_ contact fields exist only as
        ' backing fields and reach only Serialise.
        oWriteline = "C-NAME = " & Chr(34) & (C_NAME) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-TELEPHONE = " & Chr(34) & (C_TELEPHONE) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-ADDRESS = " & Chr(34) & (C_ADDRESS) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-CITY = " & Chr(34) & (C_CITY) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-POSTCODE = " & Chr(34) & (C_POSTCODE) & Chr(34)
        oWrite.Writeline(oWriteline)

        oWriteline = "C-ACCRED-SCHEME = " & Chr(34) & (C_ACCRED_SCHEME) & Chr(34)
        oWrite.Writeline(oWriteline)
        ' The registration number is upper-cased by UCase before quoting. The stored property
        ' keeps the caller's casing.
        oWriteline = "C-REG-NUMBER = " & Chr(34) & UCase((C_REG_NUMBER)) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-EMP-TRAD-NAME = " & Chr(34) & (C_EMP_TRAD_NAME) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-EMP-TRAD-ADDRESS = " & Chr(34) & (C_EMP_TRAD_ADDRESS) & Chr(34)
        oWrite.Writeline(oWriteline)

        ' The two enum-valued assessor fields are converted to text by helpers in Functions and
        ' written without surrounding quotes.
        oWriteline = "C-REL-PART-DISC = " & Functions.C_REL_PART_DISCToString(C_REL_PART_DISC)
        oWrite.Writeline(oWriteline)

        oWriteline = "C-QUALIFICATIONS = " & Functions.C_QUALIFICATIONSToString(C_QUALIFICATIONS)
        oWrite.Writeline(oWriteline)

        oWriteline = "C-INSURER = " & Chr(34) & (C_INSURER) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "C-INS-POL-NUMBER = " & Chr(34) & (C_INS_POL_NUMBER) & Chr(34)
        oWrite.Writeline(oWriteline)
        ' The effective date defaults to today and is written quoted as yyyy-MM-dd, so months and
        ' days are zero-padded here.
        If C_INS_EFF_DATE = Nothing Then C_INS_EFF_DATE = Today
        oWriteline = "C-INS-EFF-DATE = " & Chr(34) & Format(C_INS_EFF_DATE, "yyyy-MM-dd") & Chr(34)
        oWrite.Writeline(oWriteline)
        ' The expiry default is computed from today with AddYears(1), not from the effective date.
        ' An explicitly set effective date therefore does not shift a defaulted expiry.
        If C_INS_EXP_DATE = Nothing Then C_INS_EXP_DATE = Today.AddYears(1)
        oWriteline = "C-INS-EXP-DATE = " & Chr(34) & Format(C_INS_EXP_DATE, "yyyy-MM-dd") & Chr(34)
        oWrite.Writeline(oWriteline)
        ' The indemnity limit is written as a quoted integer string.
        oWriteline = "C-INS-PI-LIMIT = " & Chr(34) & CStr((C_INS_PI_LIMIT)) & Chr(34)
        oWrite.Writeline(oWriteline)

        ' The engine name comes from the CENGINE property, which defaults to "TAS".
        oWriteline = "CENGINE = " & Chr(34) & (CENGINE) & Chr(34)
        oWrite.Writeline(oWriteline)
        ' The version on this line is a literal in the code. It is not read from CENGINE_VERSION.
        oWriteline = "CENGINE-VERSION = " & Chr(34) & "v9.4.2" & Chr(34)
        oWrite.Writeline(oWriteline)
        ' This key is written as a fixed unquoted literal on every call.
        oWriteline = "CENGINE-VAL = TAS"
        oWrite.Writeline(oWriteline)

        ' The interface name comes from strINTERFACE. The interface version line after it is also
        ' a literal.
        oWriteline = "INTERFACE = " & Chr(34) & (strINTERFACE) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "INTERFACE-VERSION = " & Chr(34) & "v9.4.2" & Chr(34)
        oWrite.Writeline(oWriteline)

        ' This key is written with a fixed unquoted value on every call, independent of any
        ' property.
        oWriteline = "SOFT-COMP-NAME = CYDAFEN"
        oWrite.Writeline(oWriteline)

        ' Both file paths are written quoted exactly as stored, with no escaping of quote
        ' characters inside them.
        oWriteline = "PATH-FILE-INTERFACE = " & Chr(34) & (PATH_FILE_INTERFACE) & Chr(34)
        oWrite.Writeline(oWriteline)
        oWriteline = "PATH-FILE-ENGINE = " & Chr(34) & (PATH_FILE_ENGINE) & Chr(34)
        oWrite.Writeline(oWriteline)

        ' Written without quotes, so the stored text such as YES appears bare after the equals
        ' sign.
        oWriteline = "PAUSE-KNOWN-ERRORS = " & PAUSE_KNOWN_ERRORS
        oWrite.Writeline(oWriteline)

        ' The " .." line ends the GENERAL block and must stay last. Any key written after it falls
        ' outside the block.
        oWriteline = " .."
        oWrite.Writeline(oWriteline)
    End Sub

    ''' <summary>
    ''' Passes every backing field to the node under a key equal to the field name minus its Field
    ''' suffix. Renaming a key would change how stored data lines up with these fields.
    ''' </summary>
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise

        node.Serialise("P_Name", P_NameField)
        ' Enum fields go through the generic SerialiseEnum with the enum type given explicitly.
        ' Plain strings, numbers and dates use the Serialise overloads.
        node.SerialiseEnum(Of buildingType)("B_Type", B_TypeField)
        ' The O_ fields are passed here although no property or WriteComponent line uses them.
        node.Serialise("O_NAME", O_NAMEField)
        node.Serialise("O_TELEPHONE", O_TELEPHONEField)
        node.Serialise("O_ADDRESS", O_ADDRESSField)
        node.Serialise("O_CITY", O_CITYField)
        node.Serialise("O_POSTCODE", O_POSTCODEField)
        node.Serialise("C_NAME", C_NAMEField)
        node.Serialise("C_TELEPHONE", C_TELEPHONEField)
        node.Serialise("C_ADDRESS", C_ADDRESSField)
        node.Serialise("C_CITY", C_CITYField)
        node.Serialise("C_POSTCODE", C_POSTCODEField)
        node.Serialise("CENGINE", CENGINEField)
        node.Serialise("CENGINE_VERSION", CENGINE_VERSIONField)
        node.Serialise("strINTERFACE", strINTERFACEField)
        node.Serialise("PAUSE_KNOWN_ERRORS", PAUSE_KNOWN_ERRORSField)
        node.Serialise("UPRN", UPRNField)
        ' The date fields are passed as their backing fields. If WriteComponent ran first they
        ' hold the defaults it filled in, otherwise DateTime.MinValue.
        node.Serialise("B_INSP_DATE", B_INSP_DATEField)
        node.Serialise("RENEWABLE_MAIN", RENEWABLE_MAINField)
        node.Serialise("B_ADDRESS_0", B_ADDRESS_0Field)
        node.Serialise("B_ADDRESS_1", B_ADDRESS_1Field)
        node.Serialise("B_ADDRESS_2", B_ADDRESS_2Field)
        node.Serialise("B_ADDRESS_3", B_ADDRESS_3Field)
        node.Serialise("B_ADDRESS_4", B_ADDRESS_4Field)
        node.Serialise("B_ADDRESS_5", B_ADDRESS_5Field)
        node.Serialise("B_LOC_DESCRIPTION", B_LOC_DESCRIPTIONField)
        node.Serialise("BUILDING_AREA", BUILDING_AREAField)
        node.Serialise("C_ACCRED_SCHEME", C_ACCRED_SCHEMEField)
        node.Serialise("C_REG_NUMBER", C_REG_NUMBERField)
        node.Serialise("C_EMP_TRAD_NAME", C_EMP_TRAD_NAMEField)
        node.Serialise("C_EMP_TRAD_ADDRESS", C_EMP_TRAD_ADDRESSField)
        node.SerialiseEnum(Of epcRelPartDisc)("C_REL_PART_DISC", C_REL_PART_DISCField)
        node.SerialiseEnum(Of epcQualifications)("C_QUALIFICATIONS", C_QUALIFICATIONSField)
        node.Serialise("C_INSURER", C_INSURERField)
        node.Serialise("C_INS_POL_NUMBER", C_INS_POL_NUMBERField)
        node.Serialise("C_INS_EFF_DATE", C_INS_EFF_DATEField)
        node.Serialise("C_INS_EXP_DATE", C_INS_EXP_DATEField)
        node.Serialise("C_INS_PI_LIMIT", C_INS_PI_LIMITField)
        node.Serialise("PATH_FILE_INTERFACE", PATH_FILE_INTERFACEField)
        node.Serialise("PATH_FILE_ENGINE", PATH_FILE_ENGINEField)
        ' The proxy server and port have no property in this class and appear only in this list.
        node.Serialise("HTTP_PROXY_SERVER", HTTP_PROXY_SERVERField)
        node.Serialise("HTTP_PROXY_PORT", HTTP_PROXY_PORTField)
        ' INTERFACE_VERSION is passed from its field here, while WriteComponent writes a literal
        ' version instead.
        node.Serialise("INTERFACE_VERSION", INTERFACE_VERSIONField)
        node.Serialise("C_EMAIL", C_EMAILField)
        node.Serialise("C_PROTOCOL_ORG", C_PROTOCOL_ORGField)
        node.Serialise("C_PROTOCOL_ORG_WEB", C_PROTOCOL_ORG_WEBField)

    End Sub
End Class
