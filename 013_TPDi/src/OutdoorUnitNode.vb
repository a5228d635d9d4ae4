' Holds one outdoor heat pump unit as a tree node. The constructor copies the manufacturer,
' catalog, ratings, type, method and unit limit into private fields, and read-only properties
' expose them unchanged; no property has a setter. Catalog is a single display string built once
' from the catalog list. TypeString and MethodString turn the stored enums into localised labels
' through the application's resource manager.
Imports System.Resources

Class OutdoorUnitNode
    Inherits EDSL.Controls.Tree.Node

    ''' <summary>
    ''' Shared by TypeString and MethodString; GetString returns the text for the current UI
    ''' culture.
    ''' </summary>
    Private rm As ResourceManager = My.Resources.ResourceManager

    Private ManufacturerField As String
    Private ManufacturerLogoField As Image
    ''' <summary>
    ''' Starts empty so the constructor's length check can tell whether a separator is needed, and
    ''' so Catalog is empty when the parameterless constructor is used.
    ''' </summary>
    Private CatalogField As String = ""
    Private CatalogListField As List(Of String)
    Private OutdoorUnitNameField As String
    Private CoolingCapacityField As Single
    Private CoolingInputField As Single
    Private HeatingCapacityField As Single
    Private HeatingInputField As Single
    Private OutdoorUnitImageField As Image
    Private TypeField As tpdiEnums.ComponentType
    Private MethodField As TPD.tpdHeatPumpType
    Private MaxUnitsField As Integer

    ''' <summary>
    ''' Leaves every field at its default: strings and images Nothing, numbers zero, and Catalog
    ''' empty.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Ratings are stored exactly as given, with no range or unit checks, and the optional images
    ''' may stay Nothing.
    ''' </summary>
    Public Sub New(ByVal Manufacturer As String,
                    ByVal CatalogList As List(Of String),
                    ByVal OutdoorUnitName As String,
                    ByVal Type As tpdiEnums.ComponentType,
                    ByVal CoolingCapacity As Single,
                    ByVal CoolingInput As Single,
                    ByVal HeatingCapacity As Single,
                    ByVal HeatingInput As Single,
                    ByVal Method As TPD.tpdHeatPumpType,
                    ByVal MaxUnits As Integer,
                    Optional ByVal ManufacturerLogo As Image = Nothing,
                    Optional ByVal OutdoorUnitImage As Image = Nothing)

        ManufacturerField = Manufacturer
        ManufacturerLogoField = ManufacturerLogo
        CatalogListField = CatalogList
        ' Walks the list from its last item back to the first, so {"A","B","C"} gives "C - B - A";
        ' an empty list leaves Catalog empty, and a Nothing list throws here.
        For i As Integer = CatalogList.Count - 1 To 0 Step -1
            If CatalogField.Length > 0 Then
                CatalogField &= " - "
            End If
            CatalogField &= CatalogList(i)
        Next
        OutdoorUnitNameField = OutdoorUnitName
        TypeField = Type
        OutdoorUnitImageField = OutdoorUnitImage
        CoolingCapacityField = CoolingCapacity
        CoolingInputField = CoolingInput
        HeatingCapacityField = HeatingCapacity
        HeatingInputField = HeatingInput
        MethodField = Method
        MaxUnitsField = MaxUnits
    End Sub

    Public ReadOnly Property Manufacturer() As String
        Get
            Manufacturer = ManufacturerField
        End Get
    End Property

    Public ReadOnly Property ManufacturerLogo() As Image
        Get
            ManufacturerLogo = ManufacturerLogoField
        End Get
    End Property

    Public ReadOnly Property Catalog() As String
        Get
            Catalog = CatalogField
        End Get
    End Property

    Public ReadOnly Property OutdoorUnitName() As String
        Get
            OutdoorUnitName = OutdoorUnitNameField
        End Get
    End Property

    Public ReadOnly Property CoolingCapacity() As Single
        Get
            CoolingCapacity = CoolingCapacityField
        End Get
    End Property

    Public ReadOnly Property CoolingInput() As Single
        Get
            CoolingInput = CoolingInputField
        End Get
    End Property

    Public ReadOnly Property HeatingCapacity() As Single
        Get
            HeatingCapacity = HeatingCapacityField
        End Get
    End Property

    Public ReadOnly Property HeatingInput() As Single
        Get
            HeatingInput = HeatingInputField
        End Get
    End Property

    Public ReadOnly Property OutdoorUnitImage() As Image
        Get
            OutdoorUnitImage = OutdoorUnitImageField
        End Get
    End Property

    Public ReadOnly Property Type() As tpdiEnums.ComponentType
        Get
            Type = TypeField
        End Get
    End Property

    Public ReadOnly Property TypeString() As String
        Get
            ' Only the two heat pump members have labels; every other component type, including
            ' unassigned, shows "?".
            Select Case TypeField
                Case tpdiEnums.ComponentType.airSourceHeatPump
                    ' If the resource key is missing, GetString returns Nothing rather than "?".
                    TypeString = rm.GetString("LBL_AirSourceHeatPump")
                Case tpdiEnums.ComponentType.waterSourceHeatPump
                    TypeString = rm.GetString("LBL_WaterSourceHeatPump")
                Case Else
                    TypeString = "?"
            End Select
        End Get
    End Property

    Public ReadOnly Property Method() As TPD.tpdHeatPumpType
        Get
            Method = MethodField
        End Get
    End Property

    Public ReadOnly Property MethodString() As String
        Get
            ' Single split, multi split and VRF get resource labels; the two BC variants return
            ' fixed English text, and unknown values return "?".
            Select Case MethodField
                Case TPD.tpdHeatPumpType.tpdSingleSplit
                    MethodString = rm.GetString("LBL_SingleSplit")
                Case TPD.tpdHeatPumpType.tpdMulitSplit
                    MethodString = rm.GetString("LBL_MultiSplit")
                Case TPD.tpdHeatPumpType.tpdVRF
                    MethodString = rm.GetString("LBL_VRF")
                Case TPD.tpdHeatPumpType.tpdVRFBC
                    MethodString = "VRFBC (should not be visible)"
                Case TPD.tpdHeatPumpType.tpdHVRFBC
                    MethodString = "HVRFBC (should not be visible)"
                Case Else
                    MethodString = "?"
            End Select
        End Get
    End Property

    Public ReadOnly Property MaxUnits() As Integer
        Get
            MaxUnits = MaxUnitsField
        End Get
    End Property
End Class
