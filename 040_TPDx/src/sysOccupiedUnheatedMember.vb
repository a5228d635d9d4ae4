''' <summary>
''' One member per zone of sysOccupiedUnheated. It never holds components.
''' </summary>
Public Class sysOccupiedUnheatedMember
  Inherits HVACSystemMember
  Private ZoneField As Zone = Nothing

  Public Sub New()
  End Sub

  Public Sub New(parent As sysOccupiedUnheated)
    ' The parent must be set before Init, because Init reads Parent.Zones.
    Me.ParentField = parent
    Init()
  End Sub


  Private Sub Init()

    InitComponents()


    ' BRUKL setup runs only under the UK BR Studio client when the parent holds exactly one zone;
    ' with two zones the HVAC type is left unchanged.
    If LaunchClient = tpdxEnums.LaunchClientType.UKBRStudio AndAlso Parent.Zones.Count = 1 Then
      InitBRUKL()
    End If

  End Sub

  Public Overrides Sub InitBRUKL()

    HVACType.Type = TPDx.hvacType.NHC

  End Sub


  Public Overrides Sub InitComponents()
    ' Emptying the list keeps this member free of components; Serialise calls this again after a
    ' read.
    Components.Clear()
  End Sub

  Public Overrides Sub InitSpecial(ByVal type As tpdxEnums.InitType)

  End Sub

  <OurCategory("LBL_Components"), OurDisplayName("LBL_Zone")>
  Public Overrides Property Zone As Zone
    Get
      Return ZoneField
    End Get
    Set(value As Zone)
      ZoneField = value
    End Set
  End Property

  Public Overloads Sub SetZone(y As Zone)
    ZoneField = y
  End Sub

  Public Overrides Sub Serialise(node As XmlWrapper)
    MyBase.Serialise(node)
    ' The zone is written as its index in TheProject.Zones, and on read SetZone receives the zone
    ' at that index.
    node.SerialiseIndex(Of Zone)("Zone", TheProject.Zones, ZoneField, AddressOf SetZone)
    ' Clearing after a read means the member holds no components once loaded.
    If node.Type = XmlWrapper.WRType.Read Then InitComponents()
  End Sub
End Class
