''' <summary>
''' Handles a combined heat and power unit in the same three ways: two figures plus an integer
''' guide, copied by Clone, written by WriteCheck as a CHECK2-CHP block, and serialised by name.
''' </summary>
Public Class BRUKL_CHECK2_CHP
    Implements TPDx2021.IXmlSerialise
    Public Property strName As String
    Public Property CHP_ELEC_EFF As Single
    Public Property CHPQA_QI As Single
    Public Property HVACGUIDE_CHP As Integer = 0
    Public Sub Clone(ByVal newBRUKL_CHECK2_CHP As BRUKL_CHECK2_CHP)
        newBRUKL_CHECK2_CHP.CHP_ELEC_EFF = CHP_ELEC_EFF
        newBRUKL_CHECK2_CHP.CHPQA_QI = CHPQA_QI
        newBRUKL_CHECK2_CHP.HVACGUIDE_CHP = HVACGUIDE_CHP


        newBRUKL_CHECK2_CHP.strName = strName

    End Sub
    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)
        Dim strWrite As String = "", strTmp As String = ""
        strWrite = Chr(34) & strName & Chr(34) & " = CHECK2-CHP"
        oWrite.WriteLine(strWrite)

        ' A figure of zero or less prints the sentinel -6666 instead of a formatted number.
        If CHP_ELEC_EFF > 0 Then
            strWrite = "CHP-ELEC-EFF = " & Format(CHP_ELEC_EFF, "0.00")
        Else
            strWrite = "CHP-ELEC-EFF = " & "-6666"
        End If
        oWrite.WriteLine(strWrite)
        If CHPQA_QI > 0 Then
            strWrite = "CHPQA-QI = " & Format(CHPQA_QI, "0.00")
        Else
            strWrite = "CHPQA-QI = " & "-6666"
        End If
        oWrite.WriteLine(strWrite)


        ' Unlike the HVAC guides, this line has no condition. The integer is printed as is, and is
        ' 0 when never set.
        strWrite = "HVACGUIDE-CHP = " & CStr(HVACGUIDE_CHP)
        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub
    ''' <summary>
    ''' Writes all four properties by name, with strName last.
    ''' </summary>
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("CHP_ELEC_EFF", CHP_ELEC_EFF)
        node.Serialise("CHPQA_QI", CHPQA_QI)
        node.Serialise("HVACGUIDE_CHP", HVACGUIDE_CHP)
        node.Serialise("strName", strName)

    End Sub
End Class
