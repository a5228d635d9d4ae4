// Stand-in for the report generator: one zone row of the auxiliary energy calculation (2021).
namespace CYDAFEN.ReportGenerator
{
    public class objAuxCalc2021
    {
        public objAuxCalc2021() { }

        public string ZoneName { get; set; }
        public string SystemName { get; set; }
        public string SystemType { get; set; }
        public double Area { get; set; }
        public int Multi { get; set; }
        public double ActualFPS { get; set; }
        public double ActualSystemSFP { get; set; }
        public double ActualPPD { get; set; }
        public double ActualHours { get; set; }
        public double ActualFAR { get; set; }
        public double ActualSCR { get; set; }
        public double ActualIntegralFanRatio { get; set; }
        public double ActualAdditionalExtractFlowRate { get; set; }
        public double ActualAdditionalExtractSFP { get; set; }
        public double ActualAdditionalExtractFPS { get; set; }
        public double NotionalFPS { get; set; }
        public double NotionalSystemSFP { get; set; }
        public double NotionalPPD { get; set; }
        public double NotionalHours { get; set; }
        public double NotionalFAR { get; set; }
        public double NotionalSCR { get; set; }
        public double NotionalIntegralFanRatio { get; set; }
        public double NotionalAdditionalExtractFlowRate { get; set; }
        public double NotionalAdditionalExtractSFP { get; set; }
        public double NotionalAdditionalExtractFPS { get; set; }
        public double ReferenceFPS { get; set; }
        public double ReferenceSystemSFP { get; set; }
        public double ReferencePPD { get; set; }
        public double ReferenceFAR { get; set; }
        public double ReferenceSCR { get; set; }
        public double ReferenceIntegralFanRatio { get; set; }
        public double ReferenceAdditionalExtractFlowRate { get; set; }
        public double ReferenceAdditionalExtractSFP { get; set; }
        public double ReferenceAdditionalExtractFPS { get; set; }
    }
}
