''' <summary>
''' Exposes text and numbers for showing one source set of a project: its position, file names, air
''' permeability, CIBSE use and size labels, and infiltration rates. The actual, notional and
''' reference infiltration values all come from the project's AverageInfiltrationRate with the same
''' CIBSE size. They differ only in the permeability passed in. Both fields are set once in the
''' constructor and read by every property.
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
            ' This is the zero-based position of the source set in the building's SourceSets list.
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
            ' When the notional file is the same as the actual one, the fixed text "Same As
            ' Actual" is returned instead of repeating the name.
            If sset.NotionalT3D.FileName = sset.SourceT3D.FileName Then Return "Same As Actual"
            Return sset.NotionalT3D.FileName
        End Get
    End Property

    Public ReadOnly Property NotionalTbd As String
        Get
            If sset.NotionalTBD.FileName = sset.SourceTBD.FileName Then Return "Same As Actual"
            Return sset.NotionalTBD.FileName
        End Get
    End Property

    Public ReadOnly Property ActualPerm As String
        Get
            ' Design air permeability is formatted with the standard fixed-point specifier.
            Return sset.GetAirPermeability(BuildFileType.Design).ToString("F")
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

    Public ReadOnly Property ActualInf As Double
        Get
            Return proj.AverageInfiltrationRate(sset.CIBSEBuildingSize, sset.AirPermeability)
        End Get
    End Property

    Public ReadOnly Property NotionalInf As Double
        Get
            ' The notional permeability is read from the BRUKL notional building data through the
            ' source set's own building and project, not through proj.
            Dim notionalPerm As Single = sset.Building.Project.BRUKLData.Building_DataNotional.Q50_INF
            Return proj.AverageInfiltrationRate(sset.CIBSEBuildingSize, notionalPerm)
        End Get
    End Property

    Public ReadOnly Property ReferenceInf As Double
        Get
            ' The reference case passes a fixed permeability of 10 instead of any value stored on
            ' the source set.
            Return proj.AverageInfiltrationRate(sset.CIBSEBuildingSize, 10)
        End Get
    End Property
End Class
