' Stand-in for the host's TAS3D 3D model library: the building interface (moved from 032_SAPGeom).
Imports SAPGeom
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Namespace Global.TAS3D
<Guid("9F9C07AD-FCAA-4E9B-A453-6CA70D3D8E1B"), ComImport, TypeIdentifier, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)>
Public Interface IBuilding
    ''' <summary>
    ''' Late-bound calls reach this method by DispId 13, so it must match the server's.
    ''' </summary>
    <MethodImpl(MethodImplOptions.PreserveSig Or MethodImplOptions.InternalCall), DispId(13)>
    Function GetElement(ByVal index As Integer) As <MarshalAs(UnmanagedType.Interface)> Element
End Interface
End Namespace
