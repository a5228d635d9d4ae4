' Holds one named DHW check and writes it either as a text block, where negative values are
' replaced by fixed text, or through XmlWrapper.
Imports TPDx

Public Class BRUKL_CHECK2_DHW
    Implements IXmlSerialise

    Public Property bRemove As Boolean
    Public Property strName As String
    Public Property HVACGUIDE_DHW As Integer
    Public Property DHW_ACT_EFF As Single
    Public Property DHW_MIN_EFF As Single
    Public Property STORE_LOSS_DAY As Single

    ''' <summary>
    ''' Writes the quoted name header, two value lines and the closing " .." line. HVACGUIDE_DHW,
    ''' DHW_MIN_EFF and bRemove appear only in Serialise.
    ''' </summary>
    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)
        Dim strWrite As String = ""

        strWrite = """" & strName & """" & " = " & "CHECK2-DHW"
        oWrite.WriteLine(strWrite)

        ' A negative efficiency is written as the literal -6666, so -1 gives "DHW-ACT-EFF = -6666"
        ' while 0.85 gives 0.85.
        If DHW_ACT_EFF >= 0 Then
            strWrite = "DHW-ACT-EFF = " & Format(DHW_ACT_EFF, "0.00")
        Else
            strWrite = "DHW-ACT-EFF = -6666"
        End If

        oWrite.WriteLine(strWrite)

        ' A negative storage loss is written as 0 instead.
        If STORE_LOSS_DAY >= 0 Then
            strWrite = "STORE-LOSS-DAY = " & Format(STORE_LOSS_DAY, "0.00")
        Else
            strWrite = "STORE-LOSS-DAY = 0"
        End If


        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("HVACGUIDE_DHW", HVACGUIDE_DHW)
        node.Serialise("DHW_ACT_EFF", DHW_ACT_EFF)
        node.Serialise("DHW_MIN_EFF", DHW_MIN_EFF)
        node.Serialise("STORE_LOSS_DAY", STORE_LOSS_DAY)
        node.Serialise("bRemove", bRemove)
        node.Serialise("strName", strName)
    End Sub

End Class
