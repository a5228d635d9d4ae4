' Writes the Section 63 input file and then runs the external generator on it. WriteS63File writes
' these blocks in order: the general block, a fixed header, the actual building block, the actual
' HVAC checks, and a prescriptive copy of the building data with its measures set. RunS63Gen finds
' the generator folder and clears any old action plan PDF. It then has generateS63_INI write an
' ini that points at the input path WriteS63File stored in fs.EPCIMPFile, so WriteS63File must run
' first. It launches the generator hidden and opens either the PDF or the error and log files.
Imports EDSL.Controls
Imports TPDx2021

Partial Public Class S63APData
    Inherits EPC


    Public Sub WriteS63File(ByVal fs As FileSet, ByVal regType As BuildingRegulationType, ByVal fPowerFactorCorrection As Single)


        Try

            ' The replace ignores case. For example, "C:\Job\House.TPD" becomes
            ' "C:\Job\House_s63.inp". The path is stored on fs so generateS63_INI can pass it to
            ' the generator later.
            fs.EPCIMPFile.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_s63.inp", , , CompareMethod.Text)

            ' Passing False overwrites any existing file. Encoding.Default writes in the system
            ' ANSI code page.
            Using oWrite As New System.IO.StreamWriter(fs.EPCIMPFile.FilePath, False, System.Text.Encoding.Default)

            Me.S63GeneralData.WriteComponent(oWrite, bw.TYPE)

            Dim s63 As New S63_S63
            s63.WriteComponent(oWrite)

            Me.S63BuildingDataActual.WriteOutData(oWrite)

            ' Only HVAC systems tagged Actual are written, and they go between the actual and
            ' prescriptive building blocks.
            For Each oHVC As BRUKL_HVAC_SYSTEM_DATA In HVAC_SYSTEM_DATACol
                If oHVC.buildingType = EPCAnalysis.Actual Then
                    oHVC.WriteCheck(oWrite)
                End If
            Next

            ' The prescriptive block is built on a separate object so that SetMeasures and the
            ' ANALYSIS change below leave S63BuildingDataActual as it was.
            Dim s63b As New S63BuildingData
            Me.S63BuildingDataActual.Clone(s63b)

            s63b.SetMeasures(fs, Me)

            ' WriteOutData throws for any ANALYSIS other than Actual or Prescriptive, so this has
            ' to be set before it is called.
            s63b.ANALYSIS = EPCAnalysis.Prescriptive

            s63b.WriteOutData(oWrite)

            oWrite.Close()
            End Using

        Catch ex As Exception

            ' Any failure is only shown to the user, including the exception WriteOutData throws.
            ' Lines already written stay in the file.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")

        End Try

    End Sub

    ''' <summary>
    ''' Writes only the tick boxes and the prescriptive results. The base Serialise is not called
    ''' here.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)

        node.Serialise("TickedHeatingControls", Me.TickedHeatingControls)
        node.Serialise("TickedUninsulatedWaterTank", Me.TickedUninsulatedWaterTank)
        node.Serialise("TickedRoofSpaceAccess", Me.TickedRoofSpaceAccess)
        node.Serialise("TickedOldBoiler", Me.TickedOldBoiler)
        node.Serialise("PrescriptiveCarbon", Me.PrescriptiveCarbon)
        node.Serialise("PrescriptiveEnergy", Me.PrescriptiveEnergy)

    End Sub

    Public Sub RunS63Gen(ByVal fs As FileSet, ByVal myProj As Project)


        Dim strS63gen As String
        Dim strS63genaPath As String

        Dim strCommand As String
        Dim Cntr As Integer

        Cntr = 0

        ' CodeBase is a file URI. Converting it through Uri.LocalPath gives a normal local folder,
        ' where the generator is looked for first.
        Dim s = System.Reflection.Assembly.GetExecutingAssembly.GetName().CodeBase
        Dim path = System.IO.Path.GetDirectoryName(s)
        Dim uri As New Uri(path)
        Dim localpath = uri.LocalPath
        strS63gen = System.IO.Path.Combine(localpath, "SG3gen2021\")

        ' When the folder is not beside the assembly, the 32-bit Program Files install folder is
        ' tried, then the 64-bit one. The check below stops the run if neither exists.
        If IO.Directory.Exists(strS63gen) = False Then

            Dim s63Gen2 = "C:\Program Files (x86)\Contoso Energy Software\Tas\SG3gen2021\"
            If IO.Directory.Exists(s63Gen2) Then
                strS63gen = s63Gen2
            Else
                strS63gen = "C:\Program Files\Contoso Energy Software\Tas\SG3gen2021\"
            End If


        End If

        strS63genaPath = strS63gen & "S63GEN.exe"

        If Not IO.Directory.Exists(strS63gen) Then
            MsgBox("S63gen not found, cannot proceed.", MsgBoxStyle.OkOnly, "Error")
            Return
        End If

        ' The ini path is quoted so spaces survive. ProjectDirectory is joined without a
        ' separator, so it must already end with one.
        strCommand = " /I " & Chr(34) & FileDetails.ProjectDirectory & "s63gen.ini" & Chr(34)

        fs.ResultSet.EPCPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_s63[s63].pdf", , , CompareMethod.Text)
        fs.ResultSet.EPCERR.FilePath = FileDetails.ProjectDirectory & "_s63.err"
        fs.ResultSet.EPCLOG.FilePath = FileDetails.ProjectDirectory & "s63gen.log"

        ' Polls once a second while the PDF is open. After ten polls it warns the user and resets
        ' the count, so the wait continues until the file is closed.
        If System.IO.File.Exists(fs.ResultSet.EPCPDF.FilePath) Then
            'Wait until an existing action plan PDF is closed, then delete it.
            While FileAccess.IsFileOpen(fs.ResultSet.EPCPDF.FilePath)
                System.Threading.Thread.Sleep(1000)
                Cntr = Cntr + 1

                If Cntr = 10 Then
                    MsgBox("S63 Action Plan document already open - it must be closed before continuing.", MsgBoxStyle.OkOnly, "Error")
                    Cntr = 0
                End If
            End While

            System.IO.File.Delete(fs.ResultSet.EPCPDF.FilePath)

            ' Polls every five seconds until the deletion is visible, so the existence check after
            ' the run cannot find the old PDF.
            While (System.IO.File.Exists(fs.ResultSet.EPCPDF.FilePath))
                System.Threading.Thread.Sleep(5000)
            End While
        End If

        generateS63_INI(strS63gen, FileDetails.ProjectDirectory, fs)

        ' Wait is True with a 60000 ms timeout, so this returns when the generator exits or after
        ' one minute, whichever comes first.
        Shell(Chr(34) & strS63genaPath & Chr(34) & strCommand, AppWinStyle.Hide, True, 60000)

        Try
            ' Success is judged only by whether an output PDF exists. Otherwise the error and log
            ' files are opened in their default viewers. Exceptions from opening any of them are
            ' ignored.
            If System.IO.File.Exists(fs.ResultSet.EPCPDF.FilePath) Or System.IO.File.Exists(fs.ResultSet.EPCEPCWPDF.FilePath) Then

                ' Automated tests skip opening the PDF.
                If Project.AutomatedTest = False AndAlso FileAccess.TryOpenFile(fs.ResultSet.EPCPDF.FilePath) Then Process.Start(fs.ResultSet.EPCPDF.FilePath)

            Else

                Process.Start(fs.ResultSet.EPCERR.FilePath)
                Process.Start(fs.ResultSet.EPCLOG.FilePath)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Writes a three-line ini: the generator folder with a backslash appended, the input file path
    ''' set by WriteS63File, and the project folder. The file is overwritten on each run.
    ''' </summary>
    Sub generateS63_INI(ByVal strEPCPath As String, ByVal strProjectPath As String, fs As FileSet)
        Dim _strthis As String
        Dim strS63gen As String

        strS63gen = strProjectPath & "S63gen.ini"

        Dim oWrite As New IO.StreamWriter(strS63gen, False, System.Text.Encoding.Default)

        _strthis = strEPCPath & Chr(92)       '"\"
        oWrite.WriteLine(_strthis)

        _strthis = fs.EPCIMPFile.FilePath
        oWrite.WriteLine(_strthis)

        _strthis = strProjectPath
        oWrite.WriteLine(_strthis)

        oWrite.Close()

    End Sub


End Class
