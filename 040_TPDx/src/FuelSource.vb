' Models a fuel source with a name, description, CO2 factor, fuel type and electric flag, plus a
' subclass whose values come from a bound library fuel source object. For the listed built-in
' types, the typed constructor and the Type setter both fill the factor and electric flag from
' tables of constants. Export creates a matching object in a TPD energy centre and rebinds GUID
' and TPDObject to it. Serialise passes the backing fields to XmlWrapper. CustomFuelSource
' overrides the value properties to read through its bound object, ignores writes to them, and
' reports its type as Imported.
Imports TPDx.XmlWrapper
Public Class FuelSource
    Implements IXmlSerialise

    ''' <summary>
    ''' Supplies the localised display names; CustomFuelSource declares its own copy because this
    ''' one is private.
    ''' </summary>
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Private NameField As String = ""
    Private GUIDField As String = ""
    Private DescriptionField As String = ""
    Private CO2FactorField As Double = 0
    Private TypeField As Integer = 0
    Private IsElectricField As Boolean = False
    ''' <summary>
    ''' Held as Object and converted to TPD.FuelSource by the property; it stays Nothing until
    ''' Export runs or a caller assigns it.
    ''' </summary>
    Private TPDObjectField As Object = Nothing
    ''' <summary>
    ''' Stored and serialised here, but FuelSource.Export neither reads nor sets it;
    ''' CustomFuelSource.Export reads it to skip a second export.
    ''' </summary>
    Private AlreadyExportedField As Boolean = False
    Public Property TPDObject As TPD.FuelSource
        Get
            Return TPDObjectField
        End Get
        Set(value As TPD.FuelSource)
            TPDObjectField = value
        End Set
    End Property
    Public Sub New()

    End Sub
    ''' <summary>
    ''' The type goes straight into the field, so the Type setter's table does not run; the Select
    ''' below supplies the name as well as the factor and electric flag. A type outside the listed
    ''' cases, such as Imported, leaves Name empty, the factor 0 and IsElectric False.
    ''' </summary>
    Public Sub New(type As tpdxEnums.FuelType)
        TypeField = type

        ' A source built as Coal gets 0.35 and IsElectric False here; setting Type to Coal
        ' afterwards gives the same values only while this table and the setter's table agree.
        Select Case type
            Case tpdxEnums.FuelType.Biomass
                Name = rm.GetString("LBL_Biomass")
                CO2FactorField = 0.013
                IsElectric = False
            Case tpdxEnums.FuelType.Biogas
                Name = rm.GetString("LBL_Biogas")
                CO2FactorField = 0.018
                IsElectric = False
            Case tpdxEnums.FuelType.WasteHeat
                Name = rm.GetString("LBL_WasteHeat")
                CO2FactorField = 0.058
                IsElectric = False
            Case tpdxEnums.FuelType.NaturalGas
                Name = rm.GetString("LBL_NaturalGas")
                CO2FactorField = 0.198
                IsElectric = False
            Case tpdxEnums.FuelType.LPG
                Name = rm.GetString("LBL_LPG")
                CO2FactorField = 0.245
                IsElectric = False
            Case tpdxEnums.FuelType.FuelOil
                Name = rm.GetString("LBL_FuelOil")
                CO2FactorField = 0.297
                IsElectric = False
            Case tpdxEnums.FuelType.Anthracite
                Name = rm.GetString("LBL_Anthracite")
                CO2FactorField = 0.318
                IsElectric = False
            Case tpdxEnums.FuelType.MineralWood
                Name = rm.GetString("LBL_DualFuelAppliancesMineralAndWood")
                CO2FactorField = 0.206
                IsElectric = False
            Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                Name = rm.GetString("LBL_ManufacturedSmokelessFuelIncCoke")
                CO2FactorField = 0.344
                IsElectric = False
            Case tpdxEnums.FuelType.Coal
                Name = rm.GetString("LBL_Coal")
                CO2FactorField = 0.35
                IsElectric = False
            Case tpdxEnums.FuelType.GridSuppliedElectricity
                Name = rm.GetString("LBL_GridSuppliedElectricity")
                CO2FactorField = 0.517
                IsElectric = True
            Case tpdxEnums.FuelType.GridDisplacedElectricity
                Name = rm.GetString("LBL_GridDisplacedElectricity")
                CO2FactorField = 0.529
                IsElectric = True
            Case tpdxEnums.FuelType.DistrictHeating
                Name = rm.GetString("LBL_DistrictHeating")
                CO2FactorField = 0.15
                IsElectric = False
        End Select
    End Sub
    ''' <summary>
    ''' Overridable so CustomFuelSource can return its bound object's name instead of this field.
    ''' </summary>
    <System.ComponentModel.Category("Fuel Source")> Public Overridable Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property AlreadyExported As Boolean
        Get
            Return AlreadyExportedField
        End Get
        Set(value As Boolean)
            AlreadyExportedField = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> Public Property GUID As String
        Get
            Return GUIDField
        End Get
        Set(value As String)
            GUIDField = value
        End Set
    End Property

    <System.ComponentModel.Category("Fuel Source")> Public Overridable Property Description As String
        Get
            Return DescriptionField
        End Get
        Set(value As String)
            DescriptionField = value
        End Set
    End Property
    <System.ComponentModel.Category("Fuel Source")> Public Overridable Property IsElectric As Boolean
        Get
            Return IsElectricField
        End Get
        Set(value As Boolean)
            IsElectricField = value
        End Set
    End Property
    <System.ComponentModel.Category("Fuel Source")> Public Overridable Property CO2Factor As Double
        Get
            Return CO2FactorField
        End Get
        Set(value As Double)
            CO2FactorField = value
        End Set
    End Property
    ''' <summary>
    ''' Setting Type overwrites CO2Factor and IsElectric with table values but leaves Name
    ''' unchanged; an unlisted type such as Imported changes only TypeField. A custom factor must
    ''' therefore be assigned after Type.
    ''' </summary>
    Public Overridable Property Type As tpdxEnums.FuelType
        Get
            Return TypeField
        End Get
        Set(value As tpdxEnums.FuelType)
            TypeField = value
            Select Case value
                Case tpdxEnums.FuelType.Biomass
                    CO2FactorField = 0.013
                    IsElectric = False
                Case tpdxEnums.FuelType.Biogas
                    CO2FactorField = 0.018
                    IsElectric = False
                Case tpdxEnums.FuelType.WasteHeat
                    CO2FactorField = 0.058
                    IsElectric = False
                Case tpdxEnums.FuelType.NaturalGas
                    CO2FactorField = 0.198
                    IsElectric = False
                Case tpdxEnums.FuelType.LPG
                    CO2FactorField = 0.245
                    IsElectric = False
                Case tpdxEnums.FuelType.FuelOil
                    CO2FactorField = 0.297
                    IsElectric = False
                Case tpdxEnums.FuelType.Anthracite
                    CO2FactorField = 0.318
                    IsElectric = False
                Case tpdxEnums.FuelType.MineralWood
                    CO2FactorField = 0.206
                    IsElectric = False
                Case tpdxEnums.FuelType.ManufacturedSmokelessFuel
                    CO2FactorField = 0.344
                    IsElectric = False
                Case tpdxEnums.FuelType.Coal
                    CO2FactorField = 0.35
                    IsElectric = False
                Case tpdxEnums.FuelType.GridSuppliedElectricity
                    CO2FactorField = 0.517
                    IsElectric = True
                Case tpdxEnums.FuelType.GridDisplacedElectricity
                    CO2FactorField = 0.529
                    IsElectric = True
                Case tpdxEnums.FuelType.DistrictHeating
                    CO2FactorField = 0.15
                    IsElectric = False
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Copies values but not AlreadyExported or TPDObject, so the clone counts as not yet exported.
    ''' Type is assigned before CO2Factor and IsElectric in the initialiser, so an edited factor
    ''' survives: a NaturalGas source with CO2Factor 0.21 clones with 0.21, not the table's 0.198.
    ''' </summary>
    Public Overridable Function Clone() As FuelSource
        Dim fs As New FuelSource With {.GUID = GUID, .Description = Description, .Name = Name, .Type = Type, .CO2Factor = CO2Factor, .IsElectric = IsElectric}
        Return fs
    End Function

    ''' <summary>
    ''' Each call adds a new fuel source to the energy centre; nothing here checks AlreadyExported.
    ''' Afterwards GUID is the new object's GUID, replacing the earlier one, and TPDObject points at
    ''' the exported object.
    ''' </summary>
    Public Overridable Sub Export(ec As TPD.EnergyCentre)
        Dim tpdFuelSrc As TPD.FuelSource = ec.AddFuelSource
        tpdFuelSrc.Name = Name
        tpdFuelSrc.Description = Description
        tpdFuelSrc.CO2Factor = CO2Factor
        tpdFuelSrc.Electrical = IsElectric
        GUID = tpdFuelSrc.GUID
        TPDObject = tpdFuelSrc
    End Sub
    ''' <summary>
    ''' Passes backing fields rather than properties, so the Type setter's table and
    ''' CustomFuelSource's overrides are bypassed; a custom source therefore stores its own base
    ''' fields, not its bound object's values.
    ''' </summary>
    Public Overridable Sub Serialise(ByVal node As XmlWrapper) Implements IXmlSerialise.Serialise
        node.Serialise("Name", NameField)
        node.Serialise("GUID", GUIDField)
        node.Serialise("Description", DescriptionField)
        node.Serialise("CO2Factor", CO2FactorField)
        node.Serialise("Type", TypeField)
        node.Serialise("IsElectric", IsElectricField)
        node.Serialise("AlreadyExported", AlreadyExportedField)
    End Sub

End Class
''' <summary>
''' Keeps identity in GUID and reads every value live from the bound fuel source object.
''' </summary>
Public Class CustomFuelSource
    Inherits FuelSource

    Private ExportGUIDField As String = ""
    Private rm As Resources.ResourceManager = My.Resources.ResourceManager

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Placeholders go through MyBase so the base fields are set, because the overridden setters
    ''' here discard values; GUID gets a placeholder first and is then replaced by the source's
    ''' GUID. These base fields are what Serialise writes.
    ''' </summary>
    Public Sub New(src As TPD.FuelSource)
        MyBase.CO2Factor = 0
        MyBase.Description = "empty"
        GUID = "empty"
        MyBase.IsElectric = False
        MyBase.Name = "empty"
        TPDObject = src
        GUID = src.GUID
    End Sub

    Public Property ExportGUID As String
        Get
            Return ExportGUIDField
        End Get
        Set(value As String)
            ExportGUIDField = value
        End Set
    End Property
    ''' <summary>
    ''' Resolves the bound object lazily: when TPDObject is unset, for example after loading, it
    ''' searches tpdxGlobals.CustomFuelSources for the first matching GUID and caches it. With no
    ''' match it stays Nothing and the value getters fall back to defaults.
    ''' </summary>
    Private ReadOnly Property COMObject As TPD.FuelSource
        Get
            Dim src As TPD.FuelSource
            If IsNothing(TPDObject) Then
                For Each src In tpdxGlobals.CustomFuelSources
                    If src.GUID = GUID Then
                        TPDObject = src
                        Exit For
                    End If
                Next
            End If
            Return TPDObject
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when unresolved; the empty setter means assignments from the base Clone or
    ''' initialisers change nothing.
    ''' </summary>
    Public Overrides Property CO2Factor As Double
        Get
            If COMObject IsNot Nothing Then
                Return COMObject.CO2Factor
            Else
                Return 0
            End If
        End Get
        Set(value As Double)

        End Set
    End Property
    ''' <summary>
    ''' Unresolved sources show the LBL_NotFound text, while Name uses LBL_ErrorNotFound.
    ''' </summary>
    Public Overrides Property Description As String
        Get
            If COMObject IsNot Nothing Then
                Return COMObject.Description
            Else
                Return rm.GetString("LBL_NotFound")
            End If
        End Get
        Set(value As String)

        End Set
    End Property
    Public Overrides Property IsElectric As Boolean
        Get
            If COMObject IsNot Nothing Then
                Return COMObject.Electrical
            Else
                Return False
            End If
        End Get
        Set(value As Boolean)

        End Set
    End Property
    Public Overrides Property Name As String
        Get
            If COMObject IsNot Nothing Then
                Return COMObject.Name
            Else
                Return rm.GetString("LBL_ErrorNotFound")
            End If
        End Get
        Set(value As String)

        End Set
    End Property
    ''' <summary>
    ''' Always Imported and the setter is empty, so the base Type table never applies to a custom
    ''' source.
    ''' </summary>
    Public Overrides Property Type As tpdxEnums.FuelType
        Get
            Return tpdxEnums.FuelType.Imported
        End Get
        Set(value As tpdxEnums.FuelType)

        End Set
    End Property

    ''' <summary>
    ''' The clone is bound to the same object, the library entry or the exported copy once Export
    ''' has run, and takes its GUID from it; ExportGUID is not carried over. Returns Nothing when
    ''' the GUID matches no library entry, so callers must allow for that.
    ''' </summary>
    Public Overrides Function Clone() As FuelSource

        If COMObject IsNot Nothing Then
            Dim fs As New CustomFuelSource(COMObject)
            Return fs
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' The library object is left alive, as other instances and the global list may share it. From then
    ''' on, TPDObject and the getters refer to the exported copy. GUID keeps the library GUID,
    ''' while ExportGUID holds the exported one. AlreadyExported is not set here, and the base
    ''' Export is not called.
    ''' </summary>
    Public Overrides Sub Export(ec As TPD.EnergyCentre)

        ' The guard depends on a caller setting AlreadyExported, since this method never sets it.
        If AlreadyExported = False Then
            Dim cfs As TPD.FuelSource = ec.AddFuelSourceFromLib(COMObject)
            ExportGUID = cfs.GUID
            TPDObject = cfs
        End If

    End Sub

    ''' <summary>
    ''' After the base fields, adds ExportGUID and an always-true CustomFuelSource entry that a
    ''' plain FuelSource never writes; tmp is local, so any value read back into it is discarded.
    ''' </summary>
    Public Overrides Sub Serialise(node As XmlWrapper)
        MyBase.Serialise(node)
        node.Serialise("ExportGUID", ExportGUIDField)
        Dim tmp As Boolean = True
        node.Serialise("CustomFuelSource", tmp)
    End Sub
End Class
