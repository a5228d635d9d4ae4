' Writes an in-memory certificate model to a text input file, runs an external generator
' executable on it and deals with the PDF files it produces. WriteFile emits the sections in a
' fixed order and records the input path in the FileSet. RunEPCGen writes an ini file naming that
' path, so WriteFile must run first. RunEPCGen clears stale PDFs, runs the generator hidden and
' opens the result or the error and log files. Clone and Serialise copy or persist the same
' fields. EPC_AIR_CON_QUESTIONNAIRE supplies the last section of the input file.
Imports System.IO
Imports System.Threading
Imports EDSL.Controls
Imports TPDx

''' <summary>
''' Root of the certificate model: three building data sets, one shared HVAC list and the
''' recommendations, plus generator options that are cloned and serialised but not written to the
''' input file.
''' </summary>
Public Class EPC
    Implements IXmlSerialise

    Private GENERALField As New EPC_GENERAL
    Private AIR_CON_QUESTIONNAIREField As New EPC_AIR_CON_QUESTIONNAIRE
    Private EPCField As New EPC_EPC
    Private REC_PROJECTField As New EPC_REC_PROJECT
    Private Building_DataActualField As New BRUKL_BUILDING_DATA
    Private Building_DataNotionalField As New BRUKL_BUILDING_DATA
    Private Building_DataReferenceField As New BRUKL_BUILDING_DATA
    ''' <summary>
    ''' Holds HVAC systems for all three building data sets; WriteFile sorts them by their
    ''' buildingType when writing.
    ''' </summary>
    Private HVAC_SYSTEM_DATAColField As New Collections.ObjectModel.Collection(Of BRUKL_HVAC_SYSTEM_DATA)
    Private RECOMMENDATIONColField As New Collections.ObjectModel.Collection(Of EPC_RECOMMENDATION)
    ''' <summary>
    ''' Passed to the generator on its command line, but only while HaveEAC is True.
    ''' </summary>
    Private EPCGEN_EACField As String
    Private HaveEACField As Boolean
    Private ProxyServerHasPasswordField As Boolean = False
    Private EPCGEN_PPS_UserNameField As String
    Private EPCGEN_PPSField As String

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Copies this model into an existing instance rather than returning a new one. Scalar fields,
    ''' including the target's private ones, are assigned directly. Sub-objects copy themselves into
    ''' the target's own sub-objects. Both collections are cleared first and refilled with fresh
    ''' clones, so the target shares no list items with the source and holds no items from before.
    ''' </summary>
    Public Sub Clone(ByVal newEPC As EPC)

        newEPC.EPCGEN_EAC = EPCGEN_EAC
        newEPC.HaveEAC = HaveEAC
        newEPC.ProxyServerHasPasswordField = ProxyServerHasPasswordField
        newEPC.EPCGEN_PPS_UserNameField = EPCGEN_PPS_UserNameField
        newEPC.EPCGEN_PPSField = EPCGEN_PPSField

        GENERAL.Clone(newEPC.GENERAL)
        AIR_CON_QUESTIONNAIRE.Clone(newEPC.AIR_CON_QUESTIONNAIRE)
        bo.Clone(newEPC.bo)
        REC_PROJECT.Clone(newEPC.REC_PROJECT)

        Building_DataActual.Clone(newEPC.Building_DataActual)
        Building_DataNotional.Clone(newEPC.Building_DataNotional)
        Building_DataReference.Clone(newEPC.Building_DataReference)

        newEPC.HVAC_SYSTEM_DATACol.Clear()
        For Each hsd As BRUKL_HVAC_SYSTEM_DATA In HVAC_SYSTEM_DATACol
            Dim newHVAC_SYSTEM_DATA As New BRUKL_HVAC_SYSTEM_DATA
            hsd.Clone(newHVAC_SYSTEM_DATA)
            newEPC.HVAC_SYSTEM_DATACol.Add(newHVAC_SYSTEM_DATA)
        Next

        newEPC.RECOMMENDATIONCol.Clear()
        For Each recommendation As EPC_RECOMMENDATION In Me.RECOMMENDATIONCol
            Dim newRecommendation As New EPC_RECOMMENDATION
            recommendation.Clone(newRecommendation)
            newEPC.RECOMMENDATIONCol.Add(newRecommendation)
        Next

    End Sub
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
    ''' <summary>
    ''' Exposes EPCField under the name bo; the Serialise key for this field is "EPC", not "bo".
    ''' </summary>
    Public Property bo As EPC_EPC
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
    Public Property RECOMMENDATIONCol As Collections.ObjectModel.Collection(Of EPC_RECOMMENDATION)
        Get
            Return RECOMMENDATIONColField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of EPC_RECOMMENDATION))
            RECOMMENDATIONColField = value
        End Set
    End Property
    Public Property HVAC_SYSTEM_DATACol As Collections.ObjectModel.Collection(Of BRUKL_HVAC_SYSTEM_DATA)
        Get
            Return HVAC_SYSTEM_DATAColField
        End Get
        Set(value As Collections.ObjectModel.Collection(Of BRUKL_HVAC_SYSTEM_DATA))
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
    ''' Writes the input file section by section: general data (which needs bo.TYPE), bo, project,
    ''' recommendations, then each building data set followed by its own HVAC systems, then the
    ''' air-con questionnaire. Any exception is shown in a message box and not rethrown, so a partly
    ''' written file can remain and the caller gets no sign of failure.
    ''' </summary>
    Public Sub WriteFile(ByVal fs As FileSet, ByVal regType As BuildingRegulationType, ByVal fPowerFactorCorrection As Single)
        Dim oWrite As StreamWriter = Nothing
        Try
            ' Text comparison makes the extension match case-insensitive, e.g.
            ' "C:\Jobs\Office.TPD" gives "C:\Jobs\Office_epc.inp". This stored path is what
            ' generateEPC_INI later writes into the ini file.
            fs.EPCIMPFile.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc.inp", ,, CompareMethod.Text)
            ' Opening with append set to False overwrites any earlier input file.
            oWrite = New StreamWriter(fs.EPCIMPFile.FilePath, False, System.Text.Encoding.Default)
            GENERAL.WriteComponent(oWrite, bo.TYPE)
            bo.WriteComponent(oWrite)
            REC_PROJECT.WriteComponent(oWrite)
            For Each recommendation As EPC_RECOMMENDATION In RECOMMENDATIONCol
                recommendation.WriteComponent(oWrite)
            Next
            ' The actual building takes the caller's power factor correction, while the notional
            ' and reference sets below use fixed values.
            Building_DataActual.SetPrimaryEnergy(fPowerFactorCorrection)
            Building_DataActual.WriteOutData(oWrite)
            For Each hsd As BRUKL_HVAC_SYSTEM_DATA In HVAC_SYSTEM_DATACol
                If hsd.buildingType = epcAnalysis.ACTUAL Then
                    hsd.WriteCheck(oWrite)
                End If
            Next

            Building_DataNotional.SetPrimaryEnergy(0.975)
            Building_DataNotional.WriteOutData(oWrite)
            For Each hsd As BRUKL_HVAC_SYSTEM_DATA In HVAC_SYSTEM_DATACol
                If hsd.buildingType = epcAnalysis.NOTIONAL Then
                    hsd.WriteCheck(oWrite)
                End If
            Next

            ' Scottish certificates get no reference section, so reference HVAC systems are also
            ' left out of the file.
            If bo.TYPE <> epcType.Scottish Then
                Building_DataReference.SetPrimaryEnergy(1.0)
                Building_DataReference.WriteOutData(oWrite)
                For Each hsd As BRUKL_HVAC_SYSTEM_DATA In HVAC_SYSTEM_DATACol
                    If hsd.buildingType = epcAnalysis.REFERENCE Then
                        hsd.WriteCheck(oWrite)
                    End If
                Next
            End If

            AIR_CON_QUESTIONNAIRE.WriteComponent(oWrite)
            oWrite.Close()
        Catch ex As Exception
            MsgBox(ex.Message, , "Error")
        Finally
            If oWrite IsNot Nothing Then
                oWrite.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Finds the generator, clears old PDFs so a stale one cannot pass for new output, writes the
    ''' ini file, runs the generator and then shows the certificate or the error and log files. The
    ''' thread blocks while it waits on open files and on the generator.
    ''' </summary>
    Public Sub RunEPCGen(ByVal fs As FileSet, ByVal myProj As Project)
        Dim ExePath As String
        Dim strParams As String
        ' One counter for all the wait loops, only reset when a prompt is shown. If the first PDF
        ' held things up for 3 seconds, the second PDF prompts after 7 more seconds rather than
        ' 10.
        Dim IsOpen As Integer = 0
        ' Resolves the folder of the running assembly from its CodeBase URI to a local path and
        ' looks for the generator folder beside it.
        ExePath = System.IO.Path.Combine(New System.Uri(System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase)).LocalPath, "EPCgen2013\")

        ' Falls back to two fixed install folders. The second is used without checking that it
        ' exists.
        If Not Directory.Exists(ExePath) Then
            Dim sCheck = "C:\Program Files (x86)\Example Software Ltd\Tas\EPCgen2013\"
            If Directory.Exists(sCheck) Then
                ExePath = sCheck
            Else
                ExePath = "C:\Program Files\Example Software Ltd\Tas\EPCgen2013\"
            End If
        End If

        Dim sExe = ExePath & "EPCgen.exe"
        ' The leading space separates the switch from the quoted exe path, and the quotes keep a
        ' project path with spaces together.
        strParams = " /I """ & FileDetails.ProjectDirectory & "EPCgen.ini"""

        ' Set all paths for result files
        fs.ResultSet.EPCPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[epc].pdf", ,, CompareMethod.Text)
        fs.ResultSet.EPCRECPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[rec].pdf", ,, CompareMethod.Text)
        fs.ResultSet.EPCSRECPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[srec].pdf", ,, CompareMethod.Text)
        fs.ResultSet.EPCEPCWPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[epcw].pdf", ,, CompareMethod.Text)
        ' The error and log files sit in the project directory under fixed names, not beside the
        ' model file.
        fs.ResultSet.EPCERR.FilePath = FileDetails.ProjectDirectory & "_EPC.err"
        fs.ResultSet.EPCLOG.FilePath = FileDetails.ProjectDirectory & "gen.log"

        ' Delete current result files
        If File.Exists(fs.ResultSet.EPCPDF.FilePath) Then

            ' Polls once a second while the PDF is open and reminds the user every 10 seconds. It
            ' keeps waiting until the file is closed.
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCPDF.FilePath)
                Thread.Sleep(1000)
                IsOpen += 1
                If IsOpen = 10 Then
                    MsgBox("EPC document already open - it must be closed before continuing.", , "Error")
                    IsOpen = 0
                End If
            End While
            File.Delete(fs.ResultSet.EPCPDF.FilePath)
            ' Deletion can finish after File.Delete returns, so this waits in 5-second steps until
            ' the file is gone before the generator runs.
            While File.Exists(fs.ResultSet.EPCPDF.FilePath)
                Thread.Sleep(5000)
            End While
        End If

        If File.Exists(fs.ResultSet.EPCRECPDF.FilePath) Then

            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCRECPDF.FilePath)
                Thread.Sleep(1000)
                IsOpen = IsOpen + 1
                If IsOpen = 10 Then
                    MsgBox("EPC Recommendations document already open - it must be closed before continuing.", , "Error")
                    IsOpen = 0
                End If
            End While
            File.Delete(fs.ResultSet.EPCRECPDF.FilePath)
            While File.Exists(fs.ResultSet.EPCRECPDF.FilePath)
                Thread.Sleep(5000)
            End While
        End If

        If File.Exists(fs.ResultSet.EPCSRECPDF.FilePath) Then
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCSRECPDF.FilePath)
                Thread.Sleep(1000)
                IsOpen += 1
                If IsOpen = 10 Then
                    MsgBox("EPC Secondary Recommendations document already open - it must be closed before continuing.", , "Error")
                    IsOpen = 0
                End If
            End While
            File.Delete(fs.ResultSet.EPCSRECPDF.FilePath)
            While File.Exists(fs.ResultSet.EPCSRECPDF.FilePath)
                Thread.Sleep(5000)
            End While
        End If

        ' The Welsh certificate is cleared only when Welsh output is chosen, because only then
        ' does it count as the result.
        If bo.EPC_LANGUAGE = epcLanguage.WELSH Then
            If File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath) Then

                While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCEPCWPDF.FilePath)
                    Thread.Sleep(1000)
                    IsOpen += 1
                    If IsOpen = 10 Then
                        MsgBox("Welsh EPC document already open - it must be closed before continuing." & vbNewLine & vbNewLine & "EPC Gymraeg dogfen sydd eisoes ar agor - rhaid iddi fod ar gau cyn parhau.")
                        IsOpen = 0
                    End If
                End While
                File.Delete(fs.ResultSet.EPCEPCWPDF.FilePath)
                While File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath)
                    Thread.Sleep(5000)
                End While
            End If
        End If

        ' generate EPCgen.ini file
        generateEPC_INI(ExePath, FileDetails.ProjectDirectory, fs)
        ' The ini file is written before this point, so the generator reads the current input path
        ' when started.
        If HaveEAC Then
            strParams &= " eac=" & EPCGEN_EAC
        End If


        ' Runs the generator hidden and waits for it to exit, for at most 60000 ms. After a
        ' timeout the code carries on and judges success only by whether the PDF exists.
        Shell("""" & sExe & """" & strParams, AppWinStyle.Hide, True, 60000)


        ' Display results if they exist and this is not being run from an automated macro
        Dim bProduced As Boolean = False
        Try
            ' The certificate, or the Welsh one when Welsh output is chosen, counts as success;
            ' with neither, the error file and log are opened in their default viewers.
            bProduced = File.Exists(fs.ResultSet.EPCPDF.FilePath) Or (bo.EPC_LANGUAGE = epcLanguage.WELSH And File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath))
            If bProduced Then
                ' Automated test runs skip opening the viewer but still get the cleanup below.
                If Not Project.AutomatedTest Then
                    If bo.EPC_LANGUAGE <> epcLanguage.WELSH Then
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EPCPDF.FilePath) Then
                            Process.Start(fs.ResultSet.EPCPDF.FilePath)
                        End If
                    Else
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EPCEPCWPDF.FilePath) Then
                            Process.Start(fs.ResultSet.EPCEPCWPDF.FilePath)
                        End If
                    End If

                End If

                If File.Exists(fs.ResultSet.EPCRECPDF.FilePath) And Not EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCRECPDF.FilePath) Then
                End If
                ' The secondary recommendations PDF is removed after a successful run unless it is
                ' open.
                If File.Exists(fs.ResultSet.EPCSRECPDF.FilePath) And Not EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCSRECPDF.FilePath) Then
                    File.Delete(fs.ResultSet.EPCSRECPDF.FilePath)
                End If
            Else
                ' If the error or log file does not exist, Process.Start throws, and the catch
                ' below reports it.
                Process.Start(fs.ResultSet.EPCERR.FilePath)
                Process.Start(fs.ResultSet.EPCLOG.FilePath)
            End If
        Catch ex As Exception
            ' Only a failed run is reported; a viewer failing on a produced certificate is not.
            If Not bProduced Then MsgBox(ex.Message, , "Error")
        End Try

    End Sub
    ''' <summary>
    ''' Writes three lines that the generator reads through its /I switch: the exe folder with
    ''' another "\" appended, the input file path stored by WriteFile, and the project directory.
    ''' The file is overwritten on each run.
    ''' </summary>
    Sub generateEPC_INI(ByVal strEPCPath As String, ByVal strProjectPath As String, ByVal fs As FileSet)
        Dim iniPath = strProjectPath & "EPCgen.ini"
        Using seWrite As New StreamWriter(iniPath, False, System.Text.Encoding.Default)
            Dim line = strEPCPath & "\"
            seWrite.WriteLine(line)
            line = fs.EPCIMPFile.FilePath
            seWrite.WriteLine(line)
            line = strProjectPath
            seWrite.WriteLine(line)
        End Using
    End Sub

    ''' <summary>
    ''' Persists the backing fields directly, so no property logic runs. A new field also needs a
    ''' line here and in Clone to survive a save or copy.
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
''' Answers to the air-conditioning questions. Defaults are not installed, the greater-than-250 kW
''' band, an exact rating of zero and an unknown inspection status.
''' </summary>
Public Class EPC_AIR_CON_QUESTIONNAIRE
    Implements IXmlSerialise

    Private AIR_CON_INSTALLEDField As epcAirConInstalled = epcAirConInstalled.NO
    Private AIR_CON_KWField As epcAirConKw = epcAirConKw.GREATER_THAN_250KW
    Private AIR_CON_KW_EXACTField As Double = 0.0
    Private AIR_CON_INSPECTIONField As epcAirConInspection = epcAirConInspection.DONT_KNOW

    Public Sub New()
    End Sub
    ''' <summary>
    ''' All four members are value types, so plain assignment fully copies them.
    ''' </summary>
    Public Sub Clone(ByVal newEPC_AIR_CON_QUESTIONNAIRE As EPC_AIR_CON_QUESTIONNAIRE)
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_INSTALLED = AIR_CON_INSTALLED
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_KW = AIR_CON_KW
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_KW_EXACT = AIR_CON_KW_EXACT
        newEPC_AIR_CON_QUESTIONNAIRE.AIR_CON_INSPECTION = AIR_CON_INSPECTION
    End Sub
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
    ''' Writes one keyword block. The quoted name line opens it, each answer goes on a "KEY = value"
    ''' line, and " .." closes it. The enum answers are turned into text by the Functions helpers.
    ''' </summary>
    Public Sub WriteComponent(ByVal oWrite As StreamWriter)
        Dim line As String = ""
        line = """AIR_CON_QUESTIONNAIRE"" = AIR-CON-QUESTIONNAIRE"
        oWrite.WriteLine(line)
        line = "AIR-CON-INSTALLED = " & Functions.AIR_CON_INSTALLEDToString(AIR_CON_INSTALLED)
        oWrite.WriteLine(line)
        line = "AIR-CON-INSPECTION = " & Functions.AIR_CON_INSPECTIONToString(AIR_CON_INSPECTION)
        oWrite.WriteLine(line)
        line = "AIR-CON-KW = " & Functions.AIR_CON_KWToString(AIR_CON_KW)
        oWrite.WriteLine(line)
        ' The number is formatted with the invariant culture, so 2.5 is always written as "2.5".
        line = "AIR-CON-KW-EXACT = " & AIR_CON_KW_EXACT.ToString(System.Globalization.CultureInfo.InvariantCulture)
        oWrite.WriteLine(line)
        line = " .."
        oWrite.WriteLine(line)
    End Sub

    ''' <summary>
    ''' The enums go through SerialiseEnum while the exact rating uses the plain Serialise overload.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.SerialiseEnum("AIR_CON_INSTALLED", AIR_CON_INSTALLEDField)
        node.SerialiseEnum("AIR_CON_KW", AIR_CON_KWField)
        node.Serialise("AIR_CON_KW_EXACT", AIR_CON_KW_EXACTField)
        node.SerialiseEnum("AIR_CON_INSPECTION", AIR_CON_INSPECTIONField)
    End Sub
End Class
