using System.Collections.Generic;
using DaylightAnalysis;

namespace DaylightAnalysisWizard
{
    /// <summary>
    /// One daylight run of the existing and one of the proposed model: the zones whose switched-on daylight
    /// factor, distribution and first zone calculations share the same settings.
    /// </summary>
    public class DaylightCalcPair
    {
        private DaylightCalculationSettings existingField;
        private DaylightCalculationSettings proposedField;

        public DaylightCalcPair(DaylightSettings settings)
        {
            existingField = new DaylightCalculationSettings(settings);
            proposedField = new DaylightCalculationSettings(settings);
        }

        public DaylightCalculationSettings Existing { get { return existingField; } }

        public DaylightCalculationSettings Proposed { get { return proposedField; } }

        /// <summary>
        /// Each switched-on calculation of each row joins the pair with equal settings, or a new one; a pair's zones
        /// go to the existing side, a single zone to its own model's side.
        /// </summary>
        public static List<DaylightCalcPair> GenerateDaylightCalcPairs(List<IZoneTreeViewRepresentation> reps)
        {
            List<DaylightCalcPair> pairs = new List<DaylightCalcPair>();
            foreach (IZoneTreeViewRepresentation rep in reps)
            {
                CalculationSettings s = rep.Settings;
                if (s.DFON) add(pairs, rep, s.DaylightFactorSettings, CalculationTypes.DaylightFactor);
                if (s.DDON) add(pairs, rep, s.DaylightDistributionSettings, CalculationTypes.DaylightDistribution);
                if (s.EFZON) add(pairs, rep, s.EquivalentFirstZoneSettings, CalculationTypes.EquivalentFirstZone);
            }
            return pairs;
        }

        private static void add(List<DaylightCalcPair> pairs, IZoneTreeViewRepresentation rep, DaylightSettings settings, CalculationTypes type)
        {
            DaylightCalcPair pair = pairs.Find(p => DaylightSettings.equalSettings(p.existingField, settings));
            if (pair == null)
            {
                pair = new DaylightCalcPair(settings);
                pairs.Add(pair);
            }
            ZonePair zonePair = rep as ZonePair;
            ZoneSingle single = rep as ZoneSingle;
            if (zonePair != null)
            {
                if (zonePair.ExistingZone != null) pair.existingField.addZone(zonePair.ExistingZone, type);
                if (zonePair.ProposedZone != null) pair.proposedField.addZone(zonePair.ProposedZone, type);
            }
            else if (single.DocType == T3DType.Existing)
            {
                pair.existingField.addZone(single.Zone, type);
            }
            else
            {
                pair.proposedField.addZone(single.Zone, type);
            }
        }
    }
}
