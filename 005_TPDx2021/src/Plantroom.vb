' Holds a model's plant data: fuel sources, design conditions, renewables, six kinds of group, and
' circuits. Each is exposed as a live collection that callers edit directly. Serialise reads or
' writes them in a fixed order, with groups ahead of circuits, because a circuit such as the
' one-boiler circuit stores its group as an index into these lists. RetrieveResults gathers
' results from a solved TPD document: electric groups first, then each circuit, then renewables.
Imports System.Collections.ObjectModel

Public Class Plantroom
  Implements IXmlSerialise

#Region "Fields"

  ''' <summary>
  ''' The model this plantroom belongs to; it is set once by the constructor.
  ''' </summary>
  Private ModelField As Model
  Private ElecGroupsField As New Collection(Of ElecGroup)
  Private HeatGroupsField As New Collection(Of HeatGroup)
  Private CoolGroupsField As New Collection(Of CoolGroup)
  Private DHWGroupsField As New Collection(Of DHWGroup)
  Private RefGroupsField As New Collection(Of RefGroup)
  Private FuelGroupsField As New Collection(Of FuelGroup)
  Private CircuitsField As New Collection(Of BaseCircuit)

  Private FuelSourcesField As New Collection(Of IFuelSource)
  Private DesignConditionsField As New Collection(Of DesignCondition)
  Private RenewablesField As New Collection(Of Renewable)

#End Region    'Fields

  Public Sub New(model As Model)
      ModelField = model
  End Sub

#Region "Public Properties"

  Public ReadOnly Property Project() As Model
      Get
          Return ModelField
      End Get
  End Property

  ''' <summary>
  ''' Gets grid supplied electric fuel source. Create if doesn't exist
  ''' </summary>
  Public ReadOnly Property GridSuppliedElectricitySource() As IFuelSource
      Get
          ' Returns the first grid electricity source found. If there is none, it adds a default
          ' one, so reading this property can grow FuelSources.
          Dim fs As IFuelSource = Nothing
          For Each f As IFuelSource In FuelSources
              If f.Type = FuelType.GridSuppliedElectricity Then
                  fs = f
                  Exit For
              End If
          Next

          If fs Is Nothing Then
              fs = New FuelSourceDefaults(FuelType.GridSuppliedElectricity)
              FuelSources.Add(fs)
          End If

          Return fs
      End Get
  End Property

  Public ReadOnly Property ElectricGroups() As Collection(Of ElecGroup)
      Get
          Return ElecGroupsField
      End Get
  End Property

  Public ReadOnly Property HeatGroups() As Collection(Of HeatGroup)
      Get
          Return HeatGroupsField
      End Get
  End Property

  Public ReadOnly Property CoolGroups() As Collection(Of CoolGroup)
      Get
          Return CoolGroupsField
      End Get
  End Property

  Public ReadOnly Property DHWGroups() As Collection(Of DHWGroup)
      Get
          Return DHWGroupsField
      End Get
  End Property

  Public ReadOnly Property RefrigerantGroups() As Collection(Of RefGroup)
      Get
          Return RefGroupsField
      End Get
  End Property

  Public ReadOnly Property FuelGroups() As Collection(Of FuelGroup)
      Get
          Return FuelGroupsField
      End Get
  End Property

  Public ReadOnly Property FuelSources() As Collection(Of IFuelSource)
      Get
          Return FuelSourcesField
      End Get
  End Property

  Public ReadOnly Property Circuits() As Collection(Of BaseCircuit)
      Get
          Return CircuitsField
      End Get
  End Property

  Public ReadOnly Property DesignConditions As Collection(Of DesignCondition)
      Get
          Return DesignConditionsField
      End Get
  End Property

  Public ReadOnly Property Renewables() As Collection(Of Renewable)
      Get
          Return RenewablesField
      End Get
  End Property

#End Region    'Public Properties

#Region "Export"

  ''' <summary>
  ''' Electric groups belong to no circuit, so their TPD objects are found here by GUID, unlike
  ''' circuit components, which each circuit finds itself.
  ''' </summary>
  Public Function RetrieveResults(doc As TPD.TPDDoc) As Collection(Of ResultContainer)
      Dim resultContainers As New Collection(Of ResultContainer)
      Dim plant As TPD.PlantRoom = CType(doc.EnergyCentre, TPD.IEnergyCentre).GetPlantRoom(1)

      For Each eg As ElecGroup In ElectricGroups
          eg.TPDObject = GetElecGroupObject(plant, eg.GUID)
          resultContainers.Add(eg.GetResults)
      Next

      For Each cir As BaseCircuit In Circuits
          Dim results As Collection(Of ResultContainer) = cir.RetrieveResults(doc)
          'Add HVAC Monitoring information to the results
          For Each r As ResultContainer In results
              ' Every result inherits its circuit's HVAC monitoring setting before it is added.
              r.BRUKL_HVACMonitoring = cir.BRUKL_HVACMonitoring
          Next

          ' Results are appended in reverse. For a one-boiler circuit, the group's results
          ' therefore come first and boiler consumption last.
          For i As Integer = results.Count - 1 To 0 Step -1
              resultContainers.Add(results(i))
          Next
      Next

      For Each ren As Renewable In Renewables
          resultContainers.Add(ren.RetrieveResults(doc))
      Next

      Return resultContainers
  End Function

  ''' <summary>
  ''' Scans every component in order and returns the first electrical group with the given GUID, or
  ''' Nothing if none matches.
  ''' </summary>
  Private Function GetElecGroupObject(plant As TPD.PlantRoom, guid As String) As TPD.PlantComponent
      Dim obj As TPD.PlantComponent = Nothing

      Dim numComps As Integer = plant.GetComponentCount()
      For i As Integer = 1 To numComps
          Dim tmp As TPD.PlantComponent = plant.GetComponent(i)
          Dim v As String = ""
          ' A component that is not an electrical group fails the cast. The exception is swallowed
          ' and v keeps its initial value, so the scan moves on.
          Try
              v = CType(tmp, TPD.ElectricalGroup).GUID
          Catch ex As Exception

          End Try
          If (v = guid) Then
              obj = tmp
              Exit For
          End If
      Next

      Return obj
  End Function

#End Region    'Export

#Region "Project Manipulation"

  ''' <summary>
  ''' Removes specified group and updates zones associated with it
  ''' </summary>
  Public Sub RemoveDHWGroup(grp As DHWGroup)
      ' The membership test is repeated after the assertion, so an unknown group changes nothing.
      TasAssert(DHWGroups.Contains(grp))

      If DHWGroups.Contains(grp) Then
          ' Zones pointing at the group are cleared before it is removed, so no zone keeps a
          ' reference to a deleted group.
          For Each z As Zone In Project.Zones
              If (z.DHWGroup Is grp) Then
                  z.DHWGroup = Nothing
              End If
          Next

          DHWGroups.Remove(grp)
      End If
  End Sub

#End Region    'Project Manipulation

#Region "XML Serialisation"

  Public Sub Serialise(node As XmlWrapper) Implements IXmlSerialise.Serialise
      ' When older FuelSource_v1 elements are present, each is converted: imported types become
      ' FuelSourceTPDImport and all others FuelSourceDefaults. They are appended to the existing
      ' collection, and the generic FuelSource element is then skipped.
      Dim fuelSource_v1s As Collection(Of FuelSource_v1) = Nothing
      node.Serialise(Of FuelSource_v1)("FuelSource_v1", fuelSource_v1s)
      If fuelSource_v1s IsNot Nothing Then
          If FuelSourcesField Is Nothing AndAlso fuelSource_v1s.Count > 0 Then
              FuelSourcesField = New Collection(Of IFuelSource)
          End If
          For Each f In fuelSource_v1s
              If f.Type = FuelType.Imported Then
                  FuelSourcesField.Add(New FuelSourceTPDImport(f))
              Else
                  FuelSourcesField.Add(New FuelSourceDefaults(f))
              End If
          Next
      Else
          'From 3.1.600 on
          node.SerialiseGeneric("FuelSource", FuelSourcesField)
      End If

      node.Serialise("DesignCondition", DesignConditionsField)
      node.SerialiseGeneric("Renewable", RenewablesField, Me)

      ' Groups are handled before circuits so that the group indices circuits store can be
      ' resolved when loading.
      node.Serialise("ElecGroup", ElecGroupsField, Me)
      node.Serialise("HeatGroup", HeatGroupsField, Me)
      node.Serialise("CoolGroup", CoolGroupsField, Me)
      node.Serialise("DHWGroup", DHWGroupsField, Me)
      node.Serialise("RefGroup", RefGroupsField, Me)
      node.Serialise("FuelGroup", FuelGroupsField, Me)
      node.SerialiseGeneric("Circuit", CircuitsField, Me)
  End Sub

#End Region    'XML Serialisation

End Class
