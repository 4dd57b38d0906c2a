/*
 * Collects readings from OpenHardwareMonitor, the .NET network interface counters, WMI and the
 * Windows power status, and turns them into a tree of formatted strings: one machine node holding
 * one mainboard node, which holds CPU, GPU, RAM, disk, battery and network entries.
 * GetAllHardwareData rebuilds that tree on each call. Network speeds come from the difference
 * between the current byte counters and the snapshot and time stored by the previous call or by
 * the constructor. Peak speeds build up in per-interface dictionaries. A background HttpListener
 * serves an HTML page at "/" and the same tree as JSON at "/api", and the page's script polls the
 * JSON once a second; Dispose stops the listener before closing the OpenHardwareMonitor computer.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Management;
using System.Net;
using System.Net.NetworkInformation;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using OpenHardwareMonitor.Hardware;

namespace HardMonLib
{
    /// <summary>
    /// Holds one open OpenHardwareMonitor Computer for its whole life. Its sensor readings and the
    /// network snapshot are shared by every caller of GetAllHardwareData, including the web request
    /// thread through GetWebJSON.
    /// </summary>
    public class Hardware
    {
        /// <summary>
        /// Opened in the constructor, then closed and set to null in Dispose, so sensor reads
        /// belong before Dispose.
        /// </summary>
        private Computer computer;
        /// <summary>
        /// Byte counters from the previous sample, one entry per interface that was up, paired with
        /// lastUpdateTime to turn counter differences into per-second rates; both are replaced at
        /// the end of each network pass in GetAllHardwareData.
        /// </summary>
        private List<InterfaceStats> lastNetworkStats;
        private DateTime lastUpdateTime;
        /// <summary>
        /// Set once by CheckHardwareAvailability; InitializeNetworkStats clears it on failure,
        /// which turns off the network section for the rest of the object's life.
        /// </summary>
        private bool hasNetworkHardware;
        /// <summary>
        /// True when WMI reported at least one Win32_Battery instance at construction; it gates the
        /// whole battery section and is exposed through HasBattery.
        /// </summary>
        private bool hasBatteryHardware;
        private HttpListener webServer;
        private Thread webServerThread;
        /// <summary>
        /// Loop flag for HandleWebRequest; StopWebServer clears it before stopping the listener.
        /// </summary>
        private bool webServerRunning;
        /// <summary>
        /// Port actually bound, as chosen by GetFreeWebPort; GetWebServerURL reports it.
        /// </summary>
        private int webServerPort;
        /// <summary>
        /// Flat list of top-level hardware items and their direct sub-hardware, rebuilt by
        /// RefreshWebHardware on each request.
        /// </summary>
        private List<IHardware> webHardwareList;
        public delegate void OnWebServerStartedEventHandler(string url);
        /// <summary>
        /// Highest download and upload rates seen per interface id, in bytes per second, kept from
        /// construction onward and shown as each speed sensor's max.
        /// </summary>
        private Dictionary<string, double> maxDownloadSpeeds;
        private Dictionary<string, double> maxUploadSpeeds;
        private int maxChargeRate;
        private int maxDischargeRate;
        /// <summary>
        /// Path of an HTML battery report named temp.h in the application base directory; it is
        /// only read here, and when it is absent the battery details parsed from it are left out.
        /// </summary>
        private string batteryReportPath;

        /// <summary>
        /// Raised once from StartWebServerThread with the server URL.
        /// </summary>
        public event OnWebServerStartedEventHandler OnWebServerStarted;

        public bool HasBattery
        {
            get
            {
                return this.hasBatteryHardware;
            }
        }

        /// <summary>
        /// Sets defaults and opens the OpenHardwareMonitor computer with the CPU, GPU, RAM, disk,
        /// mainboard and fan controller groups enabled. It then probes for network and battery
        /// hardware and takes the first network counter snapshot, so the very first
        /// GetAllHardwareData call can already compute a rate.
        /// </summary>
        public Hardware()
        {
            this.hasNetworkHardware = false;
            this.hasBatteryHardware = false;
            this.webServerRunning = false;
            this.webServerPort = 8080;
            this.webHardwareList = new List<IHardware>();
            this.maxChargeRate = 0;
            this.maxDischargeRate = 0;
            this.batteryReportPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "temp.h");

            this.computer = new Computer();
            this.computer.CPUEnabled = true;
            this.computer.GPUEnabled = true;
            this.computer.RAMEnabled = true;
            this.computer.HDDEnabled = true;
            this.computer.MainboardEnabled = true;
            this.computer.FanControllerEnabled = true;

            this.maxDownloadSpeeds = new Dictionary<string, double>();
            this.maxUploadSpeeds = new Dictionary<string, double>();

            this.computer.Open();
            
            // Start time of the first rate interval; the baseline snapshot taken just below is
            // measured against it.
            this.lastUpdateTime = DateTime.Now;
            this.lastNetworkStats = new List<InterfaceStats>();
            
            this.CheckHardwareAvailability();
            
            // The baseline is only taken when a non-loopback interface exists; otherwise
            // lastNetworkStats stays empty.
            if (this.hasNetworkHardware)
            {
                this.InitializeNetworkStats();
            }
        }
        
        /// <summary>
        /// Probes only once, at construction; neither flag is checked again, so hardware that
        /// appears later is not picked up by GetAllHardwareData.
        /// </summary>
        private void CheckHardwareAvailability()
        {
            try
            {
                foreach (NetworkInterface iface in NetworkInterface.GetAllNetworkInterfaces())
                {
                    // Any non-loopback interface counts here, whatever its operational status; the
                    // Up filter is applied later when rates are read.
                    if (iface.NetworkInterfaceType != NetworkInterfaceType.Loopback)
                    {
                        this.hasNetworkHardware = true;
                        break;
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure to enumerate interfaces turns the network section off instead of
                // propagating.
                this.hasNetworkHardware = false;
            }
            
            try
            {
                using (ManagementObjectSearcher batterySearcher = new ManagementObjectSearcher("SELECT * FROM Win32_Battery"))
                {
                    // Presence is judged only by the number of instances; no property is read.
                    if (batterySearcher.Get().Count > 0)
                    {
                        this.hasBatteryHardware = true;
                    }
                }
            }
            catch (Exception ex)
            {
                this.hasBatteryHardware = false;
            }
        }
        
        /// <summary>
        /// Records IPv4 byte and unicast packet counters for each interface that is up and not
        /// loopback, as the starting point for the first rate computation.
        /// </summary>
        private void InitializeNetworkStats()
        {
            try
            {
                foreach (NetworkInterface iface in NetworkInterface.GetAllNetworkInterfaces())
                {
                    if (iface.OperationalStatus == OperationalStatus.Up && iface.NetworkInterfaceType != NetworkInterfaceType.Loopback)
                    {
                        var stats = iface.GetIPv4Statistics();
                        InterfaceStats ifStats = new InterfaceStats();
                        ifStats.InterfaceId = iface.Id;
                        ifStats.BytesSent = stats.BytesSent;
                        ifStats.BytesReceived = stats.BytesReceived;
                        ifStats.PacketsSent = stats.UnicastPacketsSent;
                        ifStats.PacketsReceived = stats.UnicastPacketsReceived;
                        this.lastNetworkStats.Add(ifStats);
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure here disables network reporting for the whole lifetime of the
                // object.
                this.hasNetworkHardware = false;
            }
        }
        
        /// <summary>
        /// Builds the full tree on each call: one node per OpenHardwareMonitor hardware item, then
        /// network and battery nodes. It then filters and orders them by type and places them under
        /// a mainboard node inside a single system node. Each call also restarts the network
        /// sampling window, so all callers share one interval and each call measures only the time
        /// since the previous one. Calls are serialized on the instance, so the window's timer and
        /// the web request thread never update the snapshot and the peaks at the same time.
        /// </summary>
        [MethodImpl(MethodImplOptions.Synchronized)]
        public List<HardwareNode> GetAllHardwareData()
        {
            List<HardwareNode> allNodes = new List<HardwareNode>();
            
            foreach (IHardware hardware in computer.Hardware)
            {
                // GetHardwareNode returns null for hardware that yields no categories, so such
                // items are dropped here.
                HardwareNode node = GetHardwareNode(hardware);
                if (node != null)
                {
                    allNodes.Add(node);
                }
            }
            
            if (this.hasNetworkHardware)
            {
                try
                {
                    List<InterfaceStats> currentStats = new List<InterfaceStats>();
                    // Interfaces are enumerated afresh each call; only the ones that are up and
                    // not loopback get a node.
                    NetworkInterface[] interfaces = NetworkInterface.GetAllNetworkInterfaces();
                    
                    foreach (NetworkInterface iface in interfaces)
                    {
                        if (iface.OperationalStatus == OperationalStatus.Up && iface.NetworkInterfaceType != NetworkInterfaceType.Loopback)
                        {
                            HardwareNode node = new HardwareNode(iface.Description, "Network");
                            SensorCategoryNode speedCategory = new SensorCategoryNode("Network Speed");
                            var stats = iface.GetIPv4Statistics();
                            InterfaceStats current = new InterfaceStats();
                            current.InterfaceId = iface.Id;
                            current.BytesSent = stats.BytesSent;
                            current.BytesReceived = stats.BytesReceived;
                            // Every qualifying interface goes into the new snapshot even when no
                            // rate can be computed yet, so it has a baseline on the next call.
                            currentStats.Add(current);
                            
                            InterfaceStats last = null;
                            // Matches by interface id; an interface that was not up at the
                            // previous sample has no entry and gets no speed this time.
                            foreach (InterfaceStats ls in this.lastNetworkStats)
                            {
                                if (ls.InterfaceId == iface.Id)
                                {
                                    last = ls;
                                    break;
                                }
                            }
                            
                            // One timestamp covers the whole snapshot, so all interfaces share the
                            // elapsed time. Example: 1,250,000 more bytes received over 1.0 s
                            // gives 1,250,000 B/s, which FormatNetworkSpeed shows as 10.00 Mbps.
                            double seconds = (DateTime.Now - this.lastUpdateTime).TotalSeconds;
                            if (seconds > 0 && last != null)
                            {
                                double downloadBytesPerSec = (current.BytesReceived - last.BytesReceived) / seconds;
                                double uploadBytesPerSec = (current.BytesSent - last.BytesSent) / seconds;
                                // A peak starts at 0 the first time an id gets a rate and only
                                // ever rises, so the max column shows the highest rate since
                                // construction.
                                if (!maxDownloadSpeeds.ContainsKey(iface.Id)) maxDownloadSpeeds[iface.Id] = 0;
                                if (!maxUploadSpeeds.ContainsKey(iface.Id)) maxUploadSpeeds[iface.Id] = 0;
                                if (downloadBytesPerSec > maxDownloadSpeeds[iface.Id]) maxDownloadSpeeds[iface.Id] = downloadBytesPerSec;
                                if (uploadBytesPerSec > maxUploadSpeeds[iface.Id]) maxUploadSpeeds[iface.Id] = uploadBytesPerSec;
                                
                                speedCategory.Children.Add(new SensorNode("Download Speed", 
                                    FormatNetworkSpeed(downloadBytesPerSec), 
                                    FormatNetworkSpeed(maxDownloadSpeeds[iface.Id])));
                                speedCategory.Children.Add(new SensorNode("Upload Speed", 
                                    FormatNetworkSpeed(uploadBytesPerSec), 
                                    FormatNetworkSpeed(maxUploadSpeeds[iface.Id])));
                            }
                            
                            if (speedCategory.Children.Count > 0)
                            {
                                node.Children.Add(speedCategory);
                            }
                            
                            // An interface with no previous sample has no speed rows, so it is
                            // left out of the tree on this call.
                            if (node.Children.Count > 0)
                            {
                                allNodes.Add(node);
                            }
                        }
                    }
                    // Replacing the snapshot also drops interfaces that have gone down, so one
                    // that comes back up starts again without a baseline.
                    this.lastNetworkStats = currentStats;
                    this.lastUpdateTime = DateTime.Now;
                    // When no interface produced speed rows, including the first sighting of every
                    // interface, a placeholder Network node with a status message stands in, so
                    // the section is never missing while network hardware is flagged.
                    if (allNodes.FindAll(n => n.HardwareType == "Network").Count == 0)
                    {
                        HardwareNode noInterfaceNode = new HardwareNode("Network", "Network");
                        SensorCategoryNode statusCategory = new SensorCategoryNode("Status");
                        statusCategory.Children.Add(new SensorNode("Message", "No active network interfaces", ""));
                        noInterfaceNode.Children.Add(statusCategory);
                        allNodes.Add(noInterfaceNode);
                    }
                }
                catch (Exception ex)
                {
                    // Any exception in the network pass becomes an error node carrying the message
                    // instead of aborting the whole tree; the snapshot and timestamp are not
                    // updated in that case.
                    HardwareNode errorNode = new HardwareNode("Network Error", "Network");
                    SensorCategoryNode errorCategory = new SensorCategoryNode("Error");
                    errorCategory.Children.Add(new SensorNode("Message", "Could not get network info: " + ex.Message, ""));
                    errorNode.Children.Add(errorCategory);
                    allNodes.Add(errorNode);
                }
            }
            
            if (this.hasBatteryHardware)
            {
                // Falls back to "Battery" when WMI has no named instance or the query fails; the
                // first non-null Name wins.
                string batteryName = "Battery";
                try
                {
                    using (ManagementObjectSearcher batterySearcher = new ManagementObjectSearcher("SELECT Name FROM Win32_Battery"))
                    {
                        foreach (ManagementObject obj in batterySearcher.Get())
                        {
                            if (obj["Name"] != null)
                            {
                                batteryName = obj["Name"].ToString();
                                break;
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                }
                
                string html = "";
                try
                {
                    // The report is read on every call. A missing or unreadable file leaves html
                    // empty, which skips every row parsed from the report below.
                    if (File.Exists(this.batteryReportPath))
                    {
                        html = File.ReadAllText(this.batteryReportPath);
                    }
                }
                catch (Exception ex)
                {
                    html = "";
                }
                
                // With no report the default is returned, so an empty html gives a node name such
                // as "N/A Battery".
                string manufacturer = this.ParseHtmlValue(html, "MANUFACTURER", "N/A", "");
                string modelName = manufacturer + " " + batteryName;
                HardwareNode batteryNode = new HardwareNode(modelName, "Battery");
                SensorCategoryNode infoCategory = new SensorCategoryNode("Battery Info");
                
                bool chargeAdded = false;
                try
                {
                    var powerStatus = SystemInformation.PowerStatus;
                    // The Charge row is only added when Windows reports a system battery.
                    if (powerStatus.BatteryChargeStatus != BatteryChargeStatus.NoSystemBattery)
                    {
                        // BatteryLifePercent is a fraction, so 0.87 becomes 87 and prints as "87
                        // %"; values above 100 are clamped before formatting.
                        double pct = powerStatus.BatteryLifePercent * 100;
                        if (pct > 100) pct = 100;
                        string chargeValue = pct.ToString("0") + " %";
                        infoCategory.Children.Add(new SensorNode("Charge", chargeValue, "100%"));
                        chargeAdded = true;
                    }
                }
                catch (Exception ex)
                {
                    infoCategory.Children.Add(new SensorNode("Charge", "-", ""));
                }
                
                try
                {
                    // Query the hardware directly for real-time data
                    using (var hardwareSearcher = new ManagementObjectSearcher("ROOT\\WMI", "SELECT * FROM BatteryStatus"))
                    {
                        // Each BatteryStatus instance adds its own Voltage and rate rows to the
                        // same category, so two reported batteries give two sets of rows.
                        foreach (ManagementObject obj in hardwareSearcher.Get())
                        {
                            // Voltage property is in millivolts (mV)
                            string voltageValue = "N/A";
                            if (obj["Voltage"] != null)
                            {
                                // Example: 12345 mV becomes 12.345 and prints as "12.3V".
                                double voltageV = Convert.ToInt32(obj["Voltage"]) / 1000.0; // Convert to Volts
                                voltageValue = voltageV.ToString("0.0") + "V";
                            }
                            infoCategory.Children.Add(new SensorNode("Voltage", voltageValue, ""));
                            
                            // ChargeRate and DischargeRate are in milliwatts (mW)
                            if (Convert.ToBoolean(obj["Charging"]))
                            {
                                // Convert.ToBoolean treats a missing value as false, so an
                                // instance that reports neither charging nor discharging adds no
                                // rate rows. Example: a ChargeRate of 25000 mW prints as "25.00W".
                                string chgRate = "N/A";
                                if (obj["ChargeRate"] != null)
                                {
                                    double rate = Convert.ToInt32(obj["ChargeRate"]) / 1000.0; // Convert to Watts
                                    chgRate = rate.ToString("0.00") + "W";
                                }
                                infoCategory.Children.Add(new SensorNode("Charge rate", chgRate, ""));
                                // The opposite rate is shown as "-", so both rate rows exist
                                // whichever way the battery is going.
                                infoCategory.Children.Add(new SensorNode("Discharge rate", "-", ""));
                            }
                            else if (Convert.ToBoolean(obj["Discharging"]))
                            {
                                string dischRate = "N/A";
                                if (obj["DischargeRate"] != null)
                                {
                                    double rate = Convert.ToInt32(obj["DischargeRate"]) / 1000.0; // Convert to Watts
                                    dischRate = rate.ToString("0.00") + "W";
                                }
                                infoCategory.Children.Add(new SensorNode("Discharge rate", dischRate, ""));
                                infoCategory.Children.Add(new SensorNode("Charge rate", "-", ""));
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                }

                // Rows taken from the report are only attempted when the file had content; an
                // exception partway through keeps the rows already added.
                if (!string.IsNullOrEmpty(html))
                {
                    try
                    {
                        // Parse HTML report for battery details
                        infoCategory.Children.Add(new SensorNode("Manufacturer", manufacturer, ""));
                        // The raw chemistry text is mapped to a readable name, and unrecognised
                        // text is shown as it was read.
                        string chemistry = ParseHtmlValue(html, "CHEMISTRY", "N/A", "");
                        string chemistryName = GetChemistryName(chemistry);
                        infoCategory.Children.Add(new SensorNode("Chemistry", chemistryName, ""));
                        string designCapacity = ParseHtmlValue(html, "DESIGN CAPACITY", " mWh", "");
                        infoCategory.Children.Add(new SensorNode("Design Capacity", designCapacity, ""));
                        string fullCapacity = ParseHtmlValue(html, "FULL CHARGE CAPACITY", " mWh", "");
                        if (fullCapacity != "-")
                        {
                            // Extract numeric values to compute health
                            Match designMatch = Regex.Match(designCapacity, @"[\d\.,]+");
                            Match fullMatch = Regex.Match(fullCapacity, @"[\d\.,]+");
                            if (designMatch.Success && fullMatch.Success)
                            {
                                // double.Parse uses the current culture and accepts its group
                                // separator; a parse failure lands in the empty catch below, and
                                // the capacity and health rows are then not added.
                                double designMWh = double.Parse(designMatch.Value);
                                double fullMWh = double.Parse(fullMatch.Value);
                                // Cap at design capacity if full is greater
                                double actualFull = fullMWh;
                                if (actualFull > designMWh)
                                    actualFull = designMWh;
                                string capValue = actualFull.ToString("0") + " mWh";
                                infoCategory.Children.Add(new SensorNode("Full Charge Capacity", capValue, designCapacity));
                                // Health uses the uncapped full capacity, so it can exceed 100 %.
                                // Example: design 50000 and full 45000 give "90.00 %", while full
                                // 52000 shows a capacity of 50000 mWh but a health of "104.00 %".
                                double health = (fullMWh / designMWh) * 100;
                                string healthValue = health.ToString("0.00") + " %";
                                infoCategory.Children.Add(new SensorNode("Health", healthValue, "100%"));
                            }
                        }
                    }
                    catch (Exception ex)
                    {
                    }
                }
                
                // The battery node is only added when at least one info row was produced.
                if (infoCategory.Children.Count > 0)
                {
                    batteryNode.Children.Add(infoCategory);
                    allNodes.Add(batteryNode);
                }
            }
            
            // This list decides both which hardware types survive and their order under the
            // mainboard: CPUs first, then the two GPU types, RAM, disks, battery and network.
            // Hardware whose type string is not listed, such as the OpenHardwareMonitor mainboard
            // item, is dropped even though its group was enabled.
            string[] validTypes = new string[] { "CPU", "GpuNvidia", "GpuAti", "RAM", "HDD", "Battery", "Network" };
            List<HardwareNode> validNodes = new List<HardwareNode>();
            
            // The outer loop over types keeps the fixed type order; within one type, nodes keep
            // the order in which they were added.
            foreach (string type in validTypes)
            {
                foreach (HardwareNode n in allNodes)
                {
                    if (n.HardwareType == type)
                    {
                        validNodes.Add(n);
                    }
                }
            }
            
            string machineName = Environment.MachineName;
            // Falls back to "Mainboard" when WMI returns no Product or the query fails.
            string motherboardName = "Mainboard";
            try
            {
                using (ManagementObjectSearcher boardSearcher = new ManagementObjectSearcher("SELECT Product FROM Win32_BaseBoard"))
                {
                    foreach (ManagementObject obj in boardSearcher.Get())
                    {
                        if (obj["Product"] != null)
                        {
                            motherboardName = obj["Product"].ToString();
                            break;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
            }
            
            HardwareNode systemNode = new HardwareNode(machineName, "System");
            HardwareNode mainboardNode = new HardwareNode(motherboardName, "Mainboard");

            foreach (HardwareNode node in validNodes)
            {
                mainboardNode.Children.Add(node);
            }

            systemNode.Children.Add(mainboardNode);
            // The caller receives a one-element list; GetWebJSON depends on this two-level
            // wrapping, system and then mainboard, to reach the hardware nodes.
            return new List<HardwareNode> { systemNode };
        }
        
        /// <summary>
        /// Tries three ways to find the table cell that follows a span whose text equals fieldName.
        /// It returns the cell text plus suffix, or defaultValue when nothing matches or parsing
        /// throws. fieldName goes into the patterns unescaped, so it is matched as regex text; the
        /// names passed here contain only letters and spaces.
        /// </summary>
        private string ParseHtmlValue(string html, string fieldName, string defaultValue = "N/A", string suffix = "")
        {
            try
            {
                // Example: <span class="label">CHEMISTRY</span></td><td>LION</td> captures "LION".
                // The match ignores case and allows whitespace between the tags, and the capture
                // stops at the next '<'.
                string pattern = "<span[^>]*>" + fieldName + @"</span>\s*</td>\s*<td[^>]*>([^<]+)";
                Match match = Regex.Match(html, pattern, RegexOptions.IgnoreCase);
                
                if (match.Success)
                {
                    string value = match.Groups[1].Value;
                    value = value.Trim();
                    // Runs of whitespace inside the value, such as a line break in the report,
                    // collapse to a single space.
                    value = Regex.Replace(value, @"\s+", " ");
                    value = Regex.Replace(value, @"<!--.*?-->", "");
                    return value + suffix;
                }
                
                pattern = "<td[^>]*>\\s*<span[^>]*>" + fieldName + @"</span>\s*</td>\s*<td[^>]*>([^<]+)";
                match = Regex.Match(html, pattern, RegexOptions.IgnoreCase);
                
                if (match.Success)
                {
                    string value = match.Groups[1].Value.Trim();
                    return value + suffix;
                }
                
                // The last attempt is an exact, case-sensitive string search for the label markup
                // with no whitespace between the tags; the value runs up to the next '<'.
                string searchStr = "<span class=\"label\">" + fieldName + "</span></td><td>";
                int idx = html.IndexOf(searchStr);
                if (idx > 0)
                {
                    idx += searchStr.Length;
                    int endIdx = html.IndexOf("<", idx);
                    // An empty cell, where '<' follows at once, falls through to the default.
                    if (endIdx > idx)
                    {
                        string value = html.Substring(idx, endIdx - idx).Trim();
                        return value + suffix;
                    }
                }
            }
            catch (Exception ex)
            {
                Debug.WriteLine("Error parsing " + fieldName + ": " + ex.Message);
            }
            return defaultValue;
        }
        
        /// <summary>
        /// Uppercases the text and drops every non-letter, so "Li-ion" and "LI ION" both become
        /// "LIION" and map to "Lithium Ion". Null or empty input gives "Unknown", and any other
        /// text comes back unchanged in its original form.
        /// </summary>
        private string GetChemistryName(string chemistryCode)
        {
            if (string.IsNullOrEmpty(chemistryCode))
                return "Unknown";
            
            string code = chemistryCode.ToUpper();
            code = Regex.Replace(code, @"[^A-Z]", "");
            
            if (code == "LION" || code == "LIION" || code == "LI" || code == "LI-I" || code == "I")
                return "Lithium Ion";
            if (code == "LIPO")
                return "Lithium Polymer";
            if (code == "NICD")
                return "Nickel Cadmium";
            if (code == "NIMH")
                return "Nickel Metal Hydride";
            
            return chemistryCode;
        }
        
        /// <summary>
        /// Refreshes the item and its sub-hardware, then groups every sensor into categories by
        /// sensor type. It returns a node whose children are those categories, or null if no
        /// category was made.
        /// </summary>
        private HardwareNode GetHardwareNode(IHardware hardware)
        {
            // Update refreshes the sensor readings that are read below; sub-hardware is refreshed
            // separately because its sensors are collected too.
            hardware.Update();
            
            foreach (IHardware sub in hardware.SubHardware)
            {
                sub.Update();
            }
            
            // main hardware node
            HardwareNode hwNode = new HardwareNode(hardware.Name, hardware.HardwareType.ToString());
            
            // temp dict for grouping
            Dictionary<string, SensorCategoryNode> categoryDict = new Dictionary<string, SensorCategoryNode>();
            
            // list of cat names for ordering
            List<string> categoryOrder = new List<string>();
            
            // add cpu cat order
            if (hardware.HardwareType == HardwareType.CPU)
            {
                // For a CPU, only the categories named here are attached; a CPU sensor that falls
                // into any other category, such as "Memory", is left out.
                categoryOrder.AddRange(new string[] { "Clocks", "Loads", "Temperatures", "Power", "Fans", "Voltages", "Other" });
            }
            
            // track if we already added memory for ram
            bool memoryAddedForRAM = false;
            
            // get all sensors and organize them
            foreach (ISensor sensor in GetAllSensors(hardware))
            {
                // skip cpu bus clock - useless
                if (sensor.SensorType == SensorType.Clock && sensor.Name.Contains("Bus"))
                {
                    continue;
                }
                
                // handle ram memory - add total and used at top
                if (sensor.Hardware.HardwareType == HardwareType.RAM && !memoryAddedForRAM)
                {
                    // The first sensor of the RAM item triggers the two computed rows, whatever
                    // its type, even one that is skipped just below. Their values come from WMI
                    // and a performance counter, not from the sensor.
                    memoryAddedForRAM = true;
                    
                    // make memory category
                    string memCategory = "Memory";
                    if (!categoryDict.ContainsKey(memCategory))
                    {
                        categoryDict.Add(memCategory, new SensorCategoryNode(memCategory));
                    }
                    
                    // add calculated values
                    categoryDict[memCategory].Children.Add(new SensorNode("Total RAM", GetTotalRAM(), ""));
                    categoryDict[memCategory].Children.Add(new SensorNode("Used RAM", GetUsedRAM(), ""));
                }
                
                // skip ram data sensors - we show calculated ones
                if (sensor.Hardware.HardwareType == HardwareType.RAM && sensor.SensorType == SensorType.Data)
                {
                    // RAM Data sensors are replaced by the computed rows, so they are skipped
                    // after the trigger above has already run in the same pass.
                    continue;
                }
                
                // normal sensor handling
                SensorNode sensorNode = CreateSensorNode(sensor);
                if (sensorNode == null)
                {
                    continue;
                }
                
                // Categories are keyed by name, so all sensors of one type, from the item and from
                // its sub-hardware, share one category.
                string categoryName = GetSensorCategory(sensor);
                if (!categoryDict.ContainsKey(categoryName))
                {
                    categoryDict.Add(categoryName, new SensorCategoryNode(categoryName));
                }
                categoryDict[categoryName].Children.Add(sensorNode);
            }
            
            // for cpu, use fixed order
            if (hardware.HardwareType == HardwareType.CPU)
            {
                foreach (string catName in categoryOrder)
                {
                    if (categoryDict.ContainsKey(catName))
                    {
                        hwNode.Children.Add(categoryDict[catName]);
                    }
                }
            }
            else
            {
                // For hardware other than CPUs, categories are attached in the order the
                // dictionary enumerates them.
                foreach (var kvp in categoryDict)
                {
                    hwNode.Children.Add(kvp.Value);
                }
            }
            
            // skip if nothing found
            return hwNode.Children.Count > 0 ? hwNode : null;
        }
        
        /// <summary>
        /// Maps a sensor type to a category label. Data maps to "Memory", the same name the
        /// computed RAM rows use, and any type not listed falls into "Other".
        /// </summary>
        private string GetSensorCategory(ISensor sensor)
        {
            switch (sensor.SensorType)
            {
                case SensorType.Clock:
                    return "Clocks";
                case SensorType.Load:
                    return "Loads";
                case SensorType.Temperature:
                    return "Temperatures";
                case SensorType.Power:
                    return "Power";
                case SensorType.Fan:
                    return "Fans";
                case SensorType.Voltage:
                    return "Voltages";
                case SensorType.Data:
                    return "Memory";
                default:
                    return "Other";
            }
        }
        
        /// <summary>
        /// Converts bytes per second to bits and picks the largest decimal unit whose threshold is
        /// reached. Example: 150,000 B/s is 1,200,000 bps and prints as "1.20 Mbps"; 100 B/s is 800
        /// bps and prints as "800.00 bps".
        /// </summary>
        private string FormatNetworkSpeed(double bytesPerSecond)
        {
            double bps = bytesPerSecond * 8;
            if (bps >= 1000000000)
            {
                double gbps = bps / 1000000000;
                return gbps.ToString("0.00") + " Gbps";
            }
            else if (bps >= 1000000)
            {
                double mbps = bps / 1000000;
                return mbps.ToString("0.00") + " Mbps";
            }
            else if (bps >= 1000)
            {
                double kbps = bps / 1000;
                return kbps.ToString("0.00") + " Kbps";
            }
            else
            {
                return bps.ToString("0.00") + " bps";
            }
        }
        
        /// <summary>
        /// Flattens the item's own sensors followed by those of each direct sub-hardware; deeper
        /// levels are not visited.
        /// </summary>
        private IEnumerable<ISensor> GetAllSensors(IHardware hardware)
        {
            List<ISensor> allSensors = new List<ISensor>();
            foreach (ISensor sensor in hardware.Sensors)
            {
                allSensors.Add(sensor);
            }
            foreach (IHardware sub in hardware.SubHardware)
            {
                foreach (ISensor sensor in sub.Sensors)
                {
                    allSensors.Add(sensor);
                }
            }
            return allSensors;
        }
        
        /// <summary>
        /// Value and Max are formatted independently, so a sensor without a current reading or
        /// without a recorded max shows "N/A" in that column.
        /// </summary>
        private SensorNode CreateSensorNode(ISensor sensor)
        {
            if (sensor == null)
            {
                return null;
            }
            string sensorName = this.GetFormattedSensorName(sensor);
            string sensorValue = "N/A";
            string sensorMax = "N/A";
            string sensorMin = "N/A";
            if (sensor.Value.HasValue)
            {
                sensorValue = this.FormatSensorValue(sensor.Value.Value, sensor.SensorType);
            }
            if (sensor.Max.HasValue)
            {
                sensorMax = this.FormatSensorValue(sensor.Max.Value, sensor.SensorType);
            }
            if (sensor.Min.HasValue)
            {
                sensorMin = this.FormatSensorValue(sensor.Min.Value, sensor.SensorType);
            }
            return new SensorNode(sensorName, sensorValue, sensorMax) { Min = sensorMin };
        }
        
        /// <summary>
        /// Shortens a sensor name. A leading "CPU " is removed whatever its case, then each listed
        /// word is deleted wherever it appears, matching case exactly, and the result is trimmed.
        /// Example: "CPU Total" becomes "Total" and "Fan #1" becomes "#1"; a name made only of such
        /// a word becomes empty.
        /// </summary>
        private string GetFormattedSensorName(ISensor sensor)
        {
            string name = sensor.Name;
            if (name.StartsWith("CPU ", StringComparison.OrdinalIgnoreCase))
            {
                name = name.Substring(4);
            }
            if (name.StartsWith("CPU Core #"))
            {
                name = name.Replace("CPU Core #", "Core #");
            }
            name = name.Replace("Temperature", "")
                       .Replace("Load", "")
                       .Replace("Clock", "")
                       .Replace("Voltage", "")
                       .Replace("Fan", "")
                       .Replace("Power", "")
                       .Replace("Current", "")
                       .Replace("Data", "")
                       .Replace("Bus", "");
            return name.Trim();
        }
        
        /// <summary>
        /// Formats a raw float with a fixed unit chosen by sensor type. Data values already come in
        /// gigabytes, so 8 prints as "8.00 GB"; types not listed use the default float text with no
        /// unit.
        /// </summary>
        private string FormatSensorValue(float value, SensorType sensorType)
        {
            switch (sensorType)
            {
                case SensorType.Temperature:
                    return value.ToString("0.0") + "°C";
                case SensorType.Clock:
                    return value.ToString("0") + " MHz";
                case SensorType.Load:
                    return value.ToString("0.0") + " %";
                case SensorType.Data:
                    return value.ToString("0.00") + " GB";
                case SensorType.Power:
                    return value.ToString("0.00") + " W";
                case SensorType.Fan:
                    return value.ToString("0") + " RPM";
                case SensorType.Voltage:
                    return value.ToString("0.00") + " V";
                default:
                    return value.ToString();
            }
        }

        /// <summary>
        /// Adds up the Capacity of every memory module WMI reports. Example: two 8 GiB modules give
        /// 17,179,869,184 bytes. Any failure returns 0, which GetTotalRAM shows as "N/A".
        /// </summary>
        private ulong GetTotalRAMBytes()
        {
            try
            {
                ulong totalMemory = 0;
                
                using (var searcher = new ManagementObjectSearcher("SELECT Capacity FROM Win32_PhysicalMemory"))
                {
                    foreach (ManagementObject obj in searcher.Get())
                    {
                        totalMemory += Convert.ToUInt64(obj["Capacity"]);
                    }
                }
                
                return totalMemory;
            }
            catch (Exception ex)
            {
                return 0;
            }
        }
        
        /// <summary>
        /// Reads the available-megabytes counter once and scales it to bytes, so 2048 becomes
        /// 2,147,483,648; any failure returns 0.
        /// </summary>
        private ulong GetAvailableRAMBytes()
        {
            try
            {
                using (var pc = new PerformanceCounter("Memory", "Available MBytes"))
                {
                    return (ulong)Math.Round(pc.NextValue() * 1024 * 1024);
                }
            }
            catch (Exception ex)
            {
                return 0;
            }
        }

        private string GetTotalRAM()
        {
            ulong ram = GetTotalRAMBytes();
            if (ram == 0) return "N/A";
            return FormatBytes(ram);
        }
        
        /// <summary>
        /// Used memory is total minus available, both read afresh on each call. Example:
        /// 17,179,869,184 total and 4,294,967,296 available give "12.00 GB". If the counter read
        /// fails it returns 0, and the whole total is shown as used.
        /// </summary>
        private string GetUsedRAM()
        {
            ulong total = GetTotalRAMBytes();
            ulong available = GetAvailableRAMBytes();
            if (total == 0) return "N/A";
            ulong used = total - available;
            return FormatBytes(used);
        }
        
        /// <summary>
        /// Divides by 1024^3 and always shows two decimals with GB, so 1,073,741,824 bytes prints
        /// as "1.00 GB".
        /// </summary>
        private string FormatBytes(ulong bytes)
        {
            double gb = (double)bytes / (1024 * 1024 * 1024);
            return gb.ToString("0.00") + " GB";
        }
        
        /// <summary>
        /// Starts the server from a background thread so the caller is not blocked; that thread
        /// also raises OnWebServerStarted.
        /// </summary>
        public void StartWebServerAsync(int port = 8080)
        {
            Thread webThread = new Thread(new ParameterizedThreadStart(StartWebServerThread));
            webThread.IsBackground = true;
            webThread.Start(port);
        }
        
        private void StartWebServerThread(object portObj)
        {
            int port = Convert.ToInt32(portObj);
            StartWebServer(port);
            // Waits 300 ms after the listener has started before raising the event. Handlers run
            // on this background thread, so UI code in a handler has to marshal back to its own
            // thread.
            Thread.Sleep(300);
            if (this.OnWebServerStarted != null)
            {
                this.OnWebServerStarted(this.GetWebServerURL());
            }
        }
        
        /// <summary>
        /// Picks a port and starts listening before returning; requests are then handled on a
        /// separate background thread.
        /// </summary>
        public void StartWebServer(int port = 8080)
        {
            this.webServerPort = GetFreeWebPort(port);
            StartWebServerCore();
        }

        public string GetWebServerURL()
        {
            return "http://localhost:" + this.webServerPort.ToString() + "/";
        }

        /// <summary>
        /// Probes ports from startPort through startPort + 99 by briefly starting a listener on
        /// each and returns the first that starts. Example: with 8080 and 8081 in use, 8082 comes
        /// back. If none succeeds, startPort is returned anyway.
        /// </summary>
        private int GetFreeWebPort(int startPort)
        {
            int port = startPort;
            while (port < startPort + 100)
            {
                try
                {
                    HttpListener testListener = new HttpListener();
                    testListener.Prefixes.Add("http://localhost:" + port.ToString() + "/");
                    testListener.Start();
                    testListener.Stop();
                    return port;
                }
                catch (Exception ex)
                {
                    port++;
                }
            }
            return startPort;
        }
        
        /// <summary>
        /// Runs Update on every top-level item and its direct sub-hardware and lists them all in
        /// webHardwareList; GetAllHardwareData updates them again when it builds the tree.
        /// </summary>
        private void RefreshWebHardware()
        {
            webHardwareList.Clear();
            foreach (var hardware in computer.Hardware)
            {
                hardware.Update();
                webHardwareList.Add(hardware);
                if (hardware.SubHardware != null)
                {
                    foreach (var subHardware in hardware.SubHardware)
                    {
                        subHardware.Update();
                        webHardwareList.Add(subHardware);
                    }
                }
            }
        }
        
        /// <summary>
        /// The listener is registered for the + wildcard host on the chosen port, while the probe
        /// in GetFreeWebPort used localhost. webServerRunning is set before the request thread
        /// starts so that its loop runs.
        /// </summary>
        private void StartWebServerCore()
        {
            webServer = new HttpListener();
            string prefix = "http://+:" + this.webServerPort.ToString() + "/";
            webServer.Prefixes.Add(prefix);
            webServer.Start();
            webServerRunning = true;
            webServerThread = new Thread(HandleWebRequest);
            webServerThread.IsBackground = true;
            webServerThread.Start();
        }
        
        /// <summary>
        /// Serves one request per iteration on a single thread: GetContext blocks until a request
        /// arrives, then the matching content is built and written as UTF-8. Requests are handled
        /// one after another, so a slow tree build delays the next request.
        /// </summary>
        private void HandleWebRequest()
        {
            while (webServerRunning)
            {
                try
                {
                    var context = webServer.GetContext();
                    var req = context.Request;
                    var res = context.Response;
                    res.ContentEncoding = Encoding.UTF8;
                    // These no-cache headers, together with the page's timestamped query, keep
                    // browsers from reusing an old feed.
                    res.Headers.Add("Cache-Control", "no-cache, no-store, must-revalidate");
                    res.Headers.Add("Pragma", "no-cache");
                    res.Headers.Add("Expires", "0");
                    RefreshWebHardware();
                    // AbsolutePath drops the query and is compared in lower case, so "/API?t=1"
                    // reaches the JSON branch; every other path gets a plain "404" body.
                    string path = req.Url.AbsolutePath.ToLower();
                    string content;
                    if (path == "/")
                    {
                        content = GetWebDashboardHTML();
                        res.ContentType = "text/html";
                    }
                    else if (path == "/api")
                    {
                        content = GetWebJSON();
                        res.ContentType = "application/json";
                    }
                    else
                    {
                        content = "404";
                        res.ContentType = "text/plain";
                    }
                    byte[] bytes = Encoding.UTF8.GetBytes(content);
                    res.OutputStream.Write(bytes, 0, bytes.Length);
                    res.OutputStream.Close();
                }
                catch (HttpListenerException ex)
                {
                    // An HttpListenerException ends the loop once the listener has stopped, as when
                    // StopWebServer stops it during GetContext. One from a client that left while
                    // its response was written, and other errors, are ignored, and the loop waits
                    // for the next request.
                    if (!webServer.IsListening) break;
                }
                catch (Exception ex)
                {
                }
            }
        }
        
        private string GetWebUnit(SensorType t)
        {
            switch (t)
            {
                case SensorType.Temperature:  return "°C";
                case SensorType.Load:         return "%";
                case SensorType.Clock:         return "MHz";
                case SensorType.Fan:          return "RPM";
                case SensorType.Voltage:       return "V";
                case SensorType.Power:         return "W";
                case SensorType.Data:          return "GB";
                case SensorType.Throughput:   return "MB/s";
                default:                        return "";
            }
        }
        
        /// <summary>
        /// Serialises the tree as a JSON array with one object per hardware node under the
        /// mainboard, each holding a groups object keyed by category name whose arrays list the
        /// sensors. Sensor ids run s0, s1 and so on in traversal order. The dashboard builds its
        /// cells from the first response and later finds them by these ids, so the ids only line up
        /// while the set and order of sensors stay the same.
        /// </summary>
        private string GetWebJSON()
        {
            StringBuilder sb = new StringBuilder();
            int id = 0;
            sb.Append("[");
            bool firstHW = true;
            List<HardwareNode> nodes = GetAllHardwareData();
            foreach (HardwareNode hw in nodes)
            {
                foreach (object child in hw.Children)
                {
                    // The system node's Children is a List<object>: its mainboard entry is cast to
                    // HardwareNode, and so is each item of the mainboard's Children.
                    foreach (HardwareNode sub in ((HardwareNode)child).Children)
                    {
                        if (!firstHW) sb.Append(",");
                        firstHW = false;
                        // Double quotes are removed from names before escaping, so a name
                        // contributes no quote even in escaped form.
                        sb.Append("{\"name\":\"" + JsonEscape(sub.Name == null ? null : sub.Name.Replace("\"", "")) + "\",\"groups\":{");
                        bool firstGroup = true;
                        foreach (SensorCategoryNode group in sub.Children)
                        {
                            if (!firstGroup) sb.Append(",");
                            firstGroup = false;
                            sb.Append("\"" + JsonEscape(group.CategoryName) + "\":[");
                            for (int i = 0; i < group.Children.Count; i++)
                            {
                                SensorNode s = group.Children[i];
                                if (i > 0) sb.Append(",");
                                // value, min and max hold the formatted strings from
                                // SensorNode, which already carry their units, and unit is
                                // written as an empty string.
                                sb.Append("{\"id\":\"s" + id + "\",\"name\":\"" + JsonEscape(s.SensorName == null ? null : s.SensorName.Replace("\"", "")) + "\",\"value\":\"" + JsonEscape(s.Value) + "\",\"min\":\"" + JsonEscape(s.Min) + "\",\"max\":\"" + JsonEscape(s.Max) + "\",\"unit\":\"\"}");
                                id++;
                            }
                            sb.Append("]");
                        }
                        sb.Append("}}");
                    }
                }
            }
            sb.Append("]");
            return sb.ToString();
        }

        private static string JsonEscape(string s)
        {
            if (s == null) return "";
            StringBuilder sb = new StringBuilder(s.Length);
            foreach (char ch in s)
            {
                if (ch == '"') sb.Append("\\\"");
                else if (ch == '\\') sb.Append("\\\\");
                else if (ch < 0x20 || ch == '<' || ch == '>' || ch == '&' || ch == '\u2028' || ch == '\u2029')
                    sb.Append("\\u" + ((int)ch).ToString("x4"));
                else sb.Append(ch);
            }
            return sb.ToString();
        }
        
        /// <summary>
        /// Returns a fixed page: an empty table with a header row and a script that fetches /api
        /// every second. The script builds the rows once from the first valid response, then only
        /// rewrites the value, min and max cells.
        /// </summary>
        private string GetWebDashboardHTML()
        {
            string html = "";
            html += "<!DOCTYPE html><html><head><meta charset='utf-8'>";
            html += "<title>HardMon Web Monitor</title>";
            html += "<style>";
            html += "body{background:#d4d0c8;color:#000;font-family:Tahoma;font-size:11px;margin:4px}";
            html += ".window{border:1px solid #404040;background:#d4d0c8}";
            html += ".titlebar{background:#0a246a;color:#fff;padding:3px 6px;font-weight:bold;border-bottom:1px solid #000}";
            html += ".subtitle{font-size:10px;color:#cfd6ff}";
            html += ".content{padding:4px}";
            html += "table{border-collapse:collapse;width:100%;background:#fff;border:1px solid #808080}";
            html += "th{background:#d4d0c8;padding:3px;border:1px solid #a0a0a0;text-align:left}";
            html += "td{padding:2px 4px;border:1px solid #e0e0e0}";
            html += ".hw{background:#c0c0c0;font-weight:bold}";
            html += ".group{background:#e8e8e8;color:#333}";
            html += ".row{background:#ffffff}";
            html += ".row2{background:#f4f4f4}";
            html += "tr:hover td{background:#e6edf7}";
            html += ".val{color:#000;font-weight:bold}";
            html += ".min{color:#006600}";
            html += ".max{color:#990000}";
            html += ".barwrap{width:120px;height:12px;border:1px solid #404040;background:#fff}";
            html += ".barbg{height:100%;background:#c0c0c0}";
            html += ".bar{height:100%}";
            html += ".status{margin-top:3px;padding:2px 6px;border-top:1px solid #808080;background:#e0e0e0;font-size:10px}";
            html += "</style></head><body>";
            html += "<div class='window'>";
            html += "<div class='titlebar'>HardMon 2.5";
            html += "<div class='subtitle'>Copyright &copy; 2015 - 2026 GardeRel. All Rights Reserved.</div>";
            html += "</div>";
            html += "<div class='content'>";
            html += "<table id='t'>";
            html += "<tr><th width='40%'>Sensor</th><th width='20%'>Value</th><th width='20%'>Min</th><th width='20%'>Max</th></tr>";
            html += "</table>";
            html += "</div>";
            html += "<div class='status' id='status'>Initializing...</div>";
            html += "</div>";
            html += "<script>";
            html += "var built=false;";
            html += "var alt=false;";
            html += "function parseJSON(t){try{return JSON.parse(t);}catch(e){return null;}}";
            // esc HTML-escapes every text the script inserts through innerHTML, on top of the JSON
            // escaping done by the server.
            html += "function esc(v){return String(v==null?'':v).replace(/&/g,'&amp;').replace(/</g,'&lt;').replace(/>/g,'&gt;').replace(/\"/g,'&quot;').replace(/'/g,'&#39;');}";
            // The feed has no type field, so name checks decide the bar colour: names containing
            // "temp", "load" or "%", or "fan" or "rpm".
            html += "function getType(s){";
            html += "if(s.type)return s.type.toLowerCase();";
            html += "var n=s.name.toLowerCase();";
            html += "if(n.indexOf('temp')!=-1)return 'temp';";
            html += "if(n.indexOf('load')!=-1||n.indexOf('%')!=-1)return 'load';";
            html += "if(n.indexOf('fan')!=-1||n.indexOf('rpm')!=-1)return 'fan';";
            html += "return 'other';}";
            html += "function getColor(t){";
            html += "if(t=='temp')return '#ff0000';";
            html += "if(t=='load')return '#00aa00';";
            html += "if(t=='fan')return '#0000ff';";
            html += "return '#808080';}";
            // Bar width is the value as a percent of max. Both go through parseFloat, so the
            // leading number of a string like "45.0°C" is used, and a non-numeric or non-positive
            // max falls back to 100. Example: value 45.0 with max 90.0 draws a 50% bar; the result
            // is clamped to 0..100.
            html += "function makeBar(v,max,s){";
            html += "var val=parseFloat(v);";
            html += "var m=parseFloat(max);";
            html += "if(isNaN(val))val=0;";
            html += "if(isNaN(m)||m<=0)m=100;";
            html += "var p=(val/m)*100;";
            html += "if(p<0)p=0;if(p>100)p=100;";
            html += "var c=getColor(getType(s));";
            html += "return '<div class=barwrap><div class=barbg><div class=bar style=width:'+p+'%;background:'+c+'></div></div></div>';";
            html += "}";
            html += "function load(){";
            html += "var x=new XMLHttpRequest();";
            // The timestamp query makes each request URL unique; the server ignores the query when
            // routing.
            html += "x.open('GET','/api?t='+new Date().getTime(),true);";
            html += "x.onreadystatechange=function(){";
            html += "if(x.readyState==4&&x.status==200){";
            html += "var d=parseJSON(x.responseText);";
            html += "if(!d)return;";
            // The first parsed response builds the table and every later one updates it; a
            // response that fails to parse is skipped without a message.
            html += "if(!built){build(d);built=true;}else{update(d);}updateStatus();";
            html += "}};";
            html += "x.send();}";
            html += "function build(d){";
            html += "var t=document.getElementById('t');";
            html += "for(var i=0;i<d.length;i++){";
            html += "var hw=d[i];";
            html += "var r=t.insertRow(-1);r.className='hw';";
            html += "var c=r.insertCell(0);c.colSpan=4;c.innerHTML=esc(hw.name);";
            html += "for(var g in hw.groups){";
            html += "var rg=t.insertRow(-1);rg.className='group';";
            html += "var cg=rg.insertCell(0);cg.colSpan=4;cg.innerHTML=esc(g);";
            html += "var arr=hw.groups[g];";
            html += "for(var j=0;j<arr.length;j++){";
            html += "var s=arr[j];";
            html += "var rr=t.insertRow(-1);";
            // Rows alternate between two background classes, and the cells get ids like s3_v,
            // s3_min and s3_max so that update can find them.
            html += "rr.className=(alt?'row':'row2');alt=!alt;";
            html += "rr.insertCell(0).innerHTML=esc(s.name);";
            html += "var c1=rr.insertCell(1);c1.id=s.id+'_v';";
            html += "var c2=rr.insertCell(2);c2.id=s.id+'_min';";
            html += "var c3=rr.insertCell(3);c3.id=s.id+'_max';";
            html += "}}}}";
            html += "function update(d){";
            html += "for(var i=0;i<d.length;i++){";
            html += "var hw=d[i];";
            html += "for(var g in hw.groups){";
            html += "var arr=hw.groups[g];";
            html += "for(var j=0;j<arr.length;j++){";
            html += "var s=arr[j];";
            html += "var v=document.getElementById(s.id+'_v');";
            html += "var mi=document.getElementById(s.id+'_min');";
            html += "var ma=document.getElementById(s.id+'_max');";
            // A sensor whose id has no cell, for example one that appeared after the table was
            // built, is skipped.
            html += "if(v)v.innerHTML='<span class=val>'+esc(s.value)+' '+esc(s.unit)+'</span><br>'+makeBar(s.value,s.max,s);";
            html += "if(mi)mi.innerHTML='<span class=min>'+esc(s.min)+' '+esc(s.unit)+'</span>';";
            html += "if(ma)ma.innerHTML='<span class=max>'+esc(s.max)+' '+esc(s.unit)+'</span>';";
            html += "}}}}";
            html += "function updateStatus(){";
            html += "var d=new Date();";
            html += "var t=d.toLocaleTimeString();";
            html += "document.getElementById('status').innerHTML='Last Update: '+t;";
            html += "}";
            // A new request starts every 1000 ms, whether or not the previous one has finished.
            html += "function loop(){load();setTimeout(loop,1000);}loop();";
            html += "</script></body></html>";
            return html;
        }
        
        /// <summary>
        /// Clears the loop flag, then stops and closes the listener, which unblocks GetContext, and
        /// waits up to 500 ms for the request thread. Errors in either step are ignored, so it can
        /// be called when the server never started.
        /// </summary>
        public void StopWebServer()
        {
            webServerRunning = false;
            try
            {
                if (webServer != null && webServer.IsListening)
                {
                    webServer.Stop();
                    webServer.Close();
                }
            }
            catch (Exception ex)
            {
            }
            try
            {
                if (webServerThread != null && webServerThread.IsAlive)
                {
                    webServerThread.Join(500);
                }
            }
            catch (Exception ex)
            {
            }
        }

        /// <summary>
        /// Stops the web server first, since request handling reads the computer, then closes
        /// OpenHardwareMonitor and clears the reference.
        /// </summary>
        public void Dispose()
        {
            this.StopWebServer();
            if (this.computer != null)
            {
                this.computer.Close();
                this.computer = null;
            }
        }

        /// <summary>
        /// Tree node for the system, the mainboard or one hardware item. Children is untyped: it
        /// holds HardwareNode entries under the system and mainboard nodes and SensorCategoryNode
        /// entries under hardware items. HardwareType is the string matched against the type list
        /// in GetAllHardwareData.
        /// </summary>
        public class HardwareNode
        {
            public string Name { get; set; }

            public string HardwareType { get; set; }

            public List<object> Children { get; set; }

            public HardwareNode(string name, string type)
            {
                this.Children = new List<object>();
                this.Name = name;
                this.HardwareType = type;
            }
        }

        /// <summary>
        /// Named group of sensor rows under a hardware node, such as Temperatures or Battery Info.
        /// </summary>
        public class SensorCategoryNode
        {
            public string CategoryName { get; set; }

            public List<SensorNode> Children { get; set; }

            public SensorCategoryNode(string name)
            {
                this.CategoryName = name;
                this.Children = new List<SensorNode>();
            }
        }

        /// <summary>
        /// One displayed row of ready-formatted strings; Max holds a formatted maximum, a reference
        /// value such as "100%", or an empty string.
        /// </summary>
        public class SensorNode
        {
            public string SensorName { get; set; }

            public string Value { get; set; }

            public string Max { get; set; }

            /// <summary>
            /// Formatted lowest reading of an OpenHardwareMonitor sensor; null on the rows computed
            /// here, which have no minimum.
            /// </summary>
            public string Min { get; set; }

            public SensorNode(string name, string value, string max)
            {
                this.SensorName = name;
                this.Value = value;
                this.Max = max;
            }
        }

        /// <summary>
        /// Counter snapshot for one network interface, keyed by its Id. Only the byte counts feed
        /// the rate calculation, and the packet counts are filled in only by the constructor's
        /// baseline snapshot.
        /// </summary>
        private class InterfaceStats
        {
            public string InterfaceId;
            public long BytesSent;
            public long BytesReceived;
            public long PacketsSent;
            public long PacketsReceived;
        }
    }
}
