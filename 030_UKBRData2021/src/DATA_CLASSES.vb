' Holds result records and writes them out in two forms: a keyword text block or CSV report for
' people and downstream tools, and an XML form through XmlWrapper. The equivalent SFP results form
' a tree in which EquivalentSFP owns SystemData items and each SystemData owns FanData rows.
' WriteFile and Serialise both walk that tree from the top down, so each level writes its own
' fields and then hands the same writer or node to its children. The file also has a
' value-by-value comparison of heat generator fuel settings, a straight-line interpolation helper,
' and a hot water demand total with a fixed threshold test.
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports TPDx2021

''' <summary>
''' Class representing EPC recommendation data for the XML output format
''' </summary>
''' <remarks>This may change in the future. If so, could be a subclass for each type of rec</remarks>
Public Class EPC_RECOMMENDATION
    Implements IXmlSerialise

    'common data
    ''' <summary>
    ''' Recommendation category
    ''' </summary>
    Public Property CATEGORY As epcRecommendationType
    ''' <summary>
    ''' Code type - code or free-form text
    ''' </summary>
    Public Property CODE As epcRecommendationCode = epcRecommendationCode.User
    ''' <summary>
    ''' Recommendation code or free-form text
    ''' </summary>
    Public Property REC_SOURCE As epcRecSource
    ''' <summary>
    ''' Recommendation free-form text
    ''' </summary>
    Public Property REC_TEXT As String = ""
    ''' <summary>
    ''' User defined comment on recommendation
    ''' </summary>
    Public Property REC_COMMENT As String = ""
    ''' <summary>
    ''' Energy Impact
    ''' </summary>
    Public Property ENERGY_IMPACT As epcImpact = epcImpact.UNKNOWN
    ''' <summary>
    ''' Energy or cost type
    ''' </summary>
    Public Property ENERGY_IMPACT_SC As epcSC
    ''' <summary>
    ''' CO2 impact
    ''' </summary>
    Public Property CO2_IMPACT As epcImpact = epcImpact.UNKNOWN
    ''' <summary>
    ''' CO2 impact type
    ''' </summary>
    Public Property CO2_IMPACT_SC As epcSC
    ''' <summary>
    ''' Category for pay back
    ''' </summary>
    Public Property PAY_BACK As epcPayBack = epcPayBack.UNKNOWN
    ''' <summary>
    ''' Numeric value of pay back
    ''' </summary>
    Public Property PAY_BACK_NUM As Integer
    ''' <summary>
    ''' Pay Back energy or cost type
    ''' </summary>
    Public Property PAY_BACK_SC As epcSC
    ''' <summary>
    ''' Save CO2 as category
    ''' </summary>
    Public Property CO2_SAVE_POUND As epcSave = epcSave.UNKNOWN
    ''' <summary>
    ''' Save CO2 energy or cost type
    ''' </summary>
    Public Property CO2_SAVE_POUND_SC As epcSC
    ''' <summary>
    ''' Object reference type
    ''' </summary>
    Public Property REF_OBJECT_TYPE As epcRefObjectType = epcRefObjectType.WHOLE_BUILDING
    ''' <summary>
    ''' Object reference free-form text
    ''' </summary>
    Public Property REF_OBJECT As String
    ''' <summary>
    ''' Object reference ISBEM ID
    ''' </summary>
    Public Property REF_OBJECT_ISBEM_ID As String


    ''' <summary>
    ''' Copies every property into a target object the caller has already created, rather than
    ''' returning a new one, so the argument must not be Nothing. Strings are copied as references,
    ''' which is harmless because .NET strings are immutable.
    ''' </summary>
    Public Sub Clone(ByVal newEPC_RECOMMENDATION As EPC_RECOMMENDATION)

        newEPC_RECOMMENDATION.CATEGORY = CATEGORY
        newEPC_RECOMMENDATION.CODE = CODE
        newEPC_RECOMMENDATION.REC_SOURCE = REC_SOURCE
        newEPC_RECOMMENDATION.REC_TEXT = REC_TEXT
        newEPC_RECOMMENDATION.REC_COMMENT = REC_COMMENT
        newEPC_RECOMMENDATION.ENERGY_IMPACT = ENERGY_IMPACT
        newEPC_RECOMMENDATION.ENERGY_IMPACT_SC = ENERGY_IMPACT_SC
        newEPC_RECOMMENDATION.CO2_IMPACT = CO2_IMPACT
        newEPC_RECOMMENDATION.CO2_IMPACT_SC = CO2_IMPACT_SC
        newEPC_RECOMMENDATION.PAY_BACK = PAY_BACK
        newEPC_RECOMMENDATION.PAY_BACK_NUM = PAY_BACK_NUM
        newEPC_RECOMMENDATION.PAY_BACK_SC = PAY_BACK_SC
        newEPC_RECOMMENDATION.CO2_SAVE_POUND = CO2_SAVE_POUND
        newEPC_RECOMMENDATION.CO2_SAVE_POUND_SC = CO2_SAVE_POUND_SC
        newEPC_RECOMMENDATION.REF_OBJECT_TYPE = REF_OBJECT_TYPE
        newEPC_RECOMMENDATION.REF_OBJECT = REF_OBJECT
        newEPC_RECOMMENDATION.REF_OBJECT_ISBEM_ID = REF_OBJECT_ISBEM_ID

    End Sub

    ''' <summary>
    ''' Writes one recommendation as a keyword block. It opens with the quoted name line, then
    ''' writes one "KEY = value" line per field, with keys using hyphens where the property names
    ''' use underscores. A " .." line closes the block. Enum values are turned into file codes by
    ''' the Recommendation*ToString helpers.
    ''' </summary>
    Public Sub WriteComponent(ByVal oWrite As IO.StreamWriter)


        Dim stg As String = ""
        stg = """" & "RECOMMENDATION" & """ = RECOMMENDATION"
        oWrite.WriteLine(stg)

        stg = "CATEGORY = " & RecommendationCategoryToString(CATEGORY)
        oWrite.WriteLine(stg)

        stg = "CODE = " & RecommendationCodeToCodeString(CODE)
        oWrite.WriteLine(stg)

        stg = "REC-SOURCE = " & RecommendationSourceToCodeString(REC_SOURCE)
        oWrite.WriteLine(stg)

        ' Free-form text only matters for user-defined recommendations, so for any other CODE the
        ' REC-TEXT line is left out of the block entirely.
        If CODE = epcRecommendationCode.User Then
            stg = "REC-TEXT = " & Chr(34) & REC_TEXT & Chr(34)
            oWrite.WriteLine(stg)

        End If

        ' The comment is always written, wrapped in Chr(34) quotes, even when it is empty; an
        ' empty comment comes out as REC-COMMENT = "".
        stg = "REC-COMMENT = " & Chr(34) & REC_COMMENT & Chr(34)
        oWrite.WriteLine(stg)

        stg = "ENERGY-IMPACT = " & RecommendationImpactToString(ENERGY_IMPACT)
        oWrite.WriteLine(stg)

        stg = "ENERGY-IMPACT-SC = " & RecommendationSCToCodeString(ENERGY_IMPACT_SC)
        oWrite.WriteLine(stg)

        stg = "CO2-IMPACT = " & RecommendationImpactToString(CO2_IMPACT)
        oWrite.WriteLine(stg)

        stg = "CO2-IMPACT-SC = " & RecommendationSCToCodeString(CO2_IMPACT_SC)
        oWrite.WriteLine(stg)

        stg = "PAY-BACK = " & RecommendationPaybackToString(PAY_BACK)
        oWrite.WriteLine(stg)

        ' The integer is joined into the line as its plain number, for example 5 gives
        ' "PAY-BACK-NUM = 5".
        stg = "PAY-BACK-NUM = " & PAY_BACK_NUM
        oWrite.WriteLine(stg)

        stg = "PAY-BACK-SC = " & RecommendationSCToCodeString(PAY_BACK_SC)
        oWrite.WriteLine(stg)

        stg = "CO2-SAVE-POUND = " & RecommendationSaveToString(CO2_SAVE_POUND)
        oWrite.WriteLine(stg)

        stg = "CO2-SAVE-POUND-SC = " & RecommendationSCToCodeString(CO2_SAVE_POUND_SC)
        oWrite.WriteLine(stg)

        stg = "REF-OBJECT-TYPE = " & RecommendationRefObjectToString(REF_OBJECT_TYPE)
        oWrite.WriteLine(stg)

        stg = " .."
        oWrite.WriteLine(stg)

    End Sub

#Region "XmlSerialise"

    ''' <summary>
    ''' Writes the same fields for the XML form, using each property name as the element name. The
    ''' enums go through SerialiseEnum with their own type argument, and the strings and integer go
    ''' through Serialise.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum(Of epcRecommendationType)("CATEGORY", CATEGORY)
        node.SerialiseEnum(Of epcRecommendationCode)("CODE", CODE)
        node.SerialiseEnum(Of epcRecSource)("REC_SOURCE", REC_SOURCE)
        node.Serialise("REC_TEXT", REC_TEXT)
        node.Serialise("REC_COMMENT", REC_COMMENT)
        node.SerialiseEnum(Of epcImpact)("ENERGY_IMPACT", ENERGY_IMPACT)
        node.SerialiseEnum(Of epcSC)("ENERGY_IMPACT_SC", ENERGY_IMPACT_SC)
        node.SerialiseEnum(Of epcImpact)("CO2_IMPACT", CO2_IMPACT)
        node.SerialiseEnum(Of epcSC)("CO2_IMPACT_SC", CO2_IMPACT_SC)
        node.SerialiseEnum(Of epcPayBack)("PAY_BACK", PAY_BACK)
        node.Serialise("PAY_BACK_NUM", PAY_BACK_NUM)
        node.SerialiseEnum(Of epcSC)("PAY_BACK_SC", PAY_BACK_SC)
        node.SerialiseEnum(Of epcSave)("CO2_SAVE_POUND", CO2_SAVE_POUND)
        node.SerialiseEnum(Of epcSC)("CO2_SAVE_POUND_SC", CO2_SAVE_POUND_SC)
        node.SerialiseEnum(Of epcRefObjectType)("REF_OBJECT_TYPE", REF_OBJECT_TYPE)
        node.Serialise("REF_OBJECT", REF_OBJECT)
        node.Serialise("REF_OBJECT_ISBEM_ID", REF_OBJECT_ISBEM_ID)

    End Sub

#End Region 'XmlSerialise 

End Class

''' <summary>
''' Top of the equivalent SFP results tree; it collects one SystemData per system and produces both
''' the CSV report and the XML form.
''' </summary>
Public Class EquivalentSFP
    Implements IXmlSerialise

    Public Property SystemDataCol As New Collection(Of SystemData)

#Region " Methods"


    ''' <summary>
    ''' Builds the CSV path by putting "Equivalent SFP.csv" in place of the TPD file name within the
    ''' TPD file path. For example, proj\model.tpd becomes proj\Equivalent SFP.csv. It writes a
    ''' three-line header, then each system preceded by two blank lines, and afterwards tries to
    ''' open the finished file.
    ''' </summary>
    Public Sub WriteFile(ByVal fs As FileSet)

        Try
            fs.ResultSet.EquivalentSFPFile.FilePath = Replace(fs.ParentRun.ActualFileSet.TPDFile.FilePath, fs.ParentRun.ActualFileSet.TPDFile.FileName, "Equivalent SFP.csv")
            Using oWrite As IO.StreamWriter = New IO.StreamWriter(fs.ResultSet.EquivalentSFPFile.FilePath)

            Dim strS As String
            strS = "This file contains the DSM calculated equivalent SFP values. "
            oWrite.WriteLine(strS)
            strS = "These values are required as input for use with the SBEM method"
            oWrite.WriteLine(strS)
            strS = "to accurately model fan energy. "
            oWrite.WriteLine(strS)

            For Each sysData As SystemData In SystemDataCol
                oWrite.WriteLine("")
                oWrite.WriteLine("")
                sysData.WriteData(oWrite)
            Next

            End Using

        Catch ex As Exception    ' Got error
            ' A failure while building the path or writing the file is only shown in a message
            ' box, so execution goes on to the open step below.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try

        ' The file is opened only when FileAccess.TryOpenFile returns True and the file exists.
        ' Process.Start hands the path to the program associated with the .csv extension, and any
        ' error it raises is silently dropped.
        If FileAccess.TryOpenFile(fs.ResultSet.EquivalentSFPFile.FilePath) = True Then
            Try
                If System.IO.File.Exists(fs.ResultSet.EquivalentSFPFile.FilePath) = True Then
                    System.Diagnostics.Process.Start(fs.ResultSet.EquivalentSFPFile.FilePath)
                End If
            Catch ex2 As Exception    ' Got error
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Empties each system's fan list before emptying the system list itself. Any other code still
    ''' holding one of these SystemData objects will therefore see no fan rows either.
    ''' </summary>
    Public Sub ClearData()

        For Each data As SystemData In SystemDataCol
            data.FanDataCol.Clear()
        Next

        SystemDataCol.Clear()

    End Sub

    ''' <summary>
    ''' Write results to XML document
    ''' </summary>
    ''' <param name="node">XMLWrapper</param>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("SystemDataCol", SystemDataCol)
    End Sub


#End Region


End Class

''' <summary>
''' One system's section of the SFP report; it holds the system-level figures as text and owns the
''' per-zone FanData rows.
''' </summary>
Public Class SystemData
    Implements IXmlSerialise

    Public Property FanDataCol As New Collection(Of FanData)

#Region "Properties"

    Public Property Name As String = ""

    Public Property Type As String = ""

    Public Property Area As String = ""

    Public Property SBEMAnnualFanEnergy As String = ""

    Public Property DSMAnnualFanEnergy As String = ""

#End Region

#Region " Methods"


    ''' <summary>
    ''' Writes four label-and-value lines, with both annual fan energy figures on the same line,
    ''' then a blank line, the zone table heading and one row per FanData. Values are written
    ''' unquoted, so a comma inside a value would split it into extra CSV columns.
    ''' </summary>
    Public Sub WriteData(ByVal oWrite As IO.StreamWriter)

        Dim stg As String = ""

        stg = "System Name, " & Name
        oWrite.WriteLine(stg)
        stg = "System Type, " & Type
        oWrite.WriteLine(stg)
        stg = "Area, " & Area
        oWrite.WriteLine(stg)
        stg = "SBEM Annual Fan Energy (kWh), " & SBEMAnnualFanEnergy & ", DSM Annual Fan Energy (kWh), " & DSMAnnualFanEnergy
        oWrite.WriteLine(stg)
        oWrite.WriteLine("")

        stg = "Zone Name, Central Fan SFP (w/l/s), Terminal Fan SFP (w/l/s), Equivalent Central Fan SFP (w/l/s), Equivalent Terminal Fan SFP (w/l/s)"
        oWrite.WriteLine(stg)
        For Each FD As FanData In FanDataCol
            FD.WriteData(oWrite)
        Next

    End Sub

    ''' <summary>
    ''' Write results to XML document
    ''' </summary>
    ''' <param name="node">XMLWrapper</param>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", Name)
        node.Serialise("Type", Type)
        node.Serialise("Area", Area)
        node.Serialise("SBEMAnnualFanEnergy", SBEMAnnualFanEnergy)
        node.Serialise("DSMAnnualFanEnergy", DSMAnnualFanEnergy)
        node.Serialise("FanDataCol", FanDataCol)
    End Sub

#End Region

End Class

''' <summary>
''' One zone row of the SFP table. Every value starts as "-", so a figure that was never filled in
''' shows up as a dash in the CSV rather than an empty cell.
''' </summary>
Public Class FanData
    Implements IXmlSerialise

#Region "Properties"

    Public Property ZoneName As String = "-"

    Public Property CentralFanSFP As String = "-"

    Public Property TerminalFanSFP As String = "-"

    Public Property EquivalentCentralFanSFP As String = "-"

    Public Property EquivalentTerminalFanSFP As String = "-"

#End Region

#Region " Methods"


    ''' <summary>
    ''' Writes the five values as one comma-separated row in the same column order as the heading
    ''' SystemData writes, so the two must be changed together.
    ''' </summary>
    Public Sub WriteData(ByVal oWrite As IO.StreamWriter)

        Dim stg As String = ""
        stg = ZoneName & ", " & CentralFanSFP & ", " & TerminalFanSFP & ", " & EquivalentCentralFanSFP & ", " & EquivalentTerminalFanSFP
        oWrite.WriteLine(stg)

    End Sub

    ''' <summary>
    ''' Write results to XML document
    ''' </summary>
    ''' <param name="node">XMLWrapper</param>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("ZoneName", ZoneName)
        node.Serialise("CentralFanSFP", CentralFanSFP)
        node.Serialise("TerminalFanSFP", TerminalFanSFP)
        node.Serialise("EquivalentCentralFanSFP", EquivalentCentralFanSFP)
        node.Serialise("EquivalentTerminalFanSFP", EquivalentTerminalFanSFP)
    End Sub

#End Region

End Class

''' <summary>
''' Describes one heating generator's fuel source, seasonal performance, capacity and heat pump
''' flags, so that two generators can be compared field by field.
''' </summary>
Public Class HeatingGeneratorFuelType
#Region "Properties"

    Public Property NotFuelSource As IFuelSource
    Public Property NotGeneratorSCoP As Double
    Public Property Capacity As Double
    Public Property ElectricHeatPump As Boolean
    Public Property NonElectricHeatPump As Boolean

#End Region

#Region " Methods"

    ''' <summary>
    ''' True when either heat pump flag is set, whichever kind of heat pump it is.
    ''' </summary>
    Public ReadOnly Property IsHeatPump As Boolean
        Get
            Return (ElectricHeatPump Or NonElectricHeatPump)
        End Get
    End Property

    ''' <summary>
    ''' Returns False at the first field that differs and True only when all checked fields match.
    ''' The Double values are compared exactly, so 3.0 and 3.0000001 count as different. If either
    ''' object's NotFuelSource is Nothing, reading .Type throws a NullReferenceException.
    ''' </summary>
    Public Function IsEqual(ByVal genFuelType As HeatingGeneratorFuelType) As Boolean

        If NotFuelSource.Type <> genFuelType.NotFuelSource.Type Then
            Return False
        ElseIf NotFuelSource.CO2Factor <> genFuelType.NotFuelSource.CO2Factor Then
            Return False
        ElseIf NotFuelSource.CO2Factor <> genFuelType.NotFuelSource.CO2Factor Then
            Return False
        ElseIf NotGeneratorSCoP <> genFuelType.NotGeneratorSCoP Then
            Return False
        ElseIf Capacity <> genFuelType.Capacity Then
            Return False
        ElseIf ElectricHeatPump <> genFuelType.ElectricHeatPump Then
            Return False
        ElseIf NonElectricHeatPump <> genFuelType.NonElectricHeatPump Then
            Return False
        Else
            Return True
        End If


    End Function

#End Region

#Region " Shared Functions"

    ''' <summary>
    ''' Returns y on the straight line through (x0, y0) and (x1, y1). For example, x0=0, x1=10,
    ''' y0=100, y1=200 and x=2.5 gives (2.5*200 + 7.5*100)/10 = 125. An x outside x0..x1 is
    ''' extrapolated along the same line. If x0 equals x1, the Double division by zero yields
    ''' Infinity or NaN instead of throwing.
    ''' </summary>
    Public Shared Function LinearInterpolation(ByVal x0 As Double, _
                                               ByVal x1 As Double, _
                                               ByVal y0 As Double, _
                                               ByVal y1 As Double, _
                                               ByVal x As Double) As Double
        Return ((x - x0) * y1 + (x1 - x) * y0) / (x1 - x0)



    End Function

#End Region

End Class

#Region " HWS Demand"

''' <summary>
''' Holds twelve hot water demand values given in argument order, and answers questions about their
''' total.
''' </summary>
Public Class HWS_Demand

    Private _HWS_Demand() As Double

    Public Sub New(ByVal hws1 As Double, ByVal hws2 As Double, ByVal hws3 As Double, ByVal hws4 As Double, ByVal hws5 As Double, _
        ByVal hws6 As Double, ByVal hws7 As Double, ByVal hws8 As Double, ByVal hws9 As Double, ByVal hws10 As Double, _
        ByVal hws11 As Double, ByVal hws12 As Double)

        ' An upper bound of 12 gives thirteen slots, 0 to 12. Slot 12 is never assigned and stays
        ' 0, so it adds nothing to the sum.
        ReDim _HWS_Demand(12)
        _HWS_Demand(0) = hws1
        _HWS_Demand(1) = hws2
        _HWS_Demand(2) = hws3
        _HWS_Demand(3) = hws4
        _HWS_Demand(4) = hws5
        _HWS_Demand(5) = hws6
        _HWS_Demand(6) = hws7
        _HWS_Demand(7) = hws8
        _HWS_Demand(8) = hws9
        _HWS_Demand(9) = hws10
        _HWS_Demand(10) = hws11
        _HWS_Demand(11) = hws12

    End Sub

    ''' <summary>
    ''' Adds up every array element, which equals the sum of the twelve constructor arguments.
    ''' </summary>
    Public Function GetAnnualHWSDemand() As Double
        Return _HWS_Demand.Sum
    End Function

    ''' <summary>
    ''' The test is strictly greater than 200. For example, twelve values of 17 total 204 and return
    ''' True, while a total of exactly 200 returns False.
    ''' </summary>
    Public Function IsHighDHWDemand() As Boolean
        If GetAnnualHWSDemand() > 200 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class

#End Region
