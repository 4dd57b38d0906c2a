/*
 * Stand-in for the OpenHardwareMonitor sensor library, which reads devices through a Windows
 * driver. This one takes real readings from Linux's files at each Update: CPU clocks from
 * /proc/cpuinfo, CPU loads from the change of /proc/stat, temperatures from /sys/class/thermal
 * and memory from /proc/meminfo. Only the members that HardMonLib calls are here.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;

namespace OpenHardwareMonitor.Hardware
{
    public enum HardwareType { Mainboard, CPU, RAM, GpuNvidia, GpuAti, HDD }

    public enum SensorType { Voltage, Clock, Temperature, Load, Fan, Power, Data, Throughput }

    public interface ISensor
    {
        string Name { get; }
        SensorType SensorType { get; }
        float? Value { get; }
        float? Max { get; }
        float? Min { get; }
        IHardware Hardware { get; }
    }

    public interface IHardware
    {
        string Name { get; }
        HardwareType HardwareType { get; }
        ISensor[] Sensors { get; }
        IHardware[] SubHardware { get; }
        void Update();
    }

    public class Computer
    {
        private readonly List<IHardware> hardware = new List<IHardware>();

        public bool CPUEnabled { get; set; }
        public bool GPUEnabled { get; set; }
        public bool RAMEnabled { get; set; }
        public bool HDDEnabled { get; set; }
        public bool MainboardEnabled { get; set; }
        public bool FanControllerEnabled { get; set; }

        public IHardware[] Hardware
        {
            get { lock (hardware) return hardware.ToArray(); }
        }

        /// <summary>
        /// Makes one item per enabled group that this machine's files can read: GPU, disk,
        /// mainboard and fan readings have no source here and give no item.
        /// </summary>
        public void Open()
        {
            lock (hardware)
            {
                hardware.Clear();
                if (CPUEnabled && File.Exists("/proc/cpuinfo") && File.Exists("/proc/stat"))
                    hardware.Add(new LinuxCpu());
                if (RAMEnabled && File.Exists("/proc/meminfo"))
                    hardware.Add(new LinuxMemory());
            }
        }

        public void Close()
        {
            lock (hardware) hardware.Clear();
        }
    }

    internal class Sensor : ISensor
    {
        public Sensor(string name, SensorType type, IHardware owner)
        {
            Name = name;
            SensorType = type;
            Hardware = owner;
        }

        public string Name { get; private set; }
        public SensorType SensorType { get; private set; }
        public float? Value { get; private set; }
        public float? Max { get; private set; }
        public float? Min { get; private set; }
        public IHardware Hardware { get; private set; }

        /// <summary>Sets the reading; Max and Min keep the highest and lowest since Open.</summary>
        public void Set(float? value)
        {
            Value = value;
            if (value.HasValue && (!Max.HasValue || value.Value > Max.Value))
                Max = value;
            if (value.HasValue && (!Min.HasValue || value.Value < Min.Value))
                Min = value;
        }
    }

    internal abstract class LinuxHardware : IHardware
    {
        protected readonly List<Sensor> sensors = new List<Sensor>();

        public string Name { get; protected set; }
        public abstract HardwareType HardwareType { get; }
        public ISensor[] Sensors { get { lock (sensors) return sensors.ToArray(); } }
        public IHardware[] SubHardware { get { return new IHardware[0]; } }

        public void Update()
        {
            lock (sensors)
            {
                try { Read(); }
                catch (IOException) { }
            }
        }

        protected abstract void Read();

        protected static float Number(string text)
        {
            return float.Parse(text.Trim(), CultureInfo.InvariantCulture);
        }
    }

    internal class LinuxCpu : LinuxHardware
    {
        private const string ThermalFolder = "/sys/class/thermal";
        private readonly Sensor[] clocks;
        private readonly Sensor[] loads; // [0] is "CPU Total", [i] is core i
        private readonly Dictionary<string, Sensor> temperatures = new Dictionary<string, Sensor>();
        private long[][] lastTimes;

        public LinuxCpu()
        {
            string[] info = File.ReadAllLines("/proc/cpuinfo");
            string model = info.Where(l => l.StartsWith("model name")).Select(l => l.Split(new[] { ':' }, 2)[1].Trim()).FirstOrDefault();
            Name = string.IsNullOrEmpty(model) ? "CPU" : model;
            // The count is of "processor" lines, which are logical processors, so a 4-core,
            // 8-thread CPU gets 8 "CPU Core #" clocks and loads here. The library gives one of
            // each per physical core.
            int cores = Math.Max(1, info.Count(l => l.StartsWith("processor")));

            clocks = new Sensor[cores];
            loads = new Sensor[cores + 1];
            loads[0] = new Sensor("CPU Total", SensorType.Load, this);
            for (int i = 0; i < cores; i++)
            {
                clocks[i] = new Sensor("CPU Core #" + (i + 1), SensorType.Clock, this);
                loads[i + 1] = new Sensor("CPU Core #" + (i + 1), SensorType.Load, this);
            }
            sensors.AddRange(clocks);
            sensors.AddRange(loads);
            if (Directory.Exists(ThermalFolder))
            {
                foreach (string zone in Directory.GetDirectories(ThermalFolder, "thermal_zone*").OrderBy(z => z))
                {
                    string typeFile = Path.Combine(zone, "type");
                    string name = File.Exists(typeFile) ? File.ReadAllText(typeFile).Trim() : Path.GetFileName(zone);
                    Sensor sensor = new Sensor(name, SensorType.Temperature, this);
                    // These temperatures are named after the thermal zone's type text or folder
                    // name, not the per-core CPU names the library gives its temperature sensors.
                    temperatures[Path.Combine(zone, "temp")] = sensor;
                    sensors.Add(sensor);
                }
            }
            // The first Update measures the load against this baseline.
            lastTimes = ReadTimes();
        }

        public override HardwareType HardwareType { get { return HardwareType.CPU; } }

        /// <summary>
        /// Each /proc/stat "cpu" line gives its total and idle time; line 0 is all cores together.
        /// </summary>
        private long[][] ReadTimes()
        {
            long[][] times = new long[loads.Length][];
            foreach (string line in File.ReadAllLines("/proc/stat"))
            {
                if (!line.StartsWith("cpu")) continue;
                string[] parts = line.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                int index = parts[0] == "cpu" ? 0 : int.Parse(parts[0].Substring(3)) + 1;
                if (index >= times.Length) continue;
                long[] values = parts.Skip(1).Select(long.Parse).ToArray();
                // idle plus iowait is time the core did no work
                long idle = values[3] + (values.Length > 4 ? values[4] : 0);
                times[index] = new long[] { values.Sum(), idle };
            }
            return times;
        }

        protected override void Read()
        {
            int core = 0;
            foreach (string line in File.ReadAllLines("/proc/cpuinfo"))
            {
                if (line.StartsWith("cpu MHz") && core < clocks.Length)
                    clocks[core++].Set(Number(line.Split(':')[1]));
            }

            long[][] times = ReadTimes();
            for (int i = 0; i < loads.Length; i++)
            {
                if (times[i] == null || lastTimes[i] == null) continue;
                long total = times[i][0] - lastTimes[i][0];
                long idle = times[i][1] - lastTimes[i][1];
                if (total > 0)
                    loads[i].Set(100f * (total - idle) / total);
            }
            lastTimes = times;

            foreach (var zone in temperatures)
            {
                // millidegrees Celsius
                if (File.Exists(zone.Key))
                    zone.Value.Set(Number(File.ReadAllText(zone.Key)) / 1000f);
            }
        }
    }

    internal class LinuxMemory : LinuxHardware
    {
        private readonly Sensor load;
        private readonly Sensor used;
        private readonly Sensor available;

        public LinuxMemory()
        {
            Name = "Generic Memory";
            load = new Sensor("Memory", SensorType.Load, this);
            used = new Sensor("Used Memory", SensorType.Data, this);
            available = new Sensor("Available Memory", SensorType.Data, this);
            sensors.AddRange(new[] { load, used, available });
        }

        public override HardwareType HardwareType { get { return HardwareType.RAM; } }

        protected override void Read()
        {
            var kb = new Dictionary<string, float>();
            foreach (string line in File.ReadAllLines("/proc/meminfo"))
            {
                string[] parts = line.Split(new[] { ':', ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length >= 2) kb[parts[0]] = Number(parts[1]);
            }
            float total, free;
            if (!kb.TryGetValue("MemTotal", out total) || total <= 0) return;
            if (!kb.TryGetValue("MemAvailable", out free)) free = kb["MemFree"];
            // Data readings are in GB, the unit that HardMonLib shows them in.
            used.Set((total - free) / 1024f / 1024f);
            available.Set(free / 1024f / 1024f);
            load.Set(100f * (total - free) / total);
        }
    }
}
