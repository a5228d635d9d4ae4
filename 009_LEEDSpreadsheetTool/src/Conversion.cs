#region Using Directives

using System;
using System.Runtime.InteropServices;
using TasConv;

#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// This class provides the methods to convert a metric
	/// value to US units based upon a conversion type enum.
	/// </summary>
	/// 
	public static class Conversion
	{
		#region Properties

		/// <summary>
		/// The converter is a COM object created from a fixed class id when the class is first
		/// used. If that component is not registered, every use of Conversion fails.
		/// </summary>
		static public TasConv.TasConverter tasConverter =
			new TasConv.TasConverterClass();
		
		/// <summary>
		/// Btu/h per W, so 1000 W gives about 3412.14 Btu/h.
		/// </summary>
		public const double BTUW = 3.41214115648838; //1000 W = x Btu/h
		
		#endregion
		
		#region Public Functions

		/// <summary>
		/// This function converts values from SI to US units. The ConversionType
		/// is the list of units that are acceptable to convert.
		/// </summary>
		/// <param name="value">a metric (SI) value</param>
		/// <param name="ct">requested type of conversion as enum</param>
		/// <returns>the converted US value as a double</returns>
		static public double Convert(object value, ConversionType ct)
		{
			// Only double and float are accepted. Strings, ints and every other type throw, so
			// callers must cast whole numbers first.
			if (value is string)
			{
				//Not yet able to handle data of type string
				fail();
			}
			else if (value is double)
			{
				double doubleValue = (double) value;
				return innerConvert(doubleValue, ct);
			}
			else if (value is float)
			{
				double doubleValue = (float) value;
				return innerConvert(doubleValue, ct);
			}
			else
			{
				fail();
			}
			// The throw above always happens first, so this return is never reached.
			fail();
			return -99999;
		}
		#endregion

		#region Private Functions

		/// <summary>
		/// This functions does the work of converting from SI to US
		/// </summary>
		/// <param name="value">a double that is a SI value</param>
		/// <param name="ct">the type of conversion required as enum</param>
		/// <returns>converted value in US units</returns>
		static private double innerConvert(double value, ConversionType ct)
		{
			// NoConversion and any unlisted type throw rather than returning the value unchanged.
			switch (ct)
			{
				case ConversionType.NoConversion:
					//This value is here if you want to use Convert and not worry
					//When dealing with a data type you already have (such as int)
					fail();
					break;
				case ConversionType.m2_ft2:
					// The last two arguments pick the direction; the per-area case below uses 1, 0
					// to invert the same unit.
					return(tasConverter.GetValueByValue(value, 81, 0, 1)); //meters squared into feet squared
				case ConversionType.UValue:
					return(tasConverter.GetValueByValue(value, 131, 0, 1)); //W per m2 deg K to US equivalent
				case ConversionType.per_m2_per_ft2:
					return(tasConverter.GetValueByValue(value, 81, 1, 0)); //per meters squared into per feet squared
				case ConversionType.temperatureValue:
					//U.S. = 1.8 * SI + 32
					return (1.8 * value)+32;
				case ConversionType.temperatureRange:
					//U.S. = 1.8 * SI (notice no 32 added)
					return (1.8 * value);
				case ConversionType.ls_cfm:
					return(tasConverter.GetValueByValue(value, 153, 0, 1)); //L per s per m2 to cfm per ft2
				case ConversionType.W_MBH:
					// This gives kBtu/h. For an input of 10: 10 × 3.41214 / 1000 = 0.0341.
					return (value * BTUW) / 1000; //1kW = 3412.14 / 1000 MBH
				case ConversionType.kWh_therm:
					// 1 therm is 100,000 Btu, so this formula is correct only if the input is in
					// kWh × 1000, i.e. Wh. For 1000: 1000 × 3.41214 / 100 = 34.12.
					return (value * BTUW) / 100; //1kWh = 0.0341 therm
				case ConversionType.F_Factor:
					return (tasConverter.GetValueByValue(value, 132, 0, 1)); //W per m K to US equivalent
				default:
					fail();
					break;
			}
			//should never get here
			fail();
			return -99999;
		}
		
		/// <summary>
		/// Creates an exception when a conversion fails.
		/// </summary>
		private static void fail()
		{
			//A conversion fail will occur if the conversion type is wrong or
			//the value is a type that cannot be converted (what that means is
			//subject to change).
			throw new Exception();
		}
		
		#endregion

		/// <summary>
		/// The type of conversion that we can do
		/// </summary>
		/// 
		public enum ConversionType
		{

			/// <summary>
			/// Shouldn't happen. For situations where no conversion needs to take place
			/// </summary>
			NoConversion = 1,

			/// <summary>
			/// meters squared into feet squared
			/// </summary>
			m2_ft2 = 2,

			/// <summary>
			/// W per m2 deg K to US equivalent
			/// </summary>
			UValue = 3,

			/// <summary>
			/// per meters squared into per feet squared
			/// </summary>
			per_m2_per_ft2 = 4,

			/// <summary>
			/// converts temperature including offset
			/// </summary>
			temperatureValue = 5,

			/// <summary>
			/// converts temperature not including offset (for ranges)
			/// </summary>
			temperatureRange = 6,

			/// <summary>
			/// air flow conversion L per sec per m2 to cfm per ft2
			/// </summary>
			ls_cfm = 7,

			/// <summary>
			/// power in W to MBH
			/// </summary>
			W_MBH = 8,

			/// <summary>
			/// energy in kWh to Therms
			/// </summary>
			kWh_therm = 9,

			/// <summary>
			/// used to convert to F_Factor
			/// </summary>
			F_Factor = 10
		}
	}
}
