' Holds one set of EPC results, copies them into another instance, and writes them out two ways:
' as a block of "KEY = value" text lines and through an XmlWrapper. The text writer picks lines by
' TYPE, so Scottish records get PER, S-ENG-EPC-RATING, S-TER-2002 and RESTRICTED-ACCESS-XML but no
' SER. It also recomputes S_PASS_TER_2002 from TER and S_TER_2002 as it writes, so calling it
' before Serialise changes the stored pass flag.
Imports System.IO
Imports TPDx2021

Public Class EPC_EPC
    Implements IXmlSerialise

    Public Property TYPE As epcType
    Public Property BER As Double
    Public Property SER As Double
    Public Property TER As Double
    Public Property TYR As Double
    Public Property PER As Double
    ''' <summary>
    ''' Starts at -7777 and is written unchanged unless a caller sets it.
    ''' </summary>
    Public Property S_ENG_EPC_RATING As Integer = -7777
    Public Property S_KWH_M2 As Double
    Public Property S_TER_2002 As Double = 0 ' optional field. 0 or empty means Not Used
    ''' <summary>
    ''' Holds whatever was last assigned; WriteComponent replaces it for Scottish records with a
    ''' non-zero S_TER_2002.
    ''' </summary>
    Public Property S_PASS_TER_2002 As epcYesNo = epcYesNo.NO
    Public Property EPC_LANGUAGE As epcLanguage = epcLanguage.ENGLISH
    Public Property MAIN_FUEL_TYPE As epcFuelType = epcFuelType.OTHER
    Public Property BUILDING_ENVIRONMENT As epcBuildingEnvironment = epcBuildingEnvironment.Unconditioned
    Public Property INDEX_TYPE As epcIndexType = epcIndexType.AssetRating
    Public Property CONTEXT_TYPE As epcContextType = epcContextType.ParticularBuilding
    Public Property NOS_LEVEL As epcNOSLevel = epcNOSLevel.Level5
    Public Property TRANSACTION_TYPE As epcTransactionType
    Public Property RESTRICTED_ACCESS_XML As epcRestrictedAccessXml = epcRestrictedAccessXml.NoRestriction

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies every property into an instance the caller has already created and still owns. No new
    ''' object is made, and any property added to the class must be added here too.
    ''' </summary>
    Sub Clone(ByVal newEPC_EPC As EPC_EPC)
        newEPC_EPC.TYPE = TYPE
        newEPC_EPC.BER = BER
        newEPC_EPC.SER = SER
        newEPC_EPC.TER = TER
        newEPC_EPC.TYR = TYR
        newEPC_EPC.PER = PER
        newEPC_EPC.S_ENG_EPC_RATING = S_ENG_EPC_RATING
        newEPC_EPC.S_KWH_M2 = S_KWH_M2
        newEPC_EPC.S_TER_2002 = S_TER_2002
        newEPC_EPC.S_PASS_TER_2002 = S_PASS_TER_2002
        newEPC_EPC.EPC_LANGUAGE = EPC_LANGUAGE
        newEPC_EPC.MAIN_FUEL_TYPE = MAIN_FUEL_TYPE
        newEPC_EPC.BUILDING_ENVIRONMENT = BUILDING_ENVIRONMENT
        newEPC_EPC.INDEX_TYPE = INDEX_TYPE
        newEPC_EPC.CONTEXT_TYPE = CONTEXT_TYPE
        newEPC_EPC.NOS_LEVEL = NOS_LEVEL
        newEPC_EPC.TRANSACTION_TYPE = TRANSACTION_TYPE
        newEPC_EPC.RESTRICTED_ACCESS_XML = RESTRICTED_ACCESS_XML
    End Sub

    ''' <summary>
    ''' Lines go out in a fixed order, framed by a quoted TAS header and a closing " .." line.
    ''' </summary>
    Sub WriteComponent(ByVal oWrite As StreamWriter)
        Dim s As String = ""

        s = Chr(34) & "TAS" & Chr(34) & " = EPC"
        oWrite.WriteLine(s)
        'TYPE = Scottish
        s = "TYPE = " & EPC_TYPEToString(TYPE)
        oWrite.WriteLine(s)
        'BER = 54.46
        s = "BER = " & Format(BER, "0.00")
        oWrite.WriteLine(s)
        ' SER is written only for non-Scottish types, while the Scottish-only lines below are
        ' written only for Scottish.
        If TYPE <> epcType.Scottish Then
            s = "SER = " & Format(SER, "0.00")
            oWrite.WriteLine(s)
        End If

        s = "TER = " & Format(TER, "0.00")
        oWrite.WriteLine(s)

        s = "TYR = " & Format(TYR, "0.00")
        oWrite.WriteLine(s)

        If TYPE = epcType.Scottish Then
            s = "PER = " & Format(PER, "0.00")
            oWrite.WriteLine(s)
        End If

        If TYPE = epcType.Scottish Then
            s = "S-ENG-EPC-RATING = " & Format(S_ENG_EPC_RATING, "0")
            oWrite.WriteLine(s)
        End If

        s = "S-KWH-M2 = " & Format(S_KWH_M2, "0.00")
        oWrite.WriteLine(s)

        If TYPE = epcType.Scottish Then
            ' Zero means the field is unused: "-7777" and NO are written, and the stored pass flag
            ' is left as it is.
            If S_TER_2002 = 0 Then
                s = "S-TER-2002 = -7777"
                oWrite.WriteLine(s)
                s = "S-PASS-TER-2002 = NO"
                oWrite.WriteLine(s)
            Else
                ' CStr does not round to two places, so 22.125 is written as 22.125.
                s = "S-TER-2002 = " & CStr(S_TER_2002)
                oWrite.WriteLine(s)
                ' A tie counts as a pass. With TER 20.5 and S_TER_2002 22 the flag becomes YES;
                ' with TER 23 it becomes NO. The result is stored back on the object, not just
                ' written.
                If (TER <= S_TER_2002) Then
                    S_PASS_TER_2002 = epcYesNo.YES
                Else
                    S_PASS_TER_2002 = epcYesNo.NO
                End If
                s = "S-PASS-TER-2002 = " & YESNOToString(S_PASS_TER_2002)
                oWrite.WriteLine(s)
            End If
        End If

        s = "EPC-LANGUAGE = " & EPC_LANGUAGEToString(EPC_LANGUAGE)
        oWrite.WriteLine(s)

        s = "MAIN-FUEL-TYPE = " & MAIN_FUEL_TYPEToString(MAIN_FUEL_TYPE)
        oWrite.WriteLine(s)

        s = "BUILDING-ENVIRONMENT = " & BUILDING_ENVIRONMENTToString(BUILDING_ENVIRONMENT)
        oWrite.WriteLine(s)

        s = "INDEX-TYPE = " & INDEX_TYPEToString(INDEX_TYPE)
        oWrite.WriteLine(s)

        s = "CONTEXT-TYPE = " & CONTEXT_TYPEToString(CONTEXT_TYPE)
        oWrite.WriteLine(s)


        s = "NOS-LEVEL = " & NOS_LEVELToString(NOS_LEVEL)
        oWrite.WriteLine(s)

        s = "TRANSACTION-TYPE = " & TRANSACTION_TYPEToString(TRANSACTION_TYPE)
        oWrite.WriteLine(s)

        If TYPE = epcType.Scottish Then
            s = "RESTRICTED-ACCESS-XML = " & RESTRICTED_ACCESS_XMLToString(RESTRICTED_ACCESS_XML)
            oWrite.WriteLine(s)
        End If

        ' This line closes the block.
        s = " .."
        oWrite.WriteLine(s)
    End Sub

    ''' <summary>
    ''' Writes every property whatever TYPE is, including ones the text writer skips. Enums go
    ''' through SerialiseEnum and numbers through Serialise. S_PASS_TER_2002 holds the value from
    ''' the last WriteComponent call, if any.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        With node
            .SerialiseEnum("TYPE", TYPE)
            .Serialise("BER", BER)
            .Serialise("SER", SER)
            .Serialise("TER", TER)
            .Serialise("TYR", TYR)
            .Serialise("PER", PER)
            .Serialise("S_ENG_EPC_RATING", S_ENG_EPC_RATING)
            .Serialise("S_KWH_M2", S_KWH_M2)
            .Serialise("S_TER_2002", S_TER_2002)
            .SerialiseEnum("S_PASS_TER_2002", S_PASS_TER_2002)
            .SerialiseEnum("EPC_LANGUAGE", EPC_LANGUAGE)
            .SerialiseEnum("MAIN_FUEL_TYPE", MAIN_FUEL_TYPE)
            .SerialiseEnum("BUILDING_ENVIRONMENT", BUILDING_ENVIRONMENT)
            .SerialiseEnum("INDEX_TYPE", INDEX_TYPE)
            .SerialiseEnum("CONTEXT_TYPE", CONTEXT_TYPE)
            .SerialiseEnum("NOS_LEVEL", NOS_LEVEL)
            .SerialiseEnum("TRANSACTION_TYPE", TRANSACTION_TYPE)
            .SerialiseEnum("RESTRICTED_ACCESS_XML", RESTRICTED_ACCESS_XML)
        End With
    End Sub
End Class
