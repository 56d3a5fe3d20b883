// Stands in for Inter.Common.Encryptor and Inter.Common.RandomCode of the Inter framework:
// digests, the Triple-DES decryption of parameters sent with the shared Key, random codes.
using System;
using System.Security.Cryptography;
using System.Text;

namespace Inter.Common
{
    public static class Encryptor
    {
        public enum HashType { MD5, SHA1, TripleDESCrypto }

        /// <summary>
        /// Every option gives the MD5 digest as 32 lower-case hex digits: the callers store and
        /// compare hashes made with different options (the member page Bit32, the password page
        /// EncodeToLower, the import Cypher, the script logins NET_P), so one form lets them meet.
        /// </summary>
        public enum Md5Option { NET_P, Cypher, EncodeToLower, Bit32 }

        /// <summary>Shared key of TripleDESCrypto.</summary>
        public static string Key { get; set; }

        public static string Md5Hash(string s, Md5Option option)
        {
            using (var md5 = MD5.Create())
                return Hex(md5.ComputeHash(Encoding.UTF8.GetBytes(s ?? string.Empty)));
        }

        /// <summary>MD5, SHA1: the hex digest; TripleDESCrypto: the text that s (Base64) holds, decrypted with Key, or "" when it holds none.</summary>
        public static string HashPassword(string s, HashType type)
        {
            byte[] data = Encoding.UTF8.GetBytes(s ?? string.Empty);
            switch (type)
            {
                case HashType.MD5:
                    using (var md5 = MD5.Create()) return Hex(md5.ComputeHash(data));
                case HashType.SHA1:
                    using (var sha = SHA1.Create()) return Hex(sha.ComputeHash(data));
                default:
                    return Decrypt(s);
            }
        }

        static string Decrypt(string s)
        {
            try
            {
                using (var md5 = MD5.Create())
                using (var des = TripleDES.Create())
                {
                    des.Key = md5.ComputeHash(Encoding.UTF8.GetBytes(Key ?? string.Empty));
                    des.Mode = CipherMode.ECB;
                    des.Padding = PaddingMode.PKCS7;
                    byte[] cipher = Convert.FromBase64String(s ?? string.Empty);
                    using (ICryptoTransform t = des.CreateDecryptor())
                        return Encoding.UTF8.GetString(t.TransformFinalBlock(cipher, 0, cipher.Length));
                }
            }
            catch (FormatException) { return string.Empty; }
            catch (CryptographicException) { return string.Empty; }
        }

        static string Hex(byte[] hash)
        {
            var sb = new StringBuilder(hash.Length * 2);
            foreach (byte b in hash) sb.Append(b.ToString("x2"));
            return sb.ToString();
        }
    }

    public static class RandomCode
    {
        /// <summary>Letters and digits.</summary>
        public const string mixchar = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789";

        /// <summary>A code of length characters drawn from chars.</summary>
        public static string Create(int length, string chars)
        {
            var bytes = new byte[length];
            using (var rng = RandomNumberGenerator.Create()) rng.GetBytes(bytes);
            var sb = new StringBuilder(length);
            foreach (byte b in bytes) sb.Append(chars[b % chars.Length]);
            return sb.ToString();
        }
    }
}
