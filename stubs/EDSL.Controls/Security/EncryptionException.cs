// Replacement for the maker's controls library (EDSL.Controls): Security.EncryptionException, raised when an object cannot be encrypted or decrypted.
using System;

namespace EDSL.Controls.Security
{
    [Serializable]
    public class EncryptionException : Exception
    {
        public EncryptionException() { }
        public EncryptionException(string message) : base(message) { }
        public EncryptionException(string message, Exception inner) : base(message, inner) { }
    }
}
