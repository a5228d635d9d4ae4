' Enumerates local CBDM simulation stages, from copying files to interpolating.
Imports System.Runtime.Serialization.Formatters.Binary

Namespace LocalCBDM
Public Enum SimulationStage
    CopyingFiles
    Simulating
    MergingResults
    Interpolating
End Enum

End Namespace
