/*
 * Holds one activity's occupancy, lighting, equipment and infiltration settings, and pairs each
 * gain with a schedule given both by name and by index. Lighting and equipment are kept as
 * parallel lists, so one activity can carry several schedule and load pairs. TotalEquipPerArea
 * sums the equipment loads across those pairs.
 */
using System.Collections.Generic;

namespace DOE_INP_Converter.Classes
{
    public class clsINPActivity
    {
        public string Description { get; set; }
        public float AreaPP { get; set; }
        /// <summary>
        /// Entry i of EquipSchedIndex, EquipSchedName and EquipWattsPerArea describes the same
        /// equipment item. The lists are get-only, so callers fill them in place rather than
        /// replacing them.
        /// </summary>
        public List<int> EquipSchedIndex { get; }
        public List<string> EquipSchedName { get; }
        public List<float> EquipWattsPerArea { get; }
        public bool HasBeenSetUp { get; set; }
        public float InfACH { get; set; }                   // Air Changes Per Hours
        public float InfFlowPerArea { get; set; }           // flow per area  (m or ft /min / m2 or ft2)
        public int InfSchedIndex { get; set; }              // Index into Availability lists of SchedName
        public string InfSchedName { get; set; }            // Availability schedule
        public List<int> LightSchedIndex { get; }
        public List<string> LightSchedName { get; }
        public List<float> LightWattsPerArea { get; }
        public float LightKW { get; set; }                  // Total light kW for model
        public float OccLatPP { get; set; }
        public int OccSchedIndex { get; set; }              // Index into Availability lists of SchedName
        public string OccSchedName { get; set; }            // Availability schedule
        public float OccSensPP { get; set; }                // sensible load (W / person)
        public bool SpecLtBykW { get; set; }
        public bool SpecEqBykW { get; set; }
        public bool SpecNumPpl { get; set; }
        public List<float> EquipSensible { get; }
        public List<float> EquipLatent { get; }

        public clsINPActivity()
        {
            EquipSchedName = new List<string>();
            LightSchedName = new List<string>();
            LightWattsPerArea = new List<float>();
            EquipWattsPerArea = new List<float>();
            EquipSchedIndex = new List<int>();
            LightSchedIndex = new List<int>();

            EquipSensible = new List<float>();
            EquipLatent = new List<float>();

            // Numeric fields not set here start at zero. InfACH and LightKW start at -1, and the
            // schedule names start as empty strings rather than null.
            Description = "DOES NOT EXIST";
            InfACH = -1f;
            LightKW = -1f;
            InfSchedName = "";
            OccSchedName = "";
        }

        public float TotalEquipPerArea()
        {
            float R = 0f;
            // The loop counts entries by EquipSchedName but reads EquipWattsPerArea, so both lists
            // need the same length. With no entries the result is 0. For example, loads of 2.5 and
            // 4 give 6.5.
            for (int i = 0, loopTo = EquipSchedName.Count - 1; i <= loopTo; i++)
                R += EquipWattsPerArea[i];
            return R;
        }
    }
}
