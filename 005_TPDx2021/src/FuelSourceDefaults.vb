' Describes one fuel source for a TPD energy model: its fuel type, whether it counts as electric,
' and its CO2 and primary-energy factors. The factors come from two lookup objects that must stay
' in step with the fuel type. The Type setter keeps them in step during normal use, and Serialise
' does so after loading, because loading writes the fields directly. For grid-supplied
' electricity, both the annual and monthly factors are scaled by PowerFactorCorrection. Export
' writes these values into a new TPD fuel source and keeps its GUID and object for later matching.
Imports System.ComponentModel

Public Class FuelSourceDefaults
    Implements IXmlSerialise
    Implements IFuelSource
    ''' <summary>
    ''' Same defaults that the Type setter restores whenever the type changes.
    ''' </summary>
    Private _CustomCO2FactorField As Double = 0.19
    Private _CustomPEFactor As Double = 0.85
    Private _TypeField As Integer = 0
    Private _IsElectricField As Boolean = False
    Private _TPDObjectField As Object = Nothing
    ''' <summary>
    ''' Field initialisers run in declaration order, so both lookups start on FuelType value 0; the
    ''' Type setter and Serialise move them onto the real type later.
    ''' </summary>
    Private _co2Lookup As New CO2FactorLookup(CType(_TypeField, FuelType))
    Private _peLookup As New PrimaryEnergyFactorLookup(CType(_TypeField, FuelType))
    Private _AlreadyExported As Boolean = False
    Private _GUID As String = ""
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal fuelType As FuelType)
        MyBase.New()
        Type = fuelType
        SetupElectricField(fuelType)
    End Sub
    ' Constructor to initialise from previous version fuel source
    Public Sub New(ByVal fs As FuelSource_v1)
        MyBase.New()
        _GUID = fs.GUID
        PowerFactorCorrection = fs.PowerFactorCorrection
        ' Setting Type resets the custom factors to their defaults, so the CO2 factor is copied
        ' after it; the custom PE factor is not taken from fs and stays at 0.85.
        Type = fs.Type
        _AlreadyExported = fs.AlreadyExported
        _CustomCO2FactorField = fs.CustomCO2FactorField
        _co2Lookup.SetCustomCO2Factor(_CustomCO2FactorField)
    End Sub
    <Browsable(False)> Public ReadOnly Property GUID As String Implements IFuelSource.GUID
        Get
            Return Me._GUID
        End Get
    End Property
    ''' <summary>
    ''' Uses a throwaway lookup fixed to displaced grid electricity; isPV only selects which factor
    ''' set is returned.
    ''' </summary>
    Public Shared Function DisplacedElectricityCO2Factors(ByVal isPV As Boolean) As Double()
        Dim CO2Lookup As New CO2FactorLookup(FuelType.GridDisplacedElectricity)
        Return CO2Lookup.LookupCO2Factor(isPV)
    End Function
    Public Shared Function DisplacedElectricityPEFactors(ByVal isPV As Boolean) As Double()
        Dim PELookup As New PrimaryEnergyFactorLookup(FuelType.GridDisplacedElectricity)
        Return PELookup.LookupPrimaryEnergyFactor(isPV)
    End Function
    <Browsable(False)> Public ReadOnly Property AlreadyExported As Boolean Implements IFuelSource.AlreadyExported
        Get
            Return _AlreadyExported
        End Get
    End Property
#Region "Fuel Source Items"
    <Category("Fuel Source")> Public Overridable ReadOnly Property Name As String Implements IFuelSource.Name
        Get
            Return Type.ToFullString
        End Get
    End Property
    <Category("Fuel Source"), Browsable(True)> Public Overridable Property IsElectric As Boolean
        Get
            Return _IsElectricField
        End Get
        Set(ByVal value As Boolean)
            _IsElectricField = value
        End Set
    End Property
    ''' <summary>
    ''' Only grid-supplied electricity is scaled; e.g. a looked-up 0.2 with PowerFactorCorrection
    ''' 1.05 gives 0.21.
    ''' </summary>
    <Category("Fuel Source")> Public Overridable ReadOnly Property CO2Factor As Double Implements IFuelSource.CO2Factor
        Get
            If Type = FuelType.GridSuppliedElectricity Then
                Return PowerFactorCorrection * _co2Lookup.LookupAnnualAverageCO2Factor(False)
            Else
                Return _co2Lookup.LookupAnnualAverageCO2Factor(False)
            End If
        End Get
    End Property
    Public ReadOnly Property MonthlyCO2Factors As Double() Implements IFuelSource.MonthlyCO2Factors
        Get
            ' For grid-supplied electricity each of the monthly values is scaled by
            ' PowerFactorCorrection through MultiplyBy, matching CO2Factor.
            Dim tmp() As Double = _co2Lookup.LookupCO2Factor(False)
            If Type = FuelType.GridSuppliedElectricity Then
                Return MultiplyBy(tmp, PowerFactorCorrection)
            Else
                Return tmp
            End If
        End Get
    End Property
    <Category("Fuel Source"), Browsable(True)> Public Overridable Property Type As FuelType Implements IFuelSource.Type
        Get
            Return _TypeField
        End Get
        Set(ByVal value As FuelType)
            ' The custom factors are reset before the type changes, so a custom value entered for
            ' the previous type does not carry over to the new one.
            SetCustomCO2Factor(0.19)
            SetCustomPEFactor(0.85)
            _TypeField = value
            SetupElectricField(value)
            _co2Lookup.FuelType = value
            _peLookup.FuelType = value
        End Set
    End Property
    Public ReadOnly Property AnnualPEFactor As Double Implements IFuelSource.AnnualPEFactor
        Get
            If Type = FuelType.GridSuppliedElectricity Then
                Return PowerFactorCorrection * _peLookup.LookupAnnualAveragePrimaryEnergyFactor(False)
            Else
                Return _peLookup.LookupAnnualAveragePrimaryEnergyFactor(False)
            End If
        End Get
    End Property
    Public ReadOnly Property MonthlyPEFactors As Double() Implements IFuelSource.MonthlyPEFactors
        Get
            Dim tmp() As Double = _peLookup.LookupPrimaryEnergyFactor(False)
            If Type = FuelType.GridSuppliedElectricity Then
                Return MultiplyBy(tmp, PowerFactorCorrection)
            Else
                Return tmp
            End If
        End Get
    End Property
    ''' <summary>
    ''' Fuel types not named in the Select, such as Custom or Imported, leave IsElectric with
    ''' whatever value it had before.
    ''' </summary>
    Private Sub SetupElectricField(ByVal newType As FuelType)
        If FuelIsDistrictHeating(newType) Then
            IsElectric = False
        End If

        Select Case newType
            Case FuelType.Biomass : IsElectric = False
            Case FuelType.Biogas : IsElectric = False
            Case FuelType.WasteHeat : IsElectric = False
            Case FuelType.NaturalGas : IsElectric = False
            Case FuelType.LPG : IsElectric = False
            Case FuelType.FuelOil : IsElectric = False
            Case FuelType.Anthracite : IsElectric = False
            Case FuelType.DualFuel : IsElectric = False
            Case FuelType.ManufacturedSmokelessFuel : IsElectric = False
            Case FuelType.Coal : IsElectric = False
            Case FuelType.GridSuppliedElectricity : IsElectric = True
            Case FuelType.GridDisplacedElectricity : IsElectric = True
            Case FuelType.DistrictHeating : IsElectric = False
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' The constructor sets the type, which resets the custom factors. So for the types that carry
    ''' user-entered values, the current annual factors are copied back into the clone as custom
    ''' factors.
    ''' </summary>
    Public Overridable Function Clone() As IFuelSource Implements IFuelSource.Clone
        Dim res As New FuelSourceDefaults(Type)
        res.CloneGUID(GUID)
        res.PowerFactorCorrection = PowerFactorCorrection
        If Type = FuelType.Custom Or Type = FuelType.DistrictHeating Or Type = FuelType.Imported Then
            res.SetCustomCO2Factor(CO2Factor)
            res.SetCustomPEFactor(AnnualPEFactor)
        End If
        Return res
    End Function
    Friend Sub CloneGUID(ByVal originalGUID As String)
        _GUID = originalGUID
    End Sub

#Region "File Access"

    Public Overridable Sub Export(ByVal ec As TPD.EnergyCentre) Implements IFuelSource.Export
        Dim newSource As TPD.FuelSource = ec.AddFuelSource
        newSource.Name = Name
        newSource.CO2Factor = CO2Factor
        newSource.PrimaryEnergyFactor = AnnualPEFactor

        ' Monthly profiles are written only when the months actually differ; TPD months run 1 to
        ' 12 while the arrays run 0 to 11.
        If LCUKBR() Then
            If HasMonthlyCO2Factors() Then
                newSource.CO2TimeOfUseType = TPD.tpdTimeOfUseType.tpdTimeOfUseByMonth
                Dim co2Factors() As Double = MonthlyCO2Factors
                For i As Integer = 0 To 11
                    newSource.SetCO2MonthlyValue(i + 1, co2Factors(i))
                Next
            End If
            If HasMonthlyPEFactors() Then
                newSource.PEFTimeOfUseType = TPD.tpdTimeOfUseType.tpdTimeOfUseByMonth
                Dim peFactors() As Double = MonthlyPEFactors
                For i As Integer = 0 To 11
                    newSource.SetPEFMonthlyValue(i + 1, peFactors(i))
                Next
            End If
        End If
        ' -1 is the COM/VB True value expected by the TPD Electrical flag.
        newSource.Electrical = If(IsElectric, -1, 0)
        ' From here on the GUID is the one TPD assigned, so later lookups by GUID find this
        ' exported object.
        _GUID = newSource.GUID
        TPDObject = newSource
        _AlreadyExported = True
    End Sub

    Public Sub SetCustomCO2Factor(factor As Double) Implements IFuelSource.SetCustomCO2Factor
        ' Zero or negative input throws before any state changes, so the previous factor stays in
        ' force.
        If factor <= 0 Then Throw New ArgumentException("Entered CO2 factor must be a positive number.")
        _CustomCO2FactorField = factor
        _co2Lookup.SetCustomCO2Factor(_CustomCO2FactorField)
    End Sub

    Public Sub SetCustomPEFactor(factor As Double) Implements IFuelSource.SetCustomPEFactor
        If factor <= 0 Then Throw New ArgumentException("Entered PE factor must be a positive number.")
        _CustomPEFactor = factor
        _peLookup.SetCustomPrimaryEnergyFactor(_CustomPEFactor)
    End Sub

    ''' <summary>
    ''' The same routine reads and writes. On read, the fields are set directly, bypassing the Type
    ''' setter, so the lookups, the electric flag and the custom factors must be re-applied
    ''' afterwards. Using the setter here would have reset the custom factors just loaded.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("GUID", _GUID)
        node.Serialise("PowerFactorCorrection", PowerFactorCorrection)
        node.Serialise("Type", _TypeField)
        node.Serialise("AlreadyExported", _AlreadyExported)
        node.Serialise("CustomCO2Factor", _CustomCO2FactorField)
        node.Serialise("CustomPEFactor", _CustomPEFactor)
        If node.Type = XmlWrapper.WRType.Read Then
            _co2Lookup.FuelType = _TypeField
            _peLookup.FuelType = _TypeField
            SetupElectricField(CType(_TypeField, FuelType))
            _co2Lookup.SetCustomCO2Factor(_CustomCO2FactorField)
            _peLookup.SetCustomPrimaryEnergyFactor(_CustomPEFactor)
        End If
    End Sub

#End Region
    <Browsable(False)> Public Overridable Property PowerFactorCorrection As Double = 1.0 Implements IFuelSource.PowerFactorCorrection
    Public Property TPDObject As TPD.FuelSource Implements IFuelSource.TPDObject
        Get
            Return _TPDObjectField
        End Get
        Set(ByVal value As TPD.FuelSource)
            _TPDObjectField = value
        End Set
    End Property

#Region "Implement Members"

    ''' <summary>
    ''' Compares months 1 to 11 with month 0 and needs at least 12 entries; e.g. twelve values of
    ''' 0.21 give False, and Export keeps only the annual factor.
    ''' </summary>
    Private Function HasMonthlyCO2Factors() As Boolean
        Dim factors() As Double = MonthlyCO2Factors
        For ix As Integer = 1 To 11
            If factors(ix) <> factors(0) Then Return True
        Next
        Return False
    End Function

    Private Function HasMonthlyPEFactors() As Boolean
        Dim factors() As Double = MonthlyPEFactors
        For ix As Integer = 1 To 11
            If factors(ix) <> factors(0) Then Return True
        Next
        Return False
    End Function


#End Region

End Class
