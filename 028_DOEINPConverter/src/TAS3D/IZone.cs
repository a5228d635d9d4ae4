/*
 * Declares the COM dispatch interface for a 3D zone, with a readable and writable colour and name
 * and a Delete call. Each member is bound by its DispId, and TypeIdentifier with the GUID marks
 * the interface for type equivalence.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TAS3D
{
    [ComImport, TypeIdentifier, Guid("A165D978-0A1E-4B49-A361-0F01A16711AD")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IZone
    {
        [DispId(1)]
        uint colour { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] set; }

        [DispId(3)]
        string name { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }

        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(7)]
        void Delete();
    }



}
