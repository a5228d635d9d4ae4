''' <summary>
''' A tree node that holds one boiler's manufacturer, optional logo and picture, name, heating
''' capacity and catalog path, all set once in the constructor and exposed only through read-only
''' properties. The catalog list is also flattened into a single display string, joined with " - "
''' in reverse list order.
''' </summary>
Friend Class BoilerUnitNode
    Inherits EDSL.Controls.Tree.Node

    Private ManufacturerField As String
    Private ManufacturerLogoField As Image
    ''' <summary>
    ''' Starts empty so that the length check in the constructor puts no separator before the first
    ''' entry.
    ''' </summary>
    Private CatalogField As String = ""
    Private CatalogListField As List(Of String)
    Private BoilerImageField As Image
    Private BoilerNameField As String
    Private HeatingCapacityField As Single


    Sub New(Manufacturer As String,
            CatalogList As List(Of String),
            BoilerName As String,
            HeatingCapacity As Single,
            Optional ManufacturerLogo As Image = Nothing,
            Optional BoilerImage As Image = Nothing)

        MyBase.New()

        ManufacturerField = Manufacturer
        ManufacturerLogoField = ManufacturerLogo

        CatalogListField = CatalogList

        ' Walks the list from its last item to its first, so {"A", "B", "C"} gives "C - B - A". An
        ' empty list leaves the string empty.
        For ii = CatalogList.Count - 1 To 0 Step -1
            If CatalogField.Length > 0 Then CatalogField &= " - "
            CatalogField &= CatalogList(ii)
        Next

        BoilerNameField = BoilerName
        HeatingCapacityField = HeatingCapacity
        BoilerImageField = BoilerImage
    End Sub

    ReadOnly Property Manufacturer As String
        Get
            Return (ManufacturerField)
        End Get
    End Property


    ReadOnly Property ManufacturerLogo As Image
        Get
            Return (ManufacturerLogoField)
        End Get
    End Property


    ReadOnly Property Catalog As String
        Get
            Return (CatalogField)
        End Get
    End Property


    ReadOnly Property BoilerName As String
        Get
            Return (BoilerNameField)
        End Get
    End Property

    ReadOnly Property BoilerImage As Image
        Get
            Return (BoilerImageField)
        End Get
    End Property


    ReadOnly Property HeatingCapacity As Single
        Get
            Return (HeatingCapacityField)
        End Get
    End Property
End Class
