' Wraps one SourceSet together with its owning Project and exposes the set's file names, air
' permeability, CIBSE classification and infiltration rates for display. Everything is read live
' from sset or proj. Notional file names collapse to "Same As Actual" when they equal the actual
' ones. The three infiltration figures all call proj.AverageInfiltrationRate with the same size
' class and differ only in the permeability passed.
Option Strict On
Option Explicit On

Imports TBDx2013

Public Class SourceSetRetriever
    Private proj As Project
    Private sset As SourceSet

    Public Sub New(ByVal _proj As Project, ByVal _sset As SourceSet)
        proj = _proj
        sset = _sset
    End Sub
    Public ReadOnly Property ID() As Integer
        Get
            ' The ID is not stored. It is the set's current position in proj.Building.SourceSets,
            ' so it changes if sets earlier in that list are added or removed.
            Return proj.Building.SourceSets.IndexOf(sset)
        End Get
    End Property
    Public ReadOnly Property ActualT3d() As String
        Get
            Return sset.SourceT3D.FileName
        End Get
    End Property
    Public ReadOnly Property ActualTbd() As String
        Get
            Return sset.SourceTBD.FileName
        End Get
    End Property
    Public ReadOnly Property NotionalT3d() As String
        Get
            ' The names are compared as strings. A notional file with the same name as the actual
            ' one shows "Same As Actual"; any difference shows the notional name itself.
            If sset.NotionalT3D.FileName = sset.SourceT3D.FileName Then
                Return "Same As Actual"
            Else
                Return sset.NotionalT3D.FileName
            End If
        End Get
    End Property
    Public ReadOnly Property NotionalTbd() As String
        Get
            If sset.NotionalTBD.FileName = sset.SourceTBD.FileName Then
                Return "Same As Actual"
            Else
                Return sset.NotionalTBD.FileName
            End If
        End Get
    End Property
    Public ReadOnly Property ActualPerm() As String
        Get
            ' This uses the Design-type permeability from GetAirPermeability. The "F" format gives
            ' fixed-point text with the culture's default decimals, so 4.5 appears as "4.50" under
            ' a two-decimal culture.
            Return sset.GetAirPermeability(BuildFileType.Design).ToString("F")
        End Get
    End Property
    Public ReadOnly Property CIBSEType() As String
        Get
            Return (Functions.CIBSEBuildingUseTypeToString(sset.CIBSEBuildingType))
        End Get
    End Property
    Public ReadOnly Property CIBSESize() As String
        Get
            Return (Functions.CIBSEBuildingSizeTypeToString(sset.CIBSEBuildingSize))
        End Get
    End Property
    Public ReadOnly Property ActualInf() As Double
        Get
            ' The size enum is passed to the calculation as its integer value. This rate uses the
            ' set's AirPermeability property, not the GetAirPermeability(Design) value shown by
            ' ActualPerm.
            Return proj.AverageInfiltrationRate(CInt(sset.CIBSEBuildingSize), sset.AirPermeability)
        End Get
    End Property
    Public ReadOnly Property NotionalInf() As Double
        Get
            ' The notional and reference rates use fixed permeabilities of 5.0 and 10.0. Only the
            ' size class of the set changes them.
            Return proj.AverageInfiltrationRate(CInt(sset.CIBSEBuildingSize), 5.0)
        End Get
    End Property
    Public ReadOnly Property ReferenceInf() As Double
        Get
            Return proj.AverageInfiltrationRate(CInt(sset.CIBSEBuildingSize), 10.0)
        End Get
    End Property

End Class
