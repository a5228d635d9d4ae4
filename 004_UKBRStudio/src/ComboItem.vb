' ComboItem as 043_UKBRStudio2021 declares it (frmTBDWizard.TreeNodes.vb): the wizard's combo-box item.
''' <summary>
''' Pairs a display name with an enum's integer value for use as a combo box item.
''' </summary>
Friend Class ComboItem

    Private NameField As String
    Private EnumValueField As Integer

    Public Sub New(ByVal EnumValue As Integer, ByVal Name As String)
        NameField = Name
        EnumValueField = EnumValue
    End Sub

    Public ReadOnly Property EnumValue As Integer
        Get
            Return EnumValueField
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Return NameField
        End Get
    End Property

    ''' <summary>
    ''' The combo box shows ToString, so the name is displayed while EnumValue carries the
    ''' selection.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NameField
    End Function

End Class
