using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using HardMonLib;
using Xunit;
using static HardMonLib.Hardware;

namespace HardMonLib.Tests
{
    public class HardwareTests
    {
        internal static HardwareNode Board(Hardware hardware)
        {
            List<HardwareNode> tree = hardware.GetAllHardwareData();
            HardwareNode system = Assert.Single(tree);
            Assert.Equal("System", system.HardwareType);
            HardwareNode board = Assert.IsType<HardwareNode>(Assert.Single(system.Children));
            Assert.Equal("Mainboard", board.HardwareType);
            return board;
        }

        internal static SensorCategoryNode Category(HardwareNode node, string name)
        {
            return node.Children.Cast<SensorCategoryNode>().Single(c => c.CategoryName == name);
        }

        [Fact]
        public void TreeHoldsCpuClocksAndLoadsAndRam()
        {
            Hardware hardware = new Hardware();
            HardwareNode board = Board(hardware);
            HardwareNode cpu = board.Children.Cast<HardwareNode>().First(n => n.HardwareType == "CPU");
            Assert.All(Category(cpu, "Clocks").Children, s => Assert.EndsWith(" MHz", s.Value));
            Assert.Contains(Category(cpu, "Loads").Children, s => s.SensorName == "Total");
            Assert.Contains(Category(cpu, "Loads").Children, s => s.SensorName == "Core #1");
            Assert.Contains(board.Children.Cast<HardwareNode>(), n => n.HardwareType == "RAM");
            hardware.Dispose();
        }

        [Fact]
        public void CpuLoadIsComputedFromWorkBetweenCalls()
        {
            Hardware hardware = new Hardware();
            hardware.GetAllHardwareData();
            Stopwatch watch = Stopwatch.StartNew();
            double sink = 0;
            while (watch.ElapsedMilliseconds < 500) sink += System.Math.Sqrt(watch.ElapsedTicks);
            HardwareNode cpu = Board(hardware).Children.Cast<HardwareNode>().First(n => n.HardwareType == "CPU");
            SensorNode total = Category(cpu, "Loads").Children.Single(s => s.SensorName == "Total");
            Assert.EndsWith(" %", total.Value);
            double load = double.Parse(total.Value.Replace(" %", ""));
            Assert.InRange(load, 0.1, 100);
            Assert.True(sink > 0);
            hardware.Dispose();
        }
    }
}
