// Replacement for the maker's controls library (EDSL.Controls): Security.BlowFish.BlowFish, the public Blowfish block cipher (64-bit blocks, CBC mode with a random IV, text in and hex text out).
using System;
using System.Numerics;
using System.Text;

namespace EDSL.Controls.Security.BlowFish
{
    public class BlowFish
    {
        private static uint[] piWords;
        private readonly uint[] p = new uint[18];
        private readonly uint[,] s = new uint[4, 256];
        private static readonly Random ivSource = new Random();

        /// <summary>Keys the cipher with the text's UTF-8 bytes (1 to 56 bytes are used).</summary>
        public BlowFish(string key) : this(Encoding.UTF8.GetBytes(key ?? "")) { }

        public BlowFish(byte[] key)
        {
            if (key == null || key.Length == 0) throw new ArgumentException("The key is empty.", nameof(key));
            var init = InitialWords();
            Array.Copy(init, p, 18);
            for (int b = 0; b < 4; b++)
                for (int i = 0; i < 256; i++) s[b, i] = init[18 + b * 256 + i];
            int k = 0;
            int len = Math.Min(key.Length, 56);
            for (int i = 0; i < 18; i++)
            {
                uint d = 0;
                for (int j = 0; j < 4; j++) { d = (d << 8) | key[k]; k = (k + 1) % len; }
                p[i] ^= d;
            }
            uint l = 0, r = 0;
            for (int i = 0; i < 18; i += 2) { EncryptBlock(ref l, ref r); p[i] = l; p[i + 1] = r; }
            for (int b = 0; b < 4; b++)
                for (int i = 0; i < 256; i += 2) { EncryptBlock(ref l, ref r); s[b, i] = l; s[b, i + 1] = r; }
        }

        /// <summary>Encrypts the text's UTF-8 bytes (zero-padded by 1 to 8 bytes to whole blocks) in CBC mode under a
        /// random IV; returns the IV and the cipher text as hex.</summary>
        public string Encrypt_CBC(string plainText)
        {
            if (plainText == null) return null;
            var data = Encoding.UTF8.GetBytes(plainText);
            var padded = new byte[(data.Length + 8) / 8 * 8];
            Array.Copy(data, padded, data.Length);
            var iv = new byte[8];
            lock (ivSource) ivSource.NextBytes(iv);
            var output = new byte[8 + padded.Length];
            Array.Copy(iv, output, 8);
            var prev = (byte[])iv.Clone();
            for (int off = 0; off < padded.Length; off += 8)
            {
                var block = new byte[8];
                for (int i = 0; i < 8; i++) block[i] = (byte)(padded[off + i] ^ prev[i]);
                EncryptBytes(block);
                Array.Copy(block, 0, output, 8 + off, 8);
                prev = block;
            }
            return ToHex(output);
        }

        /// <summary>Decrypts what Encrypt_CBC gave; <paramref name="trimPadding"/> drops the zero bytes that filled the last block.
        /// Under another key the padding or the text does not decode: EncryptionException or DecoderFallbackException.</summary>
        public string Decrypt_CBC(string cipherText, bool trimPadding)
        {
            if (cipherText == null) return null;
            var data = FromHex(cipherText);
            if (data.Length < 8 || data.Length % 8 != 0) throw new FormatException("The cipher text is not a whole number of blocks.");
            var prev = new byte[8];
            Array.Copy(data, prev, 8);
            var plain = new byte[data.Length - 8];
            for (int off = 8; off < data.Length; off += 8)
            {
                var block = new byte[8];
                Array.Copy(data, off, block, 0, 8);
                var cipher = (byte[])block.Clone();
                DecryptBytes(block);
                for (int i = 0; i < 8; i++) plain[off - 8 + i] = (byte)(block[i] ^ prev[i]);
                prev = cipher;
            }
            int n = plain.Length;
            if (n == 0 || plain[n - 1] != 0) throw new EncryptionException("The padding is invalid: the key does not fit.");
            if (trimPadding) while (n > 0 && plain[n - 1] == 0) n--;
            return new UTF8Encoding(false, true).GetString(plain, 0, n);
        }

        /// <summary>Encrypts one 8-byte block in place (big-endian halves).</summary>
        public void EncryptBytes(byte[] block)
        {
            uint l = ToUInt(block, 0), r = ToUInt(block, 4);
            EncryptBlock(ref l, ref r);
            FromUInt(l, block, 0); FromUInt(r, block, 4);
        }

        public void DecryptBytes(byte[] block)
        {
            uint l = ToUInt(block, 0), r = ToUInt(block, 4);
            DecryptBlock(ref l, ref r);
            FromUInt(l, block, 0); FromUInt(r, block, 4);
        }

        private uint F(uint x)
        {
            return ((s[0, x >> 24] + s[1, (x >> 16) & 0xff]) ^ s[2, (x >> 8) & 0xff]) + s[3, x & 0xff];
        }

        private void EncryptBlock(ref uint l, ref uint r)
        {
            for (int i = 0; i < 16; i++)
            {
                l ^= p[i];
                r ^= F(l);
                uint t = l; l = r; r = t;
            }
            { uint t = l; l = r; r = t; }
            r ^= p[16];
            l ^= p[17];
        }

        private void DecryptBlock(ref uint l, ref uint r)
        {
            for (int i = 17; i > 1; i--)
            {
                l ^= p[i];
                r ^= F(l);
                uint t = l; l = r; r = t;
            }
            { uint t = l; l = r; r = t; }
            r ^= p[1];
            l ^= p[0];
        }

        /// <summary>The cipher's 1042 starting words: the hexadecimal digits of pi after the point.</summary>
        private static uint[] InitialWords()
        {
            if (piWords != null) return piWords;
            const int words = 18 + 4 * 256;
            int bits = words * 32 + 64;
            // pi = 16 atan(1/5) - 4 atan(1/239), in fixed point with 'bits' fraction bits
            BigInteger one = BigInteger.One << (bits + 32);
            BigInteger pi = 16 * ArcTanInv(5, one) - 4 * ArcTanInv(239, one);
            pi >>= 32;
            BigInteger frac = pi - (3 * (BigInteger.One << bits));
            var result = new uint[words];
            for (int i = 0; i < words; i++)
            {
                int shift = bits - 32 * (i + 1);
                result[i] = (uint)((frac >> shift) & uint.MaxValue);
            }
            piWords = result;
            return result;
        }

        private static BigInteger ArcTanInv(int x, BigInteger one)
        {
            BigInteger x2 = x * x, term = one / x, sum = term;
            for (int k = 1; !term.IsZero; k++)
            {
                term /= x2;
                var t = term / (2 * k + 1);
                if (k % 2 == 1) sum -= t; else sum += t;
            }
            return sum;
        }

        private static uint ToUInt(byte[] b, int o) { return (uint)(b[o] << 24 | b[o + 1] << 16 | b[o + 2] << 8 | b[o + 3]); }

        private static void FromUInt(uint v, byte[] b, int o)
        {
            b[o] = (byte)(v >> 24); b[o + 1] = (byte)(v >> 16); b[o + 2] = (byte)(v >> 8); b[o + 3] = (byte)v;
        }

        private static string ToHex(byte[] data)
        {
            var sb = new StringBuilder(data.Length * 2);
            foreach (var b in data) sb.Append(b.ToString("X2"));
            return sb.ToString();
        }

        private static byte[] FromHex(string hex)
        {
            if (hex.Length % 2 != 0) throw new FormatException("The cipher text is not hexadecimal.");
            var data = new byte[hex.Length / 2];
            for (int i = 0; i < data.Length; i++) data[i] = Convert.ToByte(hex.Substring(2 * i, 2), 16);
            return data;
        }
    }
}
