// Stands in for NetTools.IPAddressRange of the IPAddressRange package, which no registry serves here:
// only the members the project calls (Parse of a CIDR block or a single address, Contains).
using System;
using System.Net;

namespace NetTools
{
    public class IPAddressRange
    {
        public IPAddress Begin { get; }
        public IPAddress End { get; }

        public IPAddressRange(IPAddress begin, IPAddress end)
        {
            Begin = begin;
            End = end;
        }

        /// <summary>
        /// Accepts only a single address or an address with a CIDR prefix; a begin-end range, or a
        /// dotted mask after the slash, throws FormatException here, while the IPAddressRange
        /// package parses both.
        /// </summary>
        public static IPAddressRange Parse(string ipRangeString)
        {
            if (ipRangeString == null) throw new ArgumentNullException(nameof(ipRangeString));
            string[] parts = ipRangeString.Trim().Split('/');
            IPAddress address = IPAddress.Parse(parts[0]);
            byte[] bytes = address.GetAddressBytes();
            int prefix = parts.Length > 1 ? int.Parse(parts[1]) : bytes.Length * 8;
            if (prefix < 0 || prefix > bytes.Length * 8) throw new FormatException(ipRangeString);

            byte[] first = (byte[])bytes.Clone();
            byte[] last = (byte[])bytes.Clone();
            for (int i = 0; i < bytes.Length; i++)
            {
                int bits = Math.Max(0, Math.Min(8, prefix - i * 8));
                byte mask = (byte)(0xFF << (8 - bits));
                first[i] = (byte)(bytes[i] & mask);
                last[i] = (byte)(bytes[i] | (byte)~mask);
            }
            return new IPAddressRange(new IPAddress(first), new IPAddress(last));
        }

        public bool Contains(IPAddress ipaddress)
        {
            byte[] value = ipaddress.GetAddressBytes();
            byte[] first = Begin.GetAddressBytes();
            byte[] last = End.GetAddressBytes();
            if (value.Length != first.Length) return false;
            return Compare(first, value) <= 0 && Compare(value, last) <= 0;
        }

        private static int Compare(byte[] a, byte[] b)
        {
            for (int i = 0; i < a.Length; i++)
            {
                if (a[i] != b[i]) return a[i].CompareTo(b[i]);
            }
            return 0;
        }
    }
}
