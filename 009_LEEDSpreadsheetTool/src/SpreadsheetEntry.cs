/*
 * Holds one value destined for a spreadsheet cell, with its cell coordinates in two layouts (v2009
 * and v4), a description, an assumption flag and a unit conversion type. The value is set through
 * a constructor or setWriteValue and read back with getWriteValue, which decides per call whether
 * to run it through Conversion.Convert. OutputOptions separately names the output sections as
 * string constants.
 */
using System;
using System.Text;

namespace LEEDSpreadsheetTool
{
    public static class OutputOptions
    {
        public const string GeneralInformation = "General Information";
        public const string Schedules = "Schedules";
        public const string ProposedOpaqueAssemblies = "Proposed Opaque Assemblies";
        public const string BaselineOpaqueAssemblies = "Baseline Opaque Assemblies";
        public const string ProposedFenestration = "Proposed Fenestration";
        public const string BaselineFenestration = "Baseline Fenestration";
        public const string Lighting = "Lighting";
        public const string ProcessLoads = "Process Loads";
        public const string BaselineGeneralHVAC = "Baseline General HVAC";
        public const string BaselineAirsideHVAC = "Baseline Airside HVAC";
        public const string BaselineWatersideHVAC = "Baseline Waterside HVAC";
        public const string PerformanceOutputs = "Performance Outputs";

        /// <summary>
        /// Holds the twelve section names in the same order as the constants above.
        /// </summary>
        public static string[] outputOptionsArray = new string[] { GeneralInformation, Schedules, ProposedOpaqueAssemblies, BaselineOpaqueAssemblies,
                                                                   ProposedFenestration, BaselineFenestration, Lighting, ProcessLoads, BaselineGeneralHVAC,
                                                                   BaselineAirsideHVAC, BaselineWatersideHVAC, PerformanceOutputs};
    }

    public class SpreadsheetEntry
    {
        /// <summary>
        /// Each layout keeps its own row and column; constructors taking a single column and row
        /// fill both layouts with the same coordinates.
        /// </summary>
        public int rowv2009;
        public int rowv4;
        public int columnv2009;
        public int columnv4;
        public string description;
        public bool isAssumption;

        /// <summary>
        /// Kept exactly as supplied; conversion happens only on read, so the same entry can be read
        /// with either si setting.
        /// </summary>
        private dynamic storedValue;

        public void setWriteValue(dynamic value)
        {
            this.storedValue = value; 
        }

        public dynamic getWriteValue(bool si)
        {
            return ConvertedValue(si); 
        }

        /// <summary>
        /// Only the case of si false with a conversion type other than NoConversion calls
        /// Conversion.Convert; with NoConversion, or with si true, the stored value is returned as
        /// is.
        /// </summary>
        private dynamic ConvertedValue(bool si)
        {
            // Converts written value based on the I-P/SI designation
            if (conversion == Conversion.ConversionType.NoConversion)
            {
                return this.storedValue; 
            }
            
            // write back in original units if SI
            else if (si)
            {
                return this.storedValue; 
            }

            // write back in displayed units if IP
            else
            {
                return Conversion.Convert(this.storedValue, this.conversion); 
            }
        }

        /// <summary>
        /// Because of this default, the parameterless constructor yields an entry whose value is
        /// never converted unless this field is changed.
        /// </summary>
        public Conversion.ConversionType conversion = Conversion.ConversionType.NoConversion;

        public SpreadsheetEntry() { }

        /// <summary>
        /// Goes through the Column and Row setters so v2009 and v4 share one position; isAssumption
        /// stays false.
        /// </summary>
        public SpreadsheetEntry(int c, int r, dynamic val, Conversion.ConversionType ct, string d)
        {
            Column = c;
            Row = r;
            this.storedValue = val;
            this.description = d;
            this.conversion = ct;
        }

        public SpreadsheetEntry(bool a, int c, int r, dynamic val, Conversion.ConversionType ct, string d)
        {
            Column = c;
            Row = r;
            this.storedValue = val;
            this.description = d;
            this.isAssumption = a;
            this.conversion = ct;
        }

        /// <summary>
        /// Use this form when the two layouts place the value in different cells.
        /// </summary>
        public SpreadsheetEntry(int c2009, int c4, int r2009, int r4, dynamic val, Conversion.ConversionType ct, string d)
        {
            this.columnv2009 = c2009;
            this.columnv4 = c4;
            this.rowv2009 = r2009;
            this.rowv4 = r4;
            this.storedValue = val;
            this.description = d;
            this.conversion = ct;
        }

        public SpreadsheetEntry(bool a, int c2009, int c4, int r2009, int r4, dynamic val, Conversion.ConversionType ct, string d)
        {
            this.columnv2009 = c2009;
            this.columnv4 = c4;
            this.rowv2009 = r2009;
            this.rowv4 = r4;
            this.storedValue = val;
            this.description = d;
            this.isAssumption = a;
            this.conversion = ct;
        }

        /// <summary>
        /// Write-only: there is no getter, so coordinates are read from the per-layout fields.
        /// </summary>
        public int Column
        {
            set
            {
                this.columnv2009 = value;
                this.columnv4 = value;
            }
        }

        public int Row
        {
            set
            {
                this.rowv2009 = value;
                this.rowv4 = value;
            }
        }
    }
}
