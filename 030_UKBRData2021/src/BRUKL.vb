' Holds the data for one BRUKL compliance run, writes it out as a text input file and launches
' brukl.exe on that file. The constructor gives every section and collection a fresh instance, so
' Clone, WriteFile and Serialise can walk them without null checks; only the two comment strings
' start as Nothing. WriteFile must run before RunBRUKL, because it stores the input path in
' fs.BRUKLIMPFile, which generateBRUKL_INI then writes into the BRUKL.ini passed to the executable
' with /I. RunBRUKL then derives the result paths from the .tpd path and opens either the PDF or
' the error and log files.
Option Compare Text

Imports System.IO
Imports System.Collections.ObjectModel
Imports EDSL.Controls
Imports TPDx2021

Public Class BRUKL
    Implements IXmlSerialise
    Private _General As BRUKL_GENERAL
    Private _Check1 As BRUKL_CHECK1
    Private _Check2 As BRUKL_CHECK2
    ''' <summary>
    ''' HVAC systems for the actual and the notional building share this one collection; each item's
    ''' buildingType decides which building data block WriteFile writes it after.
    ''' </summary>
    Private _HVAC_SYSTEM_DATACol As Collection(Of BRUKL_HVAC_SYSTEM_DATA)
    Private _Check2_11Col As Collection(Of BRUKL_CHECK2_11)
    Private _Check2_CHPCol As Collection(Of BRUKL_CHECK2_CHP)
    Private _Check2_DHWCol As Collection(Of BRUKL_CHECK2_DHW)
    Private _Check2_DHNCol As Collection(Of BRUKL_CHECK2_DHN)
    Private _Check2_ZoneCol As Collection(Of BRUKL_CHECK2_ZONE)
    Private _Check3COl As Collection(Of BRUKL_CHECK3)
    Private _Check4 As BRUKL_CHECK4
    Private _Compliance As BRUKL_COMPLIANCE
    Private _strComment1 As String
    Private _strComment2 As String
    Private _Building_DataActual As BRUKL_BUILDING_DATA
    Private _Building_DataNotional As BRUKL_BUILDING_DATA

    Public Property General As BRUKL_GENERAL
        Get
            Return _General
        End Get
        Set(value As BRUKL_GENERAL)
            _General = value
        End Set
    End Property

    Public Property Check1 As BRUKL_CHECK1
        Get
            Return _Check1
        End Get
        Set(value As BRUKL_CHECK1)
            _Check1 = value
        End Set
    End Property

    Public Property Check2 As BRUKL_CHECK2
        Get
            Return _Check2
        End Get
        Set(value As BRUKL_CHECK2)
            _Check2 = value
        End Set
    End Property

    Public Property HVAC_SYSTEM_DATACol As Collection(Of BRUKL_HVAC_SYSTEM_DATA)
        Get
            Return _HVAC_SYSTEM_DATACol
        End Get
        Set(value As Collection(Of BRUKL_HVAC_SYSTEM_DATA))
            _HVAC_SYSTEM_DATACol = value
        End Set
    End Property

    Public Property Check2_11Col As Collection(Of BRUKL_CHECK2_11)
        Get
            Return _Check2_11Col
        End Get
        Set(value As Collection(Of BRUKL_CHECK2_11))
            _Check2_11Col = value
        End Set
    End Property

    Public Property Check2_CHPCol As Collection(Of BRUKL_CHECK2_CHP)
        Get
            Return _Check2_CHPCol
        End Get
        Set(value As Collection(Of BRUKL_CHECK2_CHP))
            _Check2_CHPCol = value
        End Set
    End Property

    Public Property Check2_DHWCol As Collection(Of BRUKL_CHECK2_DHW)
        Get
            Return _Check2_DHWCol
        End Get
        Set(value As Collection(Of BRUKL_CHECK2_DHW))
            _Check2_DHWCol = value
        End Set
    End Property

    Public Property Check2_DHNCol As Collection(Of BRUKL_CHECK2_DHN)
        Get
            Return _Check2_DHNCol
        End Get
        Set(value As Collection(Of BRUKL_CHECK2_DHN))
            _Check2_DHNCol = value
        End Set
    End Property

    Public Property Check2_ZoneCol As Collection(Of BRUKL_CHECK2_ZONE)
        Get
            Return _Check2_ZoneCol
        End Get
        Set(value As Collection(Of BRUKL_CHECK2_ZONE))
            _Check2_ZoneCol = value
        End Set
    End Property

    Public Property Check3Col As Collection(Of BRUKL_CHECK3)
        Get
            Return _Check3COl
        End Get
        Set(value As Collection(Of BRUKL_CHECK3))
            _Check3COl = value
        End Set
    End Property

    Public Property Check4 As BRUKL_CHECK4
        Get
            Return _Check4
        End Get
        Set(value As BRUKL_CHECK4)
            _Check4 = value
        End Set
    End Property

    Public Property Compliance As BRUKL_COMPLIANCE
        Get
            Return _Compliance
        End Get
        Set(value As BRUKL_COMPLIANCE)
            _Compliance = value
        End Set
    End Property

    Public Property strComment1 As String
        Get
            Return _strComment1
        End Get
        Set(value As String)
            _strComment1 = value
        End Set
    End Property

    Public Property strComment2 As String
        Get
            Return _strComment2
        End Get
        Set(value As String)
            _strComment2 = value
        End Set
    End Property

    Public Property Building_DataActual As BRUKL_BUILDING_DATA
        Get
            Return _Building_DataActual
        End Get
        Set(value As BRUKL_BUILDING_DATA)
            _Building_DataActual = value
        End Set
    End Property

    Public Property Building_DataNotional As BRUKL_BUILDING_DATA
        Get
            Return _Building_DataNotional
        End Get
        Set(value As BRUKL_BUILDING_DATA)
            _Building_DataNotional = value
        End Set
    End Property

    ''' <summary>
    ''' Every reference member gets a new empty instance here; Clone depends on this, since it
    ''' copies into the target's existing sub-objects rather than replacing them.
    ''' </summary>
    Public Sub New()
        General = New BRUKL_GENERAL
        Check1 = New BRUKL_CHECK1
        Check2 = New BRUKL_CHECK2
        HVAC_SYSTEM_DATACol = New Collection(Of BRUKL_HVAC_SYSTEM_DATA)
        Check2_11Col = New Collection(Of BRUKL_CHECK2_11)
        Check2_CHPCol = New Collection(Of BRUKL_CHECK2_CHP)
        Check2_DHWCol = New Collection(Of BRUKL_CHECK2_DHW)
        Check2_DHNCol = New Collection(Of BRUKL_CHECK2_DHN)
        Check2_ZoneCol = New Collection(Of BRUKL_CHECK2_ZONE)
        Check3Col = New Collection(Of BRUKL_CHECK3)
        Check4 = New BRUKL_CHECK4
        Compliance = New BRUKL_COMPLIANCE
        Building_DataActual = New BRUKL_BUILDING_DATA
        Building_DataNotional = New BRUKL_BUILDING_DATA
    End Sub

    ''' <summary>
    ''' Deep-copies this report into an existing BRUKL rather than returning a new one. Single
    ''' sections are copied through their own Clone into the target's instances, so the target must
    ''' already have them, as New provides. Each target collection is cleared and refilled with
    ''' newly built items, so no list element is shared; for example, a source with three zones and
    ''' a target with five leaves the target with exactly three new zones.
    ''' </summary>
    Public Sub Clone(newBRUKL As BRUKL)
        newBRUKL.strComment1 = strComment1
        newBRUKL.strComment2 = strComment2
        General.Clone(newBRUKL.General)
        Compliance.Clone(newBRUKL.Compliance)
        Check1.Clone(newBRUKL.Check1)
        Check2.Clone(newBRUKL.Check2)
        newBRUKL.Check2_11Col.Clear()
        For Each BRUKLCheck In Check2_11Col
            Dim newBRUKLCheck As New BRUKL_CHECK2_11
            BRUKLCheck.Clone(newBRUKLCheck)
            newBRUKL.Check2_11Col.Add(newBRUKLCheck)
        Next
        newBRUKL.Check2_CHPCol.Clear()
        For Each BRUKLCheck In Check2_CHPCol
            Dim newBRUKLCheck As New BRUKL_CHECK2_CHP
            BRUKLCheck.Clone(newBRUKLCheck)
            newBRUKL.Check2_CHPCol.Add(newBRUKLCheck)
        Next
        newBRUKL.Check2_DHWCol.Clear()
        For Each BRUKLCheck In Check2_DHWCol
            Dim newBRUKLCheck As New BRUKL_CHECK2_DHW
            BRUKLCheck.Clone(newBRUKLCheck)
            newBRUKL.Check2_DHWCol.Add(newBRUKLCheck)
        Next
        newBRUKL.Check2_DHNCol.Clear()
        For Each BRUKLCheck In Check2_DHNCol
            Dim newBRUKLCheck As New BRUKL_CHECK2_DHN
            BRUKLCheck.Clone(newBRUKLCheck)
            newBRUKL.Check2_DHNCol.Add(newBRUKLCheck)
        Next

        newBRUKL.Check2_ZoneCol.Clear()
        For Each BRUKLCheck In Check2_ZoneCol
            Dim newBRUKLCheck As New BRUKL_CHECK2_ZONE
            BRUKLCheck.Clone(newBRUKLCheck)
            newBRUKL.Check2_ZoneCol.Add(newBRUKLCheck)
        Next
        newBRUKL.Check3Col.Clear()
        For Each BRUKLCheck In Check3Col
            Dim newBRUKLCheck As New BRUKL_CHECK3
            BRUKLCheck.Clone(newBRUKLCheck)
            newBRUKL.Check3Col.Add(newBRUKLCheck)
        Next
        Check4.Clone(newBRUKL.Check4)
        newBRUKL.HVAC_SYSTEM_DATACol.Clear()
        For Each HVAC_SYSTEM In HVAC_SYSTEM_DATACol
            Dim newHVAC_System As New BRUKL_HVAC_SYSTEM_DATA
            HVAC_SYSTEM.Clone(newHVAC_System)
            newBRUKL.HVAC_SYSTEM_DATACol.Add(newHVAC_System)
        Next

        Building_DataActual.Clone(newBRUKL.Building_DataActual)
        Building_DataNotional.Clone(newBRUKL.Building_DataNotional)
    End Sub

    ''' <summary>
    ''' Sections go out in this fixed order: two $ comment lines, General, Compliance, Check1 (the
    ''' only section given regType), Check2 and its collections, Check3, Check4, empty CHECK5 and
    ''' CHECK6 blocks, then building data. Any exception is shown in a message box and swallowed, so
    ''' the caller cannot tell that the file is incomplete.
    ''' </summary>
    Public Sub WriteFile(fs As FileSet, regType As BuildingRegulationType, fPowerFactorCorrection As Single)
        Dim strFile As StreamWriter = Nothing
        Try
            ' Example: D:\Jobs\office.tpd gives D:\Jobs\office_brukl.inp. Replace swaps every
            ' occurrence of .tpd in the path, not just the extension, and the result is stored in
            ' fs for generateBRUKL_INI.
            fs.BRUKLIMPFile.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_brukl.inp")

            strFile = New StreamWriter(fs.BRUKLIMPFile.FilePath, False, System.Text.Encoding.Default)

            Dim str As String
            ' strComment1 starts as Nothing, and concatenation treats that as an empty string, so
            ' the line is then just the dollar sign and a space.
            str = "$ " & strComment1
            strFile.WriteLine(str)
            str = "$ " & strComment2
            strFile.WriteLine(str)
            General.WriteCheck(strFile)
            Compliance.WriteCheck(strFile)
            Check1.WriteCheck(strFile, regType)
            Check2.WriteCheck(strFile)

            ' The Check2 collections are written CHP, DHW, DHN, then Check2_11 and zones, unlike
            ' the order in Clone and Serialise; only this order shapes the output file.
            For Each obj In Check2_CHPCol
                obj.WriteCheck(strFile)
            Next
            For Each obj In Check2_DHWCol
                obj.WriteCheck(strFile)
            Next
            For Each obj In Check2_DHNCol
                obj.WriteCheck(strFile)
            Next

            For Each obj In Check2_11Col
                obj.WriteCheck(strFile)
            Next

            For Each obj In Check2_ZoneCol
                obj.WriteCheck(strFile)
            Next

            For Each obj In Check3Col
                obj.WriteCheck(strFile)
            Next

            Check4.WriteCheck(strFile)

            ' CHECK5 and CHECK6 carry no data: each is a header line followed by a line holding
            ' only two dots.
            str = """CHECK5"" = CHECK5"
            strFile.WriteLine(str)
            str = " .."
            strFile.WriteLine(str)

            str = """CHECK6"" = CHECK6"
            strFile.WriteLine(str)
            str = " .."
            strFile.WriteLine(str)

            ' Each building data block is followed by its own HVAC systems. Systems with
            ' buildingType EPCAnalysis.Actual follow the actual data, and those equal to EPCAnalysis.Notional
            ' follow the notional data. Systems with any other value are written in neither place.
            Building_DataActual.WriteOutData(strFile)
            For Each HVACSystem In HVAC_SYSTEM_DATACol
                If HVACSystem.buildingType = EPCAnalysis.Actual Then
                    HVACSystem.WriteCheck(strFile)
                End If
            Next
            Building_DataNotional.WriteOutData(strFile)
            For Each HVACSystem In HVAC_SYSTEM_DATACol
                If HVACSystem.buildingType = EPCAnalysis.Notional Then
                    HVACSystem.WriteCheck(strFile)
                End If
            Next
            strFile.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")

        Finally
            If strFile IsNot Nothing Then
                strFile.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs brukl.exe on the input written by WriteFile and opens the result. With bShow False, or
    ''' under Project.AutomatedTest, a produced PDF is not opened, but when no PDF exists the error
    ''' and log files are opened regardless of bShow.
    ''' </summary>
    Public Sub RunBRUKL(fs As FileSet, myProj As Project, Optional bShow As Boolean = True)
        Dim strBRUKLPath As String
        Dim strBRUKLFile As String
        Dim strCommand As String
        Dim iErrorCount As Integer = 0

        ' CodeBase is a file URI, so it goes through Uri.LocalPath to become a normal path; the
        ' result ends in a separator so file names can be appended directly.
        strBRUKLPath = IO.Path.GetDirectoryName(New Uri(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).LocalPath) & IO.Path.DirectorySeparatorChar & "BRUKL2021" & IO.Path.DirectorySeparatorChar
        If Not Directory.Exists(strBRUKLPath) Then
            Dim strAlternativePath = "C:\Program Files (x86)\AlraVex\Tas\BRUKL2021\"
            If Directory.Exists(strAlternativePath) Then
                strBRUKLPath = strAlternativePath
            Else
                strBRUKLPath = "C:\Program Files\AlraVex\Tas\BRUKL2021\"
            End If
        End If

        strBRUKLFile = strBRUKLPath & "brukl.exe"
        ' The /I argument names the same BRUKL.ini that generateBRUKL_INI writes below;
        ' FileDetails.ProjectDirectory must end with a separator for this concatenation to form a
        ' valid path.
        strCommand = " /I " & Chr(34) & FileDetails.ProjectDirectory & "BRUKL.ini" & Chr(34)

        ' Check to see if the output file is already opened and locked. If so wait for it to be closed.
        If File.Exists(fs.ResultSet.BRUKLPDF.FilePath) Then
            ' This uses whatever path fs.ResultSet.BRUKLPDF already holds from an earlier run,
            ' since it is reassigned only after the tool runs. The loop polls once a second and
            ' ends only when the file is closed; every tenth poll it shows a message and resets
            ' the count, so the prompt repeats about every ten seconds.
            While EDSL.Controls.FileAccess.IsFileOpen(fs.ResultSet.BRUKLPDF.FilePath)
                System.Threading.Thread.Sleep(1000)
                iErrorCount = iErrorCount + 1
                If (iErrorCount = 10) Then
                    MsgBox("BRUKL document already open - it must be closed before continuing.", vbOKOnly, "Already Open")
                    iErrorCount = 0
                End If
            End While

            ' With the old PDF deleted, the File.Exists test after the run succeeds only if the
            ' tool wrote a new one at the same path.
            File.Delete(fs.ResultSet.BRUKLPDF.FilePath)

            System.Threading.Thread.Sleep(8000)
        End If

        ' Must come after WriteFile, because the INI's second line is the input path stored in
        ' fs.BRUKLIMPFile. Write errors here are not caught and propagate to the caller.
        generateBRUKL_INI(strBRUKLPath, FileDetails.ProjectDirectory, fs)

        ' ChDir changes the working directory of the whole process and it stays changed after this
        ' method returns. Shell waits with a 60000 ms timeout; if the tool is still running after
        ' 60 seconds, Shell returns and results are read anyway.
        If Directory.Exists(strBRUKLPath) Then
            ' cd to directory containing brukl.exe
            '
            ChDir(strBRUKLPath)

            ' Launch brukl.exe
            '
            Shell(Chr(34) & strBRUKLFile & Chr(34) & strCommand, vbHide, True, 60000)
        Else
            ' Exit Sub skips setting the result paths, so fs.ResultSet keeps its previous values.
            MsgBox("BRUKL not found, cannot proceed.", vbOKOnly, "Error")
            Exit Sub
        End If

        ' Check if these files exist
        '
        fs.ResultSet.BRUKLPDF.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_brukl.pdf")
        ' Example: D:\Jobs\office.tpd gives office_brukl.pdf, office_brukl_2.pdf and
        ' office_brukl.err in D:\Jobs, while the log is read from the project directory, the
        ' results folder named in the INI.
        fs.ResultSet.BRUKL2.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_brukl_2.pdf")
        fs.ResultSet.BRUKLERR.FilePath = Replace(fs.TPDFile.FilePath, ".tpd", "_brukl.err")
        fs.ResultSet.BRUKLLOG.FilePath = FileDetails.ProjectDirectory & "brukl.log"

        ' A missing PDF is taken as failure and the error and log files are opened with their
        ' associated programs; any exception from these calls, such as a missing file, is
        ' swallowed.
        Try
            If File.Exists(fs.ResultSet.BRUKLPDF.FilePath) Then
                If bShow Then
                    If Not Project.AutomatedTest Then
                        If EDSL.Controls.FileAccess.TryOpenFile(fs.ResultSet.BRUKLPDF.FilePath) Then
                            Process.Start(fs.ResultSet.BRUKLPDF.FilePath)
                        End If
                    End If
                End If
            Else
                Process.Start(fs.ResultSet.BRUKLERR.FilePath)
                Process.Start(fs.ResultSet.BRUKLLOG.FilePath)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the three-line BRUKL.ini in the project folder: the tool folder, the input file path
    ''' from fs.BRUKLIMPFile, and the results folder. Any existing INI is overwritten.
    ''' </summary>
    Sub generateBRUKL_INI(strBRUKLPath As String, strProjectPath As String, fs As FileSet)
        Dim FileName As String = strProjectPath & "BRUKL.ini"
        Dim strParameter As String
        Dim strFile As StreamWriter

        strFile = New StreamWriter(FileName, False, System.Text.Encoding.Default)

        ' Write location of BRUKL.exe file
        '
        strParameter = strBRUKLPath & "\"
        strFile.WriteLine(strParameter)
        '
        ' Write location of BRUKL input file
        '
        strParameter = fs.BRUKLIMPFile.FilePath
        strFile.WriteLine(strParameter)
        '
        ' Write location for results
        '
        strParameter = strProjectPath
        strFile.WriteLine(strParameter)

        strFile.Close()
    End Sub

    ''' <summary>
    ''' Writes the comments first, then every section under a key equal to its property name;
    ''' renaming a key changes the stored XML layout.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("strComment1", strComment1)
        node.Serialise("strComment2", strComment2)
        node.Serialise("General", General)
        node.Serialise("Compliance", Compliance)
        node.Serialise("Check1", Check1)
        node.Serialise("Check2", Check2)
        node.Serialise("Check2_11Col", Check2_11Col)
        node.Serialise("Check2_CHPCol", Check2_CHPCol)
        node.Serialise("Check2_DHWCol", Check2_DHWCol)
        node.Serialise("Check2_DHNCol", Check2_DHNCol)
        node.Serialise("Check2_ZoneCol", Check2_ZoneCol)
        node.Serialise("Check3Col", Check3Col)
        node.Serialise("Check4", Check4)
        node.Serialise("HVAC_SYSTEM_DATACol", HVAC_SYSTEM_DATACol)
        node.Serialise("Building_DataActual", Building_DataActual)
        node.Serialise("Building_DataNotional", Building_DataNotional)
    End Sub
End Class
