/*
 * Declares a COM dispatch interface for a 3D building object. It exposes a GUID property, calls
 * that add elements, windows and zone sets, and calls that fetch zones and zone sets by index.
 * Each call is bound by its DispId number, so the numbers must match the COM type this GUID names.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TAS3D
{
    /// <summary>
    /// TypeIdentifier lets this local declaration stand for the COM type with the same GUID, and
    /// InterfaceIsIDispatch sends every member through IDispatch.
    /// </summary>
    [ComImport, Guid("9F9C07AD-FCAA-4E9B-A453-6CA70D3D8E1B"), TypeIdentifier]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IBuilding
    {
        [DispId(7)]
        string GUID
        {
            [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
            set;
        }

        /// <summary>
        /// PreserveSig returns the result as declared instead of turning a failing HRESULT into an
        /// exception; string arguments cross as BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(8)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Element AddElement([MarshalAs(UnmanagedType.BStr)] string name, uint colour, double width);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(10)]
        [return: MarshalAs(UnmanagedType.Interface)]
        window AddWindow([MarshalAs(UnmanagedType.BStr)] string name, int openingType, uint colour, double height, double width, double level);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(12)]
        [return: MarshalAs(UnmanagedType.Interface)]
        zoneSet AddZoneSet([MarshalAs(UnmanagedType.BStr)] string name, [MarshalAs(UnmanagedType.BStr)] string description, int numOfZones);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(17)]
        [return: MarshalAs(UnmanagedType.Interface)]
        Zone GetZone(int index);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(18)]
        [return: MarshalAs(UnmanagedType.Interface)]
        zoneSet GetZoneSet(int index);
    }
}
