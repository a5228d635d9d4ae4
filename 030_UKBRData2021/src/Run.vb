' A run ties a project to a run directory, a model source and three file sets (Actual, Notional
' and Reference). It also holds BRUKL, EPC and equivalent-SFP data, which every constructor
' creates fresh. The copy constructor builds a new run in another directory by copying each file
' set against the new run. The directory is stored relative to FileDetails.ProjectDirectory and
' returned as an absolute path. Serialise writes the fields as stored and, on reading, relinks
' each file set to this run.
Imports TPDx2021

<ComClass()> _
Public Class Run
    Implements TPDx2021.IXmlSerialise
    Public Sub New()
        DSMEquivalentSFPField = New EquivalentSFP
        BRUKLDataField = New BRUKL
        EPCDataField = New EPC
    End Sub
    Public Sub New(proj As Project)
        DSMEquivalentSFPField = New EquivalentSFP
        BRUKLDataField = New BRUKL
        EPCDataField = New EPC
        Me.ParentField = proj
    End Sub
    Public Sub New(toCopy As Run, strNewRunDir As String)
        DSMEquivalentSFPField = New EquivalentSFP
        BRUKLDataField = New BRUKL
        EPCDataField = New EPC
        Me.ParentField = toCopy.Parent
        ' Must come before the file-set copies, because they build their file paths from this
        ' run's RunDirectory.
        Me.RunDirectory = strNewRunDir
        Me.Description = toCopy.Description

        Me.ActualFileSet = New FileSet(toCopy.ActualFileSet, Me)
        Me.NotionalFileSet = New FileSet(toCopy.NotionalFileSet, Me)
        Me.ReferenceFileSet = New FileSet(toCopy.ReferenceFileSet, Me)
        ' TPDxSource is assigned from the source run, not cloned. The BRUKL, EPC and SFP data
        ' start fresh rather than being copied.
        Me.TPDxSource = toCopy.TPDxSource
    End Sub

    Private EPCDataField As EPC
    Public Property EPCData As EPC
        Get
            Return EPCDataField
        End Get
        Set(value As EPC)
            EPCDataField = value
        End Set
    End Property
    Private BRUKLDataField As BRUKL
    Public Property BRUKLData As BRUKL
        Get
            Return BRUKLDataField
        End Get
        Set(value As BRUKL)
            BRUKLDataField = value
        End Set
    End Property

    Private ParentField As Project
    Public Property Parent As Project
        Get
            Return ParentField
        End Get
        Set(value As Project)
            ParentField = value
        End Set
    End Property
    Private TPDxSourceField As TPDx2021.Model
    Public Property TPDxSource As TPDx2021.Model
        Get
            Return TPDxSourceField
        End Get
        Set(value As TPDx2021.Model)
            TPDxSourceField = value
        End Set
    End Property

    Private ActualFileSetField As FileSet
    Public Property ActualFileSet As FileSet
        Get
            ' Lazy creation passes Me so that the new set's ParentRun is set; the other two
            ' getters do the same.
            If ActualFileSetField Is Nothing Then ActualFileSetField = New FileSet(Me)
            Return ActualFileSetField
        End Get
        Set(value As FileSet)
            ActualFileSetField = value
        End Set
    End Property

    Private NotionalFileSetField As FileSet
    Public Property NotionalFileSet As FileSet
        Get
            If NotionalFileSetField Is Nothing Then NotionalFileSetField = New FileSet(Me)
            Return NotionalFileSetField
        End Get
        Set(value As FileSet)
            NotionalFileSetField = value
        End Set
    End Property

    Private ReferenceFileSetField As FileSet
    Public Property ReferenceFileSet As FileSet
        Get
            If ReferenceFileSetField Is Nothing Then ReferenceFileSetField = New FileSet(Me)
            Return ReferenceFileSetField
        End Get
        Set(value As FileSet)
            ReferenceFileSetField = value
        End Set
    End Property

    Private RunDirectoryField As String
    Public Property RunDirectory As String
        Get
            ' A rooted stored value that contains a "\Runs\" segment is rewritten in place to a
            ' project-relative one, starting at that segment. Example: "C:\P\Runs\R1" becomes ".\Runs\R1".
            If System.IO.Path.IsPathRooted(RunDirectoryField) Then
                Dim ind = RunDirectoryField.IndexOf("\Runs\")
                If ind >= 0 Then RunDirectoryField = "." & Right(RunDirectoryField, RunDirectoryField.Length - ind)
            End If
            ' Returns an absolute path, resolved against whatever ProjectDirectory holds at the
            ' time of the call.
            Return System.IO.Path.GetFullPath(System.IO.Path.Combine(FileDetails.ProjectDirectory, RunDirectoryField))
        End Get
        Set(value As String)
            ' Stored relative to ProjectDirectory, so "C:\P\Runs\R1" with ProjectDirectory "C:\P\"
            ' becomes ".\Runs\R1".
            RunDirectoryField = FileDetails.GetRelativePath(value, FileDetails.ProjectDirectory)
        End Set
    End Property

    ''' <summary>
    ''' Returns just the Run Directory forlder name for this run.
    ''' </summary>
    ''' <returns>A string of the leafname of the Run Directory</returns>
    ''' <remarks>Run Directories should all be directly contained within the ".\runs" folder.</remarks>
    Public Function GetRunDirectoryName() As String
        Dim sep As Char = IO.Path.DirectorySeparatorChar
        ' Expects the stored value to contain the Runs segment, which is matched ignoring case; 6
        ' is that segment's length. Example: ".\Runs\R1" gives runIndex 1 and length 9, and 9 - 1
        ' - 6 = 2 characters, which is "R1".
        Dim runIndex As Integer = RunDirectoryField.IndexOf(sep & "Runs" & sep, StringComparison.OrdinalIgnoreCase)
        Return Right(RunDirectoryField, RunDirectoryField.Length - runIndex - 6)
    End Function

    Private DescriptionField As String
    Public Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    Private DSMEquivalentSFPField As EquivalentSFP
    Public Property DSMEquvalentSFP As EquivalentSFP
        Get
            Return DSMEquivalentSFPField
        End Get
        Set(value As EquivalentSFP)
            DSMEquivalentSFPField = value
        End Set
    End Property

    Public Sub SetTPDxSource(y As TPDx2021.Model)
        Me.TPDxSourceField = y
    End Sub
    Public Sub Serialise(node As TPDx2021.XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        ' Fields are written directly, so a file set never read through its property is passed as
        ' Nothing rather than created.
        node.Serialise("ActualFileSet", ActualFileSetField)
        node.Serialise("NotionalFileSet", NotionalFileSetField)
        node.Serialise("ReferenceFileSet", ReferenceFileSetField)

        node.Serialise("RunDirectory", RunDirectoryField)
        node.Serialise("Description", DescriptionField)

        node.Serialise("DSMEquivalentSFP", DSMEquivalentSFPField)
        ' The source model is saved as its position in the TPDxSetups of
        ' Project.CurrentSavingProject, which must be set during this call. SetTPDxSource is
        ' passed as the setter for this field.
        node.SerialiseIndex("TPDxSourceField", Project.CurrentSavingProject.Building.TPDxSetups, TPDxSourceField, AddressOf SetTPDxSource)

        ' Read file sets are relinked to this run here, which RetrieveTSDData relies on through
        ' ParentRun.
        If node.Type = XmlWrapper.WRType.Read Then
            If Not Me.ActualFileSetField Is Nothing Then Me.ActualFileSetField.ParentRun = Me
            If Not Me.NotionalFileSetField Is Nothing Then Me.NotionalFileSetField.ParentRun = Me
            If Not Me.ReferenceFileSetField Is Nothing Then Me.ReferenceFileSetField.ParentRun = Me
        End If
    End Sub
End Class
