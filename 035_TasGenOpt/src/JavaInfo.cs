/*
 * Result of a Java check; VersionMajor starts at -1 and HasJava false until ParseOutput finds a
 * quoted version string.
 */
namespace TasGenOpt
{
    public class JavaInfo
    {
        public Architecture JavaArchitecture { get; set; }
        public string TextResponse { get; set; }
        public double VersionMajor { get; set; }
        public double VersionMinor { get; set; }
        public bool HasJava { get; set; }

        public JavaInfo()
        {
            VersionMajor = -1;
            HasJava = false;
        }
    }
}
