''' <summary>
''' A result item tagged with the kind of demand it holds
''' </summary>
Public Interface IDemandItem
    Inherits IResultItem

    Property Type() As DemandType

End Interface
