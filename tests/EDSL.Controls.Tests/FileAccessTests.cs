using System;
using System.IO;
using Xunit;

namespace EDSL.Controls.Tests
{
    public class FileAccessTests
    {
        [Fact]
        public void AFileHeldOpenIsReportedUntilItIsReleased()
        {
            string path = Path.GetTempFileName();
            try
            {
                using (new FileStream(path, FileMode.Open, System.IO.FileAccess.ReadWrite, FileShare.None))
                {
                    Assert.True(FileAccess.IsFileOpen(path));
                    Assert.True(FileAccess.IsFileOpenReadOnly(path));
                    Assert.False(FileAccess.CheckFileOpenable(path));
                    Assert.False(FileAccess.TryOpenFileReadOnly(path, true));
                }
                using (new FileStream(path, FileMode.Open, System.IO.FileAccess.Read, FileShare.Read))
                {
                    // another reader blocks writing but not reading
                    Assert.True(FileAccess.IsFileOpen(path));
                    Assert.False(FileAccess.IsFileOpenReadOnly(path));
                }
                Assert.False(FileAccess.IsFileOpen(path));
                Assert.True(FileAccess.TryOpenFile(path));
                Assert.True(FileAccess.TryOpenFileReadOnly(path, false));
            }
            finally { File.Delete(path); }

            Assert.False(FileAccess.TryOpenFile(path));
            Assert.False(FileAccess.IsFileOpen(path));
        }

        [Fact]
        public void RetryActionRepeatsUntilTheActionSucceedsOrTheTriesRunOut()
        {
            int calls = 0;
            Retry.RetryAction(() => { calls++; if (calls < 3) throw new IOException("busy"); }, 5, 1);
            Assert.Equal(3, calls);

            calls = 0;
            Assert.Throws<IOException>(() => Retry.RetryAction(() => { calls++; throw new IOException("busy"); }, 4, 1));
            Assert.Equal(4, calls);
        }

        public interface IDoc { string Open(string path); }
        public class Doc : IDoc { public string Open(string path) { return "opened " + path; } }

        [Fact]
        public void ComObjectCreatesTheClassBehindAnInterfaceThroughRetry()
        {
            var g = new COMObject<IDoc>();
            Retry.RetryAction(g.Create, 5, 100);
            Assert.Equal("opened a.tbd", g.Obj.Open("a.tbd"));
        }
    }
}
