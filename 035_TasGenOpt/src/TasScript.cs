/*
 * An internal class with no fields, properties or methods.
 */
namespace TasGenOpt
{
    internal class TasScript
    {

    }
}
