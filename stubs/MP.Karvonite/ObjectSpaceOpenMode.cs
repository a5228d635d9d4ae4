// Replacement for Karvonite: how ObjectSpace.Open opens the library file.
namespace MP.Karvonite
{
    public enum ObjectSpaceOpenMode
    {
        // 015 UKBRData passes the literal 0 for this member.
        ReadWrite = 0
    }
}
