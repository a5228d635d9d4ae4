''' <summary>
''' Small option sets: control lock states, where calculations run, and described CBDM calculation
''' types.
''' </summary>
Public Enum ctrlstate
    lock
    unlock
    toggle
End Enum

Public Enum CalcImplementationMethod
    Distributed
    Local
End Enum
Public Enum CBDMCalcType
    <System.ComponentModel.Description("Priority Schools")> PrioritySchool
    <System.ComponentModel.Description("Other")> Custom
    <System.ComponentModel.Description("LEED Option 2")> Leed
End Enum
