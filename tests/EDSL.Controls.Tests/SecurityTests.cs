using EDSL.Controls.Security;
using EDSL.Controls.Security.BlowFish;
using Xunit;

namespace EDSL.Controls.Tests
{
    public class SecurityTests
    {
        [Fact]
        public void BlowFishMatchesThePublishedVectors()
        {
            var zero = new BlowFish(new byte[8]);
            var block = new byte[8];
            zero.EncryptBytes(block);
            Assert.Equal("4EF997456198DD78", System.BitConverter.ToString(block).Replace("-", ""));

            var ones = new BlowFish(new byte[] { 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF });
            block = new byte[] { 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF, 0xFF };
            ones.EncryptBytes(block);
            Assert.Equal("51866FD5B85ECB8A", System.BitConverter.ToString(block).Replace("-", ""));
            ones.DecryptBytes(block);
            Assert.Equal("FFFFFFFFFFFFFFFF", System.BitConverter.ToString(block).Replace("-", ""));
        }

        [Fact]
        public void CbcTextRoundTripsAndDiffersEachTime()
        {
            var bf = new BlowFish("k3yW0rd!");
            string a = bf.Encrypt_CBC(@"\\server\share\job 1.t3d");
            string b = bf.Encrypt_CBC(@"\\server\share\job 1.t3d");
            Assert.NotEqual(a, b);
            Assert.Equal(@"\\server\share\job 1.t3d", bf.Decrypt_CBC(a, true));
            Assert.Equal(@"\\server\share\job 1.t3d", new BlowFish("k3yW0rd!").Decrypt_CBC(b, true));
        }

        [Fact]
        public void SecureStringTravelsEncryptedAndDecryptsWithTheKey()
        {
            // the callers' pattern (012/041): New SecureString(path, key) on one side, Decrypt(key) on the other
            var ss = new SecureString(@"\\srv\jobs", "abcdefgh");
            Assert.True(ss.isEncrypted);
            Assert.NotEqual(@"\\srv\jobs", ss.ToString());
            Assert.False(ss.Encrypt("abcdefgh"));
            Assert.True(ss.Decrypt("abcdefgh"));
            Assert.Equal(@"\\srv\jobs", ss.ToString());
            Assert.False(ss.Decrypt("abcdefgh"));
        }
    }
}
