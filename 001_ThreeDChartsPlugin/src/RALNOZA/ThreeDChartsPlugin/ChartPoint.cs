using System.Collections.ObjectModel;

namespace RALNOZA.ThreeDChartsPlugin
{
    /// <summary>
    /// One measured point: X and Z place it, Y is its height.
    /// </summary>
    public class ChartPoint
    {
        public float X { get; set; }
        public float Y { get; set; }
        public float Z { get; set; }
    }

    /// <summary>
    /// The points of one chart with the names of its three axes.
    /// </summary>
    public class ChartPointCollection : Collection<ChartPoint>
    {
        public string XAxisTitle { get; set; }
        public string YAxisTitle { get; set; }
        public string ZAxisTitle { get; set; }
    }
}
