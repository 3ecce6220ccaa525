// Stand-in for Logos.Utility's GuidUtility: name-based GUIDs per RFC 4122 section 4.3 (version 5
// with SHA-1 by default, version 3 with MD5), so one name in one namespace always gives one GUID.
using System;
using System.Security.Cryptography;
using System.Text;

namespace Logos.Utility
{
    public static class GuidUtility
    {
        /// <summary>The RFC 4122 namespace for URLs.</summary>
        public static readonly Guid UrlNamespace = new Guid("6ba7b811-9dad-11d1-80b4-00c04fd430c8");

        public static Guid Create(Guid namespaceId, string name, int version = 5)
        {
            if (name == null) throw new ArgumentNullException("name");
            if (version != 3 && version != 5) throw new ArgumentOutOfRangeException("version");
            byte[] ns = ToNetworkOrder(namespaceId.ToByteArray());
            byte[] nameBytes = Encoding.UTF8.GetBytes(name);
            byte[] input = new byte[ns.Length + nameBytes.Length];
            Buffer.BlockCopy(ns, 0, input, 0, ns.Length);
            Buffer.BlockCopy(nameBytes, 0, input, ns.Length, nameBytes.Length);
            byte[] hash;
            using (HashAlgorithm algorithm = version == 3 ? (HashAlgorithm)MD5.Create() : SHA1.Create())
                hash = algorithm.ComputeHash(input);
            byte[] g = new byte[16];
            Array.Copy(hash, g, 16);
            g[6] = (byte)((g[6] & 0x0F) | (version << 4));
            g[8] = (byte)((g[8] & 0x3F) | 0x80);
            return new Guid(ToNetworkOrder(g));
        }

        /// <summary>Swaps the first three fields between .NET's little-endian layout and network order.</summary>
        static byte[] ToNetworkOrder(byte[] b)
        {
            Array.Reverse(b, 0, 4);
            Array.Reverse(b, 4, 2);
            Array.Reverse(b, 6, 2);
            return b;
        }
    }
}
