' Builds the input for the external EPCgen tool and then runs it. WriteFile renders the general,
' EPC, project and recommendation sections, the actual, notional and reference building data each
' followed by its HVAC entries, and the air-con questionnaire as "KEY = value" blocks into an
' "_epc.inp" file beside the TPD file. RunEPCGen clears stale certificate PDFs, writes EPCgen.ini
' through generateEPC_INI, launches EPCgen hidden and opens the resulting certificate.
' generateEPC_INI reads the input path that WriteFile sets on the FileSet, so WriteFile must run
' first. Each class also saves its fields through XmlWrapper under fixed keys.
Imports System.IO
Imports System.Collections.ObjectModel
Imports TPDx
Imports System.Xml.Serialization

Public Class EPC
    Implements IXmlSerialise

    Private GENERALField As EPC_GENERAL = New EPC_GENERAL()

    Private AIR_CON_QUESTIONNAIREField As EPC_AIR_CON_QUESTIONNAIRE = New EPC_AIR_CON_QUESTIONNAIRE()

    Private EPCField As EPC_EPC = New EPC_EPC()

    Private REC_PROJECTField As EPC_REC_PROJECT = New EPC_REC_PROJECT()

    ''' <summary>
    ''' Three building data sets share one type; WriteFile writes them in the order actual,
    ''' notional, reference.
    ''' </summary>
    Private Building_DataActualField As BRUKL_BUILDING_DATA = New BRUKL_BUILDING_DATA()

    Private Building_DataNotionalField As BRUKL_BUILDING_DATA = New BRUKL_BUILDING_DATA()

    Private Building_DataReferenceField As BRUKL_BUILDING_DATA = New BRUKL_BUILDING_DATA()

    ''' <summary>
    ''' Holds HVAC entries for all three building data sets together; WriteFile picks them out by
    ''' buildingType.
    ''' </summary>
    Private HVAC_SYSTEM_DATAColField As Collection(Of BRUKL_HVAC_SYSTEM_DATA) = New Collection(Of BRUKL_HVAC_SYSTEM_DATA)()

    ''' <summary>
    ''' Recommendations are written in collection order, after the project section and before the
    ''' building data.
    ''' </summary>
    Private RECOMMENDATIONColField As Collection(Of EPC_RECOMMENDATION) = New Collection(Of EPC_RECOMMENDATION)()

    ''' <summary>
    ''' Passed to EPCgen as "eac=" plus this text, but only when HaveEACField is True.
    ''' </summary>
    Private EPCGEN_EACField As String

    Private HaveEACField As Boolean


    ''' <summary>
    ''' Defaults to False; in this class it, the user name and EPCGEN_PPSField are read and written
    ''' only by Serialise.
    ''' </summary>
    Private ProxyServerHasPasswordField As Boolean = False

    Private EPCGEN_PPS_UserNameField As String

    Private EPCGEN_PPSField As String

    Public Property HaveEAC As Boolean
        Get
            Return HaveEACField
        End Get
        Set(value As Boolean)
            HaveEACField = value
        End Set
    End Property

    Public Property EPCGEN_EAC As String

        Get
            Return EPCGEN_EACField
        End Get
        Set(value As String)
            EPCGEN_EACField = value
        End Set
    End Property

    Public Property REC_PROJECT As EPC_REC_PROJECT

        Get
            Return REC_PROJECTField
        End Get
        Set(value As EPC_REC_PROJECT)
            REC_PROJECTField = value
        End Set
    End Property

    Public Property EPC As EPC_EPC
        Get
            Return EPCField
        End Get
        Set(value As EPC_EPC)
            EPCField = value
        End Set
    End Property

    Public Property GENERAL As EPC_GENERAL
        Get
            Return GENERALField
        End Get
        Set(value As EPC_GENERAL)
            GENERALField = value
        End Set
    End Property

    Public Property RECOMMENDATIONCol As Collection(Of EPC_RECOMMENDATION)
        Get
            Return RECOMMENDATIONColField
        End Get
        Set(value As Collection(Of EPC_RECOMMENDATION))
            RECOMMENDATIONColField = value
        End Set
    End Property

    Public Property HVAC_SYSTEM_DATACol As Collection(Of BRUKL_HVAC_SYSTEM_DATA)
        Get
            Return HVAC_SYSTEM_DATAColField
        End Get
        Set(value As Collection(Of BRUKL_HVAC_SYSTEM_DATA))
            HVAC_SYSTEM_DATAColField = value
        End Set
    End Property

    Public Property AIR_CON_QUESTIONNAIRE As EPC_AIR_CON_QUESTIONNAIRE
        Get
            Return AIR_CON_QUESTIONNAIREField
        End Get
        Set(value As EPC_AIR_CON_QUESTIONNAIRE)
            AIR_CON_QUESTIONNAIREField = value
        End Set
    End Property


    Public Property Building_DataActual As BRUKL_BUILDING_DATA
        Get
            Return Building_DataActualField
        End Get
        Set(value As BRUKL_BUILDING_DATA)
            Building_DataActualField = value
        End Set
    End Property

    Public Property Building_DataNotional As BRUKL_BUILDING_DATA
        Get
            Return Building_DataNotionalField
        End Get
        Set(value As BRUKL_BUILDING_DATA)
            Building_DataNotionalField = value
        End Set
    End Property

    Public Property Building_DataReference As BRUKL_BUILDING_DATA
        Get
            Return Building_DataReferenceField
        End Get
        Set(value As BRUKL_BUILDING_DATA)
            Building_DataReferenceField = value
        End Set
    End Property


    ''' <summary>
    ''' Any exception, such as a locked or unwritable path, is shown in a message box and not
    ''' rethrown, so the caller cannot tell whether the input file was completed.
    ''' </summary>
    Public Sub WriteFile(fs As FileSet, regType As BuildingRegulationType)
        Try
            ' The TPD path is rewritten case-insensitively, so "C:\Jobs\Office.TPD" becomes
            ' "C:\Jobs\Office_epc.inp"; storing it on fs is what lets generateEPC_INI later tell
            ' EPCgen where the input is.
            fs.EPCIMPFile.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc" & ".inp", , , CompareMethod.Text)

            ' Append is False, so each run replaces the previous input file; Encoding.Default
            ' writes in the system ANSI code page.
            Using oWrite As New StreamWriter(fs.EPCIMPFile.FilePath, False, System.Text.Encoding.Default)

            Dim oHVACSummaryResults As BRUKL_HVAC_SYSTEM_DATA

            ' The section order here sets the layout EPCgen reads: general, EPC, project,
            ' recommendations, building data with HVAC, then the questionnaire.
            GENERAL.WriteComponent(oWrite)
            EPC.WriteComponent(oWrite)
            REC_PROJECT.WriteComponent(oWrite)


            For Each toRecommendation As EPC_RECOMMENDATION In RECOMMENDATIONCol
                toRecommendation.WriteComponent(oWrite)
            Next


            ' Each building data block is followed directly by the HVAC entries of the same
            ' buildingType; the collection is scanned three times, and an entry whose buildingType
            ' is none of the three is never written.
            Building_DataActual.WriteOutData(oWrite)

            For Each oHVACSummaryResults In HVAC_SYSTEM_DATACol
                If oHVACSummaryResults.buildingType = epcAnalysis.ACTUAL Then
                    oHVACSummaryResults.WriteCheck(oWrite)
                End If
            Next


            Building_DataNotional.WriteOutData(oWrite)

            For Each oHVACSummaryResults In HVAC_SYSTEM_DATACol
                If oHVACSummaryResults.buildingType = epcAnalysis.NOTIONAL Then
                    oHVACSummaryResults.WriteCheck(oWrite)
                End If
            Next


            Building_DataReference.WriteOutData(oWrite)

            For Each oHVACSummaryResults In HVAC_SYSTEM_DATACol
                If oHVACSummaryResults.buildingType = epcAnalysis.REFERENCE Then
                    oHVACSummaryResults.WriteCheck(oWrite)
                End If
            Next

            ' Written last, after the reference HVAC entries.
            AIR_CON_QUESTIONNAIRE.WriteComponent(oWrite)

            oWrite.Close()
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, , "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Needs WriteFile to have run first, because the INI it writes names fs.EPCIMPFile.FilePath;
    ''' FileDetails.ProjectDirectory is concatenated without a separator, so it must already end in
    ''' one.
    ''' </summary>
    Public Sub RunEPCGen(fs As FileSet, myProj As Project)
        Dim EPCGenPath As String
        Dim oEPCShell As String
        Dim oEPCParams As String
        ' One counter serves all four wait loops and is reset only when it reaches 10, so if the
        ' first loop stops at 4 the next loop shows its message after 6 more seconds, not 10.
        Dim iRetry As Integer = 0
        ' CodeBase is a file URI, and LocalPath turns it into a local path. EPCgen is therefore
        ' looked for beside this assembly, not in the working directory.
        Dim strAppPath As String = Path.GetDirectoryName(New Uri(
   System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath)

        ' Both ends are tested because CodeBase may yield either separator style.
        If Not (strAppPath.EndsWith("\") Or strAppPath.EndsWith("/")) Then
            strAppPath = strAppPath & Path.DirectorySeparatorChar
        End If

        ' The folder keeps a trailing separator, so appending the exe name gives, for example,
        ' "C:\App\EPCgen\EPCgen.exe".
        EPCGenPath = Path.Combine(strAppPath, "EPCgen" & Path.DirectorySeparatorChar)

        oEPCShell = EPCGenPath & "EPCgen.exe"

        ' The INI path is quoted so a project directory with spaces stays one argument; it must
        ' match the name generateEPC_INI creates.
        oEPCParams = " /I " & Chr(34) & FileDetails.ProjectDirectory & "EPCgen.ini" & Chr(34)

        ' Each output name comes from the TPD path, so "Office.tpd" gives "Office_epc[epc].pdf",
        ' "Office_epc[rec].pdf", "Office_epc[srec].pdf" and "Office_epc[epcw].pdf".
        fs.ResultSet.EPCPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[epc].pdf", , , CompareMethod.Text)
        fs.ResultSet.EPCRECPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[rec].pdf", , , CompareMethod.Text)
        fs.ResultSet.EPCSRECPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[srec].pdf", , , CompareMethod.Text)
        fs.ResultSet.EPCEPCWPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[epcw].pdf", , , CompareMethod.Text)
        ' The error and log names do not depend on the TPD name, so every TPD in the same project
        ' directory shares them.
        fs.ResultSet.EPCERR.FilePath = FileDetails.ProjectDirectory & "_EPC" & ".err"
        fs.ResultSet.EPCLOG.FilePath = FileDetails.ProjectDirectory & "gen" & ".log"


        ' An existing certificate is deleted before the run so that its presence afterwards proves
        ' EPCgen produced it; while a viewer holds it open the loop polls every second and never
        ' gives up, repeating the message box every 10 polls.
        If File.Exists(fs.ResultSet.EPCPDF.FilePath) Then
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCPDF.FilePath)
                Threading.Thread.Sleep(1000)
                iRetry = iRetry + 1
                If iRetry = 10 Then
                    MsgBox("EPC document already open - it must be closed before continuing.", , "Error")
                    iRetry = 0
                End If
            End While

            File.Delete(fs.ResultSet.EPCPDF.FilePath)

            ' Waits until the file is really gone, polling every 5 seconds, so the later existence
            ' check cannot see the old copy.
            While File.Exists(fs.ResultSet.EPCPDF.FilePath)
                Threading.Thread.Sleep(5000)
            End While
        End If

        ' Same wait, delete and confirm sequence for the recommendations PDF, with its own
        ' message.
        If File.Exists(fs.ResultSet.EPCRECPDF.FilePath) Then
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCRECPDF.FilePath)
                Threading.Thread.Sleep(1000)
                iRetry = iRetry + 1
                If iRetry = 10 Then
                    MsgBox("EPC Recommendations document already open - it must be closed before continuing.", , "Error")
                    iRetry = 0
                End If
            End While

            File.Delete(fs.ResultSet.EPCRECPDF.FilePath)

            While File.Exists(fs.ResultSet.EPCRECPDF.FilePath)
                Threading.Thread.Sleep(5000)
            End While
        End If


        ' Same sequence for the secondary recommendations PDF.
        If File.Exists(fs.ResultSet.EPCSRECPDF.FilePath) Then
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCSRECPDF.FilePath)
                Threading.Thread.Sleep(1000)
                iRetry = iRetry + 1
                If iRetry = 10 Then
                    MsgBox("EPC Secondary Recommendations document already open - it must be closed before continuing.", , "Error")
                    iRetry = 0
                End If
            End While

            File.Delete(fs.ResultSet.EPCSRECPDF.FilePath)

            While File.Exists(fs.ResultSet.EPCSRECPDF.FilePath)
                Threading.Thread.Sleep(5000)
            End While
        End If

        ' The Welsh certificate is cleared only on a Welsh run; on an English run a leftover Welsh
        ' PDF is left in place.
        If (EPC.EPC_LANGUAGE = epcLanguage.WELSH) AndAlso (File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath)) Then
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCEPCWPDF.FilePath)
                Threading.Thread.Sleep(1000)
                iRetry = iRetry + 1
                If iRetry = 10 Then
                    MsgBox("Welsh EPC document already open - it must be closed before continuing." & vbCrLf & vbCrLf & "EPC Gymraeg dogfen sydd eisoes ar agor - rhaid iddi fod ar gau cyn parhau.")
                    iRetry = 0
                End If
            End While

            File.Delete(fs.ResultSet.EPCEPCWPDF.FilePath)

            While File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath)
                Threading.Thread.Sleep(5000)
            End While
        End If

        ' The INI is rewritten on every run, after the old outputs are gone and before EPCgen
        ' starts.
        generateEPC_INI(EPCGenPath, FileDetails.ProjectDirectory, fs)

        ' The EAC argument follows the /I argument, for example ' /I "C:\Proj\EPCgen.ini" eac='
        ' followed by EPCGEN_EAC.
        If HaveEAC Then
            oEPCParams = oEPCParams & " eac=" & EPCGEN_EAC
        End If

        ' Shell runs EPCgen with a hidden window and waits up to 60000 ms; after that the method
        ' carries on whether or not EPCgen has finished.
        Shell(Chr(34) & oEPCShell & Chr(34) & oEPCParams, AppWinStyle.Hide, True, 60000)

        Dim bProduced As Boolean = False
        Try
            ' The English certificate, or the Welsh one on a Welsh run, counts as success, because
            ' the earlier deletions removed stale copies of these.
            bProduced = File.Exists(fs.ResultSet.EPCPDF.FilePath) Or (EPC.EPC_LANGUAGE = epcLanguage.WELSH AndAlso File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath))
            If bProduced Then

                ' Automated test runs skip opening a viewer; the clean-up of the secondary
                ' recommendations file below still runs.
                If Not (myProj.AutomatedTest) Then
                    If EPC.EPC_LANGUAGE = epcLanguage.WELSH Then
                        ' A Welsh run opens the Welsh certificate, otherwise the English one; each
                        ' is opened only if TryOpenFile succeeds, and Process.Start hands it to
                        ' the program associated with PDF files.
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EPCEPCWPDF.FilePath) Then
                            Process.Start(fs.ResultSet.EPCEPCWPDF.FilePath)
                        End If
                    Else
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EPCPDF.FilePath) Then
                            Process.Start(fs.ResultSet.EPCPDF.FilePath)
                        End If
                    End If

                End If


                If File.Exists(fs.ResultSet.EPCRECPDF.FilePath) And Not EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCRECPDF.FilePath) Then

                End If

                ' And does not short-circuit, so IsFileOpen is called even when the file does not
                ' exist; the file is deleted only when present and not open.
                If File.Exists(fs.ResultSet.EPCSRECPDF.FilePath) And Not EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCSRECPDF.FilePath) Then

                    ' EPCgen does not produce redundant recommendations document
                    File.Delete(fs.ResultSet.EPCSRECPDF.FilePath)

                End If

            Else
                ' Each of the error and log files is opened only if it exists.
                If File.Exists(fs.ResultSet.EPCERR.FilePath) Then Process.Start(fs.ResultSet.EPCERR.FilePath)
                If File.Exists(fs.ResultSet.EPCLOG.FilePath) Then Process.Start(fs.ResultSet.EPCLOG.FilePath)
            End If
        Catch ex As Exception
            ' Only a failed run is reported; a viewer failing on a produced certificate is not.
            If Not bProduced Then MsgBox(ex.Message, , "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Writes three lines in a fixed order: the EPCgen folder, the path of the input file WriteFile
    ''' produced, and the project directory.
    ''' </summary>
    Public Sub generateEPC_INI(strEPCPath As String, strProjectPath As String, fs As FileSet)
        Dim strLine As String
        Dim strFilename As String


        ' Must be the same name RunEPCGen passes after /I, which is also built from the project
        ' directory plus "EPCgen.ini".
        strFilename = strProjectPath & "EPCgen.ini"

        Using oWrite As New StreamWriter(strFilename, False, System.Text.Encoding.Default)

        ' A backslash is appended even though RunEPCGen passes a folder already ending in a
        ' separator, so "C:\App\EPCgen\" is written as "C:\App\EPCgen\\".
        strLine = strEPCPath & "\"
        oWrite.WriteLine(strLine)

        ' Empty or stale unless WriteFile has already set the path on this FileSet.
        strLine = fs.EPCIMPFile.FilePath
        oWrite.WriteLine(strLine)

        strLine = strProjectPath
        oWrite.WriteLine(strLine)

        oWrite.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Every field is stored under a key equal to its property name, so renaming a key changes
    ''' where that value sits in the XML.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("GENERAL", GENERALField)
        node.Serialise("AIR_CON_QUESTIONNAIRE", AIR_CON_QUESTIONNAIREField)
        node.Serialise("EPC", EPCField)
        node.Serialise("REC_PROJECT", REC_PROJECTField)
        node.Serialise("Building_DataActual", Building_DataActualField)
        node.Serialise("Building_DataNotional", Building_DataNotionalField)
        node.Serialise("Building_DataReference", Building_DataReferenceField)
        node.Serialise("HVAC_SYSTEM_DATACol", HVAC_SYSTEM_DATAColField)
        node.Serialise("RECOMMENDATIONCol", RECOMMENDATIONColField)
        node.Serialise("EPCGEN_EAC", EPCGEN_EACField)
        node.Serialise("HaveEAC", HaveEACField)
        node.Serialise("ProxyServerHasPassword", ProxyServerHasPasswordField)
        node.Serialise("EPCGEN_PPS_UserName", EPCGEN_PPS_UserNameField)
        node.Serialise("EPCGEN_PPS", EPCGEN_PPSField)
    End Sub
End Class

''' <summary>
''' Defaults describe a building with no air conditioning, the above-250 kW band, an exact rating of
''' 0 and an unknown inspection state; they are written as they are unless changed.
''' </summary>
Public Class EPC_AIR_CON_QUESTIONNAIRE
    Implements IXmlSerialise

    Private AIR_CON_INSTALLEDField As epcAirConInstalled = epcAirConInstalled.NO

    Private AIR_CON_KWField As epcAirConKw = epcAirConKw.GREATER_THAN_250KW

    Private AIR_CON_KW_EXACTField As Double = 0

    Private AIR_CON_INSPECTIONField As epcAirConInspection = epcAirConInspection.DONT_KNOW

    Public Property AIR_CON_INSTALLED As epcAirConInstalled
        Get
            Return AIR_CON_INSTALLEDField
        End Get
        Set(value As epcAirConInstalled)
            AIR_CON_INSTALLEDField = value
        End Set
    End Property

    Public Property AIR_CON_KW As epcAirConKw
        Get
            Return AIR_CON_KWField
        End Get
        Set(value As epcAirConKw)
            AIR_CON_KWField = value
        End Set
    End Property
    Public Property AIR_CON_KW_EXACT As Double

        Get
            Return AIR_CON_KW_EXACTField
        End Get
        Set(value As Double)
            AIR_CON_KW_EXACTField = value
        End Set
    End Property


    Public Property AIR_CON_INSPECTION As epcAirConInspection

        Get
            Return AIR_CON_INSPECTIONField
        End Get
        Set(value As epcAirConInspection)
            AIR_CON_INSPECTIONField = value
        End Set
    End Property

    ''' <summary>
    ''' Writes a quoted header naming the block, then one "KEY = value" line per property, ending
    ''' with the " .." line; enum values are turned into text by the matching Functions converters.
    ''' </summary>
    Public Sub WriteComponent(oWrite As StreamWriter)
        Dim strLine As String = ""

        strLine = Chr(34) & "AIR_CON_QUESTIONNAIRE" & Chr(34) & " = AIR-CON-QUESTIONNAIRE"
        oWrite.WriteLine(strLine)

        ' The written order is INSTALLED, INSPECTION, KW, KW-EXACT, which differs from the
        ' property and Serialise order.
        strLine = "AIR-CON-INSTALLED = " & Functions.AIR_CON_INSTALLEDToString(AIR_CON_INSTALLED)
        oWrite.WriteLine(strLine)

        strLine = "AIR-CON-INSPECTION = " & Functions.AIR_CON_INSPECTIONToString(AIR_CON_INSPECTION)
        oWrite.WriteLine(strLine)

        strLine = "AIR-CON-KW = " & Functions.AIR_CON_KWToString(AIR_CON_KW)
        oWrite.WriteLine(strLine)

        ' Written with the invariant culture and not fixed to two decimals; 12.5 is written as
        ' "12.5" on any machine.
        strLine = "AIR-CON-KW-EXACT = " & AIR_CON_KW_EXACT.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(strLine)

        ' This line ends the block, so the next component's header starts a new one.
        strLine = " .."
        oWrite.WriteLine(strLine)


    End Sub

    ''' <summary>
    ''' Enums go through SerialiseEnum with their type; the exact rating goes through the plain
    ''' Serialise overload.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise


        node.SerialiseEnum(Of epcAirConInstalled)("AIR_CON_INSTALLED", AIR_CON_INSTALLEDField)
        node.SerialiseEnum(Of epcAirConKw)("AIR_CON_KW", AIR_CON_KWField)
        node.Serialise("AIR_CON_KW_EXACT", AIR_CON_KW_EXACTField)
        node.SerialiseEnum(Of epcAirConInspection)("AIR_CON_INSPECTION", AIR_CON_INSPECTIONField)

    End Sub
End Class

''' <summary>
''' TYPEField and TRANSACTION_TYPEField have no initialiser and so start at the zero value of their
''' enums; all other enum fields start at an explicit default.
''' </summary>
Public Class EPC_EPC
    Implements IXmlSerialise

    Private TYPEField As epcType

    Private BERField As Double

    Private SERField As Double

    Private TERField As Double

    Private TYRField As Double

    Private PERField As Double

    Private S_KWH_M2Field As Double

    Private EPC_LANGUAGEField As epcLanguage = epcLanguage.ENGLISH

    Private MAIN_FUEL_TYPEField As epcFuelType = epcFuelType.OTHER

    Private BUILDING_ENVIRONMENTField As epcBuildingEnvironment = epcBuildingEnvironment.Unconditioned

    Private INDEX_TYPEField As epcIndexType = epcIndexType.AssetRating

    Private CONTEXT_TYPEField As epcContextType = epcContextType.ParticularBuilding

    Private NOS_LEVELField As epcNOSLevel = epcNOSLevel.Level5

    Private TRANSACTION_TYPEField As epcTransactionType

    Private RESTRICTED_ACCESS_XMLField As epcRestrictedAccessXml = epcRestrictedAccessXml.NoRestriction

    Public Property TYPE As epcType
        Get
            Return TYPEField
        End Get
        Set(value As epcType)
            TYPEField = value
        End Set
    End Property

    Public Property BER As Double
        Get
            Return BERField
        End Get
        Set(value As Double)
            BERField = value
        End Set
    End Property
    Public Property SER As Double
        Get
            Return SERField
        End Get
        Set(value As Double)
            SERField = value
        End Set
    End Property
    Public Property TER As Double
        Get
            Return TERField
        End Get
        Set(value As Double)
            TERField = value
        End Set
    End Property

    Public Property TYR As Double
        Get
            Return TYRField
        End Get
        Set(value As Double)
            TYRField = value
        End Set
    End Property

    Public Property PER As Double
        Get
            Return PERField
        End Get
        Set(value As Double)
            PERField = value
        End Set
    End Property

    Public Property S_KWH_M2 As Double
        Get
            Return S_KWH_M2Field
        End Get
        Set(value As Double)
            S_KWH_M2Field = value
        End Set
    End Property
    Public Property EPC_LANGUAGE As epcLanguage
        Get
            Return EPC_LANGUAGEField
        End Get
        Set(value As epcLanguage)
            EPC_LANGUAGEField = value
        End Set
    End Property


    Public Property MAIN_FUEL_TYPE As epcFuelType
        Get
            Return MAIN_FUEL_TYPEField
        End Get
        Set(value As epcFuelType)
            MAIN_FUEL_TYPEField = value
        End Set
    End Property

    Public Property BUILDING_ENVIRONMENT As epcBuildingEnvironment
        Get
            Return BUILDING_ENVIRONMENTField
        End Get
        Set(value As epcBuildingEnvironment)
            BUILDING_ENVIRONMENTField = value
        End Set
    End Property


    Public Property INDEX_TYPE As epcIndexType
        Get
            Return INDEX_TYPEField
        End Get
        Set(value As epcIndexType)
            INDEX_TYPEField = value
        End Set
    End Property


    Public Property CONTEXT_TYPE As epcContextType
        Get
            Return CONTEXT_TYPEField
        End Get
        Set(value As epcContextType)
            CONTEXT_TYPEField = value
        End Set
    End Property

    Public Property NOS_LEVEL As epcNOSLevel
        Get
            Return NOS_LEVELField
        End Get
        Set(value As epcNOSLevel)
            NOS_LEVELField = value
        End Set
    End Property
    Public Property TRANSACTION_TYPE As epcTransactionType
        Get
            Return TRANSACTION_TYPEField
        End Get
        Set(value As epcTransactionType)
            TRANSACTION_TYPEField = value
        End Set
    End Property


    Public Property RESTRICTED_ACCESS_XML As epcRestrictedAccessXml
        Get
            Return RESTRICTED_ACCESS_XMLField
        End Get
        Set(value As epcRestrictedAccessXml)
            RESTRICTED_ACCESS_XMLField = value
        End Set
    End Property


    ''' <summary>
    ''' Writes a block whose header is the quoted word TAS, with the ratings as numbers and the
    ''' remaining settings through the Functions converters, ending with " ..".
    ''' </summary>
    Public Sub WriteComponent(oWrite As StreamWriter)
        Dim strLine As String = ""

        strLine = Chr(34) & "TAS" & Chr(34) & " = EPC"
        oWrite.WriteLine(strLine)

        strLine = "TYPE = " & Functions.EPC_TYPEToString(TYPE)
        oWrite.WriteLine(strLine)

        ' Format with "0.00" rounds to two decimals in the current culture, so 45.678 becomes
        ' "45.68", or "45,68" where the comma is the decimal separator; the questionnaire's exact
        ' kW instead uses the invariant culture.
        strLine = "BER = " & Format(BER, "0.00")
        oWrite.WriteLine(strLine)

        strLine = "SER = " & Format(SER, "0.00")
        oWrite.WriteLine(strLine)

        strLine = "TER = " & Format(TER, "0.00")
        oWrite.WriteLine(strLine)


        strLine = "TYR = " & Format(TYR, "0.00")
        oWrite.WriteLine(strLine)

        strLine = "PER = " & Format(PER, "0.00")
        oWrite.WriteLine(strLine)


        strLine = "S-KWH-M2 = " & Format(S_KWH_M2, "0.00")
        oWrite.WriteLine(strLine)

        ' The same language value also decides in RunEPCGen which certificate PDF is cleared,
        ' checked and opened.
        strLine = "EPC-LANGUAGE = " & Functions.EPC_LANGUAGEToString(EPC_LANGUAGE)
        oWrite.WriteLine(strLine)

        strLine = "MAIN-FUEL-TYPE = " & Functions.MAIN_FUEL_TYPEToString(MAIN_FUEL_TYPE)
        oWrite.WriteLine(strLine)

        strLine = "BUILDING-ENVIRONMENT = " & Functions.BUILDING_ENVIRONMENTToString(BUILDING_ENVIRONMENT)
        oWrite.WriteLine(strLine)

        strLine = "INDEX-TYPE = " & Functions.INDEX_TYPEToString(INDEX_TYPE)
        oWrite.WriteLine(strLine)

        strLine = "CONTEXT-TYPE = " & Functions.CONTEXT_TYPEToString(CONTEXT_TYPE)
        oWrite.WriteLine(strLine)

        strLine = "NOS-LEVEL = " & Functions.NOS_LEVELToString(NOS_LEVEL)
        oWrite.WriteLine(strLine)

        strLine = "TRANSACTION-TYPE = " & Functions.TRANSACTION_TYPEToString(TRANSACTION_TYPE)
        oWrite.WriteLine(strLine)

        ' The restricted-access line is written only for the Scottish type; other types leave it
        ' out of the block.
        If TYPE = epcType.Scottish Then
            strLine = "RESTRICTED-ACCESS-XML = " & Functions.RESTRICTED_ACCESS_XMLToString(RESTRICTED_ACCESS_XML)
            oWrite.WriteLine(strLine)
        End If

        strLine = " .."
        oWrite.WriteLine(strLine)
    End Sub

    ''' <summary>
    ''' Unlike WriteComponent, this always stores RESTRICTED_ACCESS_XML, whatever TYPE is, so the
    ''' setting survives switching type and back.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise


        node.SerialiseEnum(Of epcType)("TYPE", TYPEField)
        node.Serialise("BER", BERField)
        node.Serialise("SER", SERField)
        node.Serialise("TER", TERField)
        node.Serialise("TYR", TYRField)
        node.Serialise("PER", PERField)
        node.Serialise("S_KWH_M2", S_KWH_M2Field)
        node.SerialiseEnum(Of epcLanguage)("EPC_LANGUAGE", EPC_LANGUAGEField)
        node.SerialiseEnum(Of epcFuelType)("MAIN_FUEL_TYPE", MAIN_FUEL_TYPEField)
        node.SerialiseEnum(Of epcBuildingEnvironment)("BUILDING_ENVIRONMENT", BUILDING_ENVIRONMENTField)
        node.SerialiseEnum(Of epcIndexType)("INDEX_TYPE", INDEX_TYPEField)
        node.SerialiseEnum(Of epcContextType)("CONTEXT_TYPE", CONTEXT_TYPEField)
        node.SerialiseEnum(Of epcNOSLevel)("NOS_LEVEL", NOS_LEVELField)
        node.SerialiseEnum(Of epcTransactionType)("TRANSACTION_TYPE", TRANSACTION_TYPEField)
        node.SerialiseEnum(Of epcRestrictedAccessXml)("RESTRICTED_ACCESS_XML", RESTRICTED_ACCESS_XMLField)


    End Sub
End Class
