' Describes a TBD building element by name, construction reference and TBD element type. Two
' helpers read from this data: one classifies the type as ground or not, and one fetches the
' thickness from the referenced construction.
Imports TBD
Imports GALDAVIA
Public Class clsIDFTBDBuildingElement

  Private myName As String
  Private myConstructionIndex As Long
  Private myConstructionName As String
  Private myBEType As TBD.BuildingElementType

  Private myAdjustConstructionIndex As Short = 0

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

  Public Property ConstructionIndex() As Long
    Get
      ConstructionIndex = myConstructionIndex
    End Get
    Set(ByVal Value As Long)
      myConstructionIndex = Value
    End Set
  End Property

  Public Property ConstructionName() As String
    Get
      ConstructionName = myConstructionName
    End Get
    Set(ByVal Value As String)
      myConstructionName = Value
    End Set
  End Property

  Public Property BEType() As TBD.BuildingElementType
    Get
      BEType = myBEType
    End Get
    Set(ByVal Value As TBD.BuildingElementType)
      myBEType = Value
    End Set
  End Property

  Public Property AdjustConstructionIndex As Short
    Get
      AdjustConstructionIndex = myAdjustConstructionIndex
    End Get
    Set(value As Short)
      myAdjustConstructionIndex = value
    End Set
  End Property

  ''' <summary>
  ''' Compares the type's underlying integer with the fixed set 6, 7, 9 and 11. Any other value
  ''' returns False.
  ''' </summary>
  Public Function isGround() As Boolean

    Select Case CInt(myBEType)
      Case 6, 7, 9, 11
        Return True
      Case Else
        Return False
    End Select

  End Function

  ''' <summary>
  ''' Delegates to the construction at ConstructionIndex in PM.IDF.Constructions, so that index must
  ''' be valid and within the Integer range. ConstructionName is not consulted.
  ''' </summary>
  Public Function ThicknessM(ByVal PM As clsProjectManager) As Single

    ThicknessM = PM.IDF.Constructions.Item(CInt(myConstructionIndex)).ThicknessM(PM)

  End Function

End Class
