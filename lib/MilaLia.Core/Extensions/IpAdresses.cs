using System.Net;

namespace MilaLia.Core.Extensions
{
    public static class IpAdresses
    {
        /// <summary>Whether the address lies from start to end, both included (IPv4 or IPv6, all three of one kind); false when any of them is no address.</summary>
        public static bool IpAddressIsInRange(string ip, string start, string end)
        {
            IPAddress address, first, last;
            if (!IPAddress.TryParse(ip?.Trim(), out address) || !IPAddress.TryParse(start?.Trim(), out first) || !IPAddress.TryParse(end?.Trim(), out last))
                return false;
            if (address.AddressFamily != first.AddressFamily || address.AddressFamily != last.AddressFamily) return false;
            return Compare(address, first) >= 0 && Compare(address, last) <= 0;
        }

        private static int Compare(IPAddress a, IPAddress b)
        {
            byte[] x = a.GetAddressBytes(), y = b.GetAddressBytes();
            for (var i = 0; i < x.Length; i++)
                if (x[i] != y[i]) return x[i].CompareTo(y[i]);
            return 0;
        }
    }
}
