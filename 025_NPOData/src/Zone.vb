''' <summary>
''' Type is bracketed because it is a Visual Basic keyword; Unassigned is its default 0.
''' </summary>
Public Enum [Type]
    Unassigned
    ExteriorNonRes
    ExteriorRes
    SemiExterior
End Enum

Public Enum SpaceType
    Ventilated
    Unconditioned
    Semiheated
    Conditioned
End Enum
