' A tree node that holds one indoor unit's data: manufacturer and logo, a catalog path, name,
' cooling and heating capacity and input, and a picture. The full constructor copies its arguments
' into private fields, which are exposed only through read-only properties, and joins the catalog
' list into one display string.
Imports EDSL.Controls

Friend Class IndoorUnitNode
    Inherits Tree.Node

    ''' <summary>
    ''' Leaves every field at its default, so the string properties return Nothing, except Catalog,
    ''' which returns "".
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(
        ByVal Manufacturer As String,
        ByVal CatalogList As List(Of String),
        ByVal IndoorUnitName As String,
        ByVal CoolingCapacity As Single,
        ByVal CoolingInput As Single,
        ByVal HeatingCapacity As Single,
        ByVal HeatingInput As Single,
        Optional ByVal ManufacturerLogo As Image = Nothing,
        Optional ByVal IndoorUnitImage As Image = Nothing
    )
        ManufacturerField = Manufacturer
        ManufacturerLogoField = ManufacturerLogo
        ' Only the list reference is stored, so later changes to the caller's list do not rebuild
        ' Catalog.
        CatalogListField = CatalogList

        ' Walks the list from last to first, so {"Split", "Wall"} gives "Wall - Split"; the
        ' separator goes in only once CatalogField holds text. An empty list leaves Catalog as "".
        For CatalogIndex As Integer = CatalogList.Count - 1 To 0 Step -1
            If CatalogField.Length > 0 Then
                CatalogField &= " - "
            End If

            CatalogField &= CatalogList(CatalogIndex)
        Next

        IndoorUnitNameField = IndoorUnitName
        CoolingCapacityField = CoolingCapacity
        CoolingInputField = CoolingInput
        HeatingCapacityField = HeatingCapacity
        HeatingInputField = HeatingInput
        IndoorUnitImageField = IndoorUnitImage
    End Sub

    Private ManufacturerField As String
    Public ReadOnly Property Manufacturer As String
        Get
            Return ManufacturerField
        End Get
    End Property

    Private ManufacturerLogoField As Image
    Public ReadOnly Property ManufacturerLogo As Image
        Get
            Return ManufacturerLogoField
        End Get
    End Property

    ''' <summary>
    ''' Starts as "" because the field initializer runs before the constructor body, so the Length
    ''' check on the first pass sees an empty string.
    ''' </summary>
    Private CatalogField As String = "" 'Catalog = Top & Directory
    Public ReadOnly Property Catalog As String
        Get
            Return CatalogField
        End Get
    End Property

    Private CatalogListField As List(Of String) 'Catalog = Top & Directory

    Private IndoorUnitNameField As String
    Public ReadOnly Property IndoorUnitName As String
        Get
            Return IndoorUnitNameField
        End Get
    End Property

    Private CoolingCapacityField As Single
    Public ReadOnly Property CoolingCapacity As Single
        Get
            Return CoolingCapacityField
        End Get
    End Property

    Private CoolingInputField As Single
    Public ReadOnly Property CoolingInput As Single
        Get
            Return CoolingInputField
        End Get
    End Property

    Private HeatingCapacityField As Single
    Public ReadOnly Property HeatingCapacity As Single
        Get
            Return HeatingCapacityField
        End Get
    End Property

    Private HeatingInputField As Single
    Public ReadOnly Property HeatingInput As Single
        Get
            Return HeatingInputField
        End Get
    End Property

    Private IndoorUnitImageField As Image
    Public ReadOnly Property IndoorUnitImage As Image
        Get
            Return IndoorUnitImageField
        End Get
    End Property

End Class
