' Models one fuel source in two modes. A built-in source fills its name, CO2 factor and electric
' flag from a fixed table keyed by fuel type. A custom source mirrors a TPD.FuelSource found by
' GUID in tpdxGlobals.CustomFuelSources. CustomFuelSourceField picks the mode: in custom mode the
' public getters read the TPD object, while Serialise always writes the raw local fields. Clone
' and Export follow the same split, and Export points TPDObject at whatever it creates.
Imports System.ComponentModel
Imports EDSL.Controls

Public Class FuelSource_v1
    Implements IXmlSerialise

    Private NameField As String = ""
    Private GUIDField As String = ""
    Private DescriptionField As String = ""
    Private CO2FactorField As Double = 0.0
    ''' <summary>
    ''' Applied only to GridSuppliedElectricity and only when CO2Factor is read; 1.0 leaves the
    ''' factor unchanged.
    ''' </summary>
    Private PowerFactorCorrectionField As Double = 1.0
    Private TypeField As Integer = 0
    Private IsElectricField As Boolean = False
    Private TPDObjectField As Object = Nothing
    ''' <summary>
    ''' Set only by the constructors and by deserialisation; when True, Type reads as Imported and
    ''' Name, Description, IsElectric and CO2Factor come from the TPD object.
    ''' </summary>
    Private CustomFuelSourceField As Boolean = False
    ''' <summary>
    ''' Receives the GUID of the energy centre copy of a custom source, while GUID keeps the library
    ''' GUID used for lookup.
    ''' </summary>
    Private ExportGUIDField As String = ""
    Private AlreadyExportedField As Boolean = False

    Public Property TPDObject As TPD.FuelSource
        Get
            Return CType(TPDObjectField, TPD.FuelSource)
        End Get
        Set(value As TPD.FuelSource)
            TPDObjectField = value
        End Set
    End Property

    Public Shared Function DisplacedElectricityCO2Factor() As Single
        Return 0.519
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The local fields get placeholder values because, with custom True, the getters read from src
    ''' instead; src must not be Nothing, since its GUID is read.
    ''' </summary>
    Public Sub New(src As TPD.FuelSource, custom As Boolean)
        CO2Factor = 0.0
        Description = "empty"
        GUID = "empty"
        IsElectric = False
        Name = "empty"
        TPDObject = src
        GUID = src.GUID
        CustomFuelSourceField = custom
    End Sub

    ''' <summary>
    ''' The type drives name, CO2 factor and electric flag through the lookup table.
    ''' </summary>
    Public Sub New(type As tpdxEnums.FuelType)
        TypeField = type
        SetupNameCO2AndElectricFields(type)
        CustomFuelSourceField = False
    End Sub

    <Category("Fuel Source")>
    Public Overridable Property Name As String
        Get
            ' A custom source whose TPD object cannot be found shows a localised not-found label
            ' instead of the stored name.
            If CustomFuelSourceField Then
                If COMObject IsNot Nothing Then
                    Return COMObject.Name
                Else
                    Return tpdxGlobals.RM.GetString("LBL_ErrorNotFound")
                End If
            End If
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property AlreadyExported() As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set(value As Boolean)
            AlreadyExportedField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property [GUID]() As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property


    <Category("Fuel Source")>
    Public Overridable Property Description As String
        Get
            If CustomFuelSourceField Then
                If COMObject IsNot Nothing Then
                    Return COMObject.Description
                Else
                    Return tpdxGlobals.RM.GetString("LBL_NotFound")
                End If
            End If
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property

    <Category("Fuel Source")>
    Public Overridable Property IsElectric As Boolean
        Get
            If CustomFuelSourceField Then
                If COMObject IsNot Nothing Then
                    Return COMObject.Electrical
                Else
                    Return False
                End If
            End If
            Return IsElectricField
        End Get
        Set(value As Boolean)
            IsElectricField = value
        End Set
    End Property

    <Category("Fuel Source")>
    Public Overridable Property CO2Factor As Double
        Get
            ' Example: a grid supplied source storing 0.519 with a correction of 0.95 reads
            ' 0.49305; other built-in types return the stored value, and a missing custom object
            ' reads 0.0.
            If CustomFuelSourceField Then
                If COMObject IsNot Nothing Then
                    Return COMObject.CO2Factor
                Else
                    Return 0.0
                End If
            Else
                If Type = tpdxEnums.FuelType.GridSuppliedElectricity Then
                    Return PowerFactorCorrection * CO2FactorField
                Else
                    Return CO2FactorField
                End If
            End If
        End Get
        Set(value As Double)
            CO2FactorField = value
        End Set
    End Property

    <Browsable(False)>
    Public Overridable Property PowerFactorCorrection() As Double
        Get
            Return PowerFactorCorrectionField
        End Get
        Set(value As Double)
            PowerFactorCorrectionField = value
        End Set
    End Property

    Public Overridable Property Type As tpdxEnums.FuelType
        Get
            If CustomFuelSourceField Then
                Return tpdxEnums.FuelType.Imported
            Else
                Return CType(TypeField, tpdxEnums.FuelType)
            End If
        End Get
        Set(value As tpdxEnums.FuelType)
            ' Setting the type overwrites Name, the stored CO2 factor and IsElectric with table
            ' values, so anything set earlier is lost; set those after Type.
            TypeField = value
            SetupNameCO2AndElectricFields(value)
        End Set
    End Property


    Property ExportGUID() As String
        Get
            Return ExportGUIDField
        End Get
        Set(value As String)
            ExportGUIDField = value
        End Set
    End Property

    ''' <summary>
    ''' The same calls write or read depending on the wrapper mode, so the key order here is the
    ''' file layout. In custom mode the TPD values are not saved and are found again by GUID.
    ''' </summary>
    Public Overridable Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("Description", DescriptionField)
        node.Serialise("PowerFactorCorrection", PowerFactorCorrectionField)
        node.Serialise("CO2Factor", CO2FactorField)
        node.Serialise("Type", TypeField)
        node.Serialise("IsElectric", IsElectricField)
        node.Serialise("AlreadyExported", AlreadyExportedField)
        node.Serialise("CustomFuelSource", CustomFuelSourceField)
        node.Serialise("ExportGUID", ExportGUIDField)

        'From version 6848+ FuelSource type is set as DistrictHeating for adjustable FuelSource. To have previous TPD file compatible with the current code to avoid
        'data loss from adjustable changing to custom gains imported
        If ((node.type = XmlWrapper.WRType.Read) AndAlso (Type <> tpdxEnums.FuelType.DistrictHeating)) Then
            ' Reassigning Type reruns the table, so for every source not reading as
            ' DistrictHeating the loaded Name, stored CO2 factor and IsElectric are replaced by
            ' the defaults for the loaded type.
            Type = CType(TypeField, tpdxEnums.FuelType)
        End If
    End Sub


    ''' <summary>
    ''' In custom mode the TPD object is resolved on first use by matching GUID against
    ''' tpdxGlobals.CustomFuelSources, and the first match is cached in TPDObject. With no match it
    ''' returns Nothing and searches again next time. In non-custom mode it simply returns TPDObject
    ''' as set by Export.
    ''' </summary>
    Private ReadOnly Property COMObject As TPD.FuelSource
        Get
            If CustomFuelSourceField Then
                If TPDObject Is Nothing Then
                    For Each fs In tpdxGlobals.CustomFuelSources
                        If fs.GUID = [GUID] Then
                            TPDObject = fs
                            Exit For
                        End If
                    Next
                End If
            End If
            Return TPDObject
        End Get
    End Property

    ''' <summary>
    ''' Fuel types not listed in the Select keep their previous CO2 factor and electric flag, though
    ''' the name is still reset.
    ''' </summary>
    Private Sub SetupNameCO2AndElectricFields(type As tpdxEnums.FuelType)
        Name = type.ToFullString
        Select Case type
            Case tpdxEnums.FuelType.Biomass
                CO2FactorField = 0.031
                IsElectric = False
            Case tpdxEnums.FuelType.Biogas
                CO2FactorField = 0.098
                IsElectric = False
            Case tpdxEnums.FuelType.WasteHeat
                CO2FactorField = 0.058
                IsElectric = False
            Case tpdxEnums.FuelType.NaturalGas
                CO2FactorField = 0.216
                IsElectric = False
            Case tpdxEnums.FuelType.LPG
                CO2FactorField = 0.241
                IsElectric = False
            Case tpdxEnums.FuelType.FuelOil
                CO2FactorField = 0.319
                IsElectric = False
            Case tpdxEnums.FuelType.Anthracite
                CO2FactorField = 0.394
                IsElectric = False
            Case tpdxEnums.FuelType.DualFuel
                CO2FactorField = 0.226
                IsElectric = False
            Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                CO2FactorField = 0.433
                IsElectric = False
            Case tpdxEnums.FuelType.Coal
                CO2FactorField = 0.345
                IsElectric = False
            Case tpdxEnums.FuelType.GridSuppliedElectricity
                CO2FactorField = 0.519
                IsElectric = True
            Case tpdxEnums.FuelType.GridDisplacedElectricity
                CO2FactorField = 0.519
                IsElectric = True
            Case tpdxEnums.FuelType.DistrictHeating
                CO2FactorField = 0.19
                IsElectric = False
        End Select

    End Sub

    ''' <summary>
    ''' Returns the stored factor without the power factor correction and without consulting the TPD
    ''' object.
    ''' </summary>
    Public ReadOnly Property CustomCO2FactorField As Double
        Get
            Return CO2FactorField
        End Get
    End Property

    Public Overridable Function Clone() As FuelSource_v1
        ' A custom clone wraps the same TPD object rather than copying it; if that object cannot
        ' be found, Nothing is returned and callers must handle it.
        If CustomFuelSourceField Then
            If COMObject IsNot Nothing Then
                Return New FuelSource_v1(COMObject, True)
            Else
                Return Nothing
            End If
        Else
            ' Order matters here. Type resets Name, CO2Factor and IsElectric, so the three later
            ' assignments restore the copied values. PowerFactorCorrection stays 1.0 and the
            ' corrected factor is copied instead: 0.519 with a correction of 1.1 becomes a stored
            ' 0.5709, which reads the same.
            Return New FuelSource_v1 With {.GUID = [GUID], .Description = Description, .Type = Type, .Name = Name, .CO2Factor = CO2Factor, .IsElectric = IsElectric}
        End If
    End Function

    ''' <summary>
    ''' Custom sources are added from the library only once, guarded by AlreadyExported, and keep
    ''' their library GUID. Built-in sources create a new TPD fuel source on every call and take its
    ''' GUID.
    ''' </summary>
    Public Overridable Sub Export(ec As TPD.EnergyCentre)
        If CustomFuelSourceField Then
            If Not AlreadyExported Then
                Dim temp As TPD.FuelSource = ec.AddFuelSourceFromLib(COMObject)
                ' Lookup through COMObject still matches the library GUID, while TPDObject now
                ' points at the energy centre copy.
                ExportGUID = temp.GUID
                TPDObject = temp
                AlreadyExported = True
            End If

        Else
            Dim temp As TPD.FuelSource = ec.AddFuelSource()
            temp.Name = Name
            temp.Description = Description
            ' CO2Factor is the corrected reading, so for grid supplied electricity the exported
            ' factor already includes PowerFactorCorrection.
            temp.CO2Factor = CO2Factor
            temp.Electrical = IsElectric
            GUID = temp.GUID
            TPDObject = temp

        End If
    End Sub
End Class
