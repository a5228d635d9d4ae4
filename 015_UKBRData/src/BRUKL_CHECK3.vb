' Holds one named solar-gain check and writes it as a text block with YES/NO flags, or passes the
' raw values to XmlWrapper.
Imports TPDx
Public Class BRUKL_CHECK3
    Implements IXmlSerialise

    Public Property strName As String
    Public Property SOLAR_GAIN_OVER_LIMIT As Boolean = False

    ''' <summary>
    ''' Maps the argument, not the property, to "YES" or "NO"; WriteCheck passes
    ''' SOLAR_GAIN_OVER_LIMIT in.
    ''' </summary>
    Public Function SOLAR_GAIN_OVER_LIMITToString(ByVal bVal As Boolean) As String
        Dim rturnStr As String = "NO"
        If bVal Then
            rturnStr = "YES"
        Else
            rturnStr = "NO"
        End If
        Return rturnStr
    End Function


    Public Property OVER_LIMIT_PERC As Single
    Public Property INTERNAL_BLINDS As Boolean = False

    ''' <summary>
    ''' Same YES/NO mapping as SOLAR_GAIN_OVER_LIMITToString, applied to INTERNAL_BLINDS.
    ''' </summary>
    Public Function INTERNAL_BLINDSToString(ByVal bVal As Boolean) As String
        Dim rturnStr As String = "NO"
        If bVal Then
            rturnStr = "YES"
        Else
            rturnStr = "NO"
        End If
        Return rturnStr
    End Function

    Public Sub WriteCheck(ByVal oWrite As System.IO.StreamWriter)

        Dim strWrite As String = ""

        strWrite = """" & strName & """" & " = " & "CHECK3"
        oWrite.WriteLine(strWrite)

        strWrite = "SOLAR-GAIN-OVER-LIMIT = " & SOLAR_GAIN_OVER_LIMITToString(SOLAR_GAIN_OVER_LIMIT)
        oWrite.WriteLine(strWrite)

        ' CInt rounds half to even, so 12.5 is written as 12 and 13.5 as 14.
        strWrite = "OVER-LIMIT-PERC = " & CInt(OVER_LIMIT_PERC)
        oWrite.WriteLine(strWrite)

        strWrite = "INTERNAL-BLINDS = " & INTERNAL_BLINDSToString(INTERNAL_BLINDS)
        oWrite.WriteLine(strWrite)

        strWrite = " .."
        oWrite.WriteLine(strWrite)


    End Sub

    ''' <summary>
    ''' Records the Boolean and Single values as stored, so the flags stay Booleans and the
    ''' percentage keeps its fraction.
    ''' </summary>
    Public Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("SOLAR_GAIN_OVER_LIMIT", SOLAR_GAIN_OVER_LIMIT)
        node.Serialise("OVER_LIMIT_PERC", OVER_LIMIT_PERC)
        node.Serialise("INTERNAL_BLINDS", INTERNAL_BLINDS)
        node.Serialise("strName", strName)
    End Sub

End Class
