''' <summary>
''' A fuel group that is written into a plant room as a TPD fuel group, linked to its fuel source
''' and then queried for hourly demand. If AlreadyExported is set, Export hands back the stored TPD
''' object. Otherwise it creates the group and keeps its object and GUID for GetResults. On save,
''' the fuel source is written as a position in TheProject.Plantroom.FuelSources, and SetFuelSource
''' restores it on read.
''' </summary>
Public Class FuelGroup
     Inherits BaseGroup

     Dim FuelSourceField As FuelSource = Nothing
     Public AlreadyExported As Boolean = False

     Dim rm As System.Resources.ResourceManager = My.Resources.ResourceManager

     Sub New()
          Name = rm.GetString("LBL_NewFuelGroup")
          TypeField = tpdxEnums.GroupType.Fuel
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
          ' The clone gets GUID, Name and TPDxID only; its fuel source stays Nothing and
          ' AlreadyExported False until set.
          Clone = New FuelGroup With {
               .GUID = Me.GUID,
               .Name = Me.Name,
               .TPDxID = Me.TPDxID
          }
     End Function

     Public Overrides Function Export(ByVal plnt As TPD.PlantRoom) As Object
          Dim wtr As TPD.FuelGroup
          Dim plntrm As TPD.IPlantRoom

          If AlreadyExported Then Return TPDObject

          plntrm = plnt
          wtr = plntrm.AddFuelGroup
          wtr.Name = Name
          ' A fuel source without a TPD object yet is skipped, leaving the new TPD group unlinked.
          If Me.FuelSource IsNot Nothing AndAlso Me.FuelSource.TPDObject IsNot Nothing Then wtr.SetFuelSource(1, Me.FuelSource.TPDObject)

          GUID = wtr.GUID
          TPDObject = wtr
          Export = wtr
     End Function

     Public Overrides Function GetResults() As Object
          Dim tpdres As Array
          Dim fuel As TPD.FuelGroup

          fuel = TPDObject
          tpdres = fuel.GetResultsData(CType(0, TPD.tpdResultsPeriod), CType(0, TPD.tpdCombinerType), 4, 1, 8760)
          Return New ResultContainer(Me, ResultCategoryType.FuelGroupDemand, Me.FuelSource, tpdres)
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
