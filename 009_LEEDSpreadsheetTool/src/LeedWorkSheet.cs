#region Using Directives

using System;

#endregion

namespace LEEDSpreadsheetTool
{
	/// <summary>
	/// This class contains useful information about the exact names of the
	/// LEED worksheets and methods for dealing with them.
	/// </summary>
	public static class LeedWorkSheet
	{
		#region Properties

		/// <summary>
		/// These strings must match the workbook's sheet names exactly, since getIndex compares
		/// them with case-sensitive equality.
		/// </summary>
		public const string generalInformation = "General Information";
		public const string schedules = "Schedules";
		public const string opaqueAssemblies = "Opaque Assemblies";
		public const string shadingFenestrations = "Shading and Fenestration";
		public const string lighting = "Lighting";
		public const string processLoads = "Process Loads";
		public const string serviceWaterHeating = "Service Water Heating";
		public const string generalHVAC = "General HVAC";
		public const string airSideHVAC = "Air-Side HVAC";
		public const string waterSideHVAC = "Water-Side HVAC";
		public const string summary = "Summary";
		public const string performanceOutput = "Performance_Outputs_1";

		/// <summary>
		/// Callers rely on the array index for the fill order, so reordering or inserting entries
		/// changes which sheet gets filled when.
		/// </summary>
		public static string[] leedWorkSheetArray = new String[] {
			generalInformation,
			schedules,
			opaqueAssemblies,
			shadingFenestrations,
			lighting,
			processLoads,
			serviceWaterHeating,
			generalHVAC,
			airSideHVAC,
			waterSideHVAC,
			summary,
			performanceOutput }; 
			// 12 elements, 0-11. The ordering matters for the
			// order that sheets are filled with the spreadsheet tables
		
		#endregion
		
		#region Public Functions

		/// <summary>
		/// This function checks if a worksheet name is a LEED worksheet, and
		/// if it is, returns the index in the leedWorkSheetArray for where the
		/// item was found.
		/// If the worksheet is not found, it returns -1 to indicate not found.
		/// </summary>
		/// <param name="workSheetName">The name of the worksheet to check</param>
		/// <returns>The index of the worksheet in leedWorkSheetArray</returns>
		public static int getIndex(string workSheetName)
		{
			// Sheet names match only exactly, case included; no match, or a null name, gives -1.
			for (int i = 0; i < leedWorkSheetArray.Length; ++i)
			{
				if (workSheetName == leedWorkSheetArray[i])
				{
					return i;
				}
			}
			return -1;
		}

		#endregion
	}
}
