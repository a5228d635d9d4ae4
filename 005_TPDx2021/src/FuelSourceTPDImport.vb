' Wraps a fuel source taken from a TPD library so the plant model can treat it as an IFuelSource.
' Name, CO2 factor, electrical flag and primary energy factor are read live from the wrapped COM
' object. When no object is bound, those readers return fallbacks: 0, False, or a not-found label.
' Export copies the library source into an energy centre once, found by GUID, and then points the
' wrapper at that copy. Only the GUID, power factor correction and export flag are serialised, so
' an instance built from saved data or from FuelSource_v1 has no COM object until one is assigned.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports EDSL.Controls

Public Class FuelSourceTPDImport
    Implements IXmlSerialise
    Implements TPDx2021.IFuelSource

    Private _TPDObject As TPD.FuelSource

    Public Property TPDObject() As TPD.FuelSource Implements TPDx2021.IFuelSource.TPDObject
        Get
            Return Me._TPDObject
        End Get
        Set(ByVal value As TPD.FuelSource)
            Me._TPDObject = value
        End Set
    End Property

    Private _AlreadyExported As Boolean = False

    <Browsable(False)> _
    Public ReadOnly Property AlreadyExported() As Boolean Implements TPDx2021.IFuelSource.AlreadyExported
        Get
            Return Me._AlreadyExported
        End Get
    End Property

    <Category("Fuel Source")> _
    Public ReadOnly Property CO2Factor() As Double Implements TPDx2021.IFuelSource.CO2Factor
        Get
            If Me.TPDObject IsNot Nothing Then
                Return Me.TPDObject.CO2Factor
            End If

            Return 0.0#
        End Get
    End Property

    ''' <summary>
    ''' Set only by the constructors; exporting does not change it, even though TPDObject is then
    ''' replaced.
    ''' </summary>
    Private _GUID As String
    Public ReadOnly Property GUID() As String Implements TPDx2021.IFuelSource.GUID
        Get
            Return Me._GUID
        End Get
    End Property

    Public ReadOnly Property IsElectric() As Boolean
        Get
            If Me.TPDObject IsNot Nothing Then
                Return CBool(Me.TPDObject.Electrical)
            End If

            Return False
        End Get
    End Property

    <Category("Fuel Source")> _
    Public ReadOnly Property Name() As String Implements TPDx2021.IFuelSource.Name
        Get
            If Me.TPDObject IsNot Nothing Then
                Return Me.TPDObject.Name
            End If

            Return RM.GetString("LBL_ErrorNotFound")
        End Get
    End Property

    Public ReadOnly Property Type() As tpdxEnums.FuelType Implements TPDx2021.IFuelSource.Type
        Get
            Return tpdxEnums.FuelType.Imported
        End Get
    End Property

    Private _PowerFactorCorrection As Double = 1.0#

    Public Property PowerFactorCorrection() As Double Implements TPDx2021.IFuelSource.PowerFactorCorrection
        Get
            Return Me._PowerFactorCorrection
        End Get
        Set(ByVal value As Double)
            Me._PowerFactorCorrection = value
        End Set
    End Property

    Public ReadOnly Property AnnualPEFactor() As Double Implements TPDx2021.IFuelSource.AnnualPEFactor
        Get
            If Me.TPDObject IsNot Nothing Then
                Return Me.TPDObject.PrimaryEnergyFactor
            End If

            Return 0.0#
        End Get
    End Property

    ''' <summary>
    ''' Always twelve values of 1.0, whatever the annual primary energy factor is.
    ''' </summary>
    Public ReadOnly Property MonthlyPEFactors() As Double() Implements TPDx2021.IFuelSource.MonthlyPEFactors
        Get
            Return New Double() {1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0, 1.0}
        End Get
    End Property

    Public ReadOnly Property MonthlyCO2Factors() As Double() Implements TPDx2021.IFuelSource.MonthlyCO2Factors
        Get
            ' The TPD fuel source holds one factor, so every month takes it.
            Return Enumerable.Repeat(CO2Factor, 12).ToArray()
        End Get
    End Property

    ''' <summary>
    ''' Scans the energy centre's fuel sources by 1-based index for one with this GUID; if one is
    ''' found, it returns without changing TPDObject or the export flag.
    ''' </summary>
    Public Sub Export(ByVal ec As TPD.EnergyCentre) Implements TPDx2021.IFuelSource.Export
        For i As Integer = 1 To ec.GetFuelSourceCount()
            If DirectCast(ec.GetFuelSource(i), TPD.IFuelSource).GUID = Me.GUID Then
                Exit Sub
            End If

        Next

        Dim newFuelSource As TPD.FuelSource = ec.AddFuelSourceFromLib(Me.TPDObject)
        ' The library COM object is left alive, as clones and the global list may share it; the
        ' reference is replaced by the copy added to the energy centre.
        Me.TPDObject = newFuelSource
        Me._AlreadyExported = True
    End Sub

    ''' <summary>
    ''' The clone shares the same COM object and export flag, while its power factor correction
    ''' starts again at 1.0; a wrapper with no COM object clones to Nothing.
    ''' </summary>
    Public Function Clone() As IFuelSource Implements IFuelSource.Clone
        If Me.TPDObject IsNot Nothing Then
            Return New FuelSourceTPDImport(Me.TPDObject, Me.AlreadyExported)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Both custom factor setters do nothing, because the factors always come from the TPD object.
    ''' </summary>
    Public Sub SetCustomCO2Factor(ByVal factor As Double) Implements TPDx2021.IFuelSource.SetCustomCO2Factor

    End Sub

    Public Sub SetCustomPEFactor(ByVal factor As Double) Implements TPDx2021.IFuelSource.SetCustomPEFactor

    End Sub

    Public Sub Serialise(ByVal node As XmlWrapper) Implements TPDx2021.IXmlSerialise.Serialise
        node.Serialise("GUID", Me._GUID)
        node.Serialise("PowerFactorCorrection", Me._PowerFactorCorrection)
        node.Serialise("AlreadyExported", Me._AlreadyExported)
    End Sub

    ''' <summary>
    ''' Rejects Nothing, so an instance built here always starts with a COM object and its GUID.
    ''' </summary>
    Public Sub New(ByVal fuelSource As TPD.FuelSource, ByVal exportedAlready As Boolean)
        If fuelSource Is Nothing Then
            Throw New System.ArgumentNullException("fuelSource")
        End If

        Me._GUID = fuelSource.GUID
        Me.TPDObject = fuelSource
        Me._AlreadyExported = exportedAlready
    End Sub

    ''' <summary>
    ''' Copies only the saved values; TPDObject stays Nothing, so the readers return their fallbacks
    ''' until an object is assigned.
    ''' </summary>
    Public Sub New(ByVal fs As FuelSource_v1)
        Me._GUID = fs.GUID
        Me._PowerFactorCorrection = fs.PowerFactorCorrection
        Me._AlreadyExported = fs.AlreadyExported
    End Sub

    ''' <summary>
    ''' Leaves the GUID as Nothing and power factor correction at 1.0, for a caller that fills the
    ''' fields afterwards.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
