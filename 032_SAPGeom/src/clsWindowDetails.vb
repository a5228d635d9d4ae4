''' <summary>
''' Mutable record for one opening. It holds the pane and frame construction names, pane fraction,
''' orientation and inclination, total area with width and height, frame and pane U-values, g-value,
''' a location text and a door flag. Each property reads and writes its own private field with no
''' validation or derived values. For example, TotalArea is not recomputed from Width and Height,
''' and FractionPane is not checked against any range. Callers that set related values must keep
''' them consistent themselves. IsDoor marks entries that describe doors rather than glazing.
''' </summary>
Public Class clsWindowDetails

    Private NameField As String
    Private PaneConstructionNameField As String
    Private FrameConstructionNameField As String
    Private FractionPaneField As Single
    Private OrientationField As Single
    Private InclinationField As Single
    Private TotalAreaField As Single
    Private WidthField As Single
    Private HeightField As Single
    Private FrameUValueField As Single
    Private PaneUValueField As Single
    Private GValueField As Single
    Private IsDoorField As Boolean
    Private LocationDescriptionField As String

    Public Property LocationDescription As String
        Get
            Return LocationDescriptionField
        End Get
        Set(value As String)
            LocationDescriptionField = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return NameField
        End Get
        Set(value As String)
            NameField = value
        End Set
    End Property

    Public Property PaneConstructionName As String
        Get
            Return PaneConstructionNameField
        End Get
        Set(value As String)
            PaneConstructionNameField = value
        End Set
    End Property

    Public Property FrameConstructionName As String
        Get
            Return FrameConstructionNameField
        End Get
        Set(value As String)
            FrameConstructionNameField = value
        End Set
    End Property

    Public Property FractionPane As Single
        Get
            Return FractionPaneField
        End Get
        Set(value As Single)
            FractionPaneField = value
        End Set
    End Property

    Public Property Orientation As Single
        Get
            Return OrientationField
        End Get
        Set(value As Single)
            OrientationField = value
        End Set
    End Property

    Public Property Inclination As Single
        Get
            Return InclinationField
        End Get
        Set(value As Single)
            InclinationField = value
        End Set
    End Property

    Public Property TotalArea As Single
        Get
            Return TotalAreaField
        End Get
        Set(value As Single)
            TotalAreaField = value
        End Set
    End Property

    Public Property Width As Single
        Get
            Return WidthField
        End Get
        Set(value As Single)
            WidthField = value
        End Set
    End Property

    Public Property Height As Single
        Get
            Return HeightField
        End Get
        Set(value As Single)
            HeightField = value
        End Set
    End Property

    Public Property FrameUValue As Single
        Get
            Return FrameUValueField
        End Get
        Set(value As Single)
            FrameUValueField = value
        End Set
    End Property

    Public Property PaneUValue As Single
        Get
            Return PaneUValueField
        End Get
        Set(value As Single)
            PaneUValueField = value
        End Set
    End Property

    Public Property GValue As Single
        Get
            Return GValueField
        End Get
        Set(value As Single)
            GValueField = value
        End Set
    End Property

    Public Property IsDoor As Boolean
        Get
            Return IsDoorField
        End Get
        Set(value As Boolean)
            IsDoorField = value
        End Set
    End Property


End Class
