/*
 * Message categories for a run; each one gets its own appending text log.
 */
namespace TasGenExecute
{
    public enum OutputMessageType
    {
        Error,
        Standard,
        Info,
        Output
    }
}
