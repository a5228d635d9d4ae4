''' <summary>
''' Presents one source set of a project as read-only display strings: file names, building
''' classifications and infiltration rates taken from the SourceSet and from Project. Each property
''' is worked out again on every read, so it reflects later edits to the set. Reading ActualPerm or
''' ActualInf goes through SourceSet.AirPermeability, whose getter can copy the building's stored
''' value into every source set of that building.
''' </summary>
Public Class SourceSetRetriever
    Private proj As Project
    Private sset As SourceSet

    Public Sub New(_proj As Project, _sset As SourceSet)
        proj = _proj
        sset = _sset
    End Sub

    Public ReadOnly Property ID As Integer
        Get
            ' Position in the building's list; IndexOf gives -1 once the set has been removed, for
            ' example by SourceSet.Delete.
            Return proj.Building.SourceSets.IndexOf(sset)
        End Get
    End Property
    Public ReadOnly Property ActualT3d As String
        Get
            Return sset.SourceT3D.FileName
        End Get
    End Property
    Public ReadOnly Property ActualTbd As String
        Get
            Return sset.SourceTBD.FileName
        End Get
    End Property
    Public ReadOnly Property NotionalT3d As String
        Get
            ' When the notional model shares the actual file name, the marker text is shown
            ' instead of repeating the path.
            If sset.NotionalT3D.FileName = sset.SourceT3D.FileName Then
                Return "Same As Actual"
            Else
                Return sset.NotionalT3D.FileName
            End If
        End Get
    End Property
    Public ReadOnly Property NotionalTbd As String
        Get
            If sset.NotionalTBD.FileName = sset.SourceTBD.FileName Then
                Return "Same As Actual"
            Else
                Return sset.NotionalTBD.FileName
            End If
        End Get
    End Property
    Public ReadOnly Property ActualPerm As String
        Get
            ' The "F" format uses the current culture's default decimal digits, so 5 gives "5.00"
            ' under an English culture.
            Return sset.AirPermeability.ToString("F")
        End Get
    End Property
    Public ReadOnly Property CIBSEType As String
        Get
            Return Functions.CIBSEBuildingUseTypeToString(sset.CIBSEBuildingType)
        End Get
    End Property
    Public ReadOnly Property CIBSESize As String
        Get
            Return Functions.CIBSEBuildingSizeTypeToString(sset.CIBSEBuildingSize)
        End Get
    End Property
    Public ReadOnly Property RefType As String
        Get
            Return Functions.BuildingUseTypeToString(sset.BuildingType)
        End Get
    End Property
    Public ReadOnly Property ActualInf As String
        Get
            Return proj.AverageInfiltrationRate(sset.CIBSEBuildingSize, sset.AirPermeability)
        End Get
    End Property
    Public ReadOnly Property NotionalInf As String
        Get
            ' Notional and reference rates use fixed permeabilities of 5 and 10, not the set's own
            ' value.
            Return proj.AverageInfiltrationRate(sset.CIBSEBuildingSize, 5)
        End Get
    End Property
    Public ReadOnly Property ReferenceInf As String
        Get
            Return proj.AverageInfiltrationRate(sset.CIBSEBuildingSize, 10)
        End Get
    End Property

End Class
