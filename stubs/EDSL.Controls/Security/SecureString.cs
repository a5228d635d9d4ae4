// Replacement for the maker's controls library (EDSL.Controls): Security.SecureString, a text value that travels encrypted with BlowFish.
using System.Runtime.Serialization;

namespace EDSL.Controls.Security
{
    [DataContract]
    public class SecureString : Encryptable
    {
        [DataMember]
        private string value;

        public SecureString() { }

        public SecureString(string value) { this.value = value; }

        /// <summary>Holds <paramref name="value"/> encrypted with <paramref name="key"/>.</summary>
        public SecureString(string value, string key) : this(value) { Encrypt(key); }

        public override void EncryptionImplementation(BlowFish.BlowFish bfish)
        {
            value = isEncrypted ? bfish.Decrypt_CBC(value, true) : bfish.Encrypt_CBC(value);
        }

        /// <summary>The value (cipher text while encrypted).</summary>
        public override string ToString() { return value; }
    }
}
