Option Strict On
Imports TPDx
Imports HelperClasses
Imports System.Xml
Imports Ionic.Zip

Partial Public Class Project
    Implements IXmlSerialise

    'COM object for project provides calculation interfaces on BRUKL, EPC and other data
    'Additionally the project will hold the building definition (soon to be backed by TPDx objects)
    'The COM must also call helper methods to obtain data from the TPD into this defitiion

    Private Structure AirPermPair
        Public AP As Double
        Public AIR As Double
    End Structure

    Public Property EPCData() As EPC
        Get
            Return Me.EPCDataField
        End Get
        Set(ByVal value As EPC)
            Me.EPCDataField = value
        End Set
    End Property

    Public Property BRUKLData() As BRUKL
        Get
            Return Me.BRUKLDataField
        End Get
        Set(ByVal value As BRUKL)
            Me.BRUKLDataField = value
        End Set
    End Property

    ''' <summary>
    ''' The data representing the Building Projec.
    ''' </summary>
    Public Property ProjectFile() As FileDetails
        'Is the database file this object represents
        Get
            Return Me.ProjectFileField
        End Get
        Set(ByVal value As FileDetails)
            Me.ProjectFileField = value
        End Set
    End Property

    ''' <summary>
    ''' The Building being defined or remodelled.
    ''' </summary>
    Public Property Building() As Building
        Get
            Return Me.BuildingField
        End Get
        Set(ByVal value As Building)
            If value IsNot Nothing Then Country = value.Country
            Me.BuildingField = value
        End Set
    End Property

    ''' <summary>
    ''' Description of the Project
    ''' </summary>
    Public Property Description() As String
        Get
            Return Me.DescriptionField
        End Get
        Set(ByVal value As String)
            Me.DescriptionField = value
        End Set
    End Property


    'This is a legacy property for a legacy class interface
    Public Property myProject() As Project
        Get
            ' With nothing assigned, the property refers back to this instance, so myProject is
            ' never Nothing when read.
            If myProjectField Is Nothing Then
                myProjectField = Me
            End If
            Return myProjectField
        End Get
        Set(ByVal value As Project)
            myProjectField = value
        End Set
    End Property


    Public Property CurrentRun() As Run
        Get
            Return Me.CurrentRunField
        End Get
        Set(ByVal value As Run)
            Me.CurrentRunField = value
        End Set
    End Property

    Public Property Runs() As System.Collections.ObjectModel.Collection(Of Run)
        Get
            Return Me.RunsField
        End Get
        Set(ByVal value As System.Collections.ObjectModel.Collection(Of Run))
            Me.RunsField = value
        End Set
    End Property


    Public Sub CloseProject()

        'we can't do anything to ensure the old project can be removed at this point as we might only have a reference to it.
        'all we can do is error out early.
    End Sub

    ''' <summary>
    ''' Cleans the current project
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Used to clean the project and is part of the saveas verb</remarks>
    Public Function Clean() As Project
        ' The scratch Project is replaced at once by the current project reference, which is then
        ' put back after CloseProject.
        Dim oProject As New Project 'Scratch
        oProject = Me.myProject         'Store the project
        Me.CloseProject()                       'Close it
        Me.myProject = oProject         'Return it

        ' NewProject saves to the same path, so cleaning rewrites the project file from the
        ' in-memory data.
        Me.NewProject(Me.myProject.ProjectFile.FilePath)             'Reopens it
        oProject = Nothing
        Clean = Me.myProject
    End Function

    ''' <summary>
    ''' Creates a full BRUKL Document from the data in the object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateBRUKL(ByVal fs As FileSet, Optional ByVal bShow As Boolean = True, Optional activeRun As Run = Nothing) As Boolean
        Dim br As BRUKL = Me.BRUKLData

        ' When a run is given, its own BRUKL data is written and run instead of the project's
        ' current data.
        If activeRun IsNot Nothing Then
            br = activeRun.BRUKLData
        End If
        'This is the only bit of code with knowledge of the filenaming conventions of the TPD
        br.WriteFile(fs, br.Compliance.TYPE, CSng(myProject.Building.CalcPowerFactionManagementFactor()))

        br.RunBRUKL(fs, Me, bShow)
    End Function

    ''' <summary>
    ''' Deletes the BRUKL output documents and clears their paths.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearBRUKLDocs(ByVal fs As FileSet) As Boolean
        ' Each path is cleared whether or not its file existed, so the result set never points at
        ' a removed document; repeated calls are harmless.
        If IO.File.Exists(fs.ResultSet.BRUKLPDF.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKLPDF.FilePath)
        End If
        fs.ResultSet.BRUKLPDF.FilePath = ""
        If IO.File.Exists(fs.ResultSet.BRUKL2.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKL2.FilePath)
        End If
        fs.ResultSet.BRUKL2.FilePath = ""
        If IO.File.Exists(fs.ResultSet.BRUKLERR.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKLERR.FilePath)
        End If
        fs.ResultSet.BRUKLERR.FilePath = ""
        If IO.File.Exists(fs.ResultSet.BRUKLLOG.FilePath) Then
            IO.File.Delete(fs.ResultSet.BRUKLLOG.FilePath)
        End If
        fs.ResultSet.BRUKLLOG.FilePath = ""
    End Function


    ''' <summary>
    ''' Clears the equivalent SFP file document
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearEquivalentSFPDoc(ByVal fs As FileSet) As Boolean
        fs.ResultSet.EquivalentSFPFile.FilePath = ""
    End Function

    ''' <summary>
    ''' Creates a full EPC Document from the data in the object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateEPC(ByVal fs As FileSet) As Boolean
        ' The EPC uses the compliance type of the project's BRUKL data, so BRUKLData must be set
        ' before this is called.
        EPCData.WriteFile(fs, BRUKLData.Compliance.TYPE, CSng(myProject.Building.CalcPowerFactionManagementFactor()))
        EPCData.RunEPCGen(fs, Me)
    End Function


    ''' <summary>
    ''' Starts a new project
    ''' </summary>
    ''' <param name="strFilePath">Full path of project file</param>
    ''' <remarks></remarks>
    Public Sub NewProject(ByVal strFilePath As String)
        ' Setting the path and saving creates the file at once, overwriting any file already at
        ' that path.
        Me.myProject.ProjectFile.FilePath = strFilePath
        Me.SaveProject()
    End Sub

    Public Function OpenProject(ByVal strFilePath As String) As Project
        Dim x = New XmlDocument                                 'Create a holder for the database

        'Ok so lets prep for the project read by reading out our database file.
        'As we create a resource we should use the using construct.
        Try
            ' The project file is a zip archive whose single entry named "database" holds the XML;
            ' a file without that entry fails here and the method returns Nothing.
            Using oZip As ZipFile = ZipFile.Read(strFilePath)
                Using oStream As New IO.MemoryStream
                    oZip("database").Extract(oStream)
                    ' Extract leaves the stream positioned at its end, so it must be rewound
                    ' before the XML can be loaded from it.
                    oStream.Seek(0, IO.SeekOrigin.Begin)
                    x.Load(oStream)
                End Using
            End Using
        Catch ex As Exception
            MsgBox(String.Format("Error Opening File: {0}", ex.Message))
            Return Nothing
        End Try

        'Pick up the root node for our data structure
        Dim oRoot As XmlElement = x.DocumentElement
        TasAssert(oRoot.Name = "UKBrData")

        'Get the version number as we need it to evolve any older projects
        Dim oVersion As XmlNode = oRoot.SelectSingleNode("Version")
        TasAssert(oVersion IsNot Nothing)
        Dim iVersion As Integer = CInt(oVersion.FirstChild.Value)
        UKBRData.Project.iVersion = iVersion
        ' Version 9 is the only format written by SaveProject; newer files are refused and older
        ' ones are upgraded after loading.
        If iVersion > 9 Then
            MsgBox("Unable to open file from a later version of the studio.", MsgBoxStyle.Critical, "Part L Building Regulation Studio")
            Return Nothing
        ElseIf 9 > iVersion Then
            'save off a backup copy of the original file as we will be amending it.
            Try
                ' The backup keeps the pre-upgrade file beside the original with the old version
                ' appended, e.g. version 6 of "a.ext" is copied to "a.ext.6".
                IO.File.Copy(strFilePath, strFilePath & "." & iVersion, True)
            Catch ex As Exception
                MsgBox("Error saving a backup for file evolution.")
                Return Nothing
            End Try
        End If

        Try
            Dim oRead As New TPDx.XmlWrapperReader(x, oRoot.SelectSingleNode("Project"), New List(Of TPDx.XmlWrapperDelayLoadBase))

            ' A fresh Project receives the read data, and myProject is repointed at it; callers
            ' must use the returned object, not the instance this was called on.
            Me.myProject = New Project
            Me.myProject.Serialise(oRead)
            oRead.Finalise()
        Catch ex As Exception
            Console.WriteLine(String.Format("Error Serialising from File: {0} {1}", ex.Message, ex.InnerException?.Message))
            MsgBox(String.Format("Error Serialising from File: {0}", ex.Message))
            Return Nothing
        End Try

        ' Only version 6 files hold the old lighting layout, so only they need the lighting setup
        ' rebuilt before the refresh.
        If iVersion = 6 Then
            'this code is used to convert olf UKBRData files to the new light format. Task 1011
            Me.myProject.Building.CreateLightingSetupFromOldFile()
        End If
        ' Lights are refreshed for every version, including files that are already current.
        Me.myProject.Building.RefreshLights()

        'Cool, so far so good, we have now de-serialised the file, but there might be a need to amend it.
        UKBRData.Project.iVersion = 9
        'The main task is to make sure the file is convereted to the latest version before it is worked upon (subsequest().
        Me.myProject.ProjectFile.FilePath = strFilePath

        Return Me.myProject
    End Function

    ''' <summary>
    ''' Saves the project, by serialising data to the assigned project database file.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveProject(Optional ByVal cleanup As Boolean = True)
        Try

            Dim x As New XmlDocument

            Dim dec As XmlDeclaration = x.CreateXmlDeclaration("1.0", "UTF-8", "")
            x.AppendChild(dec)

            Dim oRoot As XmlElement = x.CreateElement("UKBrData")

            Dim oVersion = x.CreateElement("Version")
            ' The version written here must match the highest version OpenProject accepts, or
            ' saved files could not be reopened.
            oVersion.AppendChild(x.CreateTextNode(CStr(9)))
            oRoot.AppendChild(oVersion)
            x.AppendChild(oRoot)

            Dim oWrite As New TPDx.XmlWrapperWriter(x, x.CreateElement("Project"))
            ' The Project element is attached under the root before serialising, so the writer
            ' fills a node that is already part of the document.
            oRoot.AppendChild(oWrite._node)

            Me.myProject.Serialise(oWrite)

            'Now actually save the file just to the project file.
            'If we want two save the same file elsewhere then the runner should take a copy.
            'We actually always rewrite all of it.
            Using oZip As New ZipFile
                Using oStream As New IO.MemoryStream
                    x.Save(oStream)
                    ' The stream is rewound so the zip entry starts at the beginning of the XML
                    ' rather than at its end.
                    oStream.Seek(0, IO.SeekOrigin.Begin)
                    oZip.AddEntry("database", oStream)

                    ' DotNetZip reads entry streams only when the archive is saved, so the save
                    ' must happen while the memory stream is still open.
                    oZip.Save(Me.myProject.ProjectFile.FilePath)
                End Using
            End Using

        Catch ex2 As OutOfMemoryException
            MsgBox("The studio file could not be saved. This is often caused by too many runs being stored in the studio file. Please go to the Runs folder, right click and choose Clear Run(s) from the contextual menu before trying again.", MsgBoxStyle.OkOnly, "OutOfMemoryException")
        Catch ex As Exception
            MsgBox(String.Format("Error saving file: {0}", ex.Message))
            Return
        End Try

    End Sub

    'Added to support wait on error using legacy VB
    ''' <summary> The reason for the failure </summary>

    Public Property LastError() As UKBRDataError
        Get
            Return Me.LastErrorField
        End Get
        Set(ByVal value As UKBRDataError)
            Me.LastErrorField = value
        End Set
    End Property

    Public ReadOnly Property DataRetriever() As DataRetriever
        Get
            ' A new retriever is created on each access, so callers holding one will not see a
            ' later replacement.
            Return New DataRetriever(Me)
        End Get
    End Property

    Public ReadOnly Property SourceSetRetriever(ss As SourceSet) As SourceSetRetriever
        Get
            Return New SourceSetRetriever(Me, ss)
        End Get
    End Property


    ''' <summary>
    ''' Validates the data in the Document to check sufficient info is present to run initial compliance
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Validate() As Boolean
        ' Each message is set before its check, so when Validate returns False, LastError
        ' describes the first check that failed.
        LastError.strMessage = "BRUKL Data not initialised." & vbNewLine _
            & "Have you fully run through the regulation setup stage?"
        If BRUKLData Is Nothing Then
            Return False
        End If
        LastError.strMessage = "EPC Data not initialised." & vbNewLine _
            & "Have you fully run through the regulation setup stage?"
        If EPCData Is Nothing Then
            Return False
        ElseIf EPCData.GENERAL Is Nothing Then
            Return False
        ElseIf EPCData.bo Is Nothing Then
            Return False
        End If
        LastError.strMessage = "Address data not completed." & vbNewLine _
            & "Have you fully run through the regulation setup stage?"
        ' Every one of the six address lines must be non-empty, as well as the project name.
        If BRUKLData.General.P_Name = "" Then
            Return False
        ElseIf EPCData.GENERAL.B_ADDRESS_0 = "" Then
            Return False
        ElseIf EPCData.GENERAL.B_ADDRESS_1 = "" Then
            Return False
        ElseIf EPCData.GENERAL.B_ADDRESS_2 = "" Then
            Return False
        ElseIf EPCData.GENERAL.B_ADDRESS_3 = "" Then
            Return False
        ElseIf EPCData.GENERAL.B_ADDRESS_4 = "" Then
            Return False
        ElseIf EPCData.GENERAL.B_ADDRESS_5 = "" Then
            Return False
        End If

        LastError.strMessage = "Cannot proceed with no serviced zones specified." & vbNewLine _
                                    & "Have you fully run through the regulation setup stage?"
        ' At least one system must be of a type other than None or Process; process-only or unset
        ' systems do not count as serviced zones.
        Dim bnoserviceablezones As Boolean = True
        For Each oSys In Me.Building.TPDxSource.Systems
            If oSys.Type <> tpdxEnums.SystemType.None _
                    And oSys.Type <> tpdxEnums.SystemType.Process _
                    Then
                bnoserviceablezones = False
                Exit For
            End If
        Next
        If bnoserviceablezones Then Return False
        LastError.strMessage = "No conditioning types have been defined." & vbNewLine _
            & "Have you fully run through the regulation setup stage?"
        If Me.Building.TPDxSource.Systems.Count = 0 Then
            Return False
        End If
        LastError.strMessage = "Conditioning data is incomplete." & vbNewLine _
            & "Have you fully run through the regulation setup stage?"
        If Me.Building.TPDxSource.Plantroom.Circuits.Count = 0 Then
            Return False
        End If
        Return True
    End Function

    Public Sub SetCurrentRun(y As Run)
        CurrentRunField = y
    End Sub

    Public Shared ReadOnly Property CurrentSavingProject As Project
        Get
            Return CurrentSavingProjectField
        End Get
    End Property

    Public Overloads Sub Serialise(node As TPDx.XmlWrapper) Implements TPDx.IXmlSerialise.Serialise
        SyncLock CurrentSerialiseLockField
            ' Exposes the project being read or written through the shared property, so nested
            ' objects can reach it during serialisation; it is reset to Nothing when done.
            CurrentSavingProjectField = Me
            node.Serialise("DoReImport", Me.DoReImport)
            ' These are shared fields, so loading one project overwrites the modular flags for
            ' every Project instance.
            node.Serialise("bModular", bModular)
            node.Serialise("bOldModular", bOldModular)
            node.Serialise("ProjectFile", Me.ProjectFileField)
            node.Serialise("Building", Me.BuildingField)
            node.Serialise("Description", Me.DescriptionField)
            node.Serialise("LastError", Me.LastErrorField)
            ' The run list must be serialised before the CurrentRun index, since the index is
            ' resolved against this list.
            node.Serialise("Run", Me.RunsField)
            node.SerialiseIndex("CurrentRun", Me.RunsField, Me.CurrentRunField, AddressOf SetCurrentRun)
            node.Serialise("BRUKLData", Me.BRUKLDataField)
            node.Serialise("EPCData", Me.EPCDataField)
            node.Serialise("fileWarningShown", Me.fileWarningShown)

            ' After reading, each run is linked back to this project, since the parent link is not
            ' taken from the file.
            If node.Type = TPDx.XmlWrapper.WRType.READ Then
                For Each run In Me.RunsField
                    run.Parent = Me
                Next
            End If
            CurrentSavingProjectField = Nothing
        End SyncLock
    End Sub
End Class
