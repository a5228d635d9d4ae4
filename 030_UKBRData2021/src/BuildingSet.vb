' Holds a TBD file, a collection of TSD files and a source set reference. The copy constructor
' re-roots every file path under a run's directory. Serialisation writes the source set as an
' index into the current saving project's building source sets.
Imports System.Collections.ObjectModel
Imports TPDx2021

<ComClass()>
Public Class BuildingSet
    Implements IXmlSerialise

    Public Property TBDFile As FileDetails = New FileDetails
    Public Property TSDFiles As Collection(Of FileDetails) = New Collection(Of FileDetails)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copy Constructor
    ''' </summary>
    Public Sub New(toCopy As BuildingSet, parent As Run)
        ' Only each file name is kept from the copied entries, and the path is rebuilt under the
        ' parent run's directory.
        TBDFile = New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & toCopy.TBDFile.FileName)

        For Each fl In toCopy.TSDFiles
            Dim f As New FileDetails(parent.RunDirectory & IO.Path.DirectorySeparatorChar & fl.FileName)
            TSDFiles.Add(f)
        Next

        ' The source set is shared with the original, not duplicated.
        SourceSet = toCopy.SourceSet
    End Sub
    Public Property SourceSet As SourceSet

    Public Sub SetSourceSet(y As SourceSet)
        SourceSet = y
    End Sub

    Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("TBDFile", TBDFile)
        node.Serialise("TSDFile", TSDFiles)
        ' SetSourceSet is passed as the setter that SerialiseIndex uses for this value.
        node.SerialiseIndex("SourceSet", Project.CurrentSavingProject.Building.SourceSets, SourceSet, AddressOf SetSourceSet)
    End Sub

End Class
