' Describes a fuel with a CO2 factor and an electric flag, in one of two modes fixed at
' construction. Built-in sources keep their values in private fields, filled from a per-type table
' in the type constructor and the Type setter. Custom sources read their displayed values live
' from a library TPD fuel source found by GUID in CustomFuelSources. Clone gives independent
' copies for selection lists, and Export writes the source into a TPD energy centre and repoints
' TPDObject at the result. Serialise saves or restores the private fields and reapplies the type
' table on load.
Imports System.ComponentModel
Imports EDSL.Controls
Imports Tas3D
Imports System.Xml.Serialization
Imports TPDx.tpdxDelegates
Imports TPDx.tpdxResources
Imports TPDx.tpdxEnums

Public Class FuelSource
    Implements IXmlSerialise

    ''' <summary>
    ''' Same value as the grid electricity entries in the type table, but taken straight from the
    ''' constant, so PowerFactorCorrection never scales it.
    ''' </summary>
    Public Shared Function DisplacedElectricityCO2Factor() As Single
        Return 0.519
    End Function

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Wraps a library TPD fuel source. The placeholder values go through the setters into the
    ''' private fields, which the getters ignore once custom is True. GUID is then replaced by the
    ''' source's own GUID so COMObject can find the library entry again later.
    ''' </summary>
    Public Sub New(src As TPD.FuelSource, custom As Boolean)
        CO2Factor = 0.0#
        Description = "empty"
        GUID = "empty"
        IsElectric = False
        Name = "empty"
        TPDObject = src
        GUID = CType(src, TPD.IFuelSource).GUID
        CustomFuelSourceField = custom
    End Sub

    ''' <summary>
    ''' A built-in source gets its display name from resources and its factor and electric flag from
    ''' a per-type table that the Type setter repeats. A FuelType matched by no Case leaves the
    ''' field defaults: factor 0, not electric and an empty name.
    ''' </summary>
    Public Sub New(ByVal type As FuelType)
        TypeField = type
        Select Case type
            Case FuelType.Biomass
                Name = RM.GetString("LBL_Biomass")
                CO2FactorField = 0.031
                IsElectric = False
            Case FuelType.Biogas
                Name = RM.GetString("LBL_Biogas")
                CO2FactorField = 0.098
                IsElectric = False
            Case FuelType.WasteHeat
                Name = RM.GetString("LBL_WasteHeat")
                CO2FactorField = 0.058
                IsElectric = False
            Case FuelType.NaturalGas
                Name = RM.GetString("LBL_NaturalGas")
                CO2FactorField = 0.216
                IsElectric = False
            Case FuelType.LPG
                Name = RM.GetString("LBL_LPG")
                CO2FactorField = 0.241
                IsElectric = False
            Case FuelType.FuelOil
                Name = RM.GetString("LBL_FuelOil")
                CO2FactorField = 0.319
                IsElectric = False
            Case FuelType.Anthracite
                Name = RM.GetString("LBL_Anthracite")
                CO2FactorField = 0.394
                IsElectric = False
            Case FuelType.MineralWood
                Name = RM.GetString("LBL_DualFuelAppliancesMineralAndWood")
                CO2FactorField = 0.226
                IsElectric = False
            Case FuelType.ManufacturedSmokelessFuel
                Name = RM.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                CO2FactorField = 0.433
                IsElectric = False
            Case FuelType.Coal
                Name = RM.GetString("LBL_Coal")
                CO2FactorField = 0.345
                IsElectric = False
            Case FuelType.GridSuppliedElectricity
                Name = RM.GetString("LBL_GridSuppliedElectricity")
                CO2FactorField = 0.519
                IsElectric = True
            Case FuelType.GridDisplacedElectricity
                Name = RM.GetString("LBL_GridDisplacedElectricity")
                CO2FactorField = 0.519
                IsElectric = True
            Case FuelType.DistrictHeating
                Name = RM.GetString("LBL_DistrictHeating")
                CO2FactorField = 0.19
                IsElectric = False
        End Select
        CustomFuelSourceField = False
    End Sub

    ''' <summary>
    ''' Set only by the constructors. True makes Name, Description, IsElectric and CO2Factor read
    ''' the library TPD object and makes Type report Imported, so the fields below are ignored.
    ''' </summary>
    Private CustomFuelSourceField As Boolean
    ''' <summary>
    ''' Stored as Integer and cast to FuelType by the Type getter and on load.
    ''' </summary>
    Private TypeField As Integer = 0
    Private CO2FactorField As Double = 0.0#
    ''' <summary>
    ''' Used only by the CO2Factor getter, and only for grid supplied electricity; 1.0 leaves the
    ''' table value unchanged.
    ''' </summary>
    Private PowerFactorCorrectionField As Double = 1.0#
    Private DescriptionField As String = ""
    Private GUIDField As String = ""
    Private IsElectricField As Boolean = False
    Private NameField As String = ""
    ''' <summary>
    ''' Export checks this and skips re-adding a custom source, but Export never sets it itself.
    ''' </summary>
    Private AlreadyExportedField As Boolean = False
    Private ExportGUIDField As String = ""

    <Browsable(False)>
    Public Property AlreadyExported() As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set(ByVal value As Boolean)
            AlreadyExportedField = value
        End Set
    End Property

    <Browsable(False)>
    Public Property GUID() As String
        Get
            Return GUIDField
        End Get
        Set(ByVal value As String)
            GUIDField = value
        End Set
    End Property

    ' The reference to the COM object
    Private TPDObjectField As Object = Nothing

    ''' <summary>
    ''' For custom sources this holds the library object until Export swaps in the energy centre
    ''' copy. For built-in sources it holds the energy centre object created by Export.
    ''' </summary>
    Public Property TPDObject() As TPD.FuelSource
        Get
            Return CType(TPDObjectField, TPD.FuelSource)
        End Get
        Set(ByVal value As TPD.FuelSource)
            TPDObjectField = value
        End Set
    End Property

    <Category("Fuel Source")>
    Public Overridable Property Name() As String Implements IXmlSerialise.Name
        Get
            ' If no library entry with this GUID exists, the getter falls back to a not-found
            ' label. The setter still writes NameField, which the getter ignores for custom
            ' sources; the other three properties follow the same pattern.
            If (CustomFuelSourceField) Then
                If COMObject IsNot Nothing Then
                    Return COMObject.Name
                Else
                    Return RM.GetString("LBL_ErrorNotFound")
                End If
            Else
                Return NameField
            End If
        End Get
        Set(ByVal value As String)
            NameField = value
        End Set
    End Property

    <Category("Fuel Source")>
    Public Overridable Property Description() As String
        Get
            If (CustomFuelSourceField) Then
                If COMObject IsNot Nothing Then
                    Return COMObject.Description
                Else
                    Return RM.GetString("LBL_NotFound")
                End If
            Else
                Return DescriptionField
            End If
        End Get
        Set(ByVal value As String)
            DescriptionField = value
        End Set
    End Property

    <Category("Fuel Source")>
    Public Overridable Property IsElectric() As Boolean
        Get
            If (CustomFuelSourceField) Then
                If COMObject IsNot Nothing Then
                    Return COMObject.Electrical
                Else
                    Return 0
                End If
            Else
                Return IsElectricField
            End If
        End Get
        Set(ByVal value As Boolean)
            IsElectricField = value
        End Set
    End Property

    <Category("Fuel Source")>
    Public Overridable Property CO2Factor() As Double
        Get

            If (CustomFuelSourceField) Then
                If COMObject IsNot Nothing Then
                    Return COMObject.CO2Factor
                Else
                    Return 0.0#
                End If
            Else

                ' Example: with the table value 0.519 and PowerFactorCorrection 0.95 this returns
                ' 0.49305. Other built-in types return the stored field unscaled.
                If Type = FuelType.GridSuppliedElectricity Then
                    Return PowerFactorCorrection * CO2FactorField
                Else
                    Return CO2FactorField
                End If
            End If
        End Get
        Set(ByVal value As Double)
            CO2FactorField = value
        End Set
    End Property
    <Browsable(False)>
    Public Overridable Property PowerFactorCorrection() As Double
        Get
            Return PowerFactorCorrectionField
        End Get
        Set(ByVal value As Double)
            PowerFactorCorrectionField = value
        End Set
    End Property

    Public Overridable Property Type() As FuelType
        Get
            If (CustomFuelSourceField) Then
                Return FuelType.Imported
            Else
                Return CType(TypeField, FuelType)
            End If
        End Get
        Set(ByVal value As FuelType)
            ' Any CO2 factor or electric flag set earlier is overwritten with the table values, so
            ' a different factor must be set after Type. A value matched by no Case changes only
            ' TypeField.
            TypeField = value

            Select Case value

                Case FuelType.Biomass
                    CO2FactorField = 0.031
                    IsElectric = False
                Case FuelType.Biogas
                    CO2FactorField = 0.098
                    IsElectric = False
                Case FuelType.WasteHeat
                    CO2FactorField = 0.058
                    IsElectric = False
                Case FuelType.NaturalGas
                    CO2FactorField = 0.216
                    IsElectric = False
                Case FuelType.LPG
                    CO2FactorField = 0.241
                    IsElectric = False
                Case FuelType.FuelOil
                    CO2FactorField = 0.319
                    IsElectric = False
                Case FuelType.Anthracite
                    CO2FactorField = 0.394
                    IsElectric = False
                Case FuelType.MineralWood
                    CO2FactorField = 0.226
                    IsElectric = False
                Case FuelType.ManufacturedSmokelessFuel
                    CO2FactorField = 0.433
                    IsElectric = False
                Case FuelType.Coal
                    CO2FactorField = 0.345
                    IsElectric = False
                Case FuelType.GridSuppliedElectricity
                    CO2FactorField = 0.519
                    IsElectric = True
                Case FuelType.GridDisplacedElectricity
                    CO2FactorField = 0.519
                    IsElectric = True
                Case FuelType.DistrictHeating
                    CO2FactorField = 0.19
                    IsElectric = False
            End Select

        End Set
    End Property

    Public Property ExportGUID() As String
        Get
            Return ExportGUIDField
        End Get
        Set(ByVal value As String)
            ExportGUIDField = value
        End Set
    End Property

    Private ReadOnly Property COMObject() As TPD.FuelSource
        Get
            ' Resolves the library object lazily: the first entry of CustomFuelSources with a
            ' matching GUID is cached in TPDObject. If nothing matches, the result stays Nothing
            ' and every later call searches again.
            If CustomFuelSourceField Then
                If TPDObject Is Nothing Then
                    For Each cfs In CustomFuelSources
                        If cfs.GUID = GUID Then
                            TPDObject = cfs
                            Exit For
                        End If
                    Next
                End If
            End If
            Return TPDObject
        End Get
    End Property

    'Returns another new FuelSource. This is used to populate selection lists without the selected list 
    'modifying items in the master lists
    Public Overridable Function Clone() As FuelSource
        ' A custom clone holds the same TPD object reference. Nothing is returned when the library
        ' entry can't be found.
        If CustomFuelSourceField Then
            If COMObject IsNot Nothing Then
                Return New FuelSource(COMObject, True)
            End If
        Else
            ' The initialiser assigns in order, so Type first resets the factor from the table and
            ' the following CO2Factor assignment restores the effective value. For grid supplied
            ' electricity that value already includes the correction, and the clone keeps the
            ' default correction of 1.0, so both report the same CO2Factor.
            Dim newSource As New FuelSource With {.GUID = GUID, .Description = Description,
                .Name = Name, .Type = Type, .CO2Factor = CO2Factor, .IsElectric = IsElectric}
            Return newSource
        End If
        Return Nothing
    End Function

    Public Overridable Sub Export(ec As TPD.EnergyCentre)
        If CustomFuelSourceField Then
            If Not AlreadyExported Then
                ' The library object is left alive, as clones and the global list share it.
                ' GUID keeps the library identity so the lookup still matches, and the energy
                ' centre copy's GUID goes to ExportGUID.
                Dim libSource = ec.AddFuelSourceFromLib(COMObject)
                ExportGUID = CType(libSource, TPD.IFuelSource).GUID
                ' Once TPDObject is no longer Nothing, COMObject stops searching and the getters
                ' read the energy centre copy.
                TPDObject = libSource
            End If
        Else
            ' Built-in sources get a new energy centre object on every call, because
            ' AlreadyExported isn't checked here. Values are read through the getters, so the
            ' written factor includes any power factor correction.
            Dim newSource As TPD.FuelSource = ec.AddFuelSource
            newSource.Name = Name
            newSource.Description = Description
            newSource.CO2Factor = CO2Factor
            newSource.Electrical = IsElectric
            Me.GUID = newSource.GUID
            TPDObject = newSource
        End If
    End Sub

    Public Overridable Sub Serialise(node As XmlWrapper)
        ' Each call saves or restores a backing field according to node.Type. Custom sources
        ' therefore store their placeholders and flag rather than library values, which are found
        ' again by GUID after loading.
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

        If (node.Type = SerialiseType.Loading) Then
            ' On load the Type setter reapplies the table, so built-in types other than district
            ' heating get the table CO2Factor and IsElectric in place of the saved ones. District
            ' heating keeps its saved values.
            If (Type <> FuelType.DistrictHeating) Then
                Type = CType(TypeField, FuelType)
            End If
        End If
    End Sub

End Class
