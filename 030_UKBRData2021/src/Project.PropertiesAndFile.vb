' Handles the Project class's own properties and its file storage. A project is saved as a zip
' archive with one entry named "database". That entry holds an XML document whose UKBrData root
' carries a Version element set to 12 and a Project element, and OpenProject reads the same layout
' back. Both directions go through the single Serialise method, which writes or reads every field
' in a fixed order depending on the wrapper it is given. myProject is the project these file
' operations act on and defaults to the instance itself. Validate checks the minimum setup data,
' CreateBRUKL, CreateEPC and CreateS63AP write input files and run their generators, and the Clear
' methods discard their outputs.
Imports System.IO
Imports Ionic.Zip
Imports System.Xml
Imports TPDx2021

Partial Public Class Project
    Implements IXmlSerialise

    'This is where equipment is started to be stored ('basic' activity
    ' < 1000 = L sheet activities
    ' > 1000 = AD equipment

    Private Structure AirPermPair
        Dim AP As Double
        Dim AIR As Double
    End Structure
    Private LookupTable(99, 5) As AirPermPair

    ''' <summary>
    ''' Persisted with the project by Serialise, so its value survives a save and reopen.
    ''' </summary>
    Public DoReImport As Boolean = False

    Public Sub CloseProject()
    End Sub

    Private ProjectFileField As New FileDetails
    Private BuildingField As New Building
    Private LastErrorField As New HelperClasses.UKBRDataError
    Private RunsField As New ObjectModel.Collection(Of Run)

    Private BRUKLDataField As New BRUKL
    Private EPCDataField As New EPC

    Private S63APDataField As New S63APData


    ''' <summary>
    ''' Stored in the file by Serialise, so the flag is kept per project rather than per session.
    ''' </summary>
    Private fileWarningShown As Boolean = False

    ''' <summary>
    ''' Merges per-zone check rows whose SFP_ACT, HEAT_REC_SEFF and COOL_GEN_EER all match into one
    ''' row, counting them through the name. Example with strSysName "AHU": the first row "A"
    ''' becomes "AHU (A)", a second matching row turns that name into "2", a third into "3", and the
    ''' final pass renames it "AHU (3 Zones)". A row that never matched another keeps "AHU (A)".
    ''' </summary>
    Private Function CombineBruklCheck211Col(strSysName As String, colChk As ObjectModel.Collection(Of BRUKL_CHECK2_11)) As ObjectModel.Collection(Of BRUKL_CHECK2_11)
        Dim colRet As New ObjectModel.Collection(Of BRUKL_CHECK2_11)
        For Each q In colChk
            Dim cfound As Boolean = False
            For Each r In colRet
                If q.SFP_ACT = r.SFP_ACT AndAlso q.HEAT_REC_SEFF = r.HEAT_REC_SEFF AndAlso q.COOL_GEN_EER = r.COOL_GEN_EER Then
                    cfound = True
                    Dim z As Integer = 1
                    ' TryParse leaves z at 0 when it fails, so it is reset to 1: a row still
                    ' holding its "Sys (zone)" name counts as one zone.
                    If Not Integer.TryParse(r.strName, z) Then z = 1
                    r.strName = String.Format("{0}", z + 1)
                    ' A zero efficiency on the kept row is filled from a later matching row, so
                    ' the first non-zero value wins.
                    If r.HEAT_GEN_SEFF = 0 Then r.HEAT_GEN_SEFF = q.HEAT_GEN_SEFF
                    If r.COOL_GEN_EER = 0 Then r.COOL_GEN_EER = q.COOL_GEN_EER
                    Exit For
                End If
            Next

            If cfound = False Then
                Dim r As New BRUKL_CHECK2_11
                r.strName = strSysName & " (" & q.strName & ")"
                r.HEAT_GEN_SEFF = q.HEAT_GEN_SEFF
                r.COOL_GEN_EER = q.COOL_GEN_EER
                r.RADIANT_EFF = q.RADIANT_EFF
                r.SFP_ACT = q.SFP_ACT
                r.METERING = q.METERING
                r.HEAT_REC_SEFF = q.HEAT_REC_SEFF
                r.HVACGUIDE_HEAT = q.HVACGUIDE_HEAT
                r.HVACGUIDE_COOL = q.HVACGUIDE_COOL
                r.HVACGUIDE_SFP = q.HVACGUIDE_SFP
                r.HVACGUIDE_HEAT_REC = q.HVACGUIDE_HEAT_REC
                colRet.Add(r)
            End If
        Next
        ' Only rows whose name became a plain count are renamed; single rows are left unchanged.
        For Each p In colRet
            Dim z As Integer = 1
            If Integer.TryParse(p.strName, z) Then p.strName = strSysName & " (" & z & " Zones)"
        Next
        Return colRet
    End Function

    ''' <summary>
    ''' Builds a brace list of alternating activity ID and area pairs for every non-zero entry.
    ''' Example with areas(0)=12.6 and areas(3)=40: "{F, 13, F+3, 40}", where F is FirstActivityID.
    ''' The array needs at least NoOfActivites+1 elements, because the loop bound is inclusive.
    ''' </summary>
    Public Function BuildActivityAreaString(ActivityAreaArray() As Double) As String
        Dim strAreas As String = "{"
        For i As Object = 0 To NoOfActivites
            If ActivityAreaArray(i) > 0 Then
                ' The separator is skipped only while the string still ends with the opening
                ' brace, that is, before the first pair.
                If strAreas.Last <> "{" Then strAreas &= ", "
                ' CInt rounds the area to the nearest whole number, with halves going to the even
                ' neighbour.
                strAreas = strAreas & CStr(i + FirstActivityID) & ", " & CInt(ActivityAreaArray(i))
            End If
        Next
        strAreas &= "}"
        Return strAreas
    End Function

    ''' <summary>
    ''' Copies the project's modular settings into the shared globals bModular, bOldModular and
    ''' Country. bOldModular ends True only when the building is modular and MODULAR_ADL2_T3 is
    ''' anything other than PostJune2022. Country is updated whether or not the building is modular.
    ''' </summary>
    Public Shared Sub SetModularGlobals(_project As Project)
        bModular = _project.BRUKLData.Compliance.MODULAR_PORTABLE
        bOldModular = False
        If bModular Then
            Select Case _project.Building.Country
                Case CountryType.Scotland
                    Select Case _project.BRUKLData.Compliance.MODULAR_ADL2_T3
                        Case ModularADL3_T3.PostJune2022 'New
                        Case Else
                            bOldModular = True
                    End Select

                Case Else
                    Select Case _project.BRUKLData.Compliance.MODULAR_ADL2_T3
                        Case ModularADL3_T3.PostJune2022 'New
                        Case Else
                            bOldModular = True
                    End Select
            End Select
        End If
        Country = _project.Building.Country
    End Sub

    Public Sub New()
        ' Gives the new Building a back-reference to its owning project.
        Me.Building.Project = Me
    End Sub

    ''' <summary>
    ''' Records the folder of strPath, with a trailing separator, as the shared project directory
    ''' and sets the file path on myProject. Returns False if either step throws, for example for a
    ''' path with invalid characters.
    ''' </summary>
    Public Function SetFullProjectPath(strPath As String) As Boolean
        Try
            FileDetails.ProjectDirectory = Path.GetDirectoryName(strPath) & Path.DirectorySeparatorChar
            myProject.ProjectFile.FilePath = strPath
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Property EPCData As EPC
        Get
            Return EPCDataField
        End Get
        Set(value As EPC)
            EPCDataField = value
        End Set
    End Property

    Public Property S63APData As S63APData
        Get
            Return S63APDataField
        End Get
        Set(value As S63APData)
            S63APDataField = value
        End Set
    End Property

    Public Property BRUKLData As BRUKL
        Get
            Return BRUKLDataField
        End Get
        Set(value As BRUKL)
            BRUKLDataField = value
        End Set
    End Property

    Public Property Building As Building
        Set(value As Building)
            ' Keeps the global Country in step with whichever building is assigned; a Nothing
            ' value throws before the field changes.
            Country = value.Country
            BuildingField = value
        End Set
        Get
            Return BuildingField
        End Get
    End Property

    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Public Property ProjectFile As FileDetails
        Get
            Return ProjectFileField
        End Get
        Set(value As FileDetails)
            ProjectFileField = value
        End Set
    End Property

    ''' <summary>
    ''' Falls back to the instance itself when nothing else has been assigned, so file operations on
    ''' a fresh Project act on that project.
    ''' </summary>
    Public Property myProject As Project
        Get
            If myProjectField Is Nothing Then
                myProjectField = Me
            End If
            Return myProjectField
        End Get
        Set(value As Project)
            myProjectField = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps the current myProject and re-saves it to its own file path through NewProject, then
    ''' returns it.
    ''' </summary>
    Public Function Clean() As Project
        Dim tmpProject As New Project
        tmpProject = myProject
        CloseProject()
        myProject = tmpProject
        NewProject(myProject.ProjectFile.FilePath)
        tmpProject = Nothing
        Return myProject
    End Function

    ''' <summary>
    ''' Sets the target path and saves immediately, overwriting any file already at that path.
    ''' </summary>
    Public Sub NewProject(strFilePath As String)
        myProject.ProjectFile.FilePath = strFilePath
        SaveProject()
    End Sub

    ''' <summary>
    ''' Loads a project from the zipped XML and makes it myProject. Returns Nothing, after a message
    ''' box, when the archive cannot be read, the version is newer than 12, a backup copy fails, or
    ''' deserialising throws.
    ''' </summary>
    Public Function OpenProject(strFilePath As String) As Project
        Dim doc As New XmlDocument()

        Try
            Using zipFile As ZipFile = ZipFile.Read(strFilePath)
                Using memoryStream = New MemoryStream()
                    ' The entry name must match the one SaveProject writes.
                    zipFile.Item("database").Extract(memoryStream)
                    memoryStream.Seek(0, SeekOrigin.Begin)
                    doc.Load(memoryStream)
                End Using
            End Using
        Catch ex As Exception
            MsgBox(String.Format("Error Opening File: {0}", ex.Message))
            Return Nothing
        End Try

        Dim node As XmlElement = doc.DocumentElement
        TasAssert(node.Name = "UKBrData")

        Dim NodeVersion As XmlNode = node.SelectSingleNode("Version")
        TasAssert(NodeVersion IsNot Nothing)

        ' iVersion holds the file's version while the project is deserialised and is set to 12
        ' once loading finishes.
        Dim currVersion As Integer = NodeVersion.FirstChild.Value
        iVersion = currVersion
        If currVersion > 12 Then
            MsgBox("Unable to open file from a later version of the studio.", MsgBoxStyle.Critical, "Part L Building Regulation Studio")
            Return Nothing
        End If
        ' Older files are copied before loading, with their version appended. For example, version
        ' 6 of "x.ukbr" is copied to "x.ukbr.6", replacing any earlier copy.
        If 12 > currVersion Then
            Try
                File.Copy(strFilePath, strFilePath & "." & CStr(currVersion), True)
            Catch ex As Exception
                MsgBox("Error saving a backup for file evolution.")
                Return Nothing
            End Try
        End If

        Try
            Dim reader As New XmlWrapperReader(doc, node.SelectSingleNode("Project"), New List(Of XmlWrapperDelayLoadBase))
            ' Reading goes into a fresh Project, and myProject is replaced only after Serialise
            ' and Finalise both succeed, so a failed load leaves the open project untouched.
            Dim loadedProject As New Project
            loadedProject.Serialise(reader)
            reader.Finalise()
            myProject = loadedProject
        Catch ex As Exception
            Console.WriteLine(String.Format("Error Serialising from File: {0} {1}", ex.Message, If(ex.InnerException Is Nothing, "", ex.InnerException.Message)))
            MsgBox(String.Format("Error Serialising from File: {0}", ex.Message))
            Return Nothing
        End Try

        ' Version 6 files get their lighting setup rebuilt from the old data before the lights are
        ' refreshed.
        If currVersion = 6 Then
            myProject.Building.CreateLightingSetupFromOldFile()
        End If

        myProject.Building.RefreshLights()

        iVersion = 12
        ' The path is set after loading, because deserialising replaces ProjectFile with the
        ' stored value.
        myProject.ProjectFile.FilePath = strFilePath
        Return myProject
    End Function

    'Serial with XmlSerialise() functions defined in each class
    Public Sub SaveProject(Optional cleanup As Boolean = True)
        ' Writes the layout OpenProject expects: a UKBrData root with Version 12, a Project
        ' element filled by Serialise, and the document placed in a single zip entry "database".
        ' Errors are shown in a message box and not rethrown, so callers cannot tell whether the
        ' save succeeded.
        Try
            Dim doc As New XmlDocument()
            doc.AppendChild(doc.CreateXmlDeclaration("1.0", "UTF-8", ""))

            Dim root As XmlElement = doc.CreateElement("UKBrData")
            Dim version As XmlElement = doc.CreateElement("Version")
            version.AppendChild(doc.CreateTextNode(CStr(12)))
            root.AppendChild(version)

            doc.AppendChild(root)
            ' The writer's node is attached to the root before serialising so that everything
            ' written lands inside UKBrData.
            Dim writer As New XmlWrapperWriter(doc, doc.CreateElement("Project"))
            root.AppendChild(writer._node)
            myProject.Serialise(writer)

            Using zipFile As ZipFile = New ZipFile()
                Using memoryStream = New MemoryStream()
                    doc.Save(memoryStream)
                    ' The stream is rewound so the zip entry is read from the start of the saved
                    ' XML.
                    memoryStream.Seek(0, SeekOrigin.Begin)
                    zipFile.AddEntry("database", memoryStream)
                    zipFile.Save(myProject.ProjectFile.FilePath)
                End Using
            End Using

        Catch xme As OutOfMemoryException
            MsgBox("The studio file could not be saved. This is often caused by too many runs being stored in the studio file. Please go to the Runs folder, right click and choose Clear Run(s) from the contextual menu before trying again.", , "OutOfMemoryException")
        Catch ex As Exception
            MsgBox(String.Format("Error saving file: {0}", ex.Message))
        End Try
    End Sub

    Public Property LastError As HelperClasses.UKBRDataError
        Get
            Return LastErrorField
        End Get
        Set(value As HelperClasses.UKBRDataError)
            LastErrorField = value
        End Set
    End Property

    Public ReadOnly Property DataRetriever As DataRetriever
        Get
            ' Each access builds a new DataRetriever bound to this project.
            Return New DataRetriever(Me)
        End Get
    End Property

    Public ReadOnly Property SourceSetRetriever(ss As SourceSet) As SourceSetRetriever
        Get
            Return New SourceSetRetriever(Me, ss)
        End Get
    End Property

    'ensure the minimum data required is available to proceed
    Public Function Validate() As Boolean
        LastErrorField.strMessage = "BRUKL Data not initialised." & _
    vbNewLine & "Have you fully run through the regulation setup stage?"
        If BRUKLData Is Nothing Then Return False
        LastErrorField.strMessage = "EPC Data not initialised." & _
                                vbNewLine & "Have you fully run through the regulation setup stage?"
        If EPCData Is Nothing Then Return False
        If EPCData.GENERAL Is Nothing Then Return False
        If EPCData.bw Is Nothing Then Return False
        LastErrorField.strMessage = "Address data not completed." & _
        vbNewLine & "Have you fully run through the regulation setup stage?"
        If BRUKLData.General.P_Name = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_0 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_1 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_2 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_3 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_4 = "" Then Return False
        If EPCData.GENERAL.B_ADDRESS_5 = "" Then Return False
        LastErrorField.strMessage = "Cannot proceed with no serviced zones specified." & _
                vbNewLine & "Have you fully run through the regulation setup stage?"
        ' At least one system must be of a type other than sysUnassigned and
        ' sysOccupiedAndUnheated; an empty system list also fails here.
        Dim bIgnoreSysCheck As Boolean = True
        ' Systems of type sysUnassigned or sysOccupiedAndUnheated do not count. At least one system of another type is required.
        For Each r In Building.TPDxSource.Systems
            If r.Type <> TPDx2021.tpdxEnums.SystemType.sysUnassigned And r.Type <> TPDx2021.tpdxEnums.SystemType.sysOccupiedAndUnheated Then
                bIgnoreSysCheck = False
                Exit For
            End If
        Next
        If bIgnoreSysCheck Then Return False
        LastErrorField.strMessage = "No conditioning types have been defined." & _
                vbNewLine & "Have you fully run through the regulation setup stage?"
        If Building.TPDxSource.Systems.Count = 0 Then Return False
        LastErrorField.strMessage = "Conditioning data is incomplete." & _
        vbNewLine & "Have you fully run through the regulation setup stage?"
        ' At least one plantroom circuit is required.
        If Building.TPDxSource.Plantroom.Circuits.Count = 0 Then Return False

        Return True
    End Function

    Public Function CreateBRUKL(fs As FileSet, Optional bShow As Boolean = True, Optional activeRun As Run = Nothing) As Boolean
        Dim bdata As BRUKL = BRUKLData
        ' When a run is supplied its own BRUKL data is written and run instead of the project's;
        ' for Nothing the TypeOf test is False.
        If TypeOf activeRun Is Run Then bdata = activeRun.BRUKLData
        bdata.WriteFile(fs, bdata.Compliance.TYPE, myProject.Building.CalcPowerFactionManagementFactor)
        bdata.RunBRUKL(fs, Me, bShow)
    End Function

    ''' <summary>
    ''' Deletes each BRUKL output that exists on disk and blanks its path, so the result set no
    ''' longer points at removed files.
    ''' </summary>
    Public Function ClearBRUKLDocs(fs As FileSet) As Boolean
        If File.Exists(fs.ResultSet.BRUKLPDF.FilePath) Then File.Delete(fs.ResultSet.BRUKLPDF.FilePath)
        fs.ResultSet.BRUKLPDF.FilePath = ""
        If File.Exists(fs.ResultSet.BRUKL2.FilePath) Then File.Delete(fs.ResultSet.BRUKL2.FilePath)
        fs.ResultSet.BRUKL2.FilePath = ""
        If File.Exists(fs.ResultSet.BRUKLERR.FilePath) Then File.Delete(fs.ResultSet.BRUKLERR.FilePath)
        fs.ResultSet.BRUKLERR.FilePath = ""
        If File.Exists(fs.ResultSet.BRUKLLOG.FilePath) Then File.Delete(fs.ResultSet.BRUKLLOG.FilePath)
        fs.ResultSet.BRUKLLOG.FilePath = ""
    End Function

    ''' <summary>
    ''' Only forgets the path; any file already written stays on disk.
    ''' </summary>
    Public Function ClearEquivalentSFPDoc(fs As FileSet) As Boolean
        fs.ResultSet.EquivalentSFPFile.FilePath = ""
    End Function

    Public Function CreateEPC(fs As FileSet) As Boolean
        ' The compliance type comes from the project's BRUKL data, and the input file is written
        ' before the generator runs.
        EPCData.WriteFile(fs, BRUKLData.Compliance.TYPE, myProject.Building.CalcPowerFactionManagementFactor)
        EPCData.RunEPCGen(fs, Me)
    End Function

    Public Function CreateS63AP(fs As FileSet) As Boolean
        ' Builds the S63 data from the EPC data. The CO2 per m² is then taken from the BRUKL
        ' actual-building data, and the actual-building and general sections are copied into the
        ' S63-specific sections before the file is written and the generator runs.
        EPCDataField.Clone(S63APData)
        S63APData.Building_DataActual.KGPerM2_CO2 = BRUKLDataField.Building_DataActual.KGPerM2_CO2
        S63APData.Building_DataActual.Clone(S63APData.S63BuildingDataActual)
        S63APData.GENERAL.Clone(S63APData.S63GeneralData)
        S63APData.WriteS63File(fs, BRUKLData.Compliance.TYPE, myProject.Building.CalcPowerFactionManagementFactor)
        S63APData.RunS63Gen(fs, Me)
    End Function

    Public Property CurrentRun As Run
        Get
            Return CurrentRunField
        End Get
        Set(value As Run)
            CurrentRunField = value
        End Set
    End Property

    Public Property Runs As ObjectModel.Collection(Of Run)
        Get
            Return RunsField
        End Get
        Set(value As ObjectModel.Collection(Of Run))
            RunsField = value
        End Set
    End Property
    ''' <summary>
    ''' Serves both saving and loading; the wrapper's type decides the direction, so the element
    ''' order here must stay the same for both. The shared lock lets one project serialise at a
    ''' time, and CurrentSavingProject exposes that project to nested objects during the call.
    ''' </summary>
    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        SyncLock CurrentSerialiseLockField
            CurrentSavingProjectField = Me
            node.Serialise("DoReImport", DoReImport)
            ' The shared modular globals are stored with each project, so loading a file restores
            ' them.
            node.Serialise("bModular", bModular)
            node.Serialise("bOldModular", bOldModular)
            node.Serialise("ProjectFile", ProjectFileField)
            node.Serialise("Building", BuildingField)
            node.Serialise("Description", DescriptionField)
            node.Serialise("LastError", LastErrorField)
            node.Serialise("Run", RunsField)
            ' CurrentRun is stored as its position in Runs, so it must follow the Runs entry. On
            ' reading, SetCurrentRun receives the matching run.
            node.SerialiseIndex("CurrentRun", RunsField, CurrentRunField, AddressOf SetCurrentRun)
            node.Serialise("BRUKLData", BRUKLDataField)
            node.Serialise("EPCData", EPCDataField)
            node.Serialise("S63APData", S63APDataField)
            node.Serialise("fileWarningShown", fileWarningShown)
            ' After reading, each loaded run has its Parent set back to this project.
            If node.Type = XmlWrapper.WRType.Read Then
                For Each r In RunsField
                    r.Parent = Me
                Next
            End If
            CurrentSavingProjectField = Nothing
        End SyncLock
    End Sub
    Sub SetCurrentRun(y As Run)
        CurrentRunField = y
    End Sub
    Public Shared ReadOnly Property CurrentSavingProject As Project
        Get
            Return CurrentSavingProjectField
        End Get
    End Property
End Class
