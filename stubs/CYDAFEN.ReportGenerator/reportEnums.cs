// Stand-in for the report generator: the report kinds and output formats the callers name.
namespace CYDAFEN.ReportGenerator
{
    public class reportEnums
    {
        public enum ReportType
        {
            None,
            Building,
            CBDM,
            CarbonComparison,
            CarbonPerArea,
            ConsumptionComparison,
            ConsumptionPerArea,
            CostBreakdown,
            CostPerArea,
            FuelComparision,
            FuelUse,
            InputSummary,
            OverallResults,
            PeriodicDemandAndConsumption,
            PrimaryEnergyComparison,
            Renewables,
            Results,
            SolarGain,
            TM59,
            UnmetHoursReport,
            WholeNPO,
            ZoneSum,
            rtAnnualConsumptionComparison,
            rtAuxCalc,
            rtCategoryUsage,
            rtPrimaryEnergy,
            CaseReport,
            EPCAnnualReport,
            EPCAuxCalc,
            EPCConsumptionComparison,
            EPCEmissionsComparison,
            EPCFuelComparison,
            EPCMonthlyReport,
            EPCSystemSummary,
            EPCTabularComparison,
            EPCsytheticFuelReport,
            EnergeiaSBEM1_2Renewables,
            PlantSummary,
            SolarGainReport,
            ZoneAssignment
        }

        public enum OutputType
        {
            PDF,
            XLS
        }
    }
}
