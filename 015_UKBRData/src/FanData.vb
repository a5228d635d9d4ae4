' Holds one zone's fan SFP values as strings and either writes them as one CSV row, in the column
' order of the header that SystemData writes, or stores them through an XmlWrapper node.
Imports TPDx
Imports EDSL.Controls
Imports Karvonite40
Imports System.IO
Imports System.Environment
Imports System.Windows.Forms


Public Class FanData
    Implements IXmlSerialise
    Public Sub WriteData(oWrite As System.IO.StreamWriter)
        Dim oneline As String = ""

        ' Fields are joined with comma and space in header order. Unset fields keep their "-"
        ' default, so a new instance writes -, -, -, -, -.
        oneline = Me.ZoneName & ", " & Me.CentralFanSFP & ", " & Me.TerminalFanSFP & ", " & Me.EquivalentCentralFanSFP & ", " & Me.EquivalentTerminalFanSFP
        oWrite.WriteLine(oneline)

    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("ZoneName", ZoneName)
        node.Serialise("CentralFanSFP", CentralFanSFP)
        node.Serialise("TerminalFanSFP", TerminalFanSFP)
        node.Serialise("EquivalentCentralFanSFP", EquivalentCentralFanSFP)
        node.Serialise("EquivalentTerminalFanSFP", EquivalentTerminalFanSFP)
    End Sub

    Public Property ZoneName As String = "-"

    Public Property CentralFanSFP As String = "-"

    Public Property TerminalFanSFP As String = "-"

    Public Property EquivalentCentralFanSFP As String = "-"

    Public Property EquivalentTerminalFanSFP As String = "-"

End Class
