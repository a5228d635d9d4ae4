Imports System.Runtime.InteropServices
Imports EDSL
Imports TPDx

''' <summary>
''' Represents the data structures necessary for an assessment run: Building, FileSets and ResultSets
''' </summary>
<ClassInterface(ClassInterfaceType.None)> _
Public Class Run : Implements IXmlSerialise

#Region "Private fields"
    Private ParentField As Project
    Private ActualFileSetField As FileSet
    Private ActualHVACManagementFactorField As Double
    Private ActualPowerManagementFactorField As Double
    Private ActualLightingManagementFactorField As Double
    Private NotionalFileSetField As FileSet
    Private ReferenceFileSetField As FileSet
    Private RunDirectoryField As String
    Private DescriptionField As String
    Private DSMEquivalentSFPField As New EquivalentSFP
    Private TPDxSourceField As TPDx.Model
#End Region

#Region "Constructors"
    Public Sub New() 'Need this to avoid XML serialising issues
    End Sub

    Public Sub New(proj As Project)
        Me.ParentField = proj
    End Sub

    ''' <summary>
    ''' Copies a run into strNewRunDir. The simulation files must already be copied there.
    ''' </summary>
    Public Sub New(toCopy As Run, strNewRunDir As String)
        'Copy the values from the Run to copy
        Me.ParentField = toCopy.Parent
        Me.ActualHVACManagementFactorField = toCopy.ActualHVACManagementFactorField
        Me.ActualPowerManagementFactor = toCopy.ActualPowerManagementFactor
        Me.ActualLightingManagementFactor = toCopy.ActualLightingManagementFactor
        ' Must come before the FileSet copies, which build their file paths from this run's
        ' RunDirectory.
        Me.RunDirectory = strNewRunDir
        Me.Description = toCopy.Description

        'Instantiate the objects
        Me.ActualFileSet = New FileSet(toCopy.ActualFileSet, Me)
        Me.NotionalFileSet = New FileSet(toCopy.NotionalFileSet, Me)
        Me.ReferenceFileSet = New FileSet(toCopy.ReferenceFileSet, Me)

        'Assign the shared model
        Me.TPDxSource = toCopy.TPDxSource
    End Sub
#End Region

#Region "Public properties"
    Public Property Parent As Project
        Get
            Return ParentField
        End Get
        Set(value As Project)
            ParentField = value
        End Set
    End Property

    Public Property TPDxSource As TPDx.Model
        Get
            Return TPDxSourceField
        End Get
        Set(value As TPDx.Model)
            TPDxSourceField = value
        End Set
    End Property

    Public Property ActualFileSet As FileSet
        Get
            ' The file set getters never return Nothing. They create an empty FileSet owned by
            ' this run.
            If ActualFileSetField Is Nothing Then ActualFileSetField = New FileSet(Me)
            Return ActualFileSetField
        End Get
        Set(value As FileSet)
            ActualFileSetField = value
        End Set
    End Property

    Public Property ActualLightingManagementFactor As Double
        Get
            Return ActualLightingManagementFactorField
        End Get
        Set(value As Double)
            ActualLightingManagementFactorField = value
        End Set
    End Property

    Public Property ActualPowerManagementFactor As Double
        Get
            Return ActualPowerManagementFactorField
        End Get
        Set(value As Double)
            ActualPowerManagementFactorField = value
        End Set
    End Property

    Public Property NotionalFileSet As FileSet
        Get
            If NotionalFileSetField Is Nothing Then NotionalFileSetField = New FileSet(Me)
            Return NotionalFileSetField
        End Get
        Set(value As FileSet)
            NotionalFileSetField = value
        End Set
    End Property

    Public Property ReferenceFileSet As FileSet
        Get
            If ReferenceFileSetField Is Nothing Then ReferenceFileSetField = New FileSet(Me)
            Return ReferenceFileSetField
        End Get
        Set(value As FileSet)
            ReferenceFileSetField = value
        End Set
    End Property

    Public Property RunDirectory As String
        Get
            ' Older saves held an absolute path. One that contains "\Runs\" is cut back to start there,
            ' and the field is rewritten, so the next save stores the relative form.
            If System.IO.Path.IsPathRooted(Me.RunDirectoryField) Then
                'Previous file was saved with absolute path
                Dim dex As Integer = RunDirectoryField.IndexOf("\Runs\")
                ' For example, c:\old\proj\Runs\Run1 becomes .\Runs\Run1, which is then combined
                ' with the current ProjectDirectory.
                If dex >= 0 Then RunDirectoryField = "." & Right$(RunDirectoryField, RunDirectoryField.Length - dex) 'Assume path is in Runs folder within it's own folder
            End If
            Return System.IO.Path.GetFullPath(System.IO.Path.Combine(FileDetails.ProjectDirectory, Me.RunDirectoryField))
        End Get
        Set(ByVal value As String)
            ' Stored lower case and relative to ProjectDirectory, through GetRelativePath.
            Me.RunDirectoryField = FileDetails.GetRelativePath(value, FileDetails.ProjectDirectory)
        End Set
    End Property

    Public Function GetRunDirectoryName() As String
        Dim sep As Char = IO.Path.DirectorySeparatorChar
        Dim dex As Integer = RunDirectoryField.IndexOf(sep & "Runs" & sep, StringComparison.OrdinalIgnoreCase)
        ' Keeps the last (Length - dex - 6) characters. This drops everything up to and
        ' including "\Runs\" (older saves hold it lower case).
        Dim dirName As String = Right$(RunDirectoryField, RunDirectoryField.Length - dex - 6)
        Return dirName
    End Function


    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Public Property DSMEquvalentSFP As EquivalentSFP
        Get
            Return DSMEquivalentSFPField
        End Get
        Set(value As EquivalentSFP)
            DSMEquivalentSFPField = value
        End Set
    End Property
#End Region

#Region "XML Serialisation"
    Public Sub Serialise(node As TPDx.XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise(Of FileSet)("ActualFileSet", ActualFileSetField)
        node.Serialise("ActualHVACManagementFactor", ActualHVACManagementFactorField)
        node.Serialise("ActualPowerManagementFactor", ActualPowerManagementFactorField)
        node.Serialise("ActualLightingManagementFactor", ActualLightingManagementFactorField)
        node.Serialise(Of FileSet)("NotionalFileSet", NotionalFileSetField)
        node.Serialise(Of FileSet)("ReferenceFileSet", ReferenceFileSetField)
        node.Serialise("RunDirectory", RunDirectoryField)
        node.Serialise("Description", DescriptionField)
        node.Serialise(Of EquivalentSFP)("DSMEquivalentSFP", DSMEquivalentSFPField)

        ' Reads the fields, not the lazy properties, so all three file sets must exist here.
        ' Project.CurrentSavingProject must be set by the caller.
        If node.Type = XmlWrapper.WRType.Write Then
            'Ensure all filesets get assigned to the project's TPDx model (except at this level the source will (should!) always be the same so no need for extra checks)
            Me.TPDxSourceField = Project.CurrentSavingProject.Building.TPDxSource
            ' FileSet.Serialise does not write its parent run, so the back-references are
            ' reassigned here.
            Me.ActualFileSetField.ParentRun = Me
            Me.NotionalFileSetField.ParentRun = Me
            Me.ReferenceFileSetField.ParentRun = Me
        Else
            ' In this branch the shared model and back-references are restored, then checked.
            Me.TPDxSourceField = Project.CurrentSavingProject.Building.TPDxSource
            Me.ActualFileSetField.ParentRun = Me
            Me.NotionalFileSetField.ParentRun = Me
            Me.ReferenceFileSetField.ParentRun = Me
            Functions.TasAssert(Me.TPDxSourceField Is Project.CurrentSavingProject.Building.TPDxSource)
        End If

    End Sub
#End Region

End Class
