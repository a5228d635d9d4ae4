/*
 * Variable kinds, each tagged with a display name via Description.
 */
using System.ComponentModel;

namespace TasGenComm
{
    public enum TasVariableType
    {
        [Description("Integer")] Int,
        [Description("Double")] Double,
        [Description("String")] StringArray,
    }
}
