/*
 * Lists processor architectures; Unknown is zero, the default value.
 */
using System.Runtime.InteropServices;

namespace TasGenOpt
{
    public enum Architecture
    {
        Unknown = 0,
        x86 = 1,
        x64 = 2
    }

}
