// Stands in for NetOffice.NetOfficeException of the NetOffice core assembly.
using System;

namespace NetOffice
{
    /// <summary>The error an automation call reports.</summary>
    [Serializable]
    public class NetOfficeException : Exception
    {
        public NetOfficeException() { }
        public NetOfficeException(string message) : base(message) { }
        public NetOfficeException(string message, Exception innerException) : base(message, innerException) { }
    }
}
