using System;
using System.Runtime.InteropServices;

namespace TBD
{
    /// <summary>
    /// Defines the type of the result of a non-value profile calculation
    /// </summary>
    [Guid("7032581b-cc62-41ef-8d6a-a013f577b10e")]
    public enum ProfileTypes
    {
   		/// <summary>
        /// The result is a single double value
        /// </summary>
        ticValueProfile = 1,
		/// <summary>
        /// The result is 24 values, one for each hour of the day
        /// </summary>
        ticHourlyProfile = 2,
		/// <summary>
        /// The result is 8760 values, one for each hour of the year
        /// </summary>
        ticYearlyProfile = 3,
        /// <summary>
        /// This profile is a function
        /// </summary>
        ticFunctionProfile = 4,
        /// <summary>
        /// This profile is a non value profile
        /// </summary>
        ticYearlyFunctionProfile = 5,
        /// <summary>
        /// This profile is an hourly value profile
        /// </summary>
        ticHourlyFunctionProfile = 6
    };
}
