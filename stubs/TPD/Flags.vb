' Stand-in for the host's TPD type library: Flags (the component flag the callers set on an exchanger).
Public Enum Flags
    tpdHI_ENABLED = 1024
End Enum
