' Holds one recommendation and outputs it in two ways. WriteComponent appends a keyword = value
' block to a StreamWriter that is already open. Serialise passes the same properties to an
' XmlWrapper node. Enum properties become text through the ...ToString and ...ToCodeString
' helpers, so their spelling in the output follows those helpers. The caller owns the
' StreamWriter: it must open it before calling WriteComponent and close it afterwards, because
' nothing here flushes or closes it.
Imports EDSL.Controls
Imports TPDx

Public Class EPC_RECOMMENDATION
    Implements IXmlSerialise

    Public Sub WriteComponent(oWrite As System.IO.StreamWriter)

        Dim oneline As String = ""
        ' The quoted name line opens the block and the " .." line at the end closes it, so any new
        ' keyword must be written between the two.
        oneline = """RECOMMENDATION"" = RECOMMENDATION"
        oWrite.WriteLine(oneline)

        oneline = "CATEGORY = " & RecommendationCategoryToString(Me.CATEGORY)
        oWrite.WriteLine(oneline)

        oneline = "CODE = " & RecommendationCodeToCodeString(Me.CODE)
        oWrite.WriteLine(oneline)

        oneline = "REC-SOURCE = " & RecommendationSourceToCodeString(Me.REC_SOURCE)
        oWrite.WriteLine(oneline)

        ' Free text is written only for user-defined recommendations. CODE defaults to User, so a
        ' new instance writes REC-TEXT = "" unless a coded recommendation is chosen.
        If Me.CODE = epcRecommendationCode.User Then
            oneline = "REC-TEXT = """ & Me.REC_TEXT & """"
            oWrite.WriteLine(oneline)
        End If

        ' REC-COMMENT is written for every code, wrapped in quotes exactly as stored.
        oneline = "REC-COMMENT = """ & Me.REC_COMMENT & """"
        oWrite.WriteLine(oneline)

        oneline = "ENERGY-IMPACT = " & RecommendationImpactToString(Me.ENERGY_IMPACT)
        oWrite.WriteLine(oneline)

        oneline = "ENERGY-IMPACT-SC = " & RecommendationSCToCodeString(Me.ENERGY_IMPACT_SC)
        oWrite.WriteLine(oneline)

        oneline = "CO2-IMPACT = " & RecommendationImpactToString(Me.CO2_IMPACT)
        oWrite.WriteLine(oneline)

        oneline = "CO2-IMPACT-SC = " & RecommendationSCToCodeString(Me.CO2_IMPACT_SC)
        oWrite.WriteLine(oneline)

        oneline = "PAY-BACK = " & RecommendationPaybackToString(Me.PAY_BACK)
        oWrite.WriteLine(oneline)

        ' The Integer is appended with & rather than passed through a helper, so it goes out as
        ' plain digits: 7 becomes PAY-BACK-NUM = 7.
        oneline = "PAY-BACK-NUM = " & Me.PAY_BACK_NUM
        oWrite.WriteLine(oneline)

        oneline = "PAY-BACK-SC = " & RecommendationSCToCodeString(Me.PAY_BACK_SC)
        oWrite.WriteLine(oneline)

        oneline = "CO2-SAVE-POUND = " & RecommendationSaveToString(Me.CO2_SAVE_POUND)
        oWrite.WriteLine(oneline)

        oneline = "CO2-SAVE-POUND-SC = " & RecommendationSCToCodeString(Me.CO2_SAVE_POUND_SC)
        oWrite.WriteLine(oneline)

        oneline = "REF-OBJECT-TYPE = " & RecommendationRefObjectToString(Me.REF_OBJECT_TYPE)
        oWrite.WriteLine(oneline)

        oneline = " .."
        oWrite.WriteLine(oneline)

    End Sub

    ''' <summary>
    ''' Unlike WriteComponent, this stores REC_TEXT whatever CODE is. It also stores REF_OBJECT and
    ''' REF_OBJECT_ISBEM_ID, which the text block does not write.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("CATEGORY", CATEGORY)
        node.SerialiseEnum("CODE", CODE)
        node.SerialiseEnum("REC_SOURCE", REC_SOURCE)
        node.Serialise("REC_TEXT", REC_TEXT)
        node.Serialise("REC_COMMENT", REC_COMMENT)
        node.SerialiseEnum("ENERGY_IMPACT", ENERGY_IMPACT)
        node.SerialiseEnum("ENERGY_IMPACT_SC", ENERGY_IMPACT_SC)
        node.SerialiseEnum("CO2_IMPACT", CO2_IMPACT)
        node.SerialiseEnum("CO2_IMPACT_SC", CO2_IMPACT_SC)
        node.SerialiseEnum("PAY_BACK", PAY_BACK)
        node.Serialise("PAY_BACK_NUM", PAY_BACK_NUM)
        node.SerialiseEnum("PAY_BACK_SC", PAY_BACK_SC)
        node.SerialiseEnum("CO2_SAVE_POUND", CO2_SAVE_POUND)
        node.SerialiseEnum("CO2_SAVE_POUND_SC", CO2_SAVE_POUND_SC)
        node.SerialiseEnum("REF_OBJECT_TYPE", REF_OBJECT_TYPE)
        node.Serialise("REF_OBJECT", REF_OBJECT)
        node.Serialise("REF_OBJECT_ISBEM_ID", REF_OBJECT_ISBEM_ID)
    End Sub

    ''' <summary>
    ''' The impacts, pay-back and saving start as UNKNOWN and the reference object starts as the
    ''' whole building, so an untouched instance still writes a complete block. CATEGORY, REC_SOURCE
    ''' and the SC fields start at their enum's zero value.
    ''' </summary>
    Public Property CATEGORY As epcRecommendationType
    Public Property CODE As epcRecommendationCode = epcRecommendationCode.User
    Public Property REC_SOURCE As epcRecSource
    Public Property REC_TEXT As String = ""
    Public Property REC_COMMENT As String = ""
    Public Property ENERGY_IMPACT As epcImpact = epcImpact.UNKNOWN
    Public Property ENERGY_IMPACT_SC As epcSC
    Public Property CO2_IMPACT As epcImpact = epcImpact.UNKNOWN
    Public Property CO2_IMPACT_SC As epcSC
    Public Property PAY_BACK As epcPayBack = epcPayBack.UNKNOWN
    Public Property PAY_BACK_NUM As Integer
    Public Property PAY_BACK_SC As epcSC
    Public Property CO2_SAVE_POUND As epcSave = epcSave.UNKNOWN
    Public Property CO2_SAVE_POUND_SC As epcSC
    Public Property REF_OBJECT_TYPE As epcRefObjectType = epcRefObjectType.WHOLE_BUILDING
    ''' <summary>
    ''' REF_OBJECT and REF_OBJECT_ISBEM_ID have no initializer, so they stay Nothing until set.
    ''' </summary>
    Public Property REF_OBJECT As String
    Public Property REF_OBJECT_ISBEM_ID As String


End Class
