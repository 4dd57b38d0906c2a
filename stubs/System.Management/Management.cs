/*
 * Stand-in for the WMI service (System.Management), whose queries throw under Mono. It answers
 * the few queries HardMonLib makes from Linux's files, in WMI's units:
 *   Win32_Battery        one instance per power_supply entry of type Battery; Name from model_name
 *   BatteryStatus        Voltage (mV), Charging, Discharging, ChargeRate and DischargeRate (mW)
 *   Win32_BaseBoard      Product from class/dmi/id/board_name, no instance when absent
 *   Win32_PhysicalMemory Capacity in bytes from MemTotal in /proc/meminfo
 * The folder that stands for /sys is read from the environment variable HARDMON_SYS_ROOT
 * (default /sys), so that a test or a try can give the machine a battery.
 */
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace System.Management
{
    public class ManagementObjectSearcher : IDisposable
    {
        public const string SysRootVariable = "HARDMON_SYS_ROOT";
        private readonly string className;

        public ManagementObjectSearcher(string queryString) : this(@"root\cimv2", queryString)
        {
        }

        /// <summary>
        /// The scope argument is ignored in this stub, so the class is taken from the query alone,
        /// whereas WMI looks the class up only in the given namespace.
        /// </summary>
        public ManagementObjectSearcher(string scope, string queryString)
        {
            Match match = Regex.Match(queryString, @"\bFROM\s+(\w+)", RegexOptions.IgnoreCase);
            if (!match.Success) throw new ArgumentException("Not a WQL query: " + queryString);
            className = match.Groups[1].Value;
        }

        public ManagementObjectCollection Get()
        {
            string sys = Environment.GetEnvironmentVariable(SysRootVariable);
            if (string.IsNullOrEmpty(sys)) sys = "/sys";
            switch (className.ToLowerInvariant())
            {
                case "win32_battery":
                    return new ManagementObjectCollection(Batteries(sys).Select(b => new ManagementObject(new Dictionary<string, object>
                    {
                        { "Name", ReadText(b, "model_name") }
                    })));
                case "batterystatus":
                    return new ManagementObjectCollection(Batteries(sys).Select(BatteryStatus));
                case "win32_baseboard":
                    string board = ReadText(Path.Combine(sys, "class", "dmi", "id"), "board_name");
                    return new ManagementObjectCollection(board == null ? new ManagementObject[0] : new[]
                    {
                        new ManagementObject(new Dictionary<string, object> { { "Product", board } })
                    });
                case "win32_physicalmemory":
                    string total = File.ReadAllLines("/proc/meminfo").FirstOrDefault(l => l.StartsWith("MemTotal:"));
                    return new ManagementObjectCollection(total == null ? new ManagementObject[0] : new[]
                    {
                        new ManagementObject(new Dictionary<string, object>
                        {
                            { "Capacity", ulong.Parse(Regex.Match(total, @"\d+").Value) * 1024UL }
                        })
                    });
                default:
                    // An unknown class throws NotSupportedException in this stub, where WMI raises
                    // a ManagementException with the code InvalidClass.
                    throw new NotSupportedException("Invalid class " + className);
            }
        }

        private static IEnumerable<string> Batteries(string sys)
        {
            string folder = Path.Combine(sys, "class", "power_supply");
            if (!Directory.Exists(folder)) return new string[0];
            return Directory.GetDirectories(folder).OrderBy(d => d).Where(d => ReadText(d, "type") == "Battery");
        }

        /// <summary>sysfs gives microvolts and microwatts; WMI gives millivolts and milliwatts.</summary>
        private static ManagementObject BatteryStatus(string battery)
        {
            string status = ReadText(battery, "status");
            long? voltage = ReadNumber(battery, "voltage_now");
            long? power = ReadNumber(battery, "power_now");
            bool charging = status == "Charging";
            bool discharging = status == "Discharging";
            int? rate = power.HasValue ? (int?)(power.Value / 1000) : null;
            return new ManagementObject(new Dictionary<string, object>
            {
                { "Voltage", voltage.HasValue ? (object)(uint)(voltage.Value / 1000) : null },
                { "Charging", charging },
                { "Discharging", discharging },
                { "ChargeRate", charging ? (object)rate : 0 },
                { "DischargeRate", discharging ? (object)rate : 0 }
            });
        }

        private static string ReadText(string folder, string name)
        {
            string file = Path.Combine(folder, name);
            return File.Exists(file) ? File.ReadAllText(file).Trim() : null;
        }

        private static long? ReadNumber(string folder, string name)
        {
            long value;
            string text = ReadText(folder, name);
            return long.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out value) ? value : (long?)null;
        }

        public void Dispose()
        {
        }
    }

    public class ManagementObjectCollection : IEnumerable, IDisposable
    {
        private readonly List<ManagementObject> items;

        internal ManagementObjectCollection(IEnumerable<ManagementObject> items)
        {
            this.items = items.ToList();
        }

        public int Count { get { return items.Count; } }

        public IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }

        public void Dispose()
        {
        }
    }

    public class ManagementObject
    {
        private readonly Dictionary<string, object> properties;

        internal ManagementObject(Dictionary<string, object> properties)
        {
            this.properties = properties;
        }

        public object this[string propertyName]
        {
            get
            {
                object value;
                // A missing property throws ArgumentException in this stub, whereas WMI throws a
                // ManagementException with the code NotFound.
                if (!properties.TryGetValue(propertyName, out value))
                    throw new ArgumentException("Not found: " + propertyName);
                return value;
            }
        }
    }
}
