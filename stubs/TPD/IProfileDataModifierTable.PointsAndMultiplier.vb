' Stand-in for the host's TPD type library: the table-modifier interface.
Partial Public Interface IProfileDataModifierTable
    Sub AddPoint(x As Double, y As Double)
    Property Multiplier As tpdProfileDataModifierMultiplier
    Sub Clear()
End Interface
