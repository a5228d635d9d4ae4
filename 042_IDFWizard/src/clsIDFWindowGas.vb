''' <summary>
''' Describes a window gas layer by name, gas label, thickness and convection coefficient. Each
''' property stores and returns its value unchanged, with no unit conversion or range check.
''' </summary>
Public Class clsIDFWindowGas

  Private myName As String
  Private myGas As String
  Private myThickness As Single
  Private myConvCoeff As Single

  Public Sub New()

  End Sub

  Public Property Name() As String
    Get
      Name = myName
    End Get
    Set(ByVal Value As String)
      myName = Value
    End Set
  End Property

  Public Property ConvCoeff() As Single
    Get
      ConvCoeff = myConvCoeff
    End Get
    Set(ByVal Value As Single)
      myConvCoeff = Value
    End Set
  End Property

  Public Property Gas() As String
    Get
      Gas = myGas
    End Get
    Set(ByVal Value As String)
      myGas = Value
    End Set
  End Property

  Public Property Thickness() As Single
    Get
      Thickness = myThickness
    End Get
    Set(ByVal Value As Single)
      myThickness = Value
    End Set
  End Property

End Class
