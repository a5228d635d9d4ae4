// Stand-in for the report generator: one system row of the plant summary (system and member named from the objects given).
namespace CYDAFEN.ReportGenerator
{
    public class objSysData
    {
        public objSysData(object system, object member, string component, string property, object value)
            : this(system, member, component, property, value, "")
        {
        }

        public objSysData(object system, object member, string component, string property, object value, string zones)
        {
            SystemName = Late.Text(Late.Get(system, "Name"));
            MemberName = Late.Text(Late.Get(member, "Name"));
            Component = component;
            Property = property;
            Value = Late.Text(value);
            Zones = zones;
        }

        public string SystemName { get; set; }
        public string MemberName { get; set; }
        public string Component { get; set; }
        public string Property { get; set; }
        public string Value { get; set; }
        public string Zones { get; set; }
    }
}
