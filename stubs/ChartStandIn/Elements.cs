// Stand-in for System.Windows.Forms.DataVisualization.Charting (Mono's copy throws
// NotImplementedException): the elements a chart holds (areas with their axes, series with
// their points, legends, titles, annotations) and their collections. Chart.cs draws them.
using System.Collections;
using System.Collections.ObjectModel;
using System.Drawing;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public abstract class ChartNamedElement
    {
        public string Name { get; set; } = "";
    }

    public class ChartNamedElementCollection<T> : Collection<T> where T : ChartNamedElement
    {
        public T this[string name]
        {
            get { return this.FirstOrDefault(element => element.Name == name) ?? throw new ArgumentException("No chart element named " + name); }
        }
    }

    public class ChartArea : ChartNamedElement
    {
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public Color BackColor { get; set; }
        public ChartDashStyle BorderDashStyle { get; set; }
        // Kept for the caller; zooming with the mouse is not rebuilt.
        public Cursor CursorX { get; } = new Cursor();
        public Cursor CursorY { get; } = new Cursor();
    }

    public class Cursor
    {
        public bool IsUserEnabled { get; set; }
        public bool IsUserSelectionEnabled { get; set; }
        public Color LineColor { get; set; }
    }

    public class Axis
    {
        public string Title { get; set; } = "";
        // NaN lets the drawing take the range from the data.
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
        public Grid MajorGrid { get; } = new Grid();
        public LabelStyle LabelStyle { get; } = new LabelStyle();
        public IntervalAutoMode IntervalAutoMode { get; set; }
        public AxisScaleView ScaleView { get; } = new AxisScaleView();
        public AxisScrollBar ScrollBar { get; } = new AxisScrollBar();
    }

    public class AxisScaleView
    {
        public bool Zoomable { get; set; }
    }

    public class AxisScrollBar
    {
        public bool IsPositionedInside { get; set; }
    }

    public class Grid
    {
        public Color LineColor { get; set; } = Color.Black;
        public ChartDashStyle LineDashStyle { get; set; }
    }

    public class LabelStyle
    {
        public Font Font { get; set; } = new Font(FontFamily.GenericSansSerif, 8);
    }

    public class Series : ChartNamedElement
    {
        public string LegendText { get; set; } = "";
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Line;
        public ChartValueType XValueType { get; set; }
        public ChartValueType YValueType { get; set; }
        public AxisType YAxisType { get; set; }
        public Color Color { get; set; }
        public ChartDashStyle BorderDashStyle { get; set; }
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public int BorderWidth { get; set; } = 1;
        public string ToolTip { get; set; } = "";
        public string ChartArea { get; set; } = "";
        public string Legend { get; set; } = "";
        public bool IsXValueIndexed { get; set; }
        public DataPointCustomProperties EmptyPointStyle { get; } = new DataPointCustomProperties();
        public DataPointCollection Points { get; }

        public Series()
        {
            Points = new DataPointCollection(this);
        }

        // The chart that holds the series, once added to it.
        internal Chart Chart { get; set; }
    }

    // Adding or clearing series repaints their chart, as the chart control does.
    public class SeriesCollection : ChartNamedElementCollection<Series>
    {
        readonly Chart chart;

        internal SeriesCollection(Chart chart)
        {
            this.chart = chart;
        }

        public Series Add(string name)
        {
            Series series = new Series { Name = name };
            Add(series);
            return series;
        }

        protected override void InsertItem(int index, Series item)
        {
            item.Chart = chart;
            base.InsertItem(index, item);
            chart.Invalidate();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            chart.Invalidate();
        }
    }

    // What a single point may set for itself; a marker style other than None marks the point.
    public class DataPointCustomProperties
    {
        public Color Color { get; set; }
        public Color MarkerColor { get; set; }
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
    }

    public class DataPoint : DataPointCustomProperties
    {
        public DataPoint(double xValue, double[] yValues)
        {
            XValue = xValue;
            YValues = yValues;
        }

        public double XValue { get; set; }
        public string AxisLabel { get; set; } = "";
        public double[] YValues { get; set; }
        public bool IsEmpty { get; set; }
    }

    // Adding or clearing points repaints the chart that holds their series.
    public class DataPointCollection : Collection<DataPoint>
    {
        readonly Series series;

        internal DataPointCollection(Series series)
        {
            this.series = series;
        }

        protected override void InsertItem(int index, DataPoint item)
        {
            base.InsertItem(index, item);
            series.Chart?.Invalidate();
        }

        protected override void ClearItems()
        {
            base.ClearItems();
            series.Chart?.Invalidate();
        }

        // Replaces the points with one per x value, its y values taken from each list in turn.
        public void DataBindXY(IEnumerable xValue, params IEnumerable[] yValues)
        {
            Clear();
            IEnumerator[] yEnumerators = yValues.Select(values => values.GetEnumerator()).ToArray();
            foreach (object x in xValue)
            {
                double[] y = yEnumerators.Select(values => values.MoveNext() ? Convert.ToDouble(values.Current) : 0.0).ToArray();
                Add(new DataPoint(Convert.ToDouble(x), y));
            }
        }

        // A text x value is a label: the point then stands by its number in the series.
        public int AddXY(object xValue, object yValue)
        {
            Add(new DataPoint(xValue is string ? Count + 1 : Convert.ToDouble(xValue), new[] { Convert.ToDouble(yValue) }) { AxisLabel = xValue as string ?? "" });
            return Count - 1;
        }
    }

    public class Legend : ChartNamedElement
    {
        public Collection<LegendItem> CustomItems { get; } = new Collection<LegendItem>();
    }

    // An entry of its own in a legend, shown as its marker and name.
    public class LegendItem : DataPointCustomProperties
    {
        public string Name { get; set; } = "";
    }

    public class BorderSkin
    {
        public Color BackColor { get; set; }
    }

    public class Title : ChartNamedElement
    {
        public Title(string text)
        {
            Text = text;
        }

        public string Text { get; set; }
    }

    public class TitleCollection : ChartNamedElementCollection<Title>
    {
        public Title Add(string text)
        {
            Title title = new Title(text);
            Add(title);
            return title;
        }
    }

    public abstract class Annotation
    {
        public bool Visible { get; set; } = true;
        public DataPoint AnchorDataPoint { get; set; }

        // Draws the annotation with its anchor at the given spot of the picture.
        internal abstract void Draw(Graphics graphics, PointF anchor, Rectangle bounds, Font font);
    }

    public class RectangleAnnotation : Annotation
    {
        public string Text { get; set; } = "";
        public bool IsMultiline { get; set; }

        internal override void Draw(Graphics graphics, PointF anchor, Rectangle bounds, Font font)
        {
            string text = IsMultiline ? Text : Text.Replace('\n', ' ');
            SizeF size = graphics.MeasureString(text, font);
            RectangleF box = new RectangleF(anchor.X, anchor.Y, size.Width + 8, size.Height + 6);
            box.X = Math.Max(bounds.Left, Math.Min(box.X, bounds.Right - box.Width - 1));
            box.Y = Math.Max(bounds.Top, Math.Min(box.Y, bounds.Bottom - box.Height - 1));
            graphics.FillRectangle(Brushes.White, box);
            graphics.DrawRectangle(Pens.Black, box.X, box.Y, box.Width, box.Height);
            graphics.DrawString(text, font, Brushes.Black, box.X + 4, box.Y + 3);
        }
    }
}
