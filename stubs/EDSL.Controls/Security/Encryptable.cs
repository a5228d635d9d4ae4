// Replacement for the maker's controls library (EDSL.Controls): Security.Encryptable, the base of objects whose fields travel encrypted with BlowFish.
using System;
using System.Runtime.Serialization;

namespace EDSL.Controls.Security
{
    [DataContract]
    public abstract class Encryptable : IDisposable
    {
        /// <summary>True while the fields hold cipher text.</summary>
        [DataMember]
        public bool isEncrypted { get; set; }

        /// <summary>Encrypts the fields when <see cref="isEncrypted"/> is False, decrypts them when it is True.</summary>
        public abstract void EncryptionImplementation(BlowFish.BlowFish bfish);

        /// <summary>Encrypts with a key; False when the object is already encrypted or encryption fails.</summary>
        public bool Encrypt(string key)
        {
            return Encrypt(new BlowFish.BlowFish(key));
        }

        public bool Encrypt(BlowFish.BlowFish bfish)
        {
            if (isEncrypted) return false;
            try { EncryptionImplementation(bfish); }
            catch (EncryptionException) { return false; }
            isEncrypted = true;
            return true;
        }

        /// <summary>Decrypts with a key; False when the object is not encrypted or the key does not fit.</summary>
        public bool Decrypt(string key)
        {
            var bfish = new BlowFish.BlowFish(key);
            try { return Decrypt(bfish); }
            catch (Exception ex) when (ex is EncryptionException || ex is FormatException || ex is ArgumentException)
            {
                return false;
            }
        }

        /// <summary>Decrypts with a cipher (an object holding others decrypts them so); a key that does not fit throws, so the holder fails as a whole.</summary>
        public bool Decrypt(BlowFish.BlowFish bfish)
        {
            if (!isEncrypted) return false;
            EncryptionImplementation(bfish);
            isEncrypted = false;
            return true;
        }

        protected virtual void Dispose(bool disposing) { }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }
    }
}
