' Represents an HVAC system for zones that are occupied but unheated, keeping one
' sysOccupiedUnheatedMember per zone. The Zones setter and AddZone keep members, zones and each
' zone's System back-reference in step, and Clone relies on that setter to create the clone's
' members. Export writes the system and its zones into a TPD plant room, and a read through
' Serialise ends by rebuilding components.
Imports System.ComponentModel

Public Class sysOccupiedUnheated
  Inherits HVACSystem

  Private rm As System.Resources.ResourceManager = My.Resources.ResourceManager ' Get resource manager reference


  <OurCategory("LBL_System"), Browsable(False)>
  Public Overrides ReadOnly Property Type As tpdxEnums.SystemType
    Get
      Return tpdxEnums.SystemType.sysOccupiedAndUnheated
    End Get
  End Property

  <Browsable(False)>
  Public Overrides ReadOnly Property TypeStr As String
    Get
      Return rm.GetString("LBL_OccupiedAndUnheated")
    End Get
  End Property

  <OurCategory("LBL_System"), Browsable(False)>
  Public Overrides Property Zones As ObjectModel.Collection(Of Zone)
    Get
      Return ZonesField
    End Get
    Set(ByVal value As ObjectModel.Collection(Of Zone))
      MyBase.Zones = value

      ' Walks backwards so that removing a member does not shift the ones still to be checked;
      ' members whose zone left the new collection are dropped.
      For X = Members.Count - 1 To 0 Step -1
        Dim m = DirectCast(Members(X), sysOccupiedUnheatedMember)
        If Not Zones.Contains(m.Zone) Then
          Members.Remove(m)
        End If
      Next

      For X = Zones.Count - 1 To 0 Step -1
        Dim z = Zones(X)
        z.System = Me
        Dim b As Boolean = False
        ' Matching is by reference, so a zone gets a new member only when no existing member holds
        ' that exact object.
        For y = 0 To Members.Count - 1
          If Members(y).Zone Is z Then
            b = True
            Exit For
          End If
        Next
        If Not b Then
          Dim m As New sysOccupiedUnheatedMember(Me)
          m.Zone = z
          Members.Add(m)

        End If
      Next

    End Set
  End Property

  Public Overrides Sub AddZone(_zone As Zone)
    ' Adding a zone that is already present does nothing, so repeated calls create no duplicate
    ' zones or members.
    If Not Zones.Contains(_zone) Then
      Zones.Add(_zone)
      _zone.System = Me
      Dim b As Boolean = False
      For y = 0 To Members.Count - 1
        If Members(y).Zone Is _zone Then
          b = True
          Exit For
        End If
      Next
      If Not b Then
        Dim m As New sysOccupiedUnheatedMember(Me)
        m.Zone = _zone
        Members.Add(m)

      End If

    End If

  End Sub

  Public Overrides Sub Export(doc As TPD.TPDDoc, plant As TPD.PlantRoom)
    Dim SYS As TPD.System = plant.AddSystem()
    SYS.Name = TypeStr
    ' The system takes the GUID of the TPD system just created, replacing the one it had.
    Me.GUID = SYS.GUID
    SYS.Multiplicity = Multiplicity

    Dim X As Integer = 0
    Dim Y As Integer = 50
    For Each i As sysOccupiedUnheatedMember In Members
      Dim r As TPD.SystemZone = i.Zone.Export(SYS, True)

      ' Zones go down a column 100 apart from y 50, and once y passes 2400 a new column starts 150
      ' to the right. For example, the 24th zone sits at (220, 2350) and the 25th at (370, 50).
      r.SetPosition(X + 220, Y)
      Y += 100
      If Y > 2400 Then
        Y = 50
        X += 150
      End If

    Next

  End Sub


  Public Overrides Function Clone(ByVal zones As Dictionary(Of String, Zone), ByVal grps As Dictionary(Of BaseGroup, BaseGroup), ByVal dcs As Dictionary(Of DesignCondition, DesignCondition)) As HVACSystem
    Dim s As New sysOccupiedUnheated
    With s
      .Description = Description
      .Multiplicity = Multiplicity
      .Name = Name
      .GUID = GUID
      .ExcludeFromExport = Me.ExcludeFromExport

      Dim zz As New ObjectModel.Collection(Of Zone)
      For Each z In Me.Zones
        ' Each original zone is mapped to its copy by GUID, so the dictionary must hold every zone
        ' of this system or the lookup throws.
        zz.Add(zones(z.GUID))
      Next

      ' Assigning through the setter creates a member for every copied zone, and the loop below
      ' then finishes those members.
      .Zones = zz

      For Each m As sysOccupiedUnheatedMember In .Members
        Dim om As sysOccupiedUnheatedMember = DirectCast(Me.FindMemberByGUID(m.Zone.GUID), sysOccupiedUnheatedMember)
        m.Zone.System = s
        m.InitComponents()
      Next
    End With
    ' Regulation data is copied only when present.
    If RegsObject IsNot Nothing Then s.RegsObject = RegsObject.Clone()
    Return s
  End Function

  Public Overrides Sub UpdatePropertyTransferStore()
    ' There are no system-specific properties to carry, so an empty store is created and later
    ' dropped.
    PropertyTransferStore = New PropertyTransferStore
  End Sub

  Public Overrides Sub ApplyPropertyTransferStore()
    PropertyTransferStore = Nothing
  End Sub

  Public Overrides Sub Serialise(node As XmlWrapper)
    MyBase.Serialise(node)

    ' Components are rebuilt only after a read, once the base class has read its data.
    If node.Type = XmlWrapper.WRType.Read Then InitComponents()
  End Sub
End Class
