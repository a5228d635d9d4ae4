' Groups the fan rows of one system and writes them as a CSV block: four label, value rows, a
' blank line, a column header, then one row for each FanData through FanData.WriteData. Serialise
' stores the same values and the fan collection through an XmlWrapper node.
Imports TPDx
Imports EDSL.Controls
Imports Karvonite40
Imports System.IO
Imports System.Environment
Imports System.Windows.Forms
Imports System.Collections.ObjectModel

Public Class SystemData
    Implements IXmlSerialise
    Public Sub WriteData(oWrite As System.IO.StreamWriter)
        Dim oneline As String = ""

        oneline = "System Name, " & Me.Name
        oWrite.WriteLine(oneline)

        oneline = "System Type, " & Me.Type
        oWrite.WriteLine(oneline)

        oneline = "Area, " & Me.Area
        oWrite.WriteLine(oneline)

        ' SBEM and DSM fan energies share one row as two label, value pairs.
        oneline = "SBEM Annual Fan Energy (kWh), " & Me.SBEMAnnualFanEnergy & ", DSM Annual Fan Energy (kWh), " & Me.DSMAnnualFanEnergy
        oWrite.WriteLine(oneline)

        oWrite.WriteLine("")

        oneline = "Zone Name, Central Fan SFP (w/l/s), Terminal Fan SFP (w/l/s), Equivalent Central Fan SFP (w/l/s), Equivalent Terminal Fan SFP (w/l/s)"
        oWrite.WriteLine(oneline)

        ' An empty FanDataCol leaves the block ending at the header row.
        For Each fan As FanData In Me.FanDataCol
            fan.WriteData(oWrite)
        Next

    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", Name)
        node.Serialise("Type", Type)
        node.Serialise("Area", Area)
        node.Serialise("SBEMAnnualFanEnergy", SBEMAnnualFanEnergy)
        node.Serialise("DSMAnnualFanEnergy", DSMAnnualFanEnergy)
        node.Serialise(Of FanData)("FanDataCol", FanDataCol)

    End Sub

    Public Property FanDataCol As New Collection(Of FanData)

    ''' <summary>
    ''' All values are strings, so they are written exactly as stored, with no numeric formatting.
    ''' </summary>
    Public Property Name As String = ""

    Public Property Type As String = ""

    Public Property Area As String = ""

    Public Property SBEMAnnualFanEnergy As String = ""

    Public Property DSMAnnualFanEnergy As String = ""

End Class
