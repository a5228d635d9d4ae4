Namespace TasPeerWCFComm.FileTransfers.Enums
''' <summary>
''' How the work files reach the workers: Local and Direct use a path the workers open, CopyToServer
''' copies them to the shared (UNC) directory, Indirect streams them from this machine.
''' </summary>
Public Enum FileSharingMode
    Local
    Direct
    Indirect
    CopyToServer
End Enum
End Namespace
