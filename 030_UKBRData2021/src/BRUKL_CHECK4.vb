' Holds one text value and writes it as a CHECK4 block in the check file, alongside Clone and
' Serialise.
Imports System.IO
Imports TPDx2021

Public Class BRUKL_CHECK4
    Implements IXmlSerialise

    Public Property Q50_INF As String = "5"

    Public Sub New()

    End Sub

    Public Sub Clone(newBRUKL_CHECK4 As BRUKL_CHECK4)
        newBRUKL_CHECK4.Q50_INF = Q50_INF
    End Sub

    Public Sub WriteCheck(oWrite As System.IO.StreamWriter)
        Dim strWrite As String
        strWrite = ""
        strWrite = "" + Chr(34) & "CHECK4" & Chr(34) & " = CHECK4"
        oWrite.WriteLine(strWrite)
        ' CDbl then "0.00" turns the default "5" into "5.00", but text that is not a number makes
        ' CDbl throw.
        strWrite = "Q50-INF = " + Format(CDbl(Q50_INF), "0.00")
        oWrite.WriteLine(strWrite)
        strWrite = " .."
        oWrite.WriteLine(strWrite)
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Q50_INF", Q50_INF)
    End Sub


End Class
