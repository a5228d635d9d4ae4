' Defines three more blocks of the same keyword = value check output, each with an XML form:
' general project details, a single Q50_INF value, and compliance settings. Each class is filled
' through its properties, then WriteCheck prints a quoted header line, its keyword lines and a
' closing " .." line, while Serialise passes fields to an XmlWrapper. Enum and Boolean properties
' are turned into report text by ToString helpers at write time, and some properties reach only
' the XML because WriteCheck does not print them. No method depends on another having been called
' first.
Imports Karvonite40
Imports TPDx
Imports EDSL.Tas

Public Class BRUKL_GENERAL
    Implements IXmlSerialise


    Public Property P_Name As String = ""
    Public Property B_Type As buildingType
    ''' <summary>
    ''' Maps each building type to the descriptive label used on the B-TYPE line; any value not
    ''' listed yields an empty string, so the line is written as "B-TYPE = " with nothing after it.
    ''' </summary>
    Function B_TypeToString(value As buildingType) As String
        Dim strR As String
        strR = ""
        Select Case value
            Case buildingType.A1A2
                strR = "A1/A2 Retail and Financial/Professional services"
            Case buildingType.A3A4A5
                strR = "A3/A4/A5 Restaurant and Cafes/Drinking Establishments and Hot Food takeaways"
            Case buildingType.B1
                strR = "B1 Offices and Workshop businesses"
            Case buildingType.B2B7
                strR = "B2 to B7 General Industrial and Special Industrial Groups"
            Case buildingType.B8
                strR = "B8 Storage or Distribution"
            Case buildingType.C1
                strR = "C1 Hotels"
            Case buildingType.C2Hosp
                strR = "C2 Residential Institutions - Hospitals and Care Homes"
            Case buildingType.C2Res
                strR = "C2 Residential Institutions - Residential schools"
            Case buildingType.C2Uni
                strR = "C2 Residential Institutions - Universities and colleges"
            Case buildingType.C2A
                strR = "C2A Secure Residential Institutions"
            Case buildingType.Rs
                strR = "Residential spaces"
            Case buildingType.D1Com
                strR = "D1 Non-residential Institutions - Community/Day Centre"
            Case buildingType.D1Lib
                strR = "D1 Non-residential Institutions - Libraries Museums and Galleries"
            Case buildingType.D1Edu
                strR = "D1 Non-residential Institutions - Education"
            Case buildingType.D1Prim
                strR = "D1 Non-residential Institutions - Primary Health Care Building"
            Case buildingType.D1Crown
                strR = "D1 Non-residential Institutions - Crown and County Courts"
            Case buildingType.D2
                strR = "D2 General Assembly and Leisure plus Night Clubs and Theatres"
            Case buildingType.OtherPass
                strR = "Others - Passenger terminals"
            Case buildingType.OtherEmerg
                strR = "Others - Emergency services"
            Case buildingType.OtherTel
                strR = "Others - Telephone exchanges (NO LONGER IN USE)"
            Case buildingType.OtherMisc
                strR = "Others - Miscellaneous 24hr activities"
            Case buildingType.OtherCar
                strR = "Others - Car Parks 24 hrs"
            Case buildingType.OtherStand
                strR = "Others - Stand alone utility block"
            Case Else
                strR = ""
        End Select
        Return strR
    End Function
    Public Property B_Address As String = ""
    Public Property B_CITY As String = ""
    Public Property B_POSTCODE As String = ""
    ''' <summary>
    ''' These are private with no property, so they keep their empty defaults unless code in this
    ''' class assigns them; Serialise writes them under names without the Field suffix, and
    ''' WriteCheck never prints them.
    ''' </summary>
    Private O_NAMEField As String = ""
    Private O_TELEPHONEField As String = ""
    Private O_ADDRESSField As String = ""
    Private O_CITYField As String = ""
    Private O_POSTCODEField As String = ""
    Public Property C_NAME As String = ""
    Public Property C_TELEPHONE As String = ""
    Public Property C_ADDRESS As String = ""
    Public Property C_CITY As String = ""
    Public Property C_POSTCODE As String = ""
    ''' <summary>
    ''' Default identifiers, used as they are unless a caller overrides them.
    ''' </summary>
    Public Property CENGINE As String = "TAS"
    Public Property CENGINE_VERSION As String = "v9.5.6"

    Public Property strINTERFACE As String = "TAS"
    Public Property INTERFACE_VERSION As String = "v9.5.6"

    ''' <summary>
    ''' Written unquoted, so it must already be the keyword the report expects, such as the default
    ''' YES.
    ''' </summary>
    Public Property PAUSE_KNOWN_ERRORS As String = "YES"


    ''' <summary>
    ''' Free-text fields are wrapped in double quotes, so a P_Name of Block A gives P-NAME = "Block
    ''' A", while B-TYPE and PAUSE-KNOWN-ERRORS stay unquoted.
    ''' </summary>
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String = ""

        strWrite = """GENERAL"" = GENERAL"
        oWrite.WriteLine(strWrite)

        strWrite = "P-NAME = """ & P_Name & """"
        oWrite.WriteLine(strWrite)

        ' The enum goes through B_TypeToString, so the line carries the label text rather than the
        ' enum member name.
        strWrite = "B-TYPE = " & B_TypeToString(B_Type)
        oWrite.WriteLine(strWrite)

        strWrite = "B-ADDRESS = """ & B_Address & """"
        oWrite.WriteLine(strWrite)

        strWrite = "B-CITY = """ & B_CITY & """"
        oWrite.WriteLine(strWrite)

        strWrite = "B-POSTCODE = """ & B_POSTCODE & """"
        oWrite.WriteLine(strWrite)

        strWrite = "C-NAME = """ & C_NAME & """"
        oWrite.WriteLine(strWrite)

        strWrite = "C-TELEPHONE = """ & C_TELEPHONE & """"
        oWrite.WriteLine(strWrite)

        strWrite = "C-ADDRESS = """ & C_ADDRESS & """"
        oWrite.WriteLine(strWrite)

        strWrite = "C-CITY = """ & C_CITY & """"
        oWrite.WriteLine(strWrite)

        strWrite = "C-POSTCODE = """ & C_POSTCODE & """"
        oWrite.WriteLine(strWrite)

        strWrite = "CENGINE = """ & CENGINE & """"
        oWrite.WriteLine(strWrite)

        strWrite = "CENGINE-VERSION = ""v9.4.3"""
        oWrite.WriteLine(strWrite)

        ' Fixed value, not backed by any property.
        strWrite = "CENGINE-VAL = TAS"
        oWrite.WriteLine(strWrite)

        strWrite = "INTERFACE = """ & strINTERFACE & """"
        oWrite.WriteLine(strWrite)

        strWrite = "INTERFACE-VERSION = ""v9.4.3"""
        oWrite.WriteLine(strWrite)

        strWrite = "PAUSE-KNOWN-ERRORS = " & PAUSE_KNOWN_ERRORS
        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub


#Region "XML Serialisation"


    ''' <summary>
    ''' Element names follow the property names; B_Type goes through SerialiseEnum rather than the
    ''' string overload.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("P_Name", P_Name)
        node.SerialiseEnum("B_Type", B_Type)
        node.Serialise("B_Address", B_Address)
        node.Serialise("B_CITY", B_CITY)
        node.Serialise("B_POSTCODE", B_POSTCODE)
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
        node.Serialise("INTERFACE_VERSION", INTERFACE_VERSION)
        node.Serialise("PAUSE_KNOWN_ERRORS", PAUSE_KNOWN_ERRORS)
    End Sub

#End Region

End Class

Public Class BRUKL_CHECK4
    Implements IXmlSerialise


    ''' <summary>
    ''' Stored as text and parsed by WriteCheck; the default "5" is printed as 5.00, and an empty or
    ''' non-numeric value makes CDbl throw.
    ''' </summary>
    Public Property Q50_INF As String = "5"


    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String = ""

        strWrite = """CHECK4"" = CHECK4"
        oWrite.WriteLine(strWrite)

        strWrite = "Q50-INF = " & Format(CDbl(Q50_INF), "0.00")
        oWrite.WriteLine(strWrite)


        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

#Region "XML Serialisation"


    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        ' Only this one value is serialised, matching the single keyword line WriteCheck prints.
        node.Serialise("Q50_INF", Q50_INF)
    End Sub

#End Region

End Class

Public Class BRUKL_COMPLIANCE
    Implements IXmlSerialise


    ''' <summary>
    ''' Six integers, default 0, that ALT_SYS_CONSIDER combines into one list; each is serialised on
    ''' its own.
    ''' </summary>
    Public Property alt1 As Integer
    Public Property alt2 As Integer
    Public Property alt3 As Integer
    Public Property alt4 As Integer
    Public Property alt5 As Integer
    Public Property alt6 As Integer

    ''' <summary>
    ''' Builds a braced, comma-separated list, so alt values 1, 0, 2, 0, 0, 3 give "{ 1, 0, 2, 0, 0,
    ''' 3 }"; being read-only it is not serialised, and the alt properties carry its data.
    ''' </summary>
    Public ReadOnly Property ALT_SYS_CONSIDER As String
        Get
            Return "{ " & alt1 & ", " & alt2 & ", " & alt3 & ", " & alt4 & ", " & alt5 & ", " & alt6 & " }"
        End Get
    End Property

    ''' <summary>
    ''' Used as the quoted header name of the block, so changing it changes the first line
    ''' WriteCheck writes.
    ''' </summary>
    Public Property COMPLIANCE As String = "TAS"

    Public Property TYPE As BuildingRegulationType
    Public Property eBR_STAGE As brStageType
    Public Property eBR_S6_BTYPE As BuildingCategoryType

    Public Property SOLAR_GAIN_CHECK As String = "NO"
    Public Property SHELL_AND_CORE As String = "NO"

    ''' <summary>
    ''' Stored as a Boolean but printed as YES or NO through MODULAR_PORTABLEToString.
    ''' </summary>
    Public Property MODULAR_PORTABLE As Boolean = False
    Public Function MODULAR_PORTABLEToString(bVal As Boolean) As String
        Dim strR As String = "NO"
        If bVal = True Then
            strR = "YES"
        Else
            strR = "NO"
        End If
        Return strR
    End Function
    ''' <summary>
    ''' Serialised but not printed by WriteCheck; its ToString helper returns the
    ''' more-than-two-years text for any value it does not match.
    ''' </summary>
    Public Property MODULAR_YEARS As enumModularYears = enumModularYears.moreThanTwoYears
    Public Function MODULAR_YEARSToString(eVal As enumModularYears) As String
        Dim strR As String = "More than 2 years"
        Select Case eVal
            Case enumModularYears.lessThanTwoYears : strR = "Less than 2 years"
            Case enumModularYears.moreThanTwoYears : strR = "More than 2 years"
        End Select
        Return strR
    End Function


    ''' <summary>
    ''' Like MODULAR_YEARS, this is only serialised; the helper falls back to its default period
    ''' text when no case matches.
    ''' </summary>
    Public Property MODULAR_ADL2_T3 As enumModularADL3_T3 = enumModularADL3_T3.postOctober2010
    Public Function MODULAR_ADL2_T3ToString(eVal As enumModularADL3_T3) As String
        Dim strR As String = "Post October 2010"
        Select Case eVal
            Case enumModularADL3_T3.postOctober2010 : strR = "Post October 2010"
            Case enumModularADL3_T3.april2006ToSeptember2010 : strR = "April 2006 - September 2010"
            Case enumModularADL3_T3.april2002ToMarch2006 : strR = "April 2002 - March 2006"
            Case enumModularADL3_T3.preApril2002 : strR = "Pre April 2002"
        End Select
        Return strR
    End Function

    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String = ""

        strWrite = """" & COMPLIANCE & """ = COMPLIANCE"
        oWrite.WriteLine(strWrite)

        ' TYPE passes through two conversions, CountryToBuildingRegsType and then
        ' BuildingRegulationToString, before it is written.
        strWrite = "TYPE = " & BuildingRegulationToString(CountryToBuildingRegsType(TYPE))
        oWrite.WriteLine(strWrite)

        strWrite = "BR-STAGE = " & brStageTypeToString(eBR_STAGE)
        oWrite.WriteLine(strWrite)

        strWrite = "BR-S6-BTYPE = " & BuildingCategoryTypeToString(eBR_S6_BTYPE)
        oWrite.WriteLine(strWrite)

        strWrite = "SOLAR-GAIN-CHECK = " & SOLAR_GAIN_CHECK
        oWrite.WriteLine(strWrite)

        strWrite = "SHELL-AND-CORE = " & SHELL_AND_CORE
        oWrite.WriteLine(strWrite)

        ' Prints YES or NO; the two modular enum properties have no line in this block.
        strWrite = "MODULAR-PORTABLE = " & MODULAR_PORTABLEToString(MODULAR_PORTABLE)
        oWrite.WriteLine(strWrite)

        strWrite = "ALT-SYS-CONSIDER = " & ALT_SYS_CONSIDER
        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

#Region "XML Serialisation"


    ''' <summary>
    ''' Serialisation order differs from the WriteCheck order: the enums and modular settings come
    ''' before the six alt values, and ALT_SYS_CONSIDER itself is not written.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("COMPLIANCE", COMPLIANCE)
        node.SerialiseEnum("TYPE", TYPE)
        node.SerialiseEnum("eBR_STAGE", eBR_STAGE)
        node.SerialiseEnum("eBR_S6_BTYPE", eBR_S6_BTYPE)
        node.Serialise("SOLAR_GAIN_CHECK", SOLAR_GAIN_CHECK)
        node.Serialise("SHELL_AND_CORE", SHELL_AND_CORE)
        ' The Boolean is passed to the Boolean overload directly, not through the YES/NO helper
        ' used by WriteCheck.
        node.Serialise("MODULAR_PORTABLE", MODULAR_PORTABLE)
        node.SerialiseEnum("MODULAR_YEARS", MODULAR_YEARS)
        node.SerialiseEnum("MODULAR_ADL2_T3", MODULAR_ADL2_T3)
        node.Serialise("alt1", alt1)
        node.Serialise("alt2", alt2)
        node.Serialise("alt3", alt3)
        node.Serialise("alt4", alt4)
        node.Serialise("alt5", alt5)
        node.Serialise("alt6", alt6)

    End Sub

#End Region

End Class
