Imports EDSL.Controls
Imports TPDx2021
''' <summary>
''' Expression of the requirements for a zone
''' </summary>
Public Interface IZone

  ''' <summary>
  ''' Serialises the source data as XML
  ''' </summary>
  ''' <param name="node">the node to add the information to (the XMLWrapepr node)</param>
  Sub Serialise(ByVal node As XmlWrapper)
  Property CurrentLights As ZoneLightingDetails
  Property TopLitSideLit As LitType
  Property IsOfficeStorageSpace As Boolean

End Interface
