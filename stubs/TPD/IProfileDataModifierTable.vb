' Stand-in for the host's TPD type library: the table-modifier interface.
Public Interface IProfileDataModifierTable
    Sub SetVariable(axis As Integer, variable As tpdProfileDataVariableType)
    Sub SetSize(size1 As Integer, size2 As Integer, size3 As Integer)
    Function GetAxisSize(axis As Integer) As Integer
    Sub SetAxisValue(axis As Integer, index As Integer, value As Double)
    Sub SetDataValue(index1 As Integer, index2 As Integer, index3 As Integer, value As Double)
End Interface
