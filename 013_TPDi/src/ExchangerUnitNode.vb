' A tree node carries the display data for one exchanger entry: manufacturer, an optional logo and
' product image, a catalog path, the exchanger name and its design flow rate. Every value is fixed
' in the constructor and exposed read-only.
Imports EDSL.Controls

Friend Class ExchangerUnitNode
    Inherits Tree.Node

    Private ManufacturerField As String
    Private ManufacturerLogoField As Image
    Private CatalogField As String = ""
    Private CatalogListField As List(Of String)
    Private ExchangerImageField As Image
    Private ExchangerNameField As String
    Private DesignFlowRateField As Single

    Public Sub New(Manufacturer As String, CatalogList As List(Of String), ExchangerName As String, DesignFlowRate As Single, Optional ManufacturerLogo As Image = Nothing, Optional ExchangerImage As Image = Nothing)
        ManufacturerField = Manufacturer
        ManufacturerLogoField = ManufacturerLogo
        CatalogListField = CatalogList
        ' The catalog list is joined from last to first with " - " between entries, so {"A", "B",
        ' "C"} gives "C - B - A". An empty list leaves Catalog empty, and CatalogList must not be
        ' Nothing because its Count is read.
        For i As Integer = CatalogList.Count - 1 To 0 Step -1
            If CatalogField.Length > 0 Then
                CatalogField &= " - "
            End If
            CatalogField &= CatalogList(i)
        Next
        ExchangerNameField = ExchangerName
        DesignFlowRateField = DesignFlowRate
        ExchangerImageField = ExchangerImage
    End Sub

    ReadOnly Property Manufacturer As String
        Get
            Return ManufacturerField
        End Get
    End Property

    ReadOnly Property ManufacturerLogo As Image
        Get
            Return ManufacturerLogoField
        End Get
    End Property



    ReadOnly Property Catalog As String
        Get
            Return CatalogField
        End Get
    End Property

    ReadOnly Property ExchangerName As String
        Get
            Return ExchangerNameField
        End Get
    End Property

    Public ReadOnly Property ExchangerImage As Image
        Get
            Return ExchangerImageField
        End Get
    End Property

    Public ReadOnly Property DesignFlowRate As Single
        Get
            Return DesignFlowRateField
        End Get
    End Property

End Class
