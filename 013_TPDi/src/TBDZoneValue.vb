''' <summary>
''' Stores a zone's name, description, GUID, upper and lower limits, and cooling and heating radiant
''' proportions as plain get/set properties over private fields, with no checks or side effects.
''' UpperLimit and LowerLimit are typed as String but backed by Single fields, so every set converts
''' the string to a Single and every get turns the stored Single back into a string.
''' </summary>
Public Class TBDZoneValue
    Private nameField As String

    Private descriptionField As String

    Private guidField As String

    Private upperLimitField As Single

    Private lowerLimitField As Single

    Private coolingRadiantProportionField As Single

    Private heatingRadiantProportionField As Single

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value As String)
            Me.descriptionField = value
        End Set
    End Property

    Public Property GUID() As String
        Get
            Return Me.guidField
        End Get
        Set(ByVal value As String)
            Me.guidField = value
        End Set
    End Property

    Public Property UpperLimit() As String
        Get
            Return Me.upperLimitField
        End Get
        Set(ByVal value As String)
            Me.upperLimitField = value
        End Set
    End Property

    Public Property LowerLimit() As String
        Get
            Return Me.lowerLimitField
        End Get
        Set(ByVal value As String)
            Me.lowerLimitField = value
        End Set
    End Property

    Public Property CoolingRadiantProportion() As Single
        Get
            Return Me.coolingRadiantProportionField
        End Get
        Set(ByVal value As Single)
            Me.coolingRadiantProportionField = value
        End Set
    End Property

    Public Property HeatingRadiantProportion() As Single
        Get
            Return Me.heatingRadiantProportionField
        End Get
        Set(ByVal value As Single)
            Me.heatingRadiantProportionField = value
        End Set
    End Property
End Class
