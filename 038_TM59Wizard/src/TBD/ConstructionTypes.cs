namespace TBD
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// These are COM type-equivalence constants, so the values have to match the library's type
    /// definitions.
    /// </summary>
    [TypeIdentifier("7032581b-cc62-41ef-8d6a-a013f577b10e", "TBD.ConstructionTypes")]
    public enum ConstructionTypes
    {
        /// <summary>
        /// Opaque Construction identifier.
        /// </summary>
        tcdOpaqueConstruction = 1,
        /// <summary>
        /// Transparent Construction identifier.
        /// </summary>
        tcdTransparentConstruction = 2
    }
}
