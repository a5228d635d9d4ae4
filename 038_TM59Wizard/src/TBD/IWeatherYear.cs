/*
 * Exposes a weather year held by a COM server through late-bound IDispatch calls. The runtime
 * reaches each property and method by its DispId, so these numbers must match the server's
 * dispatch table, while member order here does not matter. The properties carry site and year
 * data, weatherDays fetches one day object by index, and SetAnnualParameter sends a block of
 * values tagged with a parameter number.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace TBD
{
    /// <summary>
    /// Defines a weather year, from 0 and below 365 is an annual day, Add  x * 365 for a non-annual day, 
    /// where x is year number within collection
    /// </summary>
    [ComImport]
    [Guid("79ECC724-EB49-4812-8D52-7FF8AA99B54E")]
    [InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IWeatherYear
    {
        /// <summary>
        /// The DispIds are not in declaration order, with name at 7 while latitude is 1. Changing
        /// an id redirects the call to a different server member.
        /// </summary>
        [DispId(7)]
        string name
        {
            [DispId(7)]
            get;
            [DispId(7)]
            set;
        }

        [DispId(8)]
        string description
        {
            [DispId(8)]
            get;
            [DispId(8)]
            set;
        }

        [DispId(1)]
        float latitude
        {
            [DispId(1)]
            get;
            [DispId(1)]
            set;
        }

        [DispId(2)]
        float longitude
        {
            [DispId(2)]
            get;
            [DispId(2)]
            set;
        }
        [DispId(3)]
        float timeZone
        {
            [DispId(3)]
            get;
            [DispId(3)]
            set;
        }

        [DispId(4)]
        int year
        {
            [DispId(4)]
            get;
            [DispId(4)]
            set;
        }
        [DispId(5)]
        float groundTemperature
        {
            [DispId(5)]
            get;
            [DispId(5)]
            set;
        }
        [DispId(6)]
        float altitude
        {
            [DispId(6)]
            get;
            [DispId(6)]
            set;
        }

        /// <summary>
        /// The day index is the annual day plus x * 365. For example, day 10 of the second year in
        /// the collection (x = 1) is 10 + 365 = 375. The result is marshalled back as a COM
        /// interface pointer.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig|MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAsAttribute(UnmanagedType.Interface)][DispId(9)]
        WeatherDay weatherDays(int day);

        /// <summary>
        /// UnmanagedType.Struct marshals the object as a VARIANT, so vals can carry an array or a
        /// scalar.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(11)]
        void SetAnnualParameter([MarshalAsAttribute(UnmanagedType.Struct)] object vals, int param);
    }

}
