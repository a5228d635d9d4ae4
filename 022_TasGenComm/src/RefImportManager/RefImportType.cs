/*
 * Names the kinds of reference import; members take implicit values from zero in declaration
 * order, so TasTLBOverride is 0 and Import is 5, and reordering them changes those numbers.
 */
namespace TasGenComm.RefImportManager
{
    public enum RefImportType
    {
        TasTLBOverride,
        AdditionalFromFile,
        oType,
        LibNamesCurFolder,
        AssemblyName,
        Import,

    }
}
