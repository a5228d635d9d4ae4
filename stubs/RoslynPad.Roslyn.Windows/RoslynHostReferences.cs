// Stand-in for RoslynPad: the references and imports a script host compiles with (plain lists).
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;

namespace RoslynPad.Roslyn
{
    public class RoslynHostReferences
    {
        public static readonly RoslynHostReferences Default = new RoslynHostReferences();

        /// <summary>
        /// These are plain objects that this stub only stores; in RoslynPad these lists feed the
        /// host's compilation.
        /// </summary>
        public IReadOnlyList<object> References { get; private set; } = new object[0];
        public IReadOnlyList<string> Imports { get; private set; } = new string[0];
        public IReadOnlyList<Assembly> Assemblies { get; private set; } = new Assembly[0];
        public IReadOnlyList<string> AssemblyPaths { get; private set; } = new string[0];
        public IReadOnlyList<Type> TypeNamespaceImports { get; private set; } = new Type[0];

        /// <summary>A copy with the given items added.</summary>
        public RoslynHostReferences With(IEnumerable<object> references = null, IEnumerable<string> imports = null,
            IEnumerable<Assembly> assemblies = null, IEnumerable<string> assemblyPaths = null, IEnumerable<Type> typeNamespaceImports = null)
        {
            return new RoslynHostReferences
            {
                References = References.Concat(references ?? new object[0]).ToList(),
                Imports = Imports.Concat(imports ?? new string[0]).ToList(),
                Assemblies = Assemblies.Concat(assemblies ?? new Assembly[0]).ToList(),
                AssemblyPaths = AssemblyPaths.Concat(assemblyPaths ?? new string[0]).ToList(),
                TypeNamespaceImports = TypeNamespaceImports.Concat(typeNamespaceImports ?? new Type[0]).ToList()
            };
        }
    }
}
