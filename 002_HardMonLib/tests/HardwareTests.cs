/*
 * These tests run the Hardware class against this machine's /proc files, a temporary /sys tree
 * named by the HARDMON_SYS_ROOT environment variable, and a temporary battery report file. Each
 * test builds a Hardware, reads its tree through Board and Category, and checks node names and
 * formatted values. Board and Category hold the expected shape: one System root, one Mainboard
 * under it, and hardware nodes under that whose children are sensor categories. Tests that set the
 * variable or write the report clear and delete them in finally blocks. This keeps later Hardware
 * instances reading the real root. Every test disposes its Hardware instances at the end.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.NetworkInformation;
using System.Text.RegularExpressions;
using System.Threading;
using HardMonLib;
using Xunit;
using static HardMonLib.Hardware;

namespace HardMonLib.Tests
{
    public class HardwareTests
    {
        /// <summary>
        /// Every call runs GetAllHardwareData again. So a test that changes files and then calls
        /// Board again depends on that call building the tree anew.
        /// </summary>
        internal static HardwareNode Board(Hardware hardware)
        {
            List<HardwareNode> tree = hardware.GetAllHardwareData();
            HardwareNode system = Assert.Single(tree);
            Assert.Equal("System", system.HardwareType);
            // Assert.IsType needs the exact type HardwareNode, not a subclass. Assert.Single fails
            // if the System node has no children or more than one.
            HardwareNode board = Assert.IsType<HardwareNode>(Assert.Single(system.Children));
            Assert.Equal("Mainboard", board.HardwareType);
            return board;
        }

        internal static SensorCategoryNode Category(HardwareNode node, string name)
        {
            // Cast throws InvalidCastException if any child is not a SensorCategoryNode, so this
            // fits only nodes whose children are all categories. Single throws if the name is
            // missing or appears twice.
            return node.Children.Cast<SensorCategoryNode>().Single(c => c.CategoryName == name);
        }

        [Fact]
        public void TreeHoldsCpuClocksAndLoadsAndRam()
        {
            Hardware hardware = new Hardware();
            HardwareNode board = Board(hardware);
            HardwareNode cpu = board.Children.Cast<HardwareNode>().First(n => n.HardwareType == "CPU");
            // Assert.All passes on an empty list, so this line does not require any clock sensor.
            // It only requires that any clocks present end in " MHz".
            Assert.All(Category(cpu, "Clocks").Children, s => Assert.EndsWith(" MHz", s.Value));
            Assert.Contains(Category(cpu, "Loads").Children, s => s.SensorName == "Total");
            // The expected names are "Total" and "Core #1", with no "CPU" in front of them.
            Assert.Contains(Category(cpu, "Loads").Children, s => s.SensorName == "Core #1");
            Assert.Contains(board.Children.Cast<HardwareNode>(), n => n.HardwareType == "RAM");
            hardware.Dispose();
        }

        [Fact]
        public void CpuLoadIsComputedFromWorkBetweenCalls()
        {
            Hardware hardware = new Hardware();
            // This first read uses up the interval since construction. The spin loop below then
            // keeps one core busy for 500 ms, so the next read's total load stays above 0.1 even
            // on a wide machine: one busy core out of 64 is about 1.6 %.
            hardware.GetAllHardwareData();
            Stopwatch watch = Stopwatch.StartNew();
            double sink = 0;
            while (watch.ElapsedMilliseconds < 500) sink += System.Math.Sqrt(watch.ElapsedTicks);
            HardwareNode cpu = Board(hardware).Children.Cast<HardwareNode>().First(n => n.HardwareType == "CPU");
            SensorNode total = Category(cpu, "Loads").Children.Single(s => s.SensorName == "Total");
            Assert.EndsWith(" %", total.Value);
            double load = double.Parse(total.Value.Replace(" %", ""));
            Assert.InRange(load, 0.1, 100);
            // Reading sink here gives the spin loop's work a result that an assertion depends on.
            Assert.True(sink > 0);
            hardware.Dispose();
        }
        /// <summary>A made-up /sys with one battery BAT0 and a board name, handed to the WMI stand-in.</summary>
        private static string MadeUpSys(string status)
        {
            // The GUID in "N" format gives a unique folder name for each call, so tests that each
            // build a tree do not share files.
            string sys = Path.Combine(Path.GetTempPath(), "hardmon-sys-" + Guid.NewGuid().ToString("N"));
            string battery = Directory.CreateDirectory(Path.Combine(sys, "class", "power_supply", "BAT0")).FullName;
            // An AC supply of type Mains sits beside BAT0. BatteryOf requires exactly one Battery
            // node, so the test expects only the Battery-typed entry to be shown.
            Directory.CreateDirectory(Path.Combine(sys, "class", "power_supply", "AC"));
            File.WriteAllText(Path.Combine(sys, "class", "power_supply", "AC", "type"), "Mains\n");
            File.WriteAllText(Path.Combine(battery, "type"), "Battery\n");
            File.WriteAllText(Path.Combine(battery, "model_name"), "TestCell\n");
            File.WriteAllText(Path.Combine(battery, "status"), status + "\n");
            // Linux power_supply files give microvolts and microwatts. 12345000 µV is 12.345 V,
            // expected as "12.3V", and 15500000 µW is expected as "15.50W".
            File.WriteAllText(Path.Combine(battery, "voltage_now"), "12345000\n");
            File.WriteAllText(Path.Combine(battery, "power_now"), "15500000\n");
            Directory.CreateDirectory(Path.Combine(sys, "class", "dmi", "id"));
            File.WriteAllText(Path.Combine(sys, "class", "dmi", "id", "board_name"), "TestBoard\n");
            return sys;
        }

        private static HardwareNode BatteryOf(HardwareNode board)
        {
            // Single fails if there is no Battery node under the board or more than one.
            return board.Children.Cast<HardwareNode>().Single(n => n.HardwareType == "Battery");
        }

        private static string Row(HardwareNode battery, string name)
        {
            return Category(battery, "Battery Info").Children.Single(s => s.SensorName == name).Value;
        }

        [Fact]
        public void BatteryRowsAreComputedFromThePowerSupplyFiles()
        {
            string sys = MadeUpSys("Discharging");
            // The variable is set before new Hardware(), and HasBattery is asserted right after
            // construction, so the root must be in place when the constructor runs.
            Environment.SetEnvironmentVariable("HARDMON_SYS_ROOT", sys);
            try
            {
                Hardware hardware = new Hardware();
                Assert.True(hardware.HasBattery);
                HardwareNode board = Board(hardware);
                Assert.Equal("TestBoard", board.Name);
                HardwareNode battery = BatteryOf(board);
                // No battery report exists here, so the manufacturer part of the name is expected
                // to be "N/A"; compare "Acme TestCell" in the next test.
                Assert.Equal("N/A TestCell", battery.Name);
                Assert.Equal("12.3V", Row(battery, "Voltage"));
                Assert.Equal("15.50W", Row(battery, "Discharge rate"));
                // The rate that does not match the current status is expected to show "-".
                Assert.Equal("-", Row(battery, "Charge rate"));

                // Only the status file changes, on the same Hardware. The next Board call must
                // read it again, and the 15.50W moves from the discharge row to the charge row.
                File.WriteAllText(Path.Combine(sys, "class", "power_supply", "BAT0", "status"), "Charging\n");
                battery = BatteryOf(Board(hardware));
                Assert.Equal("15.50W", Row(battery, "Charge rate"));
                Assert.Equal("-", Row(battery, "Discharge rate"));
                hardware.Dispose();
            }
            finally
            {
                // Clearing the variable in finally, even when an assert fails, keeps later
                // Hardware instances from reading the deleted folder.
                Environment.SetEnvironmentVariable("HARDMON_SYS_ROOT", null);
                Directory.Delete(sys, true);
            }
        }

        [Fact]
        public void BatteryReportGivesManufacturerChemistryCapacitiesAndHealth()
        {
            string sys = MadeUpSys("Discharging");
            // The report is written as temp.h in the application's base directory. The battery
            // name "Acme TestCell" shows the Hardware reads it from there.
            string report = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp.h");
            File.WriteAllText(report, "<table>" +
                "<tr><td><span class=\"label\">MANUFACTURER</span></td><td>Acme</td></tr>" +
                "<tr><td><span class=\"label\">CHEMISTRY</span></td><td>LION</td></tr>" +
                "<tr><td><span class=\"label\">DESIGN CAPACITY</span></td><td>48,000 mWh</td></tr>" +
                "<tr><td><span class=\"label\">FULL CHARGE CAPACITY</span></td><td>45,120 mWh</td></tr></table>");
            Environment.SetEnvironmentVariable("HARDMON_SYS_ROOT", sys);
            try
            {
                Hardware hardware = new Hardware();
                HardwareNode battery = BatteryOf(Board(hardware));
                Assert.Equal("Acme TestCell", battery.Name);
                Assert.Equal("Acme", Row(battery, "Manufacturer"));
                Assert.Equal("Lithium Ion", Row(battery, "Chemistry"));
                // Design capacity is expected exactly as the report wrote it, with its thousands
                // separator. Full charge is expected as a plain number, 45120.
                Assert.Equal("48,000 mWh", Row(battery, "Design Capacity"));
                Assert.Equal("45120 mWh", Row(battery, "Full Charge Capacity"));
                // Health is 45120 / 48000 = 0.94, shown as "94.00 %". ToString uses the current
                // culture, so the expected decimal separator matches the machine's.
                Assert.Equal(94.0.ToString("0.00") + " %", Row(battery, "Health"));

                // Full charge is raised above design capacity for the next read on the same
                // Hardware.
                File.WriteAllText(report, File.ReadAllText(report).Replace("45,120", "52,000"));
                battery = BatteryOf(Board(hardware));
                // The shown full charge is expected to stop at the design value of 48000. Health
                // is expected from the report's 52000: 52000 / 48000 = 1.0833, shown as "108.33
                // %".
                Assert.Equal("48000 mWh", Row(battery, "Full Charge Capacity"));
                Assert.Equal(108.33.ToString("0.00") + " %", Row(battery, "Health"));
                hardware.Dispose();
            }
            finally
            {
                Environment.SetEnvironmentVariable("HARDMON_SYS_ROOT", null);
                // The report is deleted in finally because it sits in the shared base directory.
                // Left behind, it would change battery names in other tests, such as the "N/A
                // TestCell" expectation.
                File.Delete(report);
                Directory.Delete(sys, true);
            }
        }

        [Fact]
        public void TotalRamIsComputedFromMemTotal()
        {
            string memTotal = File.ReadAllLines("/proc/meminfo").First(l => l.StartsWith("MemTotal:"));
            // A line such as "MemTotal:   16318912 kB" splits into "MemTotal:", "16318912" and
            // "kB". Element 1 is kilobytes, and 16318912 / 1024 / 1024 gives "15.56 GB".
            double kilobytes = double.Parse(memTotal.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries)[1], CultureInfo.InvariantCulture);
            Hardware hardware = new Hardware();
            HardwareNode ram = Board(hardware).Children.Cast<HardwareNode>().Single(n => n.HardwareType == "RAM");
            SensorNode total = Category(ram, "Memory").Children.Single(s => s.SensorName == "Total RAM");
            Assert.Equal((kilobytes / 1024 / 1024).ToString("0.00") + " GB", total.Value);
            hardware.Dispose();
        }

        /// <summary>
        /// The handler is attached before the start call, so an early event is not missed. The URL
        /// is written before Set and read only after WaitOne returns, which can take up to 10
        /// seconds.
        /// </summary>
        private static string StartedServerUrl(Hardware hardware)
        {
            string started = null;
            ManualResetEvent raised = new ManualResetEvent(false);
            hardware.OnWebServerStarted += url => { started = url; raised.Set(); };
            // Port 8080 is only the requested port. The test reads the actual port from the URL
            // the event passes.
            hardware.StartWebServerAsync(8080);
            Assert.True(raised.WaitOne(10000), "OnWebServerStarted was not raised");
            return started;
        }

        [Fact]
        public void WebServerServesDashboardAndApiOnAFreePortAndNotFoundElsewhere()
        {
            Hardware first = new Hardware();
            // The second instance is later asked for the same port, 8080, while the first still
            // holds it.
            Hardware second = new Hardware();
            try
            {
                string url = StartedServerUrl(first);
                Assert.Matches(@"^http://localhost:\d+/$", url);
                WebClient client = new WebClient();
                string page = client.DownloadString(url);
                Assert.Contains("<table id='t'>", page);
                Assert.Contains("x.open('GET','/api?t='", page);
                HardwareNode cpu = Board(first).Children.Cast<HardwareNode>().First(n => n.HardwareType == "CPU");
                // Board has already read once. This request and the one after 200 ms add more
                // readings, so min and max have a chance to differ before the regex check.
                client.DownloadString(url + "api");
                Thread.Sleep(200);
                string json = client.DownloadString(url + "api");
                Assert.StartsWith("[{", json);
                // The CPU object is expected to open with its Clocks group, whose first sensor has
                // id "s0".
                Assert.Contains("{\"name\":\"" + cpu.Name + "\",\"groups\":{\"Clocks\":[{\"id\":\"s0\"", json);
                Assert.Contains("],\"Loads\":[{", json);
                // after several readings some sensor's lowest and highest differ
                MatchCollection readings = Regex.Matches(json, "\"min\":\"([^\"]+)\",\"max\":\"([^\"]+)\"");
                Assert.Contains(readings.Cast<Match>(), m => m.Groups[1].Value != m.Groups[2].Value);
                // WebClient.DownloadString throws a WebException on an HTTP error status. So an
                // unknown path is expected to return a success status with the body text "404".
                Assert.Equal("404", client.DownloadString(url + "other"));

                string moved = StartedServerUrl(second);
                // The second server, unable to take the first's port, is expected to pick a higher
                // one.
                Assert.True(new Uri(moved).Port > new Uri(url).Port, moved + " should follow " + url);
                // The upper-case "API" with a query string is expected to give the same JSON as
                // "/api".
                Assert.Contains("\"groups\":{", client.DownloadString(moved + "API?t=1"));
            }
            finally
            {
                // Both instances are disposed in finally so their servers stop even when an assert
                // fails.
                first.Dispose();
                second.Dispose();
            }
        }

        [Fact]
        public void ActiveInterfacesGetDownloadAndUploadSpeedRowsAndLoopbackNone()
        {
            NetworkInterface[] interfaces = NetworkInterface.GetAllNetworkInterfaces();
            // First throws if the machine has no up, non-loopback interface or no loopback
            // interface. The test needs both.
            NetworkInterface active = interfaces.First(i => i.OperationalStatus == OperationalStatus.Up && i.NetworkInterfaceType != NetworkInterfaceType.Loopback);
            NetworkInterface loopback = interfaces.First(i => i.NetworkInterfaceType == NetworkInterfaceType.Loopback);
            Hardware hardware = new Hardware();
            Thread.Sleep(200);
            List<HardwareNode> network = Board(hardware).Children.Cast<HardwareNode>().Where(n => n.HardwareType == "Network").ToList();
            // Network nodes are matched to interfaces by Description. Single needs exactly one
            // node with that name.
            HardwareNode node = network.Single(n => n.Name == active.Description);
            List<SensorNode> speeds = Category(node, "Network Speed").Children;
            // Exactly these two rows are expected, in this order: download first, then upload.
            Assert.Equal(new[] { "Download Speed", "Upload Speed" }, speeds.Select(s => s.SensorName));
            // The pattern is digits, a dot or comma for the culture's decimal separator, two
            // decimals, a space and a unit, for example "0.00 bps" or "1,25 Mbps". Both the
            // current value and Max must match it.
            string rate = @"^\d+[.,]\d\d (bps|Kbps|Mbps|Gbps)$";
            Assert.All(speeds, s => { Assert.Matches(rate, s.Value); Assert.Matches(rate, s.Max); });
            Assert.DoesNotContain(network, n => n.Name == loopback.Description);
            hardware.Dispose();
        }
    }
}
