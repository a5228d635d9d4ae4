' Holds one set of EPC result values, numeric ratings plus enum choices, and outputs them in two
' ways. WriteComponent writes a text block of "KEY = value" lines to a StreamWriter, opened by a
' quoted TAS header and closed by a " .." line, with some keys written only when TYPE is Scottish.
' Serialise passes every field to an XmlWrapper whatever the TYPE. Clone copies every field into
' an instance the caller supplies. WriteComponent also changes state: for a Scottish record with a
' nonzero S_TER_2002 it recomputes S_PASS_TER_2002 before writing it, so a Serialise call made
' afterwards carries that result.
Imports System.IO
Imports TPDx

Public Class EPC_EPC
	Implements IXmlSerialise

	''' <summary>
	''' Fields with no initializer, such as TYPE, the ratings, S_ENG_EPC_RATING and
	''' TRANSACTION_TYPE, start at zero or at the enum's zero value.
	''' </summary>
	Private TYPEField As epcType
	Private BERField As Double
	Private SERField As Double
	Private TERField As Double
	Private TYRField As Double
	Private PERField As Double

	Private S_ENG_EPC_RATINGField As Integer
	Private S_KWH_M2Field As Double
	''' <summary>
	''' Zero here means "not set" to WriteComponent, which writes the -7777 sentinel and NO instead
	''' of comparing against TER.
	''' </summary>
	Private S_TER_2002Field As Double = 0
	''' <summary>
	''' Holds NO until WriteComponent overwrites it for a Scottish record whose S_TER_2002 is
	''' nonzero.
	''' </summary>
	Private S_PASS_TER_2002Field As epcYesNo = epcYesNo.NO

	Private EPC_LANGUAGEField As epcLanguage = epcLanguage.ENGLISH
	Private MAIN_FUEL_TYPEField As epcFuelType = epcFuelType.OTHER
	Private BUILDING_ENVIRONMENTField As epcBuildingEnvironment = epcBuildingEnvironment.Unconditioned
	Private INDEX_TYPEField As epcIndexType = epcIndexType.AssetRating
	Private CONTEXT_TYPEField As epcContextType = epcContextType.ParticularBuilding
	Private NOS_LEVELField As epcNOSLevel = epcNOSLevel.Level5
	Private TRANSACTION_TYPEField As epcTransactionType
	Private RESTRICTED_ACCESS_XMLField As epcRestrictedAccessXml = epcRestrictedAccessXml.NoRestriction

	''' <summary>
	''' Fills the target passed in rather than creating one, so the caller must supply a non-null
	''' instance. Private fields are assigned directly, bypassing the setters. Every field is a
	''' Double, Integer or enum, so the target ends up with independent copies of the values.
	''' </summary>
	Public Sub Clone(newEPC_EPC As EPC_EPC)
		newEPC_EPC.TYPEField = TYPEField
		newEPC_EPC.BERField = BERField
		newEPC_EPC.SERField = SERField
		newEPC_EPC.TERField = TERField
		newEPC_EPC.TYRField = TYRField
		newEPC_EPC.PERField = PERField
		newEPC_EPC.S_ENG_EPC_RATINGField = S_ENG_EPC_RATINGField
		newEPC_EPC.S_KWH_M2Field = S_KWH_M2Field
		newEPC_EPC.S_TER_2002Field = S_TER_2002Field
		newEPC_EPC.S_PASS_TER_2002Field = S_PASS_TER_2002Field
		newEPC_EPC.EPC_LANGUAGEField = EPC_LANGUAGEField
		newEPC_EPC.MAIN_FUEL_TYPEField = MAIN_FUEL_TYPEField
		newEPC_EPC.BUILDING_ENVIRONMENTField = BUILDING_ENVIRONMENTField
		newEPC_EPC.INDEX_TYPEField = INDEX_TYPEField
		newEPC_EPC.CONTEXT_TYPEField = CONTEXT_TYPEField
		newEPC_EPC.NOS_LEVELField = NOS_LEVELField
		newEPC_EPC.TRANSACTION_TYPEField = TRANSACTION_TYPEField
		newEPC_EPC.RESTRICTED_ACCESS_XMLField = RESTRICTED_ACCESS_XMLField
	End Sub

	Public Property TYPE As epcType
		Get
			Return TYPEField
		End Get
		Set(value As epcType)
			TYPEField = value
		End Set
	End Property

	Public Property BER As Double
		Get
			Return BERField
		End Get
		Set(value As Double)
			BERField = value
		End Set
	End Property

	Public Property SER As Double
		Get
			Return SERField
		End Get
		Set(value As Double)
			SERField = value
		End Set
	End Property

	Public Property TER As Double
		Get
			Return TERField
		End Get
		Set(value As Double)
			TERField = value
		End Set
	End Property

	Public Property TYR As Double
		Get
			Return TYRField
		End Get
		Set(value As Double)
			TYRField = value
		End Set
	End Property

	Public Property PER As Double
		Get
			Return PERField
		End Get
		Set(value As Double)
			PERField = value
		End Set
	End Property

	Public Property S_ENG_EPC_RATING As Integer
		Get
			Return S_ENG_EPC_RATINGField
		End Get
		Set(value As Integer)
			S_ENG_EPC_RATINGField = value
		End Set
	End Property

	Public Property S_KWH_M2 As Double
		Get
			Return S_KWH_M2Field
		End Get
		Set(value As Double)
			S_KWH_M2Field = value
		End Set
	End Property

	Public Property S_TER_2002 As Double
		Get
			Return S_TER_2002Field
		End Get
		Set(value As Double)
			S_TER_2002Field = value
		End Set
	End Property

	Public Property S_PASS_TER_2002 As epcYesNo
		Get
			Return S_PASS_TER_2002Field
		End Get
		Set(value As epcYesNo)
			S_PASS_TER_2002Field = value
		End Set
	End Property

	Public Property EPC_LANGUAGE As epcLanguage
		Get
			Return EPC_LANGUAGEField
		End Get
		Set(value As epcLanguage)
			EPC_LANGUAGEField = value
		End Set
	End Property

	Public Property MAIN_FUEL_TYPE As epcFuelType
		Get
			Return MAIN_FUEL_TYPEField
		End Get
		Set(value As epcFuelType)
			MAIN_FUEL_TYPEField = value
		End Set
	End Property

	Public Property BUILDING_ENVIRONMENT As epcBuildingEnvironment
		Get
			Return BUILDING_ENVIRONMENTField
		End Get
		Set(value As epcBuildingEnvironment)
			BUILDING_ENVIRONMENTField = value
		End Set
	End Property

	Public Property INDEX_TYPE As epcIndexType
		Get
			Return INDEX_TYPEField
		End Get
		Set(value As epcIndexType)
			INDEX_TYPEField = value
		End Set
	End Property

	Public Property CONTEXT_TYPE As epcContextType
		Get
			Return CONTEXT_TYPEField
		End Get
		Set(value As epcContextType)
			CONTEXT_TYPEField = value
		End Set
	End Property

	Public Property NOS_LEVEL As epcNOSLevel
		Get
			Return NOS_LEVELField
		End Get
		Set(value As epcNOSLevel)
			NOS_LEVELField = value
		End Set
	End Property

	Public Property TRANSACTION_TYPE As epcTransactionType
		Get
			Return TRANSACTION_TYPEField
		End Get
		Set(value As epcTransactionType)
			TRANSACTION_TYPEField = value
		End Set
	End Property

	Public Property RESTRICTED_ACCESS_XML As epcRestrictedAccessXml
		Get
			Return RESTRICTED_ACCESS_XMLField
		End Get
		Set(value As epcRestrictedAccessXml)
			RESTRICTED_ACCESS_XMLField = value
		End Set
	End Property

	''' <summary>
	''' Line order is fixed, and each value is formatted by a Functions helper or by Format. "0.00"
	''' rounds to two decimals, so a BER of 23.456 is written as 23.46.
	''' </summary>
	Public Sub WriteComponent(oWrite As StreamWriter)
		Dim sWriteLine As String = ""


		sWriteLine = Chr(34) & "TAS" & Chr(34) & " = EPC"
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "TYPE = " & Functions.EPC_TYPEToString(TYPE)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "BER = " & Format(BER, "0.00")
		oWrite.WriteLine(sWriteLine)
		' SER is written only for non-Scottish types, while PER and S-ENG-EPC-RATING below are
		' written only for Scottish, so the key set depends on TYPE.
		If TYPE <> epcType.Scottish Then
			sWriteLine = "SER = " & Format(SER, "0.00")
			oWrite.WriteLine(sWriteLine)
		End If
		sWriteLine = "TER = " & Format(TER, "0.00")
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "TYR = " & Format(TYR, "0.00")
		oWrite.WriteLine(sWriteLine)
		If TYPE = epcType.Scottish Then
			sWriteLine = "PER = " & Format(PER, "0.00")
			oWrite.WriteLine(sWriteLine)
			' The "0" pattern writes the integer rating with no decimals, for example 42 as "42".
			sWriteLine = "S-ENG-EPC-RATING = " & Format(S_ENG_EPC_RATING, "0")
			oWrite.WriteLine(sWriteLine)
		End If
		sWriteLine = "S-KWH-M2 = " & Format(S_KWH_M2, "0.00")
		oWrite.WriteLine(sWriteLine)
		If TYPE = epcType.Scottish Then
			' A zero S_TER_2002 counts as unset: the line gets the sentinel and NO, and the stored
			' S_PASS_TER_2002 field is left unchanged.
			If S_TER_2002 = 0 Then
				sWriteLine = "S-TER-2002 = -7777"
				oWrite.WriteLine(sWriteLine)
				sWriteLine = "S-PASS-TER-2002 = NO"
				oWrite.WriteLine(sWriteLine)
			Else
				' Plain concatenation without Format, so the value is not padded or rounded to two
				' decimals; 25.5 is written as "25.5".
				sWriteLine = "S-TER-2002 = " & S_TER_2002
				oWrite.WriteLine(sWriteLine)
				' Passing means TER at or below S_TER_2002, with equality counting as a pass. With
				' S_TER_2002 25.5, a TER of 24.0 gives YES and 26.0 gives NO. The result is stored
				' through the property, not just written.
				If TER <= S_TER_2002 Then
					S_PASS_TER_2002 = epcYesNo.YES
				Else
					S_PASS_TER_2002 = epcYesNo.NO
				End If
				sWriteLine = "S-PASS-TER-2002 = " & Functions.YESNOToString(S_PASS_TER_2002)
				oWrite.WriteLine(sWriteLine)
			End If
		End If
		sWriteLine = "EPC-LANGUAGE = " & Functions.EPC_LANGUAGEToString(EPC_LANGUAGE)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "MAIN-FUEL-TYPE = " & Functions.MAIN_FUEL_TYPEToString(MAIN_FUEL_TYPE)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "BUILDING-ENVIRONMENT = " & Functions.BUILDING_ENVIRONMENTToString(BUILDING_ENVIRONMENT)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "INDEX-TYPE = " & Functions.INDEX_TYPEToString(INDEX_TYPE)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "CONTEXT-TYPE = " & Functions.CONTEXT_TYPEToString(CONTEXT_TYPE)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "NOS-LEVEL = " & Functions.NOS_LEVELToString(NOS_LEVEL)
		oWrite.WriteLine(sWriteLine)
		sWriteLine = "TRANSACTION-TYPE = " & Functions.TRANSACTION_TYPEToString(TRANSACTION_TYPE)
		oWrite.WriteLine(sWriteLine)
		' The restricted-access flag is emitted only for Scottish records, even though it always
		' holds a value.
		If TYPE = epcType.Scottish Then
			sWriteLine = "RESTRICTED-ACCESS-XML = " & Functions.RESTRICTED_ACCESS_XMLToString(RESTRICTED_ACCESS_XML)
			oWrite.WriteLine(sWriteLine)
		End If
		' Closing terminator line for the block opened by the TAS header.
		sWriteLine = " .."
		oWrite.WriteLine(sWriteLine)
	End Sub

	''' <summary>
	''' Unlike WriteComponent, writes all eighteen fields regardless of TYPE, using underscore key
	''' names rather than the hyphenated text keys. Enums go through SerialiseEnum and numbers
	''' through Serialise. S_PASS_TER_2002 is serialised as last stored, so its value depends on
	''' whether WriteComponent ran first.
	''' </summary>
	Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
		node.SerialiseEnum("TYPE", TYPE)
		node.Serialise("BER", BER)
		node.Serialise("SER", SER)
		node.Serialise("TER", TER)
		node.Serialise("TYR", TYR)
		node.Serialise("PER", PER)

		node.Serialise("S_ENG_EPC_RATING", S_ENG_EPC_RATING)
		node.Serialise("S_KWH_M2", S_KWH_M2)
		node.Serialise("S_TER_2002", S_TER_2002)
		node.SerialiseEnum("S_PASS_TER_2002", S_PASS_TER_2002)

		node.SerialiseEnum("EPC_LANGUAGE", EPC_LANGUAGE)
		node.SerialiseEnum("MAIN_FUEL_TYPE", MAIN_FUEL_TYPE)
		node.SerialiseEnum("BUILDING_ENVIRONMENT", BUILDING_ENVIRONMENT)
		node.SerialiseEnum("INDEX_TYPE", INDEX_TYPE)
		node.SerialiseEnum("CONTEXT_TYPE", CONTEXT_TYPE)
		node.SerialiseEnum("NOS_LEVEL", NOS_LEVEL)
		node.SerialiseEnum("TRANSACTION_TYPE", TRANSACTION_TYPE)
		node.SerialiseEnum("RESTRICTED_ACCESS_XML", RESTRICTED_ACCESS_XML)
	End Sub

End Class
