''' <summary>
''' A tree node that carries one chilled beam's identity (manufacturer, logo, catalog path, name,
''' image) and shows its sizing results as text. The constructor fixes the identity values once,
''' including a single Catalog string built from the catalog list. The result properties read
''' ChilledBeamData afresh on every call and round each number to a set number of decimals.
''' Assigning a new ChilledBeamSizer through ChilledBeamData therefore changes every result string
''' without rebuilding the node.
''' </summary>
Friend Class ChilledBeamNode
    Inherits EDSL.Controls.Tree.Node

    Dim rm As System.Resources.ResourceManager = My.Resources.Resources.ResourceManager

    Public Sub New()
    End Sub

    Public Sub New(ByVal Manufacturer As String, CatalogList As List(Of String), ChilledBeamName As String, Optional ManufacturerLogo As Drawing.Image = Nothing, Optional ChilledBeamImage As Drawing.Image = Nothing)
        ManufacturerField = Manufacturer
        ManufacturerLogoField = ManufacturerLogo
        ' Only the list reference is kept. Catalog is built once below, so later edits to the list
        ' do not change it.
        CatalogListField = CatalogList

        ' The list is walked from last to first, so {"A","B","C"} gives "C - B - A". The separator
        ' is added only when text is already present, so there is no leading " - ". An empty list
        ' leaves Catalog as "".
        For i = CatalogList.Count - 1 To 0 Step -1
            If CatalogField.Length > 0 Then
                CatalogField += " - "
            End If
            CatalogField += CatalogList.Item(i)
        Next

        ChilledBeamNameField = ChilledBeamName
        ChilledBeamImageField = ChilledBeamImage
    End Sub

    Private ManufacturerField As String
    Public ReadOnly Property Manufacturer As String
        Get
            Return ManufacturerField
        End Get
    End Property

    Private ManufacturerLogoField As Drawing.Image
    Public ReadOnly Property ManufacturerLogo As Drawing.Image
        Get
            Return ManufacturerLogoField
        End Get
    End Property

    ''' <summary>
    ''' Starts as "" so the Length check in the constructor works on the first item. The
    ''' parameterless constructor leaves it empty.
    ''' </summary>
    Private CatalogField As String = ""
    Public ReadOnly Property Catalog As String
        Get
            Return CatalogField
        End Get
    End Property

    Private CatalogListField As List(Of String)

    Private ChilledBeamNameField As String
    ''' <summary>
    ''' Chilled Beam Name.
    ''' </summary>
    ''' <value>Chilled Beam Name.</value>
    ''' <returns>Chilled Beam Name.</returns>
    Public ReadOnly Property Name As String
        Get
            Return ChilledBeamNameField
        End Get
    End Property

    ''' <summary>
    ''' Each node gets its own default sizer, so the result properties have an object to read before
    ''' one is assigned.
    ''' </summary>
    Private ChilledBeamDataField As New ChilledBeamSizer
    Public Property ChilledBeamData As ChilledBeamSizer
        Get
            Return ChilledBeamDataField
        End Get
        Set(value As ChilledBeamSizer)
            ChilledBeamDataField = value
        End Set
    End Property

    Private ChilledBeamImageField As Drawing.Image
    Public ReadOnly Property ChilledBeamImage As Drawing.Image
        Get
            Return ChilledBeamImageField
        End Get
    End Property

    Public ReadOnly Property Description As String
        Get
            Return ChilledBeamData.strDescription
        End Get
    End Property

    Public ReadOnly Property Status As String
        Get
            Return ChilledBeamData.strStatus
        End Get
    End Property


    Public ReadOnly Property RadiantProportion As String
        Get
            ' Math.Round uses banker's rounding, and CStr formats with the current culture. For
            ' example, 0.4567 becomes "0.46".
            Return CStr(Math.Round(ChilledBeamData.RadiantProportion, 2))
        End Get
    End Property

    Public ReadOnly Property Number As String
        Get
            Return CStr(ChilledBeamData.NoBeams)
        End Get
    End Property


    Public ReadOnly Property Length As String
        Get
            Return CStr(Math.Round(ChilledBeamData.beamLength, 1))
        End Get
    End Property


    Public ReadOnly Property Qc As String
        Get
            ' The capacities are rounded to whole numbers, so 1234.6 becomes "1235".
            Return CStr(Math.Round(ChilledBeamData.QCooling, 0))
        End Get
    End Property

    Public ReadOnly Property mc As String
        Get
            ' Mass flow rates keep three decimals, so 0.04567 becomes "0.046".
            Return CStr(Math.Round(ChilledBeamData.MassFlowRatePerBeam, 3))
        End Get
    End Property

    Public ReadOnly Property dPc As String
        Get
            Return CStr(Math.Round(ChilledBeamData.dPCooling, 2))
        End Get
    End Property

    Public ReadOnly Property Qh As String
        Get
            Return CStr(Math.Round(ChilledBeamData.QHeating, 0))
        End Get
    End Property

    Public ReadOnly Property mh As String
        Get
            Return CStr(Math.Round(ChilledBeamData.HeatingMassFlowRatePerBeam, 3))
        End Get
    End Property

    Public ReadOnly Property dPh As String
        Get
            Return CStr(Math.Round(ChilledBeamData.dPHeating, 2))
        End Get
    End Property

    Private CoolingCapacityField As Single

    Private HeatingCapacityField As Single

End Class
