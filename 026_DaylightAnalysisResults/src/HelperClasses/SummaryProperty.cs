/*
 * Holds one name and value pair as two public strings; the empty constructor leaves both null
 * until the fields are assigned.
 */
using DaylightAnalysisResults.data;
using System.Xml.Serialization;
using System.Windows.Forms;
using EDSL.Controls.TasDrawZones;
using EDSL.Controls;

namespace DaylightAnalysisResults.HelperClasses
{
    public class SummaryProperty
    {
        public string PropertyName;
        public string PropertyValue;

        public SummaryProperty()
        {

        }
        public SummaryProperty(string name,string value)
        {
            PropertyName = name;
            PropertyValue = value;
        }



    }

}
