using System;

namespace LocalCaching
{
    /// <summary>Freshness of a cached entry: when it was stored and which version it holds.</summary>
    public class DateAndVersion
    {
        public DateAndVersion(DateTime timestamp, string version) { Timestamp = timestamp; Version = version; }

        public DateTime Timestamp { get; private set; }

        public string Version { get; private set; }
    }
}
