''' <summary>
''' Holds efficiency figures for one named item and writes them as a "CHECK2-11" block of KEY =
''' value lines, closed by " ..". It also serialises them to an XmlWrapper, together with the guide
''' texts and minimum values that the block leaves out.
''' </summary>
Public Class BRUKL_CHECK2_11
    Implements TPDx.IXmlSerialise

#Region "Properties"

    Public Property strName() As String
    Public Property HEAT_GEN_SEFF() As Single
    Public Property HEAT_REC_SEFF() As Single
    Public Property COOL_GEN_EER() As Single
    Public Property SFP_ACT() As Single
    Public Property METERING As Single

    Public Property HVACGUIDE_HEAT() As String
    Public Property HVACGUIDE_COOL() As String
    Public Property HVACGUIDE_SFP() As String

    Public Property HEAT_MIN_EFF() As Single
    Public Property COOL_MIN_EFF() As Single
    Public Property SFP_MIN() As Single
#End Region


    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim otLine As String = ""

        otLine = Chr(34) & strName & Chr(34) & " = CHECK2-11"
        oWrite.WriteLine(otLine)
        otLine = "HEAT-GEN-SEFF = " & Format(HEAT_GEN_SEFF, "0.00")
        oWrite.WriteLine(otLine)

        ' A zero or negative value is written as the literal -6666 instead of a number. SFP-ACT
        ' and HEAT-REC-SEFF follow the same rule, but HEAT-GEN-SEFF does not.
        If COOL_GEN_EER > 0 Then
            otLine = "COOL-GEN-EER = " & Format(COOL_GEN_EER, "0.00")
        Else
            otLine = "COOL-GEN-EER = -6666"
        End If
        oWrite.WriteLine(otLine)

        If SFP_ACT > 0 Then
            otLine = "SFP-ACT = " & Format(SFP_ACT, "0.00")
        Else
            otLine = "SFP-ACT = -6666"
        End If

        oWrite.WriteLine(otLine)
        If HEAT_REC_SEFF > 0 Then
            otLine = "HEAT-REC-SEFF = " & Format(HEAT_REC_SEFF, "0.00")
        Else
            otLine = "HEAT-REC-SEFF = -6666"
        End If
        oWrite.WriteLine(otLine)
        ' Metering is rounded rather than formatted, so it has no padding: 0.5 prints as 0.5 and
        ' 0.956 as 0.96.
        otLine = "METERING = " & CStr(System.Math.Round(METERING, 2))
        oWrite.WriteLine(otLine)

        otLine = " .."
        oWrite.WriteLine(otLine)

    End Sub

    ''' <summary>
    ''' strName is serialised last, although WriteCheck writes it first as the block header.
    ''' </summary>
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        node.Serialise("HEAT_GEN_SEFF", HEAT_GEN_SEFF)
        node.Serialise("COOL_GEN_EER", COOL_GEN_EER)
        node.Serialise("HEAT_REC_SEFF", HEAT_REC_SEFF)
        node.Serialise("SFP_ACT", SFP_ACT)
        node.Serialise("METERING", METERING)

        node.Serialise("HVACGUIDE_HEAT", HVACGUIDE_HEAT)
        node.Serialise("HVACGUIDE_COOL", HVACGUIDE_COOL)
        node.Serialise("HVACGUIDE_SFP", HVACGUIDE_SFP)

        node.Serialise("HEAT_MIN_EFF", HEAT_MIN_EFF)
        node.Serialise("COOL_MIN_EFF", COOL_MIN_EFF)
        node.Serialise("SFP_MIN", SFP_MIN)
        node.Serialise("strName", strName)

    End Sub
End Class
