' Holds one project's metadata, wizard objects and lists of related files, and persists the
' project through a Karvonite ObjectSpace built from the NPOData4.kvtmodel model. The instance
' that runs NewProject, OpenProject, Clean and CloseProject manages the store: its myProject
' points at the stored Project, and that project's os is set to the same ObjectSpace, so both use
' one open store. NewProject needs myProject set first and overwrites the target file. OpenProject
' loads the first stored Project and records its directory in FileDetails.ProjectDirectory. Shared
' helpers turn ClimateZone and regYear values into display text from the resources.
Imports MP.Karvonite
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Resources


Public Enum BuildingType
    Nonresidential
    Residential
End Enum

Public Enum CtrlReq
    Blank
    Req
    Add1
    Add2
End Enum

<ComClass(Project.ClassId, Project.InterfaceId, Project.EventsId)>
Public Class Project
    ''' <summary>
    ''' Field initializers run before this body, so WzdGeometryField and WzdLightingField already
    ''' exist here. The Project member reached through each wizard is then set to this instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        WzdGeometry.Project = Me
        WzdLighting.Project = Me

    End Sub

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.

    Public Const ClassId As String = "4388c02a-cb9b-4f55-925f-c006111feaa6"
    Public Const InterfaceId As String = "2f7f1c58-affe-4cd8-a2ae-a97df234faed"
    Public Const EventsId As String = "7f3363d2-8b63-4761-b6a3-f4038789c0b4"
#End Region
    ''' <summary>
    ''' Created with each Project, so Name can fall back to a file name before any path is set.
    ''' </summary>
    Private ProjectFileField As New FileDetails
    Private NameField, DescriptionField, ClientField As String
    ''' <summary>
    ''' Set to the project stored in the ObjectSpace, which need not be Me. CloseProject sets it to
    ''' Nothing.
    ''' </summary>
    Private myProjectField As Project
    Private WzdGeometryField As New WzdGeometry
    Private WzdLightingField As New WzdLighting
    ''' <summary>
    ''' Holds file entries for the proposed run, four baseline lists named with 0, 90, 180 and 270,
    ''' and reports. The properties expose each list read-only, so callers can change its contents
    ''' but cannot replace the list.
    ''' </summary>
    Private ProposedFilesField As New System.Collections.ObjectModel.Collection(Of FileDetails)
    Private Baseline0FilesField As New System.Collections.ObjectModel.Collection(Of FileDetails)
    Private Baseline90FilesField As New System.Collections.ObjectModel.Collection(Of FileDetails)
    Private Baseline180FilesField As New System.Collections.ObjectModel.Collection(Of FileDetails)
    Private Baseline270FilesField As New System.Collections.ObjectModel.Collection(Of FileDetails)
    Private ReportsField As New System.Collections.ObjectModel.Collection(Of FileDetails)
    ''' <summary>
    ''' CZ4A, value 7, holds until a caller sets ClimateZone.
    ''' </summary>
    Private ClimateZoneField As ClimateZone = NPOData.ClimateZone.CZ4A
    Private BuildingTypeField As BuildingType = NPOData.BuildingType.Nonresidential


    ''' <summary>
    ''' The ObjectSpace built in NewProject and in OpenProject receives these two names.
    ''' </summary>
    Const modelName As String = "NPOData4.kvtmodel"
    Const assemblyName As String = "NPOData"
    Dim osField As ObjectSpace

    ''' <summary>
    ''' Used for the retry prompt in CheckFileOpenable. The shared helpers fetch their own manager
    ''' because shared code cannot reach this instance field.
    ''' </summary>
    Dim rm As ResourceManager = My.Resources.ResourceManager
    ''' <summary>
    ''' Shared, so one regulation year applies to all Project instances in the process.
    ''' </summary>
    Public Shared globalRegYear As regYear
#Region "Project Properties"

    ''' <summary>
    ''' Stores the directory in the shared FileDetails.ProjectDirectory with a trailing separator,
    ''' so for dir/sub/name it becomes dir/sub plus the separator. It also sets myProject's
    ''' ProjectFile path. Any exception, for example when myProject is Nothing, becomes a False
    ''' result, and the directory may already have changed by then.
    ''' </summary>
    Function SetFullProjectPath(ByVal strPath As String) As Boolean
        Try
            FileDetails.ProjectDirectory = Path.GetDirectoryName(strPath) & Path.DirectorySeparatorChar
            myProject.ProjectFile.FilePath = strPath
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Public Property os As ObjectSpace
        Set(value As ObjectSpace)
            osField = value
        End Set
        Get
            Return osField
        End Get
    End Property

    Public Property Name As String
        Get
            ' In VB a Nothing string also equals "", so an unset name takes the file name. That
            ' value is then stored, so a later change to ProjectFile does not change Name.
            If NameField = "" Then
                If ProjectFileField IsNot Nothing Then
                    NameField = ProjectFileField.FileName
                End If
            End If
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Public Property Client As String
        Get
            Return ClientField
        End Get
        Set(value As String)
            ClientField = value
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
    Public Property myProject As Project
        Get
            Return myProjectField
        End Get
        Set(value As Project)
            myProjectField = value
        End Set
    End Property
    Public Property WzdGeometry As WzdGeometry
        Get
            Return WzdGeometryField
        End Get
        Set(value As WzdGeometry)
            WzdGeometryField = value
        End Set
    End Property
    Public Property WzdLighting As WzdLighting
        Get
            Return WzdLightingField
        End Get
        Set(value As WzdLighting)
            WzdLightingField = value
        End Set
    End Property


    Public ReadOnly Property ProposedFiles() As Collection(Of FileDetails)
        Get
            ' Return the collection... contents can be added/removed.
            Return ProposedFilesField
        End Get
    End Property
    Public ReadOnly Property Baseline0Files() As Collection(Of FileDetails)
        Get
            ' Return the collection... contents can be added/removed.
            Return Baseline0FilesField
        End Get
    End Property
    Public ReadOnly Property Baseline90Files() As Collection(Of FileDetails)
        Get
            ' Return the collection... contents can be added/removed.
            Return Baseline90FilesField
        End Get
    End Property
    Public ReadOnly Property Baseline180Files() As Collection(Of FileDetails)
        Get
            ' Return the collection... contents can be added/removed.
            Return Baseline180FilesField
        End Get
    End Property
    Public ReadOnly Property Baseline270Files() As Collection(Of FileDetails)
        Get
            ' Return the collection... contents can be added/removed.
            Return Baseline270FilesField
        End Get
    End Property
    Public ReadOnly Property ReportFiles() As Collection(Of FileDetails)
        Get
            ' Unlike the other file lists, this getter rebuilds its list when the field is
            ' Nothing, so ReportFiles never returns Nothing.
            If ReportsField Is Nothing Then
                ReportsField = New Collection(Of FileDetails)
            End If
            ' Return the collection... contents can be added/removed.
            Return ReportsField
        End Get
    End Property
    Public Property ClimateZone As ClimateZone
        Get
            Return ClimateZoneField
        End Get
        Set(value As ClimateZone)
            ClimateZoneField = value
        End Set
    End Property
    Public Property BuildingType As BuildingType
        Get
            Return BuildingTypeField
        End Get
        Set(value As BuildingType)
            BuildingTypeField = value
        End Set
    End Property
#End Region

#Region "Project Main Functions"
    ''' <summary>
    ''' Does nothing unless a store is open. It then closes the store and clears both os and
    ''' myProject, so a caller that still needs the project must keep its own reference first, as
    ''' Clean does.
    ''' </summary>
    Public Sub CloseProject()
        If os IsNot Nothing Then
            os.Close()
            os = Nothing
            myProject = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the project file. It keeps the current myProject and closes the store, which clears
    ''' myProject, then restores the reference. NewProject on the same path then overwrites the file
    ''' and saves the project again. The same Project object comes back, now tied to a new
    ''' ObjectSpace. It throws if myProject or its ProjectFile is Nothing when the path is read.
    ''' </summary>
    Public Function Clean() As Project
        Dim TmpDeclProject As New Project
        TmpDeclProject = myProject
        CloseProject()
        myProject = TmpDeclProject
        NewProject(myProject.ProjectFile.FilePath)
        TmpDeclProject = Nothing
        Return myProject
    End Function
    ''' <summary>
    ''' myProject must be set beforehand, because it is the object added to the new store. The order
    ''' matters: the library file is created, replacing any file at the path, and it is opened
    ''' before anything is added. The save at the end writes the project into the file right away.
    ''' The project's own os is set to this store so that calls on that object reach the same file.
    ''' </summary>
    Public Sub NewProject(ByVal strFilePath As String)

        os = New ObjectSpace(modelName, assemblyName)
        os.CreateObjectLibrary(strFilePath, ExistingFileAction.Overwrite)
        os.Open(strFilePath)
        os.Add(myProject)
        myProject.os = os
        SaveProject()
    End Sub


    ''' <summary>
    ''' Takes the first Project in the file as myProject, and First throws if the file holds none.
    ''' The loaded project's os is linked to the new store. SetFullProjectPath records the opened
    ''' path, and its False result is ignored here.
    ''' </summary>
    Public Function OpenProject(ByVal strFilePath As String) As Project

        os = New ObjectSpace(modelName, assemblyName)
        os.Open(strFilePath)
        myProject = os.OfType(Of Project)().First()
        myProject.os = os

        SetFullProjectPath(strFilePath)
        Return myProject
    End Function
    ''' <summary>
    ''' True whenever an ObjectSpace reference is held. CloseProject clears the reference, so after
    ''' it this returns False.
    ''' </summary>
    Public Function isObjectSpaceValid() As Boolean
        Dim isValid As Boolean = False
        If os Is Nothing Then
            isValid = False
        Else
            isValid = True
        End If
        Return isValid
    End Function
    ''' <summary>
    ''' Returns False when no store is open, so callers cannot tell "no changes" apart from "nothing
    ''' open".
    ''' </summary>
    Public Function ObjectSpaceHasChanges() As Boolean
        Dim hasChanges As Boolean = False
        If os IsNot Nothing Then
            If os.HasChanges() Then
                hasChanges = True
            Else
                hasChanges = False
            End If
        End If
        Return hasChanges
    End Function
    ''' <summary>
    ''' Saves only when a store is open; with none it returns without doing anything.
    ''' </summary>
    Public Sub SaveProject(Optional cleanup As Boolean = True)
        If Not os Is Nothing Then
            os.Save()
        End If
    End Sub


    ''' <summary>
    ''' Tries to open the file for reading with FileShare.None and closes it at once. Success means
    ''' no other handle blocks it, so the result is False. Any exception counts as open, including a
    ''' missing file or denied access, so True does not prove another program holds the file.
    ''' </summary>
    Public Function IsFileOpen(ByVal strFilePath As String) As Boolean
        Try
            System.IO.File.Open(strFilePath,
                            IO.FileMode.Open,
                            IO.FileAccess.Read,
                            IO.FileShare.None).Close()
            Return False
        Catch ex As Exception
            System.Console.WriteLine("File: " + strFilePath + " already open...")
            Return True
        End Try
    End Function


    ''' <summary>
    ''' Shows a Retry/Cancel box for as long as IsFileOpen reports the file as locked. Retry checks
    ''' again, Cancel returns False, and True comes back once the exclusive open succeeds. A missing
    ''' file also counts as open, so a path that does not exist keeps prompting until the user
    ''' cancels.
    ''' </summary>
    Public Function CheckFileOpenable(ByVal strFilePath As String) As Boolean
        Dim Retry As Boolean = False

        While Retry = False
            If IsFileOpen(strFilePath) Then
                Dim msgRslt As Integer
                msgRslt = MsgBox(String.Format(rm.GetString("FMT_EnsureTheFollowingFileIsNotOpenOrLockedRetry"), strFilePath),
                                 MsgBoxStyle.RetryCancel)
                If (msgRslt = MsgBoxResult.Cancel) Then
                    'not openable 
                    Return False
                End If
            Else
                Retry = True
            End If
        End While
        Return True

    End Function

    ''' <summary>
    ''' Looks up the display label for each zone in the resources, and a value matching no case
    ''' returns the empty string. ResourceManager.GetString returns Nothing for a missing key, so a
    ''' label absent from the resources gives Nothing.
    ''' </summary>
    Public Shared Function ClimateZoneToString(ByVal cz As ClimateZone) As String
        Dim rm As ResourceManager = My.Resources.ResourceManager
        Dim ret As String = ""
        Select Case (cz)
            Case ClimateZone.CZ1A
                ret = rm.GetString("LBL_ClimateZone1A")
            Case ClimateZone.CZ1B
                ret = rm.GetString("LBL_ClimateZone1B")
            Case ClimateZone.CZ2A
                ret = rm.GetString("LBL_ClimateZone2A")
            Case ClimateZone.CZ2B
                ret = rm.GetString("LBL_ClimateZone2B")
            Case ClimateZone.CZ3A
                ret = rm.GetString("LBL_ClimateZone3A")
            Case ClimateZone.CZ3B
                ret = rm.GetString("LBL_ClimateZone3B")
            Case ClimateZone.CZ3C
                ret = rm.GetString("LBL_ClimateZone3C")
            Case ClimateZone.CZ4A
                ret = rm.GetString("LBL_ClimateZone4A")
            Case ClimateZone.CZ4B
                ret = rm.GetString("LBL_ClimateZone4B")
            Case ClimateZone.CZ4C
                ret = rm.GetString("LBL_ClimateZone4C")
            Case ClimateZone.CZ5A
                ret = rm.GetString("LBL_ClimateZone5A")
            Case ClimateZone.CZ5B
                ret = rm.GetString("LBL_ClimateZone5B")
            Case ClimateZone.CZ5C
                ret = rm.GetString("LBL_ClimateZone5C")
            Case ClimateZone.CZ6A
                ret = rm.GetString("LBL_ClimateZone6A")
            Case ClimateZone.CZ6B
                ret = rm.GetString("LBL_ClimateZone6B")
            Case ClimateZone.CZ7A
                ret = rm.GetString("LBL_ClimateZone7A")
            Case ClimateZone.CZ7B
                ret = rm.GetString("LBL_ClimateZone7B")
            Case ClimateZone.CZ8
                ret = rm.GetString("LBL_ClimateZone8")
            Case ClimateZone.CZ0A
                ret = rm.GetString("LBL_ClimateZone0A")
            Case ClimateZone.CZ0B
                ret = rm.GetString("LBL_ClimateZone0B")


        End Select
        Return ret

    End Function

    ''' <summary>
    ''' Works like ClimateZoneToString for regulation years. Any value other than the four listed
    ''' returns the empty string.
    ''' </summary>
    Public Shared Function RegYearToString(ByVal ry As regYear) As String
        Dim rm As ResourceManager = My.Resources.ResourceManager
        Dim ret As String = ""
        Select Case (ry)
            Case regYear.reg2007
                ret = rm.GetString("LBL_RegYear2007")
            Case regYear.reg2010
                ret = rm.GetString("LBL_RegYear2010")
            Case regYear.reg2013
                ret = rm.GetString("LBL_RegYear2013")
            Case regYear.reg2016
                ret = rm.GetString("LBL_RegYear2016")

        End Select
        Return ret

    End Function

#End Region

End Class
