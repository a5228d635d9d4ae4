' Holds the compliance settings of a BRUKL record and moves them three ways. Clone copies every
' value onto a caller-supplied instance. WriteCheck prints a subset as text lines ending with a "
' .." line. Serialise writes every property to an XML wrapper node. The six alt integers feed
' Clone, Serialise and the ALT_SYS_CONSIDER text alike.
Option Explicit On
Option Strict On

Imports System.IO

Imports TPDx2021

''' <summary>
''' The Compliance part of a BRUKL file
''' </summary>
Public Class BRUKL_COMPLIANCE
	Implements IXmlSerialise

    Public Property COMPLIANCE As String
    Public Property TYPE As BuildingRegulationType
    Public Property eBR_STAGE As brStageType

    Public Property eBR_S6_BTYPE As BuildingCategoryType

    Public Property SOLAR_GAIN_CHECK As String
    Public Property SHELL_AND_CORE As String

    Public Property MODULAR_PORTABLE As Boolean
    Public Property MODULAR_CORRECTION As Boolean
    Public Property MODULAR_YEARS As enumModularYears
    Public Property MODULAR_ADL2_T3 As ModularADL3_T3

	''' <summary>
	''' TYPE, eBR_STAGE, eBR_S6_BTYPE and alt1 to alt6 are not set here, so they keep their type
	''' defaults (the enum's zero value and 0).
	''' </summary>
	Public Sub New()
        COMPLIANCE = "TAS"
        SOLAR_GAIN_CHECK = "NO"
		SHELL_AND_CORE = "NO"
		MODULAR_PORTABLE = False
		MODULAR_CORRECTION = False
		MODULAR_YEARS = enumModularYears.moreThanTwoYears
		MODULAR_ADL2_T3 = ModularADL3_T3.PostJune2022


	End Sub
	''' <summary>
	''' Fills the given object rather than returning a new one, so the caller must pass an existing
	''' instance. Only values and strings are assigned, so the two objects share no mutable data
	''' afterwards.
	''' </summary>
	Public Sub Clone(ByVal newBRUKL_COMPLIANCE As BRUKL_COMPLIANCE)

        newBRUKL_COMPLIANCE.COMPLIANCE = Me.COMPLIANCE
        newBRUKL_COMPLIANCE.TYPE = Me.TYPE
        newBRUKL_COMPLIANCE.eBR_STAGE = Me.eBR_STAGE
        newBRUKL_COMPLIANCE.eBR_S6_BTYPE = Me.eBR_S6_BTYPE

        newBRUKL_COMPLIANCE.SOLAR_GAIN_CHECK = Me.SOLAR_GAIN_CHECK
		newBRUKL_COMPLIANCE.SHELL_AND_CORE = Me.SHELL_AND_CORE
        newBRUKL_COMPLIANCE.MODULAR_PORTABLE = Me.MODULAR_PORTABLE
        newBRUKL_COMPLIANCE.MODULAR_CORRECTION = Me.MODULAR_CORRECTION
        newBRUKL_COMPLIANCE.MODULAR_YEARS = Me.MODULAR_YEARS
        newBRUKL_COMPLIANCE.MODULAR_ADL2_T3 = Me.MODULAR_ADL2_T3

        newBRUKL_COMPLIANCE.alt1 = Me.alt1
        newBRUKL_COMPLIANCE.alt2 = Me.alt2
        newBRUKL_COMPLIANCE.alt3 = Me.alt3
        newBRUKL_COMPLIANCE.alt4 = Me.alt4
        newBRUKL_COMPLIANCE.alt5 = Me.alt5
        newBRUKL_COMPLIANCE.alt6 = Me.alt6

    End Sub

    Public ReadOnly Property ALT_SYS_CONSIDER As String
        Get
            ' For example, alt values 1, 0, 0, 2, 0, 0 give "{ 1, 0, 0, 2, 0, 0 }".
            Return "{ " & alt1 & ", " & alt2 & ", " & alt3 & ", " & alt4 & ", " & alt5 & ", " & alt6 & " }"
        End Get
    End Property

    Public Property alt1 As Integer
    Public Property alt2 As Integer
    Public Property alt3 As Integer
    Public Property alt4 As Integer
    Public Property alt5 As Integer
    Public Property alt6 As Integer

    ''' <summary>
    ''' Takes the value as an argument instead of reading the property, so WriteCheck passes the
    ''' field it wants formatted.
    ''' </summary>
    Public Function MODULAR_PORTABLEToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function
    Public Function MODULAR_CORRECTIONToString(ByVal bVal As Boolean) As String
        Return StringHelpers.BoolToYESNOString(bVal)
    End Function
    Public Function MODULAR_YEARSToString(ByVal eVal As enumModularYears) As String
		' Starts from the moreThanTwoYears text, so any enum value without a Case prints as "More
		' than 2 years".
		Dim sVal As String = "More than 2 years"
		Select Case eVal
            Case enumModularYears.lessThanTwoYears : sVal = "Less than 2 years"
            Case enumModularYears.moreThanTwoYears : sVal = "More than 2 years"
        End Select
        Return sVal
    End Function
    Public Function MODULAR_ADL2_T3ToString(ByVal eVal As ModularADL3_T3) As String
        Return ModularADL3_T3HelperMethods.ToFullString(eVal)
    End Function

    ''' <summary>
    ''' Lines are written in a fixed order. MODULAR_YEARS and MODULAR_ADL2_T3 are not written here,
    ''' although both are cloned and serialised.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As StreamWriter)
        Dim sLine As String = ""
        ' Unlike the other lines, this one puts the quoted value first and the key after the
        ' equals sign.
        sLine = """" & COMPLIANCE & """ = COMPLIANCE"
        oWrite.WriteLine(sLine)

        sLine = "TYPE = " & Functions.BuildingRegulationToString(TYPE)
        oWrite.WriteLine(sLine)
        sLine = "BR-STAGE = " & Functions.brStageTypeToString(eBR_STAGE)
        oWrite.WriteLine(sLine)
        sLine = "BR-S6-BTYPE = " & Functions.BuildingCategoryTypeToString(eBR_S6_BTYPE)
        oWrite.WriteLine(sLine)

        sLine = "SOLAR-GAIN-CHECK = " & SOLAR_GAIN_CHECK
        oWrite.WriteLine(sLine)

        sLine = "SHELL-AND-CORE = " & SHELL_AND_CORE
        oWrite.WriteLine(sLine)

        sLine = "MODULAR-PORTABLE = " & MODULAR_PORTABLEToString(MODULAR_PORTABLE)
        oWrite.WriteLine(sLine)
        sLine = "MODULAR-CORRECTION = " & MODULAR_CORRECTIONToString(MODULAR_CORRECTION)
        oWrite.WriteLine(sLine)

        sLine = "ALT-SYS-CONSIDER = " & ALT_SYS_CONSIDER
        oWrite.WriteLine(sLine)

        ' The " .." line closes the block written by this method.
        sLine = " .."
        oWrite.WriteLine(sLine)
    End Sub


    ''' <summary>
    ''' Element names repeat the property names, with underscores and the eBR_ prefix, rather than
    ''' the hyphenated keys used by WriteCheck. Enum properties go through SerialiseEnum with their
    ''' type given explicitly.
    ''' </summary>
    Public Sub Serialise(ByVal node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("COMPLIANCE", COMPLIANCE)
        node.SerialiseEnum(Of BuildingRegulationType)("TYPE", TYPE)
        node.SerialiseEnum(Of brStageType)("eBR_STAGE", eBR_STAGE)
        node.SerialiseEnum(Of BuildingCategoryType)("eBR_S6_BTYPE", eBR_S6_BTYPE)

        node.Serialise("SOLAR_GAIN_CHECK", SOLAR_GAIN_CHECK)
        node.Serialise("SHELL_AND_CORE", SHELL_AND_CORE)

        node.Serialise("MODULAR_PORTABLE", MODULAR_PORTABLE)
        node.Serialise("MODULAR_CORRECTION", MODULAR_CORRECTION)
        node.SerialiseEnum(Of enumModularYears)("MODULAR_YEARS", MODULAR_YEARS)
        node.SerialiseEnum(Of ModularADL3_T3)("MODULAR_ADL2_T3", MODULAR_ADL2_T3)

        ' The alt values are written as six separate integers, not as the combined
        ' ALT_SYS_CONSIDER string.
        node.Serialise("alt1", alt1)
        node.Serialise("alt2", alt2)
        node.Serialise("alt3", alt3)
        node.Serialise("alt4", alt4)
        node.Serialise("alt5", alt5)
        node.Serialise("alt6", alt6)
    End Sub
End Class
