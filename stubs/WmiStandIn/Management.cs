// A stand-in for System.Management (WMI): Mono's build throws NotImplementedException and Windows' WMI
// service is not here. It has only the members that WelteTor's ShareSub.GetOSBit calls, and answers a
// query "select ... from Win32_Processor" with one processor of the running machine, whose AddressWidth is
// the width in bits of its operating system.
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;

namespace System.Management
{
    public class ConnectionOptions { }

    public class ManagementScope
    {
        public ManagementScope(string path, ConnectionOptions options) { }
    }

    public class ObjectQuery
    {
        public ObjectQuery(string queryString) { QueryString = queryString; }
        public string QueryString { get; }
    }

    public class ManagementObjectSearcher
    {
        static readonly Dictionary<string, object> Processor = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            ["AddressWidth"] = (ushort)(Environment.Is64BitOperatingSystem ? 64 : 32),
        };
        readonly ObjectQuery query;

        public ManagementObjectSearcher(ManagementScope scope, ObjectQuery query) { this.query = query; }

        /// <summary>The instances of the class the query names, holding the properties it selects.</summary>
        public ManagementObjectCollection Get()
        {
            var m = Regex.Match(query.QueryString, @"^\s*select\s+(.+?)\s+from\s+(\w+)\s*$", RegexOptions.IgnoreCase);
            var found = new List<ManagementObject>();
            if (m.Success && m.Groups[2].Value.Equals("Win32_Processor", StringComparison.OrdinalIgnoreCase))
            {
                var names = m.Groups[1].Value.Trim() == "*" ? Processor.Keys : m.Groups[1].Value.Split(',').Select(n => n.Trim());
                found.Add(new ManagementObject(names.ToDictionary(n => n, n => Processor[n], StringComparer.OrdinalIgnoreCase)));
            }
            return new ManagementObjectCollection(found);
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        readonly List<ManagementObject> objects;
        internal ManagementObjectCollection(List<ManagementObject> objects) { this.objects = objects; }
        public IEnumerator GetEnumerator() => objects.GetEnumerator();
    }

    public class ManagementObject
    {
        readonly Dictionary<string, object> properties;
        internal ManagementObject(Dictionary<string, object> properties) { this.properties = properties; }
        public object this[string propertyName] => properties[propertyName];
    }
}
