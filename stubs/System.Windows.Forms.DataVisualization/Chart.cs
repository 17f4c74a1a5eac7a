// Stand-in for System.Windows.Forms.DataVisualization, whose Mono build throws when a chart area is
// added: the chart is drawn by ZedGraph.
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using ZedGraph;

namespace System.Windows.Forms.DataVisualization.Charting
{
    public enum SeriesChartType { Column }

    public class ChartArea
    {
        public ChartArea(string name) { }
    }

    public class DataPoint
    {
        public string AxisLabel { get; set; }
        public double[] YValues { get; set; }
    }

    public class DataPointCollection : List<DataPoint>
    {
        public void AddXY(object xValue, object yValue)
        {
            Add(new DataPoint { AxisLabel = xValue.ToString(), YValues = new[] { Convert.ToDouble(yValue) } });
        }
    }

    public class Series
    {
        public Series(string name) { Name = name; }
        public string Name { get; }
        public SeriesChartType ChartType { get; set; }
        public bool IsValueShownAsLabel { get; set; }
        public DataPointCollection Points { get; } = new DataPointCollection();
    }

    /// <summary>
    /// Draws each series as bars, its points' X values as the labels of the x axis.
    /// </summary>
    public class Chart : ZedGraphControl
    {
        public List<ChartArea> ChartAreas { get; } = new List<ChartArea>();
        public List<Series> Series { get; } = new List<Series>();

        // Built anew on each paint: Mono paints the control before its series are added.
        protected override void OnPaint(PaintEventArgs e)
        {
            var pane = GraphPane;
            pane.CurveList.Clear();
            pane.GraphObjList.Clear();
            pane.Title.IsVisible = pane.XAxis.Title.IsVisible = pane.YAxis.Title.IsVisible = pane.Legend.IsVisible = false;
            pane.XAxis.Type = AxisType.Text;
            foreach (var series in Series)
            {
                pane.AddBar(series.Name, null, series.Points.Select(p => p.YValues[0]).ToArray(), Color.SteelBlue);
                pane.XAxis.Scale.TextLabels = series.Points.Select(p => p.AxisLabel).ToArray();
            }
            AxisChange();
            if (Series.Any(s => s.IsValueShownAsLabel)) BarItem.CreateBarLabels(pane, false, "0");
            base.OnPaint(e);
        }
    }
}
