' Contract to update a TBD building's geometry and list construction names.
Imports TPDx2021

Public Interface INotionalGeometry
    Sub UpdateTBDGeometry(ByRef theBuilding As TBD.Building, ByVal theProject As Project, ByVal theSourceSet As SourceSet)
    ReadOnly Property ConstructionList() As List(Of String)

End Interface
