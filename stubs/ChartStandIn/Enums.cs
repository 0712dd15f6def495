// Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's copy throws
// NotImplementedException): the enumerations its callers name.
namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Point, Line, Area }

    public enum MarkerStyle { None, Square, Diamond, Triangle, Cross, Star4, Star5, Star10 }

    public enum ChartDashStyle { NotSet, Dash, Dot, Solid }

    public enum ChartValueType { Auto, Double }

    public enum AxisType { Primary }

    public enum ChartImageFormat { Png }

    public enum IntervalAutoMode { FixedCount, VariableCount }
}
