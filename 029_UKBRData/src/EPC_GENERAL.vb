' Holds the general project record for a run (project name, building address and type, certifier
' and insurance details, engine and interface settings, file paths) and puts it out in two forms.
' WriteComponent emits it as KEY = value text lines, opened by an EPC-PROJECT = GENERAL header and
' closed by a " .." line, with a few lines added or reshaped according to the country type passed
' in. Serialise hands every field to an XmlWrapper under a fixed key, and Clone copies the same
' set of fields, in the same order, into another instance. WriteComponent stores today's date into
' any unset date before writing it, so calling it before Serialise or Clone changes what those
' later record.
Imports TPDx

'EPC GENERAL Class

'The General component defines the general information for
'the whole run of the Interface program.
'-----------------------------------------------------------

Public Class EPC_GENERAL

    Implements IXmlSerialise

    Private P_NameField As String
    ''' <summary>
    ''' Starts as B1, so a record whose type is never set still writes a non-empty B-TYPE label
    ''' through B_TypeToString.
    ''' </summary>
    Private B_TypeField As buildingType = buildingType.B1
    ''' <summary>
    ''' The O_ fields have no public property; within this class only Clone and Serialise read or
    ''' write them, and WriteComponent never outputs them.
    ''' </summary>
    Private O_NAMEField As String
    Private O_TELEPHONEField As String
    Private O_ADDRESSField As String
    Private O_CITYField As String
    Private O_POSTCODEField As String
    Private C_NAMEField As String
    Private C_TELEPHONEField As String
    Private C_ADDRESSField As String
    Private C_CITYField As String
    Private C_POSTCODEField As String
    ''' <summary>
    ''' These defaults stand until a caller replaces them, so a fresh instance already writes
    ''' non-empty CENGINE, INTERFACE, PAUSE-KNOWN-ERRORS and PRODUCE-MESSAGES lines.
    ''' </summary>
    Private CENGINEField As String = "TAS"
    Private CENGINE_VERSIONField As String = "v9.5.7"
    Private strINTERFACEField As String = "TAS"
    ''' <summary>
    ''' WriteComponent writes this and PRODUCE_MESSAGES without quotes, so whatever text is stored
    ''' appears bare after the equals sign.
    ''' </summary>
    Private PAUSE_KNOWN_ERRORSField As String = "YES"
    Private PRODUCE_MESSAGESField As String = "YES"
    ''' <summary>
    ''' The default value has 12 characters, so with a non-Scottish country type it takes the branch
    ''' in WriteComponent that writes a UPRN line with the UPRN- prefix.
    ''' </summary>
    Private UPRNField As String = "123456789012"
    ''' <summary>
    ''' DateTime.MinValue serves as the unset marker; WriteComponent replaces it with today's date
    ''' and keeps that value in the object.
    ''' </summary>
    Private B_INSP_DATEField As DateTime = DateTime.MinValue 'date of building inspection
    Private RENEWABLE_MAINField As String
    Private B_ADDRESS_0Field As String
    Private B_ADDRESS_1Field As String
    Private B_ADDRESS_2Field As String
    Private B_ADDRESS_3Field As String
    Private B_ADDRESS_4Field As String
    Private B_ADDRESS_5Field As String
    Private B_LOC_DESCRIPTIONField As String
    ''' <summary>
    ''' Held as a Double but written rounded to a whole number by WriteComponent.
    ''' </summary>
    Private BUILDING_AREAField As Double
    Private C_ACCRED_SCHEMEField As String
    Private C_REG_NUMBERField As String
    Private C_EMP_TRAD_NAMEField As String
    Private C_EMP_TRAD_ADDRESSField As String
    ''' <summary>
    ''' Both enum fields start from a set member, so their output labels are produced even when the
    ''' caller never assigns them.
    ''' </summary>
    Private C_REL_PART_DISCField As epcRelPartDisc = epcRelPartDisc.NOT_RELATED
    Private C_QUALIFICATIONSField As epcQualifications = epcQualifications.NOS5
    Private C_INSURERField As String
    Private C_INS_POL_NUMBERField As String
    ''' <summary>
    ''' Same unset marker as the inspection date; WriteComponent fills the effective date with today
    ''' and the expiry date with one year after today.
    ''' </summary>
    Private C_INS_EFF_DATEField As DateTime = DateTime.MinValue
    Private C_INS_EXP_DATEField As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Written as quoted text; the default of 0 gives the value "0".
    ''' </summary>
    Private C_INS_PI_LIMITField As Integer
    Private PATH_FILE_INTERFACEField As String
    Private PATH_FILE_ENGINEField As String
    ''' <summary>
    ''' Like the O_ fields, the proxy settings have no property and travel only through Clone and
    ''' Serialise.
    ''' </summary>
    Private HTTP_PROXY_SERVERField As String
    Private HTTP_PROXY_PORTField As Integer
    ''' <summary>
    ''' Carried by Clone and Serialise, but the INTERFACE-VERSION line in WriteComponent uses a
    ''' fixed literal rather than this value.
    ''' </summary>
    Private INTERFACE_VERSIONField As String
    Private C_EMAILField As String
    Private C_PROTOCOL_ORGField As String 'of protocol for measurement (CSIP)
    Private C_PROTOCOL_ORG_WEBField As String 'of protocol for measurement (email at CSIP)

    Public Property INTERFACE_VERSION() As String
        Get
            Return INTERFACE_VERSIONField
        End Get
        Set(value As String)
            INTERFACE_VERSIONField = value
        End Set
    End Property

    ''' <summary>
    ''' Its length, not its content, decides which identifier line WriteComponent writes for
    ''' non-Scottish output, so setting a value of another length suppresses that line entirely.
    ''' </summary>
    Public Property UPRN As String
        Get
            Return UPRNField
        End Get
        Set(value As String)
            UPRNField = value
        End Set
    End Property

    ''' <summary>
    ''' WriteComponent also assigns through this setter when the date is unset, so the getter
    ''' returns today's date after a write even if no caller ever set it.
    ''' </summary>
    Public Property B_INSP_DATE() As DateTime
        Get
            Return B_INSP_DATEField
        End Get
        Set(value As DateTime)
            B_INSP_DATEField = value
        End Set
    End Property

    Public Property RENEWABLE_MAIN As String
        Get
            Return RENEWABLE_MAINField
        End Get
        Set(value As String)
            RENEWABLE_MAINField = value
        End Set
    End Property

    Public Property B_ADDRESS_0 As String
        Get
            Return B_ADDRESS_0Field
        End Get
        Set(value As String)
            B_ADDRESS_0Field = value
        End Set
    End Property

    Public Property B_ADDRESS_1 As String
        Get
            Return B_ADDRESS_1Field
        End Get
        Set(value As String)
            B_ADDRESS_1Field = value
        End Set
    End Property

    Public Property B_ADDRESS_2 As String
        Get
            Return B_ADDRESS_2Field
        End Get
        Set(value As String)
            B_ADDRESS_2Field = value
        End Set
    End Property

    Public Property B_ADDRESS_3 As String
        Get
            Return B_ADDRESS_3Field
        End Get
        Set(value As String)
            B_ADDRESS_3Field = value
        End Set
    End Property

    Public Property B_ADDRESS_4 As String
        Get
            Return B_ADDRESS_4Field
        End Get
        Set(value As String)
            B_ADDRESS_4Field = value
        End Set
    End Property

    Public Property B_ADDRESS_5 As String
        Get
            Return B_ADDRESS_5Field
        End Get
        Set(value As String)
            B_ADDRESS_5Field = value
        End Set
    End Property

    Public Property B_LOC_DESCRIPTION As String
        Get
            Return B_LOC_DESCRIPTIONField
        End Get
        Set(value As String)
            B_LOC_DESCRIPTIONField = value
        End Set
    End Property

    ''' <summary>
    ''' Any fractional part is kept here and only rounded when written.
    ''' </summary>
    Public Property BUILDING_AREA As Double
        Get
            Return BUILDING_AREAField
        End Get
        Set(value As Double)
            BUILDING_AREAField = value
        End Set
    End Property

    Public Property C_ACCRED_SCHEME As String
        Get
            Return C_ACCRED_SCHEMEField
        End Get
        Set(value As String)
            C_ACCRED_SCHEMEField = value
        End Set
    End Property

    Public Property C_REG_NUMBER As String
        Get
            Return C_REG_NUMBERField
        End Get
        Set(value As String)
            C_REG_NUMBERField = value
        End Set
    End Property

    Public Property C_EMP_TRAD_NAME As String
        Get
            Return C_EMP_TRAD_NAMEField
        End Get
        Set(value As String)
            C_EMP_TRAD_NAMEField = value
        End Set
    End Property

    Public Property C_EMP_TRAD_ADDRESS As String
        Get
            Return C_EMP_TRAD_ADDRESSField
        End Get
        Set(value As String)
            C_EMP_TRAD_ADDRESSField = value
        End Set
    End Property

    ''' <summary>
    ''' Written through C_REL_PART_DISCToString as an unquoted label.
    ''' </summary>
    Public Property C_REL_PART_DISC() As epcRelPartDisc
        Get
            Return C_REL_PART_DISCField
        End Get
        Set(value As epcRelPartDisc)
            C_REL_PART_DISCField = value
        End Set
    End Property

    ''' <summary>
    ''' Written through C_QUALIFICATIONSToString as an unquoted label.
    ''' </summary>
    Public Property C_QUALIFICATIONS() As epcQualifications
        Get
            Return C_QUALIFICATIONSField
        End Get
        Set(value As epcQualifications)
            C_QUALIFICATIONSField = value
        End Set
    End Property

    Public Property C_INSURER As String
        Get
            Return C_INSURERField
        End Get
        Set(value As String)
            C_INSURERField = value
        End Set
    End Property

    Public Property C_INS_POL_NUMBER As String
        Get
            Return C_INS_POL_NUMBERField
        End Get
        Set(value As String)
            C_INS_POL_NUMBERField = value
        End Set
    End Property

    Public Property C_INS_EFF_DATE() As DateTime
        Get
            Return C_INS_EFF_DATEField
        End Get
        Set(value As DateTime)
            C_INS_EFF_DATEField = value
        End Set
    End Property

    ''' <summary>
    ''' Left unset, this becomes one year after the date of the write, not one year after the
    ''' effective date a caller set.
    ''' </summary>
    Public Property C_INS_EXP_DATE() As DateTime
        Get
            Return C_INS_EXP_DATEField
        End Get
        Set(value As DateTime)
            C_INS_EXP_DATEField = value
        End Set
    End Property

    Public Property C_INS_PI_LIMIT As Integer
        Get
            Return C_INS_PI_LIMITField
        End Get
        Set(value As Integer)
            C_INS_PI_LIMITField = value
        End Set
    End Property

    Public Property PATH_FILE_INTERFACE As String
        Get
            Return PATH_FILE_INTERFACEField
        End Get
        Set(value As String)
            PATH_FILE_INTERFACEField = value
        End Set
    End Property

    Public Property PATH_FILE_ENGINE As String
        Get
            Return PATH_FILE_ENGINEField
        End Get
        Set(value As String)
            PATH_FILE_ENGINEField = value
        End Set
    End Property

    Public Property P_Name As String
        Get
            Return P_NameField
        End Get
        Set(value As String)
            P_NameField = value
        End Set
    End Property

    Public Property B_Type As buildingType
        Get
            Return B_TypeField
        End Get
        Set(value As buildingType)
            B_TypeField = value
        End Set
    End Property

    Public Property C_EMAIL As String
        Get
            Return C_EMAILField
        End Get
        Set(value As String)
            C_EMAILField = value
        End Set
    End Property

    Public Property C_PROTOCOL_ORG As String
        Get
            Return C_PROTOCOL_ORGField
        End Get
        Set(value As String)
            C_PROTOCOL_ORGField = value
        End Set
    End Property

    Public Property C_PROTOCOL_ORG_WEB As String
        Get
            Return C_PROTOCOL_ORG_WEBField
        End Get
        Set(value As String)
            C_PROTOCOL_ORG_WEBField = value
        End Set
    End Property


    ''' <summary>
    ''' Copies into an existing instance supplied by the caller instead of returning a new one; the
    ''' target's private fields are reachable because it is the same class. Every member is copied,
    ''' including the O_ and proxy fields that have no property, so a field added to the class needs
    ''' a line here and one in Serialise or it is silently dropped by both.
    ''' </summary>
    Public Sub Clone(newEPC_GENERAL As EPC_GENERAL)
        newEPC_GENERAL.P_Name = P_Name
        newEPC_GENERAL.B_Type = B_Type
        newEPC_GENERAL.O_NAMEField = O_NAMEField
        newEPC_GENERAL.O_TELEPHONEField = O_TELEPHONEField
        newEPC_GENERAL.O_ADDRESSField = O_ADDRESSField
        newEPC_GENERAL.O_CITYField = O_CITYField
        newEPC_GENERAL.O_POSTCODEField = O_POSTCODEField
        newEPC_GENERAL.C_NAME = C_NAME
        newEPC_GENERAL.C_TELEPHONE = C_TELEPHONE
        newEPC_GENERAL.C_ADDRESS = C_ADDRESS
        newEPC_GENERAL.C_CITY = C_CITY
        newEPC_GENERAL.C_POSTCODE = C_POSTCODE
        newEPC_GENERAL.CENGINE = CENGINE
        newEPC_GENERAL.CENGINE_VERSION = CENGINE_VERSION
        newEPC_GENERAL.strINTERFACE = strINTERFACE
        newEPC_GENERAL.PAUSE_KNOWN_ERRORS = PAUSE_KNOWN_ERRORS
        newEPC_GENERAL.PRODUCE_MESSAGES = PRODUCE_MESSAGES
        newEPC_GENERAL.UPRN = UPRN
        newEPC_GENERAL.B_INSP_DATE = B_INSP_DATE
        newEPC_GENERAL.RENEWABLE_MAIN = RENEWABLE_MAIN
        newEPC_GENERAL.B_ADDRESS_0 = B_ADDRESS_0
        newEPC_GENERAL.B_ADDRESS_1 = B_ADDRESS_1
        newEPC_GENERAL.B_ADDRESS_2 = B_ADDRESS_2
        newEPC_GENERAL.B_ADDRESS_3 = B_ADDRESS_3
        newEPC_GENERAL.B_ADDRESS_4 = B_ADDRESS_4
        newEPC_GENERAL.B_ADDRESS_5 = B_ADDRESS_5
        newEPC_GENERAL.B_LOC_DESCRIPTION = B_LOC_DESCRIPTION
        newEPC_GENERAL.BUILDING_AREA = BUILDING_AREA
        newEPC_GENERAL.C_ACCRED_SCHEME = C_ACCRED_SCHEME
        newEPC_GENERAL.C_REG_NUMBER = C_REG_NUMBER
        newEPC_GENERAL.C_EMP_TRAD_NAME = C_EMP_TRAD_NAME
        newEPC_GENERAL.C_EMP_TRAD_ADDRESS = C_EMP_TRAD_ADDRESS
        newEPC_GENERAL.C_REL_PART_DISC = C_REL_PART_DISC
        newEPC_GENERAL.C_QUALIFICATIONS = C_QUALIFICATIONS
        newEPC_GENERAL.C_INSURER = C_INSURER
        newEPC_GENERAL.C_INS_POL_NUMBER = C_INS_POL_NUMBER
        newEPC_GENERAL.C_INS_EFF_DATE = C_INS_EFF_DATE
        newEPC_GENERAL.C_INS_EXP_DATE = C_INS_EXP_DATE
        newEPC_GENERAL.C_INS_PI_LIMIT = C_INS_PI_LIMIT
        newEPC_GENERAL.PATH_FILE_INTERFACE = PATH_FILE_INTERFACE
        newEPC_GENERAL.PATH_FILE_ENGINE = PATH_FILE_ENGINE
        newEPC_GENERAL.HTTP_PROXY_SERVERField = HTTP_PROXY_SERVERField
        newEPC_GENERAL.HTTP_PROXY_PORTField = HTTP_PROXY_PORTField
        newEPC_GENERAL.INTERFACE_VERSION = INTERFACE_VERSION
        newEPC_GENERAL.C_EMAIL = C_EMAIL
        newEPC_GENERAL.C_PROTOCOL_ORG = C_PROTOCOL_ORG
        newEPC_GENERAL.C_PROTOCOL_ORG_WEB = C_PROTOCOL_ORG_WEB
    End Sub


    ''' <summary>
    ''' Maps each listed building type to its display label with Select Case and reads no instance
    ''' state. Any value not listed falls to Case Else and returns an empty string, so
    ''' WriteComponent would then write "B-TYPE = " with nothing after it. The label is written
    ''' without quotes, so labels must not rely on quoting.
    ''' </summary>
    Public Function B_TypeToString(ByVal value As buildingType) As String
        Dim result As String = ""

        Select Case value
            Case buildingType.A1A2          'A1/A2 Retail and Financial/Professional services
                result = "A1/A2 Retail and Financial/Professional services"
            Case buildingType.A3A4A5        'A3/A4/A5 Restaurant and Cafes/Drinking Establishments and Hot Food takeaways
                result = "A3/A4/A5 Restaurant and Cafes/Drinking Establishments and Hot Food takeaways"
            Case buildingType.B1            'B1 Offices and Workshop businesses
                result = "B1 Offices and Workshop businesses"
            Case buildingType.B2B7        'B2 to B7 General Industrial and Special Industrial Groups
                result = "B2 to B7 General Industrial and Special Industrial Groups"
            Case buildingType.B8            'B8 Storage or Distribution
                result = "B8 Storage or Distribution"
            Case buildingType.C1            'C1 Hotels
                result = "C1 Hotels"
            Case buildingType.C2Hosp 'C2 Residential Institutions - Hospitals and Care Homes
                result = "C2 Residential Institutions - Hospitals and Care Homes"
            Case buildingType.C2Res  'C2 Residential Institutions - Residential schools
                result = "C2 Residential Institutions - Residential schools"
            Case buildingType.C2Uni  'C2 Residential Institutions - Universities and colleges
                result = "C2 Residential Institutions - Universities and colleges"
            Case buildingType.C2A           'C2A Secure Residential Institutions
                result = "C2A Secure Residential Institutions"
            Case buildingType.Rs            'Residential spaces
                result = "Residential spaces"
            Case buildingType.D1Com         'D1 Non-residential Institutions - Community/Day Centre
                result = "D1 Non-residential Institutions - Community/Day Centre"
            Case buildingType.D1Lib         'D1 Non-residential Institutions - Libraries Museums and Galleries
                result = "D1 Non-residential Institutions - Libraries Museums and Galleries"
            Case buildingType.D1Edu        'D1 Non-residential Institutions - Education
                result = "D1 Non-residential Institutions - Education"
            Case buildingType.D1Prim    'D1 Non-residential Institutions - Primary Health Care Building
                result = "D1 Non-residential Institutions - Primary Health Care Building"
            Case buildingType.D1Crown    'D1 Non-residential Institutions - Crown and County Courts
                result = "D1 Non-residential Institutions - Crown and County Courts"
            Case buildingType.D2            'D2 General Assembly and Leisure plus Night Clubs and Theatres
                result = "D2 General Assembly and Leisure plus Night Clubs and Theatres"
            Case buildingType.OtherPass            'Others - Passenger terminals
                result = "Others - Passenger terminals"
            Case buildingType.OtherEmerg            'Others - Emergency services
                result = "Others - Emergency services"
            Case buildingType.OtherTel            'Others - Telephone exchanges (NO LONGER IN USE)
                result = "Others - Telephone exchanges (NO LONGER IN USE)"
            Case buildingType.OtherMisc           'Others - Miscellaneous 24hr activities
                result = "Others - Miscellaneous 24hr activities"
            Case buildingType.OtherCar        'Others - Car Parks 24 hrs
                result = "Others - Car Parks 24 hrs"
            Case buildingType.OtherStand        'Others - Stand alone utility block
                result = "Others - Stand alone utility block"
            Case Else
                result = ""
        End Select

        Return result
    End Function


    Public Property C_NAME As String
        Get
            Return C_NAMEField
        End Get
        Set(value As String)
            C_NAMEField = value
        End Set
    End Property

    Public Property C_TELEPHONE As String
        Get
            Return C_TELEPHONEField
        End Get
        Set(value As String)
            C_TELEPHONEField = value
        End Set
    End Property

    Public Property C_ADDRESS As String
        Get
            Return C_ADDRESSField
        End Get
        Set(value As String)
            C_ADDRESSField = value
        End Set
    End Property

    Public Property C_CITY As String
        Get
            Return C_CITYField
        End Get
        Set(value As String)
            C_CITYField = value
        End Set
    End Property

    Public Property C_POSTCODE As String
        Get
            Return C_POSTCODEField
        End Get
        Set(value As String)
            C_POSTCODEField = value
        End Set
    End Property

    ''' <summary>
    ''' Written quoted on the CENGINE line; the separate CENGINE-VAL line in WriteComponent uses a
    ''' fixed value instead.
    ''' </summary>
    Public Property CENGINE As String
        Get
            Return CENGINEField
        End Get
        Set(value As String)
            CENGINEField = value
        End Set
    End Property

    ''' <summary>
    ''' Carried by Clone and Serialise, but the CENGINE-VERSION line in WriteComponent writes a
    ''' fixed literal, so changing this property does not change that output.
    ''' </summary>
    Public Property CENGINE_VERSION As String
        Get
            Return CENGINE_VERSIONField
        End Get
        Set(value As String)
            CENGINE_VERSIONField = value
        End Set
    End Property

    Public Property strINTERFACE As String
        Get
            Return strINTERFACEField
        End Get
        Set(value As String)
            strINTERFACEField = value
        End Set
    End Property

    Public Property PAUSE_KNOWN_ERRORS As String
        Get
            Return PAUSE_KNOWN_ERRORSField
        End Get
        Set(value As String)
            PAUSE_KNOWN_ERRORSField = value
        End Set
    End Property

    Public Property PRODUCE_MESSAGES As String
        Get
            Return PRODUCE_MESSAGESField
        End Get
        Set(value As String)
            PRODUCE_MESSAGESField = value
        End Set
    End Property

    ''' <summary>
    ''' Appends the general block to a writer the caller has already opened; it neither flushes nor
    ''' closes it. Text values are wrapped in Chr(34) double quotes, while enum labels, the area,
    ''' the two flags and a few fixed values are written bare. An unset string property concatenates
    ''' as empty text, so for example B_ADDRESS_3 left as Nothing gives B-ADDRESS-3 = "". Only the
    ''' UPRN handling and the C-EMAIL and C-PROTOCOL lines depend on EPCCountryType.
    ''' </summary>
    Public Sub WriteComponent(ByVal oWrite As System.IO.StreamWriter, ByVal EPCCountryType As epcType)
        Dim sLine As String = ""

        ' The header line must come first so the block is identified as the GENERAL part of the
        ' project.
        sLine = Chr(34) & "EPC-PROJECT" & Chr(34) & " = GENERAL"
        oWrite.WriteLine(sLine)

        sLine = "P-NAME = " & Chr(34) & P_Name & Chr(34)
        oWrite.WriteLine(sLine)

        ' For Scottish output the identifier is written exactly as stored, with no prefix and no
        ' length check.
        If (EPCCountryType = epcType.Scottish) Then
            sLine = "UPRN = " & Chr(34) & UPRN & Chr(34)
            oWrite.WriteLine(sLine)
        Else
            ' Otherwise the length picks the line: 10 or 12 characters give UPRN = "UPRN-"
            ' followed by the value, and 24 characters give an RRN-EPC-PREVIOUS line prefixed
            ' RRN-. Any other length, including an empty string, writes no identifier line at all.
            ' UPRN must not be Nothing here, since its Length is read.
            If UPRN.Length = 10 Or UPRN.Length = 12 Then
                sLine = "UPRN = " & Chr(34) & "UPRN-" & UPRN & Chr(34)
                oWrite.WriteLine(sLine)
            ElseIf UPRN.Length = 24 Then
                sLine = "RRN-EPC-PREVIOUS = " & Chr(34) & "RRN-" & UPRN & Chr(34)
                oWrite.WriteLine(sLine)
            End If
        End If


        ' The default is written back through the property, so it persists after the call and a
        ' later Serialise or Clone records today's date rather than the unset marker.
        If B_INSP_DATE = DateTime.MinValue Then
            B_INSP_DATE = DateAndTime.Today
        End If
        ' Uses braces and commas with no quotes and no zero padding, so month 3 and day 5 come out
        ' as {year,3,5}.
        sLine = "B-INSP-DATE = {" & B_INSP_DATE.Year.ToString & "," & B_INSP_DATE.Month.ToString & "," & B_INSP_DATE.Day.ToString & "}"
        oWrite.WriteLine(sLine)

        sLine = "B-TYPE" & " = " & B_TypeToString(B_Type)
        oWrite.WriteLine(sLine)

        ' The converted value is written without quotes, like B-TYPE.
        sLine = "RENEWABLE-MAIN" & " = " & RENEWABLE_MAINToString(RENEWABLE_MAIN)
        oWrite.WriteLine(sLine)

        sLine = "B-ADDRESS-0" & " = " & Chr(34) & B_ADDRESS_0 & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "B-ADDRESS-1" & " = " & Chr(34) & B_ADDRESS_1 & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "B-ADDRESS-2" & " = " & Chr(34) & B_ADDRESS_2 & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "B-ADDRESS-3" & " = " & Chr(34) & B_ADDRESS_3 & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "B-ADDRESS-4" & " = " & Chr(34) & B_ADDRESS_4 & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "B-ADDRESS-5" & " = " & Chr(34) & B_ADDRESS_5 & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "B-LOC-DESCRIPTION" & " = " & Chr(34) & B_LOC_DESCRIPTION & Chr(34)
        oWrite.WriteLine(sLine)

        ' Format with "0" rounds to a whole number and drops the decimal point, so 152.6 is
        ' written as 153.
        sLine = "BUILDING-AREA" & " = " & Format(BUILDING_AREA, "0")
        oWrite.WriteLine(sLine)


        sLine = "C-NAME" & " = " & Chr(34) & C_NAME & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-TELEPHONE" & " = " & Chr(34) & C_TELEPHONE & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-ADDRESS" & " = " & Chr(34) & C_ADDRESS & Chr(34)
        oWrite.WriteLine(sLine)

        ' C-EMAIL is written only for Scottish output and sits between C-ADDRESS and C-CITY; for
        ' other country types the line is absent.
        If (EPCCountryType = epcType.Scottish) Then
            sLine = "C-EMAIL" & " = " & Chr(34) & C_EMAIL & Chr(34)
            oWrite.WriteLine(sLine)
        End If

        sLine = "C-CITY" & " = " & Chr(34) & C_CITY & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-POSTCODE" & " = " & Chr(34) & C_POSTCODE & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-ACCRED-SCHEME" & " = " & Chr(34) & C_ACCRED_SCHEME & Chr(34)
        oWrite.WriteLine(sLine)

        ' Both protocol lines appear only for Scottish output, between C-ACCRED-SCHEME and
        ' C-REG-NUMBER.
        If (EPCCountryType = epcType.Scottish) Then
            sLine = "C-PROTOCOL-ORG" & " = " & Chr(34) & C_PROTOCOL_ORG & Chr(34)
            oWrite.WriteLine(sLine)

            sLine = "C-PROTOCOL-ORG-WEB" & " = " & Chr(34) & C_PROTOCOL_ORG_WEB & Chr(34)
            oWrite.WriteLine(sLine)
        End If

        ' Upper-cased only in the output; the stored C_REG_NUMBER keeps the case the caller gave
        ' it.
        sLine = "C-REG-NUMBER" & " = " & Chr(34) & UCase(C_REG_NUMBER) & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-EMP-TRAD-NAME" & " = " & Chr(34) & C_EMP_TRAD_NAME & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-EMP-TRAD-ADDRESS" & " = " & Chr(34) & C_EMP_TRAD_ADDRESS & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-REL-PART-DISC" & " = " & C_REL_PART_DISCToString(C_REL_PART_DISC)
        oWrite.WriteLine(sLine)

        sLine = "C-QUALIFICATIONS" & " = " & C_QUALIFICATIONSToString(C_QUALIFICATIONS)
        oWrite.WriteLine(sLine)

        sLine = "C-INSURER" & " = " & Chr(34) & C_INSURER & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "C-INS-POL-NUMBER" & " = " & Chr(34) & C_INS_POL_NUMBER & Chr(34)
        oWrite.WriteLine(sLine)

        ' Fills an unset effective date with today and keeps it in the object, as with the
        ' inspection date.
        If C_INS_EFF_DATE = DateTime.MinValue Then
            C_INS_EFF_DATE = DateAndTime.Today
        End If
        ' Written as zero-padded yyyy-MM-dd inside quotes, unlike the braced, unpadded form used
        ' for B-INSP-DATE.
        sLine = "C-INS-EFF-DATE" & " = " & Chr(34) & Format(C_INS_EFF_DATE, "yyyy-MM-dd") & Chr(34)
        oWrite.WriteLine(sLine)

        ' With both insurance dates unset, the written policy runs from today to the same day one
        ' year later.
        If C_INS_EXP_DATE = DateTime.MinValue Then
            C_INS_EXP_DATE = DateAndTime.Today.AddYears(1)
        End If
        sLine = "C-INS-EXP-DATE" & " = " & Chr(34) & Format(C_INS_EXP_DATE, "yyyy-MM-dd") & Chr(34)
        oWrite.WriteLine(sLine)

        ' CStr turns the integer into plain digits, and the result is quoted even though it is
        ' numeric.
        sLine = "C-INS-PI-LIMIT" & " = " & Chr(34) & CStr(C_INS_PI_LIMIT) & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "CENGINE" & " = " & Chr(34) & CENGINE & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "CENGINE-VERSION" & " = " & Chr(34) & "v9.5.7" & Chr(34)
        oWrite.WriteLine(sLine)


        ' Fixed value written without quotes, independent of any property.
        sLine = "CENGINE-VAL" & " = " & "TAS"
        oWrite.WriteLine(sLine)


        ' The stored strINTERFACE text is quoted here, while INTERFACE-VERSION on the next line is
        ' a fixed literal.
        sLine = "INTERFACE" & " = " & Chr(34) & strINTERFACE & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "INTERFACE-VERSION" & " = " & Chr(34) & "v9.5.7" & Chr(34)
        oWrite.WriteLine(sLine)

        ' Fixed unquoted value that no property can change.
        sLine = "SOFT-COMP-NAME" & " = " & "CYDAFEN"
        oWrite.WriteLine(sLine)

        ' Both paths are written quoted as stored, with no check that they exist or are non-empty.
        sLine = "PATH-FILE-INTERFACE" & " = " & Chr(34) & PATH_FILE_INTERFACE & Chr(34)
        oWrite.WriteLine(sLine)

        sLine = "PATH-FILE-ENGINE" & " = " & Chr(34) & PATH_FILE_ENGINE & Chr(34)
        oWrite.WriteLine(sLine)

        ' The two flags are written bare, so their stored text appears exactly as entered.
        sLine = "PAUSE-KNOWN-ERRORS" & " = " & PAUSE_KNOWN_ERRORS
        oWrite.WriteLine(sLine)

        sLine = "PRODUCE-MESSAGES" & " = " & PRODUCE_MESSAGES
        oWrite.WriteLine(sLine)

        ' The closing line, with its leading space, ends the GENERAL block and must stay the last
        ' line written.
        sLine = " .."
        oWrite.WriteLine(sLine)

    End Sub

    ''' <summary>
    ''' Passes each member to the XmlWrapper under a key equal to its property name, using
    ''' SerialiseEnum for the three enum-typed members. The O_ and proxy values go by field because
    ''' they have no property. The member list and order match Clone, so the two should be changed
    ''' together.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("P_Name", P_Name)
        node.SerialiseEnum(Of buildingType)("B_Type", B_Type)
        node.Serialise("O_NAME", O_NAMEField)
        node.Serialise("O_TELEPHONE", O_TELEPHONEField)
        node.Serialise("O_ADDRESS", O_ADDRESSField)
        node.Serialise("O_CITY", O_CITYField)
        node.Serialise("O_POSTCODE", O_POSTCODEField)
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
        node.SerialiseEnum(Of epcRelPartDisc)("C_REL_PART_DISC", C_REL_PART_DISC)
        node.SerialiseEnum(Of epcQualifications)("C_QUALIFICATIONS", C_QUALIFICATIONS)
        node.Serialise("C_INSURER", C_INSURER)
        node.Serialise("C_INS_POL_NUMBER", C_INS_POL_NUMBER)
        node.Serialise("C_INS_EFF_DATE", C_INS_EFF_DATE)
        node.Serialise("C_INS_EXP_DATE", C_INS_EXP_DATE)
        node.Serialise("C_INS_PI_LIMIT", C_INS_PI_LIMIT)
        node.Serialise("PATH_FILE_INTERFACE", PATH_FILE_INTERFACE)
        node.Serialise("PATH_FILE_ENGINE", PATH_FILE_ENGINE)
        node.Serialise("HTTP_PROXY_SERVER", HTTP_PROXY_SERVERField)
        node.Serialise("HTTP_PROXY_PORT", HTTP_PROXY_PORTField)
        node.Serialise("INTERFACE_VERSION", INTERFACE_VERSION)
        node.Serialise("C_EMAIL", C_EMAIL)
        node.Serialise("C_PROTOCOL_ORG", C_PROTOCOL_ORG)
        node.Serialise("C_PROTOCOL_ORG_WEB", C_PROTOCOL_ORG_WEB)
    End Sub
End Class
