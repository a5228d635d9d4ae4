''' <summary>
''' An electrical group that adds a TPD electrical group to a plant room, ties it to its fuel source
''' and reads back its hourly demand. When AlreadyExported is True, Export returns the earlier TPD
''' object instead of adding another. Otherwise it keeps the new object and its GUID, and GetResults
''' needs that object. Serialise saves the fuel source as its place in the plant room's fuel source
''' list and hands it back through SetFuelSource on load.
''' </summary>
Public Class ElecGroup
     Inherits BaseGroup

     Dim FuelSourceField As FuelSource = Nothing
     Public AlreadyExported As Boolean = False

     Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

     Sub New()
          Name = rm.GetString("LBL_NewElectricalGroup")
          TypeField = tpdxEnums.GroupType.Electrical
     End Sub

     Property FuelSource() As FuelSource
          Get
               Return FuelSourceField
          End Get
          Set(value As FuelSource)
               FuelSourceField = value
          End Set
     End Property
     Public Overrides Function Clone() As BaseGroup
          ' Only GUID, Name and TPDxID are copied; the clone starts with no fuel source and
          ' AlreadyExported False.
          Clone = New ElecGroup With {
               .GUID = Me.GUID,
               .Name = Me.Name,
               .TPDxID = Me.TPDxID
          }
     End Function

     Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
          Dim wtr As TPD.ElectricalGroup
          Dim plntrm As TPD.IPlantRoom

          If AlreadyExported Then Return TPDObject

          plntrm = plnt
          wtr = plntrm.AddElectricalGroup
          wtr.Name = Name
          ' The fuel source is linked only once it has its own TPD object, so it must be exported
          ' before this group.
          If Me.FuelSource IsNot Nothing AndAlso Me.FuelSource.TPDObject IsNot Nothing Then wtr.SetFuelSource(1, Me.FuelSource.TPDObject)

          GUID = wtr.GUID
          TPDObject = wtr
          Export = wtr
     End Function

     Public Overrides Function GetResults() As Object
          Dim tpdres As Array
          Dim elec As TPD.ElectricalGroup

          elec = TPDObject
          tpdres = elec.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
          Return New ResultContainer(Me, ResultCategoryType.ElecGroupDemand, Me.FuelSource, tpdres)
     End Function

     Sub SetFuelSource(y As FuelSource)
          FuelSourceField = y
     End Sub

     Public Overrides Sub Serialise(node As XmlWrapper)
          MyBase.Serialise(node)
          node.SerialiseIndex(Of FuelSource)("FuelSource", TheProject.Plantroom.FuelSources, FuelSourceField, AddressOf SetFuelSource)
          node.Serialise("AlreadyExported", AlreadyExported)
     End Sub
End Class
