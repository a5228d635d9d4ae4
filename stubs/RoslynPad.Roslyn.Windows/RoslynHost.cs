// Stand-in for RoslynPad: the script host an editor is attached to (holds its assemblies and references).
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace RoslynPad.Roslyn
{
    public class RoslynHost
    {
        public RoslynHost(object options, IEnumerable<Assembly> additionalAssemblies, RoslynHostReferences references)
        {
            AdditionalAssemblies = (additionalAssemblies ?? new Assembly[0]).ToList();
            References = references ?? RoslynHostReferences.Default;
        }

        public IReadOnlyList<Assembly> AdditionalAssemblies { get; private set; }
        public RoslynHostReferences References { get; private set; }
    }
}
