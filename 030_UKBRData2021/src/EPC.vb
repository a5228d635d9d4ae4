' Holds the data that feeds an external EPC generator: general details, the EPC record, project
' and individual recommendations, building data for the actual, notional and reference buildings,
' their HVAC system entries, and an air-conditioning questionnaire. Clone copies all of it into
' another instance, and Serialise stores it through XmlWrapper. WriteFile writes everything as one
' text input file next to the .tpd file and records that path in the FileSet. RunEPCGen reads that
' recorded path, so WriteFile has to run first. RunEPCGen clears old PDFs, writes the ini through
' generateEPC_INI, runs the generator hidden, then opens either the certificate or the error and
' log files.
Option Compare Text
Option Strict On
Option Explicit On

Imports System.Collections.ObjectModel
Imports TPDx2021

Public Class EPC
    Implements IXmlSerialise

    ''' <summary>
    ''' When True, RunEPCGen adds " eac=" followed by EPCGEN_EAC to the generator's command line.
    ''' </summary>
    Property HaveEAC As Boolean
    Property EPCGEN_EAC As String
    Property REC_PROJECT As New EPC_REC_PROJECT
    ''' <summary>
    ''' Its TYPE decides whether the reference building section is written, and its EPC_LANGUAGE
    ''' decides whether the Welsh PDF is handled; Serialise stores it under the node name "EPC".
    ''' </summary>
    Property bw As New EPC_EPC
    Property GENERAL As New EPC_GENERAL
    Property RECOMMENDATIONCol As New Collection(Of EPC_RECOMMENDATION)
    ''' <summary>
    ''' Holds HVAC entries for all three analysis buildings in one list; each entry's buildingType
    ''' decides which building section WriteFile places it under.
    ''' </summary>
    Property HVAC_SYSTEM_DATACol As New Collection(Of BRUKL_HVAC_SYSTEM_DATA)
    Property AIR_CON_QUESTIONNAIRE As New EPC_AIR_CON_QUESTIONNAIRE

    Property Building_DataActual As New BRUKL_BUILDING_DATA
    Property Building_DataNotional As New BRUKL_BUILDING_DATA
    Property Building_DataReference As New BRUKL_BUILDING_DATA

    Sub New()
    End Sub

    ''' <summary>
    ''' Fills an existing target rather than returning a new object: sub-objects are cloned into the
    ''' target's own instances, and each list item is cloned into a freshly created object.
    ''' </summary>
    Public Sub Clone(ByVal newEPC As EPC)
        newEPC.EPCGEN_EAC = Me.EPCGEN_EAC
        newEPC.HaveEAC = Me.HaveEAC
        Me.GENERAL.Clone(newEPC.GENERAL)
        Me.AIR_CON_QUESTIONNAIRE.Clone(newEPC.AIR_CON_QUESTIONNAIRE)
        Me.bw.Clone(newEPC.bw)
        Me.REC_PROJECT.Clone(newEPC.REC_PROJECT)
        Me.Building_DataActual.Clone(newEPC.Building_DataActual)
        Me.Building_DataNotional.Clone(newEPC.Building_DataNotional)
        Me.Building_DataReference.Clone(newEPC.Building_DataReference)
        ' Clearing first stops the target from piling up duplicate entries when the same instance
        ' is cloned into more than once.
        newEPC.HVAC_SYSTEM_DATACol.Clear()
        For Each bHVAC In Me.HVAC_SYSTEM_DATACol
            Dim newBHVAC As New BRUKL_HVAC_SYSTEM_DATA
            bHVAC.Clone(newBHVAC)
            newEPC.HVAC_SYSTEM_DATACol.Add(newBHVAC)
        Next
        newEPC.RECOMMENDATIONCol.Clear()
        For Each bREC In Me.RECOMMENDATIONCol
            Dim newBRec As New EPC_RECOMMENDATION
            bREC.Clone(newBRec)
            newEPC.RECOMMENDATIONCol.Add(newBRec)
        Next
    End Sub

    Public Sub WriteFile(ByVal fs As FileSet, regType As BuildingRegulationType, ByVal fPowerFactorCorrection As Single)

        Try

            ' Derives the input path from the project file, e.g. "C:\jobs\office.tpd" becomes
            ' "C:\jobs\office_epc.inp"; generateEPC_INI later writes this stored path into the
            ' ini.
            fs.EPCIMPFile.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc.inp")

            ' False overwrites any earlier input file; the text is written in the system's default
            ' code page.
            Using fs2 As New System.IO.StreamWriter(fs.EPCIMPFile.FilePath, False, System.Text.Encoding.Default)

            ' Section order is general, EPC, project recommendations, each recommendation, then
            ' actual, notional and reference building data each followed by its own HVAC entries,
            ' and finally the questionnaire.
            Me.GENERAL.WriteComponent(fs2, Me.bw.TYPE)
            Me.bw.WriteComponent(fs2)
            Me.REC_PROJECT.WriteComponent(fs2)
            For Each bREC In Me.RECOMMENDATIONCol
                bREC.WriteComponent(fs2)
            Next

            'write the BRUKL_DATA to this file
            Me.Building_DataActual.WriteOutData(fs2)
            ' Entries are filtered by buildingType, so an entry whose type matches none of the
            ' three buildings is never written.
            For Each bHVAC In Me.HVAC_SYSTEM_DATACol
                If bHVAC.buildingType = EPCAnalysis.Actual Then
                    bHVAC.WriteCheck(fs2)
                End If
            Next

            Me.Building_DataNotional.WriteOutData(fs2)
            For Each bHVAC In Me.HVAC_SYSTEM_DATACol
                If bHVAC.buildingType = EPCAnalysis.Notional Then
                    bHVAC.WriteCheck(fs2)
                End If
            Next

            ' Scottish certificates leave out the reference building and its HVAC entries
            ' entirely.
            If (Me.bw.TYPE <> epcType.Scottish) Then
                Me.Building_DataReference.WriteOutData(fs2)
                For Each bHVAC In Me.HVAC_SYSTEM_DATACol
                    If bHVAC.buildingType = EPCAnalysis.Reference Then
                        bHVAC.WriteCheck(fs2)
                    End If
                Next
            End If

            Me.AIR_CON_QUESTIONNAIRE.WriteComponent(fs2)

            fs2.Close()
            End Using

        Catch e As Exception
            ' Any failure while writing is shown to the user and not rethrown, so callers get no
            ' exception and the file may be left partly written.
            MsgBox(e.Message, vbOKOnly, "Error")
        End Try


    End Sub

    ''' <summary>
    ''' Expects WriteFile to have set fs.EPCIMPFile.FilePath already, because the ini written here
    ''' points the generator at that file.
    ''' </summary>
    Public Sub RunEPCGen(fs As FileSet, myProj As Project)
        Dim aString As String
        Dim bString As String
        Dim cSTring As String
        Dim nCount As Integer = 0

        ' CodeBase is a file URI, so LocalPath turns it into a plain folder path. The trailing
        ' separator is needed because "EPCGEN.exe" is appended directly.
        aString = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(New Uri(
        System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath), "EPCgen2021" & IO.Path.DirectorySeparatorChar)

        ' If there is no generator folder beside the running assembly, two install folders are
        ' tried; the second is taken without a check, and the test below then catches the case
        ' where neither exists.
        If System.IO.Directory.Exists(aString) = False Then
            Dim newPath As String = "C:\Program Files (x86)\Sample Vendor Co\Tas\EPCgen2021\"
            If System.IO.Directory.Exists(newPath) = True Then
                aString = newPath
            Else
                aString = "C:\Program Files\Sample Vendor Co\Tas\EPCgen2021\"
            End If
        End If

        bString = aString & "EPCGEN.exe"
        ' Only the folder is checked here, not EPCGEN.exe itself.
        If System.IO.Directory.Exists(aString) = False Then
            MsgBox("EPCgen not found, cannot proceed.", vbOKOnly, "Error")
            Exit Sub
        End If

        ' The ini path is quoted so spaces survive on the command line; ProjectDirectory is joined
        ' without a separator, so it has to end with one already.
        cSTring = " /I " & Chr(34) & FileDetails.ProjectDirectory & "EPCgen.ini" & Chr(34)
        ' Outputs are named from the project file, e.g. office.tpd gives office_epc[epc].pdf,
        ' office_epc[rec].pdf, office_epc[srec].pdf and office_epc[epcw].pdf.
        fs.ResultSet.EPCPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[epc].pdf")
        fs.ResultSet.EPCRECPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[rec].pdf")
        fs.ResultSet.EPCSRECPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[srec].pdf")
        fs.ResultSet.EPCEPCWPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_epc[epcw].pdf")

        fs.ResultSet.EPCERR.FilePath = FileDetails.ProjectDirectory & "_EPC.err"
        fs.ResultSet.EPCLOG.FilePath = FileDetails.ProjectDirectory & "gen.log"

        ' An old PDF is removed before the run, so that the existence test after Shell only sees
        ' fresh output. The loop polls once a second while the file is open and reminds the user
        ' every 10 polls; it has no time limit. nCount is shared by all four files, so a count
        ' left over from one file carries into the next.
        If System.IO.File.Exists(fs.ResultSet.EPCPDF.FilePath) Then
            Do While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCPDF.FilePath)
                System.Threading.Thread.Sleep(1000)
                nCount += 1
                If nCount = 10 Then
                    MsgBox("EPC document already open - it must be closed before continuing.", vbOKOnly, "Error")
                    nCount = 0
                End If
            Loop
            System.IO.File.Delete(fs.ResultSet.EPCPDF.FilePath)
            ' Deletion is confirmed by polling every 5 seconds until the file is gone.
            Do While System.IO.File.Exists(fs.ResultSet.EPCPDF.FilePath)
                System.Threading.Thread.Sleep(5000)
            Loop
        End If

        If System.IO.File.Exists(fs.ResultSet.EPCRECPDF.FilePath) Then
            Do While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCRECPDF.FilePath)
                System.Threading.Thread.Sleep(1000)
                nCount += 1
                If nCount = 10 Then
                    MsgBox("EPC Recommendations document already open - it must be closed before continuing.", vbOKOnly, "Error")
                    nCount = 0
                End If
            Loop
            System.IO.File.Delete(fs.ResultSet.EPCRECPDF.FilePath)
            Do While System.IO.File.Exists(fs.ResultSet.EPCRECPDF.FilePath)
                System.Threading.Thread.Sleep(5000)
            Loop
        End If

        If System.IO.File.Exists(fs.ResultSet.EPCSRECPDF.FilePath) Then
            Do While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCSRECPDF.FilePath)
                System.Threading.Thread.Sleep(1000)
                nCount += 1
                If nCount = 10 Then
                    MsgBox("EPC Secondary Recommendations document already open - it must be closed before continuing.", vbOKOnly, "Error")
                    nCount = 0
                End If
            Loop
            System.IO.File.Delete(fs.ResultSet.EPCSRECPDF.FilePath)
            Do While System.IO.File.Exists(fs.ResultSet.EPCSRECPDF.FilePath)
                System.Threading.Thread.Sleep(5000)
            Loop
        End If

        ' The Welsh PDF is only cleared on Welsh runs.
        If Me.bw.EPC_LANGUAGE = epcLanguage.WELSH Then
            If System.IO.File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath) Then
                Do While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCEPCWPDF.FilePath)
                    System.Threading.Thread.Sleep(1000)
                    nCount += 1
                    If nCount = 10 Then
                        MsgBox("Welsh EPC document already open - it must be closed before continuing." & vbCrLf & vbCrLf &
                           "EPC Gymraeg dogfen sydd eisoes ar agor - rhaid iddi fod ar gau cyn parhau.")
                        nCount = 0
                    End If
                Loop
                System.IO.File.Delete(fs.ResultSet.EPCEPCWPDF.FilePath)
                Do While System.IO.File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath)
                    System.Threading.Thread.Sleep(5000)
                Loop
            End If
        End If

        ' The ini is written after cleanup and before launch, and the generator reads it through
        ' the /I argument.
        generateEPC_INI(aString, FileDetails.ProjectDirectory, fs)

        If Me.HaveEAC = True Then
            cSTring = cSTring & " eac=" & Me.EPCGEN_EAC
        End If

        ' Runs hidden and waits up to 60000 ms for the generator to exit; after a timeout,
        ' execution simply carries on to the output check.
        Shell(Chr(34) & bString & Chr(34) & cSTring, AppWinStyle.Hide, True, 60000)

        ' Declared outside the Try so the Catch can tell a failed run from a viewer error.
        Dim bProduced As Boolean = False
        Try
            ' Success is judged only by the presence of the English certificate, or the Welsh one
            ' on a Welsh run. Otherwise the error file and log are opened.
            bProduced = System.IO.File.Exists(fs.ResultSet.EPCPDF.FilePath) Or (Me.bw.EPC_LANGUAGE = epcLanguage.WELSH AndAlso System.IO.File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath))
            If bProduced Then
                ' Automated tests skip opening the certificate in a viewer.
                If Not Project.AutomatedTest Then
                    If Me.bw.EPC_LANGUAGE <> epcLanguage.WELSH Then
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EPCPDF.FilePath) Then System.Diagnostics.Process.Start(fs.ResultSet.EPCPDF.FilePath)
                    Else
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.EPCEPCWPDF.FilePath) Then System.Diagnostics.Process.Start(fs.ResultSet.EPCEPCWPDF.FilePath)
                    End If
                End If
                If System.IO.File.Exists(fs.ResultSet.EPCRECPDF.FilePath) And EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCRECPDF.FilePath) = False Then
                End If
                ' After a successful run, the secondary recommendations PDF is deleted unless it
                ' is currently open.
                If System.IO.File.Exists(fs.ResultSet.EPCSRECPDF.FilePath) And EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.EPCSRECPDF.FilePath) = False Then
                    System.IO.File.Delete(fs.ResultSet.EPCSRECPDF.FilePath)
                End If
            Else
                ' Each of the error and log files is opened only if it exists.
                If System.IO.File.Exists(fs.ResultSet.EPCERR.FilePath) Then System.Diagnostics.Process.Start(fs.ResultSet.EPCERR.FilePath)
                If System.IO.File.Exists(fs.ResultSet.EPCLOG.FilePath) Then System.Diagnostics.Process.Start(fs.ResultSet.EPCLOG.FilePath)
            End If
        Catch ex As Exception
            ' Only a failed run is reported; a viewer failing on a produced certificate is not.
            If Not bProduced Then MsgBox(ex.Message, vbOKOnly, "Error")
        End Try
    End Sub

    ''' <summary>
    ''' Writes a three-line ini: the generator folder with a backslash appended, the input file path
    ''' recorded by WriteFile, and the project folder. The ini is saved as strProjectPath &amp;
    ''' "EPCgen.ini", which is the same path RunEPCGen passes after /I.
    ''' </summary>
    Public Sub generateEPC_INI(ByVal strEPCPath As String, ByVal strProjectPath As String, fs As FileSet)
        Dim aString As String
        Dim bString As String = strProjectPath & "EPCgen.ini"

        Using fs2 As New System.IO.StreamWriter(bString, False, System.Text.Encoding.Default)

        aString = strEPCPath & "\"
        fs2.WriteLine(aString)
        aString = fs.EPCIMPFile.FilePath
        fs2.WriteLine(aString)

        aString = strProjectPath
        fs2.WriteLine(aString)

        fs2.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Each part is stored under a fixed node name; bw is stored as "EPC", so renaming any of these
    ''' names changes the stored layout.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("GENERAL", GENERAL)
        node.Serialise("AIR_CON_QUESTIONNAIRE", AIR_CON_QUESTIONNAIRE)
        node.Serialise("EPC", bw)
        node.Serialise("REC_PROJECT", REC_PROJECT)
        node.Serialise("Building_DataActual", Building_DataActual)
        node.Serialise("Building_DataNotional", Building_DataNotional)
        node.Serialise("Building_DataReference", Building_DataReference)
        node.Serialise("HVAC_SYSTEM_DATACol", HVAC_SYSTEM_DATACol)
        node.Serialise("RECOMMENDATIONCol", RECOMMENDATIONCol)
        node.Serialise("EPCGEN_EAC", EPCGEN_EAC)
        node.Serialise("HaveEAC", HaveEAC)

    End Sub

End Class
