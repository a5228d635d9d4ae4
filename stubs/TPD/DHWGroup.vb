' Stand-in for the host's TPD type library: a domestic hot water group (plant component); its members are the hot water
' demands of zones (DHWDemand), its results series 4 the group's hot water load.
Public Class DHWGroup
    Inherits PlantComponentGroup
End Class
