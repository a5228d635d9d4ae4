/*
 * Contract for types that write themselves into an XmlWrapper node.
 */
namespace DaylightAnalysisResults
{
    public interface IXMLSerialise
    {
        void Serialise(XmlWrapper node);
    }
}
