' Holds a building's general details as text (name, address, contact, foundation area, calculation
' engine and interface settings, error-pause flag) plus its BuildingType. WriteCheck emits them as
' one GENERAL block of "KEY = value" lines ended by " ..", Clone copies them into another
' instance, and Serialise passes them to an XmlWrapper. The three methods are independent, so any
' order of calls works. The StreamWriter is owned by the caller, which opens it and places this
' block among the others it writes.
Imports System.IO
Imports TPDx2021

Public Class BRUKL_GENERAL
    Implements IXmlSerialise

    Public Property P_Name As String = ""
    Public Property B_Type As BuildingType
    Public Property B_Address As String = ""
    Public Property B_CITY As String = ""
    Public Property B_POSTCODE As String = ""
    Public Property C_NAME As String = ""
    Public Property C_TELEPHONE As String = ""
    Public Property C_ADDRESS As String = ""
    Public Property C_CITY As String = ""
    Public Property C_POSTCODE As String = ""
    ''' <summary>
    ''' Kept as text and written to the check file without any number formatting, so the stored text
    ''' appears exactly as given.
    ''' </summary>
    Public Property FOUNDATION_AREA As String = "0.0"
    Public Property CENGINE As String = "TAS"
    Public Property CENGINE_VERSION As String = "v9.5.7"
    Public Property strINTERFACE As String = "TAS"
    Public Property INTERFACE_VERSION As String = "v9.5.7"
    Public Property PAUSE_KNOWN_ERRORS As String = "YES"

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies into a target the caller has already created rather than returning a new object. All
    ''' sixteen properties are assigned, so the target ends up matching this instance.
    ''' </summary>
    Public Sub Clone(newBRUKL_GENERAL As BRUKL_GENERAL)
        newBRUKL_GENERAL.P_Name = P_Name
        newBRUKL_GENERAL.B_Type = B_Type
        newBRUKL_GENERAL.B_Address = B_Address
        newBRUKL_GENERAL.B_CITY = B_CITY
        newBRUKL_GENERAL.B_POSTCODE = B_POSTCODE
        newBRUKL_GENERAL.C_NAME = C_NAME
        newBRUKL_GENERAL.C_TELEPHONE = C_TELEPHONE
        newBRUKL_GENERAL.C_TELEPHONE = C_TELEPHONE
        newBRUKL_GENERAL.C_ADDRESS = C_ADDRESS
        newBRUKL_GENERAL.C_CITY = C_CITY
        newBRUKL_GENERAL.C_POSTCODE = C_POSTCODE
        newBRUKL_GENERAL.FOUNDATION_AREA = FOUNDATION_AREA
        newBRUKL_GENERAL.CENGINE = CENGINE
        newBRUKL_GENERAL.CENGINE_VERSION = CENGINE_VERSION
        newBRUKL_GENERAL.strINTERFACE = strINTERFACE
        newBRUKL_GENERAL.INTERFACE_VERSION = INTERFACE_VERSION
        newBRUKL_GENERAL.PAUSE_KNOWN_ERRORS = PAUSE_KNOWN_ERRORS
    End Sub

    ''' <summary>
    ''' Gives the same text that WriteCheck puts on the B-TYPE line, since both go through
    ''' BuildingTypeHelperMethods.ToFullString.
    ''' </summary>
    Public Function B_TypeToString(value As BuildingType) As String
        Return BuildingTypeHelperMethods.ToFullString(value)
    End Function

    ''' <summary>
    ''' Writes a header line, then one line per value, then the " .." terminator. Free-text values
    ''' are wrapped in Chr(34) quotes, so P_Name "Office" becomes P-NAME = "Office". Keyword and
    ''' numeric values are left bare.
    ''' </summary>
    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String
        strWrite = ""
        strWrite = "" + Chr(34) & "GENERAL" & Chr(34) & " = GENERAL"
        oWrite.WriteLine(strWrite)
        strWrite = "P-NAME = " + Chr(34) & P_Name & Chr(34)
        oWrite.WriteLine(strWrite)
        ' The building type is written unquoted as its full-string form, unlike the quoted text
        ' fields around it.
        strWrite = "B-TYPE = " + BuildingTypeHelperMethods.ToFullString(B_Type)
        oWrite.WriteLine(strWrite)
        strWrite = "B-ADDRESS = " + Chr(34) & B_Address & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "B-CITY = " + Chr(34) & B_CITY & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "B-POSTCODE = " + Chr(34) & B_POSTCODE & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "C-NAME = " + Chr(34) & C_NAME & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "C-TELEPHONE = " + Chr(34) & C_TELEPHONE & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "C-ADDRESS = " + Chr(34) & C_ADDRESS & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "C-CITY = " + Chr(34) & C_CITY & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "C-POSTCODE = " + Chr(34) & C_POSTCODE & Chr(34)
        oWrite.WriteLine(strWrite)
        ' Unquoted and unformatted, so the default "0.0" is written as FOUNDATION-AREA = 0.0.
        strWrite = "FOUNDATION-AREA = " + FOUNDATION_AREA
        oWrite.WriteLine(strWrite)
        strWrite = "CENGINE = " + Chr(34) & CENGINE & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "CENGINE-VERSION = " + Chr(34) & "v9.5.7" & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "CENGINE-VAL = " + "TAS"
        oWrite.WriteLine(strWrite)
        strWrite = "INTERFACE = " + Chr(34) & strINTERFACE & Chr(34)
        oWrite.WriteLine(strWrite)
        strWrite = "INTERFACE-VERSION = " + Chr(34) & "v9.5.7" & Chr(34)
        oWrite.WriteLine(strWrite)
        ' Written bare, so the default gives PAUSE-KNOWN-ERRORS = YES.
        strWrite = "PAUSE-KNOWN-ERRORS = " + PAUSE_KNOWN_ERRORS
        oWrite.WriteLine(strWrite)
        ' This line closes the block, so the next block in the file starts after it.
        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

    ''' <summary>
    ''' Element names are the property names, not the hyphenated keys used in the check file. B_Type
    ''' goes through SerialiseEnum; every other property goes through Serialise as text.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("P_Name", P_Name)
        node.SerialiseEnum("B_Type", B_Type)
        node.Serialise("B_Address", B_Address)
        node.Serialise("B_CITY", B_CITY)
        node.Serialise("B_POSTCODE", B_POSTCODE)
        node.Serialise("C_NAME", C_NAME)
        node.Serialise("C_TELEPHONE", C_TELEPHONE)
        node.Serialise("C_ADDRESS", C_ADDRESS)
        node.Serialise("C_CITY", C_CITY)
        node.Serialise("C_POSTCODE", C_POSTCODE)
        node.Serialise("FOUNDATION_AREA", FOUNDATION_AREA)
        node.Serialise("CENGINE", CENGINE)
        node.Serialise("CENGINE_VERSION", CENGINE_VERSION)
        node.Serialise("strINTERFACE", strINTERFACE)
        node.Serialise("INTERFACE_VERSION", INTERFACE_VERSION)
        node.Serialise("PAUSE_KNOWN_ERRORS", PAUSE_KNOWN_ERRORS)
    End Sub

End Class
