// Stand-in for System.Windows.Forms.DataVisualization.Charting under Mono, whose own assembly throws
// NotImplementedException as soon as a chart area is added. Only the types and members the program uses:
// Chart is a plain Control, its collections hold their items and find them by name, and SaveImage writes a
// white picture of the chart's size with its titles, in the format asked for. Nothing is plotted.
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum ChartImageFormat { Jpeg, Png, Bmp, Gif, Emf }
    public enum Docking { Top, Right, Bottom }
    public enum SeriesChartType { Point, Line, Column, StackedColumn100, Pie, ErrorBar }
    public enum MarkerStyle { None, Square, Triangle }

    /// <summary>An element of a chart that its collection finds by name.</summary>
    public abstract class ChartNamedElement
    {
        public virtual string Name { get; set; }
    }

    /// <summary>The items of one kind in a chart; looked up by position or by name.</summary>
    public class ChartNamedElementCollection<T> : Collection<T> where T : ChartNamedElement
    {
        public T this[string name]
        {
            get
            {
                var item = FindByName(name);
                if (item == null) throw new ArgumentException($"A chart element with the name '{name}' could not be found in the '{GetType().Name}'.");
                return item;
            }
            set { this[IndexOf(name)] = value; }
        }

        public T FindByName(string name) => this.FirstOrDefault(i => i.Name == name);

        public int IndexOf(string name) => IndexOf(FindByName(name));

        protected override void InsertItem(int index, T item)
        {
            if (string.IsNullOrEmpty(item.Name))
                item.Name = NextUniqueName();
            base.InsertItem(index, item);
        }

        /// <summary>The first free name of the form TypeN (e.g. Series1), as a chart names unnamed items.</summary>
        public string NextUniqueName()
        {
            int i = 1;
            while (FindByName(typeof(T).Name + i) != null) i++;
            return typeof(T).Name + i;
        }
    }

    public class ChartAreaCollection : ChartNamedElementCollection<ChartArea>
    {
        public ChartArea Add(string name) { var a = new ChartArea(name); Add(a); return a; }
    }

    public class SeriesCollection : ChartNamedElementCollection<Series>
    {
        public Series Add(string name) { var s = new Series(name); Add(s); return s; }
    }

    public class LegendCollection : ChartNamedElementCollection<Legend>
    {
        public Legend Add(string name) { var l = new Legend(name); Add(l); return l; }
    }

    public class TitleCollection : ChartNamedElementCollection<Title>
    {
        public Title Add(string text) { var t = new Title(text); Add(t); return t; }
    }

    public class Chart : Control, ISupportInitialize
    {
        public ChartAreaCollection ChartAreas { get; } = new ChartAreaCollection();
        public SeriesCollection Series { get; } = new SeriesCollection();
        public LegendCollection Legends { get; } = new LegendCollection();
        public TitleCollection Titles { get; } = new TitleCollection();

        public PrintingManager Printing { get; }

        public Chart() { Printing = new PrintingManager(this); }

        protected override Size DefaultSize => new Size(300, 300);

        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>Writes a white picture of the chart's size with its titles on top.</summary>
        public void SaveImage(Stream imageStream, ChartImageFormat format)
        {
            using var bitmap = new Bitmap(Math.Max(Width, 1), Math.Max(Height, 1));
            using (var g = Graphics.FromImage(bitmap))
            {
                g.Clear(Color.White);
                float y = 4;
                foreach (var title in Titles.Where(t => !string.IsNullOrEmpty(t.Text)))
                {
                    using var brush = new SolidBrush(title.ForeColor);
                    var size = g.MeasureString(title.Text, title.Font, bitmap.Width);
                    g.DrawString(title.Text, title.Font, brush, new RectangleF(0, y, bitmap.Width, size.Height), new StringFormat { Alignment = StringAlignment.Center });
                    y += size.Height;
                }
            }
            bitmap.Save(imageStream, ToImageFormat(format));
        }

        public void SaveImage(string imageFileName, ChartImageFormat format)
        {
            using var file = File.Create(imageFileName);
            SaveImage(file, format);
        }

        // the metafile formats cannot be written here: they get a PNG
        private static ImageFormat ToImageFormat(ChartImageFormat format) => format switch
        {
            ChartImageFormat.Jpeg => ImageFormat.Jpeg,
            ChartImageFormat.Bmp => ImageFormat.Bmp,
            ChartImageFormat.Gif => ImageFormat.Gif,
            _ => ImageFormat.Png,
        };
    }

    /// <summary>Prints the chart's picture (as SaveImage draws it) on one page.</summary>
    public class PrintingManager
    {
        private readonly Chart _chart;

        public PrintingManager(Chart chart) { _chart = chart; }

        public void Print(bool showPrintDialog)
        {
            using var document = new System.Drawing.Printing.PrintDocument();
            using var image = new MemoryStream();
            _chart.SaveImage(image, ChartImageFormat.Png);
            using var picture = Image.FromStream(image);
            document.PrintPage += (sender, e) => e.Graphics.DrawImage(picture, e.MarginBounds.Location);
            if (showPrintDialog)
            {
                using var dialog = new PrintDialog { Document = document };
                if (dialog.ShowDialog() != DialogResult.OK) return;
            }
            document.Print();
        }
    }

    public class ChartArea : ChartNamedElement
    {
        public ChartArea() { }
        public ChartArea(string name) { Name = name; }
        public Axis AxisX { get; } = new Axis();
        public Axis AxisY { get; } = new Axis();
        public ChartArea3DStyle Area3DStyle { get; } = new ChartArea3DStyle();

        /// <summary>Nothing is plotted, so there is no scale to work out: unset axis limits stay NaN.</summary>
        public void RecalculateAxesScale() { }
    }

    public class ChartArea3DStyle
    {
        public bool Enable3D { get; set; }
    }

    public class Grid
    {
        public bool Enabled { get; set; } = true;
    }

    public class TickMark
    {
        public bool Enabled { get; set; } = true;
        public double Interval { get; set; }
    }

    public class Axis
    {
        public string Name { get; set; } = string.Empty;
        public string Title { get; set; } = string.Empty;
        public double Minimum { get; set; } = double.NaN;
        public double Maximum { get; set; } = double.NaN;
        public double Interval { get; set; }
        public double IntervalOffset { get; set; }
        public bool IsLogarithmic { get; set; }
        public double LogarithmBase { get; set; } = 10d;
        public Grid MajorGrid { get; } = new Grid();
        public TickMark MajorTickMark { get; } = new TickMark();
        public TickMark MinorTickMark { get; } = new TickMark();
        public CustomLabelsCollection CustomLabels { get; } = new CustomLabelsCollection();
        public Collection<StripLine> StripLines { get; } = new Collection<StripLine>();
    }

    public class CustomLabel
    {
        public double FromPosition { get; set; }
        public double ToPosition { get; set; }
        public string Text { get; set; } = string.Empty;
    }

    public class CustomLabelsCollection : Collection<CustomLabel>
    {
        public CustomLabel Add(double fromPosition, double toPosition, string text)
        {
            var label = new CustomLabel { FromPosition = fromPosition, ToPosition = toPosition, Text = text };
            Add(label);
            return label;
        }
    }

    public class StripLine
    {
        public double Interval { get; set; }
        public double IntervalOffset { get; set; }
        public double StripWidth { get; set; }
        public Color BackColor { get; set; }
    }

    public class Legend : ChartNamedElement
    {
        public Legend() { }
        public Legend(string name) { Name = name; }
        public bool Enabled { get; set; } = true;
        public Docking Docking { get; set; } = Docking.Right;
        public Collection<LegendItem> CustomItems { get; } = new Collection<LegendItem>();
    }

    public class LegendItem
    {
        /// <summary>Nothing is drawn, so the item keeps neither its name, colour nor image.</summary>
        public LegendItem(string name, Color color, string image) { }
    }

    public class Title : ChartNamedElement
    {
        public Title(string text) { Text = text; }
        /// <summary>SaveImage writes every title on top, so the docking is not kept.</summary>
        public Title(string text, Docking docking, Font font, Color color) { Text = text; Font = font; ForeColor = color; }
        public string Text { get; set; } = string.Empty;
        public Font Font { get; set; } = new Font("Microsoft Sans Serif", 8F);
        public Color ForeColor { get; set; } = Color.Black;
    }

    public class Series : ChartNamedElement
    {
        private readonly Dictionary<string, string> _customProperties = new Dictionary<string, string>();

        public Series() { }
        public Series(string name) { Name = name; }
        /// <summary>Nothing is plotted, so the number of Y values per point is not kept.</summary>
        public Series(string name, int yValues) { Name = name; }

        public string ChartArea { get; set; } = string.Empty;
        public string Legend { get; set; } = string.Empty;
        public string LegendText { get; set; } = string.Empty;
        public SeriesChartType ChartType { get; set; } = SeriesChartType.Column;
        public MarkerStyle MarkerStyle { get; set; }
        public int MarkerSize { get; set; } = 5;
        public string ToolTip { get; set; } = string.Empty;
        public Color Color { get; set; } = Color.Empty;
        public bool IsValueShownAsLabel { get; set; }
        public DataPointCollection Points { get; } = new DataPointCollection();

        /// <summary>The series' custom properties (e.g. "PointWidth").</summary>
        public string this[string name]
        {
            get => _customProperties.TryGetValue(name, out var value) ? value : null;
            set => _customProperties[name] = value;
        }
    }

    public class DataPoint
    {
        public DataPoint() { }
        public DataPoint(double xValue, double yValue) { XValue = xValue; }
        public double XValue { get; set; }
        public string AxisLabel { get; set; } = string.Empty;
        public string Label { get; set; } = string.Empty;
        public Color Color { get; set; } = Color.Empty;

        private readonly Dictionary<string, string> _customProperties = new Dictionary<string, string>();

        /// <summary>The point's custom properties (e.g. "LabelStyle").</summary>
        public string this[string name]
        {
            get => _customProperties.TryGetValue(name, out var value) ? value : null;
            set => _customProperties[name] = value;
        }

        /// <summary>Sets X; a non-numeric X (a category) is kept as the axis label. Nothing is plotted, so the Y values are not kept.</summary>
        public void SetValueXY(object xValue, params object[] yValue)
        {
            if (xValue is string text) AxisLabel = text;
            else XValue = Convert.ToDouble(xValue);
        }
    }

    public class DataPointCollection : Collection<DataPoint>
    {
        public int AddXY(object xValue, params object[] yValue)
        {
            var point = new DataPoint();
            point.SetValueXY(xValue, yValue);
            Add(point);
            return Count - 1;
        }

        public void DataBindXY(IEnumerable xValue, params IEnumerable[] yValues)
        {
            Clear();
            var ys = yValues.Select(y => y.Cast<object>().ToArray()).ToArray();
            int i = 0;
            foreach (var x in xValue)
            {
                AddXY(x, ys.Select(y => y[i]).ToArray());
                i++;
            }
        }
    }
}
