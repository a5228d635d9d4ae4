' Holds three sections of a building-regulations compliance record (general details, one numeric
' check value and compliance settings) as private fields behind properties, each field starting
' with a default. Each class offers the same three operations: Clone copies its fields into an
' instance the caller has already created, WriteCheck writes the section as a text block to an
' open StreamWriter, and Serialise hands each field by key to an XmlWrapper node. A text block is
' a header line, then KEY = value lines in a fixed order, then a " .." terminator line. Enum and
' Boolean fields are turned into display text by converter functions just before writing.
' Serialise covers more fields than WriteCheck, so the XML form keeps data the text block leaves
' out.
Option Strict On
Option Explicit On

Imports UKBRData.Functions
Imports TPDx

''' <summary>
''' General project, building, owner and client details, plus engine and interface labels, for the
''' GENERAL block.
''' </summary>
Public Class BRUKL_GENERAL
    Implements IXmlSerialise
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Clone(newBRUKL_GENERAL As BRUKL_GENERAL)
        ' Copies into the passed instance rather than returning a new one, so the caller must
        ' supply a non-null target, or the first assignment throws NullReferenceException. Strings
        ' are immutable and the enum is a value type, so sharing these values cannot link the two
        ' objects. The O_ fields have no public properties, so Clone and Serialise are the only
        ' members here that carry them.
        newBRUKL_GENERAL.P_NameField = P_NameField
        newBRUKL_GENERAL.B_TypeField = B_TypeField
        newBRUKL_GENERAL.B_AddressField = B_AddressField
        newBRUKL_GENERAL.B_CITYField = B_CITYField
        newBRUKL_GENERAL.B_POSTCODEField = B_POSTCODEField
        newBRUKL_GENERAL.O_NAMEField = O_NAMEField
        newBRUKL_GENERAL.O_TELEPHONEField = O_TELEPHONEField
        newBRUKL_GENERAL.O_ADDRESSField = O_ADDRESSField
        newBRUKL_GENERAL.O_CITYField = O_CITYField
        newBRUKL_GENERAL.O_POSTCODEField = O_POSTCODEField
        newBRUKL_GENERAL.C_NAMEField = C_NAMEField
        newBRUKL_GENERAL.C_TELEPHONEField = C_TELEPHONEField
        newBRUKL_GENERAL.C_TELEPHONEField = C_TELEPHONEField
        newBRUKL_GENERAL.C_ADDRESSField = C_ADDRESSField
        newBRUKL_GENERAL.C_CITYField = C_CITYField
        newBRUKL_GENERAL.C_POSTCODEField = C_POSTCODEField
        newBRUKL_GENERAL.CENGINEField = CENGINEField
        newBRUKL_GENERAL.CENGINE_VERSIONField = CENGINE_VERSIONField
        newBRUKL_GENERAL.strINTERFACEField = strINTERFACEField
        newBRUKL_GENERAL.INTERFACE_VERSIONField = INTERFACE_VERSIONField
        newBRUKL_GENERAL.PAUSE_KNOWN_ERRORSField = PAUSE_KNOWN_ERRORSField
    End Sub
    '/////////////////////////////////////////
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Private P_NameField As String = ""

    ''' <summary>
    ''' Plain pass-through with no validation, so Nothing can be stored; WriteCheck would then
    ''' concatenate it as empty text.
    ''' </summary>
    Public Property P_Name() As String
        Get
            Return Me.P_NameField
        End Get
        Set(ByVal value As String)
            Me.P_NameField = value

        End Set
    End Property
    '/////////////////////////////////////////
    Private B_TypeField As buildingType
    ''' <summary>
    ''' No initialiser, so a new instance holds the enum's zero-valued member until set.
    ''' </summary>
    Public Property B_Type() As buildingType
        Get
            Return Me.B_TypeField
        End Get
        Set(ByVal value As buildingType)
            Me.B_TypeField = value
        End Set
    End Property
    ''' <summary>
    ''' Maps a building type to the long description written on the B-TYPE line. It takes the value
    ''' as a parameter instead of reading B_Type, so it also works for values not stored on this
    ''' object.
    ''' </summary>
    Public Function B_TypeToString(value As buildingType) As String
        Dim sVal As String = ""
        Select Case (value)
            Case buildingType.A1A2
                sVal = "A1/A2 Retail and Financial/Professional services"
            Case buildingType.A3A4A5
                sVal = "A3/A4/A5 Restaurant and Cafes/Drinking Establishments and Hot Food takeaways"
            Case buildingType.B1
                sVal = "B1 Offices and Workshop businesses"
            Case buildingType.B2B7
                sVal = "B2 to B7 General Industrial and Special Industrial Groups"
            Case buildingType.B8
                sVal = "B8 Storage or Distribution"
            Case buildingType.C1
                sVal = "C1 Hotels"
            Case buildingType.C2Hosp
                sVal = "C2 Residential Institutions - Hospitals and Care Homes"
            Case buildingType.C2Res
                sVal = "C2 Residential Institutions - Residential schools"
            Case buildingType.C2Uni
                sVal = "C2 Residential Institutions - Universities and colleges"
            Case buildingType.C2A
                sVal = "C2A Secure Residential Institutions"
            Case buildingType.Rs
                sVal = "Residential spaces"
            Case buildingType.D1Com
                sVal = "D1 Non-residential Institutions - Community/Day Centre"
            Case buildingType.D1Lib
                sVal = "D1 Non-residential Institutions - Libraries Museums and Galleries"
            Case buildingType.D1Edu
                sVal = "D1 Non-residential Institutions - Education"
            Case buildingType.D1Prim
                sVal = "D1 Non-residential Institutions - Primary Health Care Building"
            Case buildingType.D1Crown
                sVal = "D1 Non-residential Institutions - Crown and County Courts"
            Case buildingType.D2
                sVal = "D2 General Assembly and Leisure plus Night Clubs and Theatres"
            Case buildingType.OtherPass
                sVal = "Others - Passenger terminals"
            Case buildingType.OtherEmerg
                sVal = "Others - Emergency services"
            Case buildingType.OtherTel
                sVal = "Others - Telephone exchanges (NO LONGER IN USE)"
            Case buildingType.OtherMisc
                sVal = "Others - Miscellaneous 24hr activities"
            Case buildingType.OtherCar
                sVal = "Others - Car Parks 24 hrs"
            Case buildingType.OtherStand
                sVal = "Others - Stand alone utility block"
            ' Any value without a case, for example an integer cast to the enum that names no
            ' member, gives an empty string, so the output line becomes just "B-TYPE = ".
            Case Else
                sVal = ""
        End Select
        Return sVal
    End Function
    '/////////////////////////////////////////
    Private B_AddressField As String = ""

    ''' <summary>
    ''' Building address fields; WriteCheck writes these three inside double quotes.
    ''' </summary>
    Public Property B_Address() As String
        Get
            Return Me.B_AddressField
        End Get
        Set(ByVal value As String)
            Me.B_AddressField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private B_CITYField As String = ""

    Public Property B_CITY() As String
        Get
            Return Me.B_CITYField
        End Get
        Set(ByVal value As String)
            Me.B_CITYField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private B_POSTCODEField As String = ""
    Public Property B_POSTCODE() As String
        Get
            Return Me.B_POSTCODEField
        End Get
        Set(ByVal value As String)
            Me.B_POSTCODEField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private O_NAMEField As String = ""

    '/////////////////////////////////////////
    Private O_TELEPHONEField As String = ""

    '/////////////////////////////////////////
    Private O_ADDRESSField As String = ""

    ''' <summary>
    ''' The owner fields can only be set through Clone or read by Serialise; WriteCheck writes no
    ''' owner lines.
    ''' </summary>
    Private O_CITYField As String = ""

    '/////////////////////////////////////////
    Private O_POSTCODEField As String = ""

    '/////////////////////////////////////////
    Private C_NAMEField As String = ""

    ''' <summary>
    ''' Client details, written by WriteCheck as quoted C- lines in the order name, telephone,
    ''' address, city, postcode.
    ''' </summary>
    Public Property C_NAME() As String
        Get
            Return Me.C_NAMEField
        End Get
        Set(ByVal value As String)
            Me.C_NAMEField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private C_TELEPHONEField As String = ""

    Public Property C_TELEPHONE() As String
        Get
            Return Me.C_TELEPHONEField
        End Get
        Set(ByVal value As String)
            Me.C_TELEPHONEField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private C_ADDRESSField As String = ""

    Public Property C_ADDRESS() As String
        Get
            Return Me.C_ADDRESSField
        End Get
        Set(ByVal value As String)
            Me.C_ADDRESSField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private C_CITYField As String = ""

    Public Property C_CITY() As String
        Get
            Return Me.C_CITYField
        End Get
        Set(ByVal value As String)
            Me.C_CITYField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private C_POSTCODEField As String = ""

    Public Property C_POSTCODE() As String
        Get
            Return Me.C_POSTCODEField
        End Get
        Set(ByVal value As String)
            Me.C_POSTCODEField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private CENGINEField As String = "TAS"
    ''' <summary>
    ''' The default is a fixed label string and takes effect whenever the caller never assigns one.
    ''' </summary>
    Public Property CENGINE() As String
        Get
            Return Me.CENGINEField
        End Get
        Set(ByVal value As String)
            Me.CENGINEField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private CENGINE_VERSIONField As String = "v9.5.7"
    ''' <summary>
    ''' Serialise stores this value, but WriteCheck writes a fixed version literal on the
    ''' CENGINE-VERSION line, so setting this property does not change the text block.
    ''' </summary>
    Public Property CENGINE_VERSION() As String
        Get
            Return Me.CENGINE_VERSIONField
        End Get
        Set(ByVal value As String)
            Me.CENGINE_VERSIONField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private strINTERFACEField As String = "TAS"
    ''' <summary>
    ''' Written to the INTERFACE line inside quotes; its version line in WriteCheck is also a fixed
    ''' literal.
    ''' </summary>
    Public Property strINTERFACE() As String
        Get
            Return Me.strINTERFACEField
        End Get
        Set(ByVal value As String)
            Me.strINTERFACEField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private INTERFACE_VERSIONField As String = "v9.5.7"
    Public Property INTERFACE_VERSION() As String
        Get
            Return Me.INTERFACE_VERSIONField
        End Get
        Set(ByVal value As String)
            Me.INTERFACE_VERSIONField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private PAUSE_KNOWN_ERRORSField As String = "YES"

    ''' <summary>
    ''' Kept as a string, not a Boolean, and written unquoted, so whatever text is stored, such as
    ''' the default "YES", appears verbatim.
    ''' </summary>
    Public Property PAUSE_KNOWN_ERRORS() As String
        Get
            Return Me.PAUSE_KNOWN_ERRORSField
        End Get
        Set(ByVal value As String)
            Me.PAUSE_KNOWN_ERRORSField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        ' The doubled quotes inside VB string literals produce literal quote characters, so this
        ' header reads "GENERAL" = GENERAL; each later line is built the same way, so P_Name =
        ' Office gives P-NAME = "Office".
        sLine = """GENERAL"" = GENERAL" : oWrite.WriteLine(sLine)
        sLine = "P-NAME = """ & Me.P_Name & """" : oWrite.WriteLine(sLine)
        ' The building type goes out unquoted as its long description, for example B1 gives B-TYPE
        ' = B1 Offices and Workshop businesses.
        sLine = "B-TYPE = " & B_TypeToString(B_Type) : oWrite.WriteLine(sLine)
        sLine = "B-ADDRESS = """ & Me.B_Address & """" : oWrite.WriteLine(sLine)
        sLine = "B-CITY = """ & Me.B_CITY & """" : oWrite.WriteLine(sLine)
        sLine = "B-POSTCODE = """ & Me.B_POSTCODE & """" : oWrite.WriteLine(sLine)
        sLine = "C-NAME = """ & Me.C_NAME & """" : oWrite.WriteLine(sLine)
        sLine = "C-TELEPHONE = """ & Me.C_TELEPHONE & """" : oWrite.WriteLine(sLine)
        sLine = "C-ADDRESS = """ & Me.C_ADDRESS & """" : oWrite.WriteLine(sLine)
        sLine = "C-CITY = """ & Me.C_CITY & """" : oWrite.WriteLine(sLine)
        sLine = "C-POSTCODE = """ & Me.C_POSTCODE & """" : oWrite.WriteLine(sLine)
        sLine = "CENGINE = """ & Me.CENGINE & """" : oWrite.WriteLine(sLine)
        ' Unlike the other lines, these next two take nothing from the object's fields.
        sLine = "CENGINE-VERSION = ""v9.5.7""" : oWrite.WriteLine(sLine)
        sLine = "CENGINE-VAL = TAS" : oWrite.WriteLine(sLine)
        sLine = "INTERFACE = """ & Me.strINTERFACE & """" : oWrite.WriteLine(sLine)
        sLine = "INTERFACE-VERSION = ""v9.5.7""" : oWrite.WriteLine(sLine)
        sLine = "PAUSE-KNOWN-ERRORS = " & Me.PAUSE_KNOWN_ERRORS : oWrite.WriteLine(sLine)
        ' Terminator line that closes the block; every WriteCheck in this file ends with the same
        ' line.
        sLine = " .." : oWrite.WriteLine(sLine)
    End Sub
    ''' <summary>
    ''' Passes every field, including the owner fields that WriteCheck skips, to the node under a
    ''' key equal to the property name. The enum goes through SerialiseEnum with its type argument
    ''' instead of the string overload.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("P_Name", P_NameField)
        node.SerialiseEnum(Of buildingType)("B_Type", B_TypeField)
        node.Serialise("B_Address", B_AddressField)
        node.Serialise("B_CITY", B_CITYField)
        node.Serialise("B_POSTCODE", B_POSTCODEField)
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
        node.Serialise("INTERFACE_VERSION", INTERFACE_VERSIONField)
        node.Serialise("PAUSE_KNOWN_ERRORS", PAUSE_KNOWN_ERRORSField)
    End Sub

    '/////////////////////////////////////////
End Class
'//////////////////////////////////////////
Public Class BRUKL_CHECK4
    Implements IXmlSerialise
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Clone(newBRUKL_CHECK4 As BRUKL_CHECK4)
        ' The only field of this class, so the copy is complete with this single assignment.
        newBRUKL_CHECK4.Q50_INFField = Q50_INFField
    End Sub
    '/////////////////////////////////////////
    Private Q50_INFField As String = "5"
    ''' <summary>
    ''' Stored as text although it is written as a number; the default "5" becomes 5.00 in the
    ''' block.
    ''' </summary>
    Public Property Q50_INF() As String
        Get
            Return Me.Q50_INFField
        End Get
        Set(ByVal value As String)
            Me.Q50_INFField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        sLine = """CHECK4"" = CHECK4" : oWrite.WriteLine(sLine)
        ' CDbl parses the string and Format rounds to two decimals, so "5" gives "Q50-INF = 5.00"
        ' and "3.456" gives 3.46. Both use the current culture, so the decimal separator follows
        ' it, and text that is not a number makes CDbl throw InvalidCastException before anything
        ' is written for this line.
        sLine = "Q50-INF = " & Format(CDbl(Me.Q50_INF), "0.00") : oWrite.WriteLine(sLine)
        sLine = " .." : oWrite.WriteLine(sLine)
    End Sub
    ''' <summary>
    ''' Keeps the raw string, not the formatted number, so the stored value is exactly what was
    ''' assigned.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Q50_INF", Q50_INFField)
    End Sub

    '/////////////////////////////////////////
End Class

'///////////////////////////////////////////////////////
Public Class BRUKL_COMPLIANCE
    Implements IXmlSerialise
    '''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub Clone(newBRUKL_COMPLIANCE As BRUKL_COMPLIANCE)
        ' Copies every field of the class, including the modular years and date-range settings
        ' that WriteCheck does not write.
        newBRUKL_COMPLIANCE.COMPLIANCEField = COMPLIANCEField
        newBRUKL_COMPLIANCE.TYPEField = TYPEField
        newBRUKL_COMPLIANCE.eBR_STAGEField = eBR_STAGEField
        newBRUKL_COMPLIANCE.eBR_S6_BTYPEField = eBR_S6_BTYPEField
        newBRUKL_COMPLIANCE.SOLAR_GAIN_CHECKField = SOLAR_GAIN_CHECKField
        newBRUKL_COMPLIANCE.SHELL_AND_COREField = SHELL_AND_COREField

        newBRUKL_COMPLIANCE.MODULAR_PORTABLEField = MODULAR_PORTABLEField
        newBRUKL_COMPLIANCE.MODULAR_CORRECTIONField = MODULAR_CORRECTIONField
        newBRUKL_COMPLIANCE.MODULAR_YEARSField = MODULAR_YEARSField
        newBRUKL_COMPLIANCE.MODULAR_ADL2_T3Field = MODULAR_ADL2_T3Field

        newBRUKL_COMPLIANCE.alt1Field = alt1Field
        newBRUKL_COMPLIANCE.alt2Field = alt2Field
        newBRUKL_COMPLIANCE.alt3Field = alt3Field
        newBRUKL_COMPLIANCE.alt4Field = alt4Field
        newBRUKL_COMPLIANCE.alt5Field = alt5Field
        newBRUKL_COMPLIANCE.alt6Field = alt6Field
    End Sub
    'What is in the document

    '/////////////////////////////////////////
    Private alt1Field As Integer
    ''' <summary>
    ''' Six integers with no range checks; they are shown only through ALT_SYS_CONSIDER and stored
    ''' one by one by Serialise.
    ''' </summary>
    Public Property alt1() As Integer
        Get
            Return Me.alt1Field
        End Get
        Set(ByVal value As Integer)
            Me.alt1Field = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private alt2Field As Integer

    Public Property alt2() As Integer
        Get
            Return Me.alt2Field
        End Get
        Set(ByVal value As Integer)
            Me.alt2Field = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private alt3Field As Integer

    Public Property alt3() As Integer
        Get
            Return Me.alt3Field
        End Get
        Set(ByVal value As Integer)
            Me.alt3Field = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private alt4Field As Integer

    Public Property alt4() As Integer
        Get
            Return Me.alt4Field
        End Get
        Set(ByVal value As Integer)
            Me.alt4Field = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private alt5Field As Integer

    Public Property alt5() As Integer
        Get
            Return Me.alt5Field
        End Get
        Set(ByVal value As Integer)
            Me.alt5Field = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private alt6Field As Integer

    Public Property alt6() As Integer
        Get
            Return Me.alt6Field
        End Get
        Set(ByVal value As Integer)
            Me.alt6Field = value
        End Set
    End Property
    '/////////////////////////////////////////
    Public ReadOnly Property ALT_SYS_CONSIDER() As String
        Get
            ' Builds a brace list from the six integers in order, so alt1 = 1 and the rest 0 gives
            ' "{ 1, 0, 0, 0, 0, 0 }"; a new instance gives six zeros.
            Return ("{ " & alt1 & ", " & alt2 & ", " & alt3 & ", " & alt4 & ", " & alt5 & ", " & alt6 & " }")
        End Get
    End Property
    '/////////////////////////////////////////
    Private COMPLIANCEField As String = "TAS"
    ''' <summary>
    ''' Unlike the other sections, this value becomes the quoted block header in WriteCheck, so
    ''' changing it renames the header line.
    ''' </summary>
    Public Property COMPLIANCE() As String
        Get
            Return Me.COMPLIANCEField
        End Get
        Set(ByVal value As String)
            Me.COMPLIANCEField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private TYPEField As BuildingRegulationType

    ''' <summary>
    ''' These three enum fields have no initialiser and start at each enum's zero-valued member;
    ''' WriteCheck converts them with helper functions defined outside this class.
    ''' </summary>
    Public Property TYPE() As BuildingRegulationType
        Get
            Return Me.TYPEField
        End Get
        Set(ByVal value As BuildingRegulationType)
            Me.TYPEField = value
        End Set
    End Property

    '/////////////////////////////////////////
    Private eBR_STAGEField As brStageType

    Public Property eBR_STAGE() As brStageType
        Get
            Return Me.eBR_STAGEField
        End Get
        Set(ByVal value As brStageType)
            Me.eBR_STAGEField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private eBR_S6_BTYPEField As BuildingCategoryType

    Public Property eBR_S6_BTYPE() As BuildingCategoryType
        Get
            Return Me.eBR_S6_BTYPEField
        End Get
        Set(ByVal value As BuildingCategoryType)
            Me.eBR_S6_BTYPEField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private SOLAR_GAIN_CHECKField As String = "NO"

    ''' <summary>
    ''' Yes/no flags kept as strings and written unquoted exactly as stored.
    ''' </summary>
    Public Property SOLAR_GAIN_CHECK() As String
        Get
            Return Me.SOLAR_GAIN_CHECKField
        End Get
        Set(ByVal value As String)
            Me.SOLAR_GAIN_CHECKField = value
        End Set
    End Property
    '/////////////////////////////////////////
    Private SHELL_AND_COREField As String = "NO"

    Public Property SHELL_AND_CORE() As String
        Get
            Return Me.SHELL_AND_COREField
        End Get
        Set(ByVal value As String)
            Me.SHELL_AND_COREField = value
        End Set
    End Property
    ' /////////////////////////////////////////
    Private MODULAR_PORTABLEField As Boolean = False
    ' /////////////////////////////////////////
    Public Property MODULAR_PORTABLE() As Boolean
        Get
            Return Me.MODULAR_PORTABLEField
        End Get
        Set(ByVal value As Boolean)
            Me.MODULAR_PORTABLEField = value
        End Set
    End Property
    '//////////////////////////////////////////
    Public Function MODULAR_PORTABLEToString(bVal As Boolean) As String
        ' Starts at "NO" and the branch sets both outcomes, so the result is always "YES" for True
        ' and "NO" for False.
        Dim sVal As String = "NO"
        If (bVal) Then
            sVal = "YES"
        Else
            sVal = "NO"
        End If
        Return sVal
    End Function
    ' /////////////////////////////////////////
    Private MODULAR_CORRECTIONField As Boolean = False
    ' /////////////////////////////////////////
    Public Property MODULAR_CORRECTION() As Boolean
        Get
            Return Me.MODULAR_CORRECTIONField
        End Get
        Set(ByVal value As Boolean)
            Me.MODULAR_CORRECTIONField = value
        End Set
    End Property
    '//////////////////////////////////////////
    Public Function MODULAR_CORRECTIONToString(bVal As Boolean) As String
        ' Same conversion as for MODULAR_PORTABLE, kept as a separate function for the correction
        ' flag.
        Dim sVal As String = "NO"
        If (bVal) Then
            sVal = "YES"
        Else
            sVal = "NO"
        End If
        Return sVal
    End Function
    ' /////////////////////////////////////////
    Private MODULAR_YEARSField As enumModularYears = enumModularYears.moreThanTwoYears
    ' /////////////////////////////////////////
    Public Property MODULAR_YEARS() As enumModularYears
        Get
            Return Me.MODULAR_YEARSField
        End Get
        Set(ByVal value As enumModularYears)
            Me.MODULAR_YEARSField = value
        End Set
    End Property
    '//////////////////////////////////////////
    Public Function MODULAR_YEARSToString(eVal As enumModularYears) As String
        ' The initial value also covers any enum value that matches neither case, so an undefined
        ' value reads as the longer period.
        Dim sVal As String = "More than 2 years"
        Select Case (eVal)
            Case enumModularYears.lessThanTwoYears
                sVal = "Less than 2 years"
            Case enumModularYears.moreThanTwoYears
                sVal = "More than 2 years"
        End Select
        Return sVal
    End Function

    ' /////////////////////////////////////////
    Private MODULAR_ADL2_T3Field As enumModularADL3_T3 = enumModularADL3_T3.postSeptember2015
    ' /////////////////////////////////////////
    Public Property MODULAR_ADL2_T3() As enumModularADL3_T3
        Get
            Return Me.MODULAR_ADL2_T3Field
        End Get
        Set(ByVal value As enumModularADL3_T3)
            Me.MODULAR_ADL2_T3Field = value
        End Set
    End Property
    '//////////////////////////////////////////
    Public Function MODULAR_ADL2_T3ToString(eVal As enumModularADL3_T3) As String
        ' An enum value matching none of the seven cases keeps this fallback text.
        Dim sVal As String = "Unknown Date"
        Select Case (eVal)
            Case enumModularADL3_T3.postSeptember2015
                sVal = "1st October 2015 or later"
            Case enumModularADL3_T3.july2014ToSeptember2015
                sVal = "1st August 2014 - 30th September 2015"
            Case enumModularADL3_T3.april2014ToJuly2014
                sVal = "6th April 2014 - 31st July 2014"
            Case enumModularADL3_T3.october2010ToApril2014
                sVal = "1st October 2010 - 5th April 2014"
            Case enumModularADL3_T3.april2006ToSeptember2010
                sVal = "6th April 2006 - 30th September 2010"
            Case enumModularADL3_T3.april2002ToMarch2006
                sVal = "1st April 2002 - 5th April 2006"
            Case enumModularADL3_T3.preApril2002
                sVal = "Pre April 2002"
        End Select
        Return sVal
    End Function
    ''' <summary>
    ''' Writes the COMPLIANCE block. MODULAR_YEARS and MODULAR_ADL2_T3 have converters but no line
    ''' here, so only Serialise records them.
    ''' </summary>
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim sLine As String = ""
        ' The header takes the COMPLIANCE value in quotes on the left side, so the default value
        ' gives a header of that text in quotes followed by = COMPLIANCE.
        sLine = """" & COMPLIANCE & """" & " = COMPLIANCE" : oWrite.WriteLine(sLine)
        ' These three lines rely on converter functions outside this class; the line text is
        ' whatever they return for the stored enum.
        sLine = "TYPE = " & BuildingRegulationToString(TYPE) : oWrite.WriteLine(sLine)
        sLine = "BR-STAGE = " & brStageTypeToString(eBR_STAGE) : oWrite.WriteLine(sLine)
        sLine = "BR-S6-BTYPE = " & BuildingCategoryTypeToString(eBR_S6_BTYPE) : oWrite.WriteLine(sLine)
        sLine = "SOLAR-GAIN-CHECK = " & SOLAR_GAIN_CHECK : oWrite.WriteLine(sLine)
        sLine = "SHELL-AND-CORE = " & SHELL_AND_CORE : oWrite.WriteLine(sLine)
        ' Booleans become YES or NO through the converters above, not True or False.
        sLine = "MODULAR-PORTABLE = " & Me.MODULAR_PORTABLEToString(Me.MODULAR_PORTABLE) : oWrite.WriteLine(sLine)
        sLine = "MODULAR-CORRECTION = " & Me.MODULAR_CORRECTIONToString(Me.MODULAR_CORRECTION) : oWrite.WriteLine(sLine)
        ' Writes all six alternative-system integers on one line in the brace form built by
        ' ALT_SYS_CONSIDER.
        sLine = "ALT-SYS-CONSIDER = " & Me.ALT_SYS_CONSIDER : oWrite.WriteLine(sLine)
        sLine = " .." : oWrite.WriteLine(sLine)
    End Sub

    ''' <summary>
    ''' Keys match the property names. The Boolean and Integer fields use the same Serialise call as
    ''' the strings, so overload choice falls to XmlWrapper.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise

        node.Serialise("COMPLIANCE", COMPLIANCEField)
        node.SerialiseEnum(Of BuildingRegulationType)("TYPE", TYPEField)
        node.SerialiseEnum(Of brStageType)("eBR_STAGE", eBR_STAGEField)
        node.SerialiseEnum(Of BuildingCategoryType)("eBR_S6_BTYPE", eBR_S6_BTYPEField)
        node.Serialise("SOLAR_GAIN_CHECK", SOLAR_GAIN_CHECKField)
        node.Serialise("SHELL_AND_CORE", SHELL_AND_COREField)

        ' The modular settings are stored here even though the text block omits the years and
        ' date-range values.
        node.Serialise("MODULAR_PORTABLE", MODULAR_PORTABLEField)
        node.Serialise("MODULAR_CORRECTION", MODULAR_CORRECTIONField)
        node.SerialiseEnum(Of enumModularYears)("MODULAR_YEARS", MODULAR_YEARSField)
        node.SerialiseEnum(Of enumModularADL3_T3)("MODULAR_ADL2_T3", MODULAR_ADL2_T3Field)

        ' Each integer is stored under its own key, not as the combined brace string.
        node.Serialise("alt1", alt1Field)
        node.Serialise("alt2", alt2Field)
        node.Serialise("alt3", alt3Field)
        node.Serialise("alt4", alt4Field)
        node.Serialise("alt5", alt5Field)
        node.Serialise("alt6", alt6Field)
    End Sub
End Class
