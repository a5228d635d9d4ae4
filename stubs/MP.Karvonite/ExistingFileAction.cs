// Replacement for Karvonite: what CreateObjectLibrary does when the file is already there.
namespace MP.Karvonite
{
    public enum ExistingFileAction
    {
        // 015 UKBRData passes the literal 1 for this member.
        Overwrite = 1
    }
}
