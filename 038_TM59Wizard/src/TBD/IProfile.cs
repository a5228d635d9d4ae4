/*
 * COM dispatch interface through which the TBD library exposes a profile: a factor, a value, a
 * profile type and an indexed float accessor published under the name hourlyValues. Each member is
 * bound by its dispatch id, so calls go through IDispatch at run time rather than a fixed vtable
 * layout.
 */
namespace TBD
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using System.Security;

    [ComImport, Guid("91276E92-C14F-4647-B7DD-4B4F5746BF2F"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeIdentifier]
    public interface IProfile
    {
        [DispId(1)]
        float factor { [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(1)] set; }

        [DispId(2)]
        float value { [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(2)] set; }

        [DispId(3)]
        ProfileTypes type { [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] get; [MethodImpl(MethodImplOptions.InternalCall), DispId(3)] set; }

        [DispId(13), IndexerName("hourlyValues")]
        float this[int index] { [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(13)] get; [MethodImpl(MethodImplOptions.InternalCall | MethodImplOptions.PreserveSig), DispId(13)] set; }
    }
}
