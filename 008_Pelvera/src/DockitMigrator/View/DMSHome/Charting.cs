/*
 * Builds System.Web.UI.DataVisualization chart objects from plain data: BuildChart turns a list of
 * ChartData into a pie, column or other single-series chart, and BuildLineChart plots date/value
 * pairs. Both assemble the chart from shared helpers that make the title, an optional legend, one
 * chart area and one series. GetArea and GetSeries give the area's Name and the series's ChartArea
 * the same Constants value, which places the series in that area. Errors inside GetArea and
 * GetSeries are logged, and the partly built object is still returned, so a failure there does not
 * stop the chart from being built.
 */
using System;
using System.Collections.Generic;
using System.Windows.Controls;
using System.Web.UI.DataVisualization.Charting;

namespace DockitMigrator.View.DMSHome
{
    public static class Charting
    {
        /// <summary>
        /// Width is fixed at 500. A legend is added only for pie charts; for other types GetSeries
        /// also hides each point from the legend.
        /// </summary>
        public static System.Web.UI.DataVisualization.Charting.Chart BuildChart(List<ChartData> data, SeriesChartType chartType, string title, string legendTitle)
        {
            System.Web.UI.DataVisualization.Charting.Chart objChart = new System.Web.UI.DataVisualization.Charting.Chart();
            objChart.BackColor = System.Drawing.Color.White;
            objChart.Width = 500;
            objChart.Titles.Add(GetTitle(title));

            if (chartType == SeriesChartType.Pie)
                objChart.Legends.Add(GetLegend(legendTitle));

            objChart.ChartAreas.Add(GetArea(chartType));
            objChart.Series.Add(GetSeries(data, chartType));
            // With the palette off, colours come from each point's Color, set from ChartData in
            // GetSeries.
            objChart.Palette = ChartColorPalette.None;

            return objChart;
        }

        /// <summary>
        /// Uses the same fixed styling as BuildChart but always takes the Line area settings and
        /// the date-keyed GetSeries overload; no legend is added.
        /// </summary>
        public static System.Web.UI.DataVisualization.Charting.Chart BuildLineChart(Dictionary<DateTime, double> Data, string title)
        {
            return new System.Web.UI.DataVisualization.Charting.Chart
            {
                BackColor = System.Drawing.Color.White,
                Width = 500,
                Titles = { GetTitle(title) },
                ChartAreas = { GetArea(SeriesChartType.Line) },
                Series = { GetSeries(Data) },
                Palette = ChartColorPalette.None
            };
        }
        /// <summary>
        /// Places the title at the top left in 12pt bold, with the font family taken from
        /// Constants.
        /// </summary>
        private static Title GetTitle(string title)
        {
            return new Title
            {
                Alignment = System.Drawing.ContentAlignment.TopLeft,
                Text = title,
                ShadowColor = System.Drawing.Color.FromArgb(32, 0, 0, 0),
                Font = new System.Drawing.Font(Constants.level0String(), 12, System.Drawing.FontStyle.Bold),
                ForeColor = System.Drawing.Color.Black

            };
        }

        private static Legend GetLegend(string title)
        {
            return new Legend
            {
                Enabled = true,
                Font = new System.Drawing.Font(Constants.level0String(), 8, System.Drawing.FontStyle.Regular),
                ForeColor = System.Drawing.Color.Black,
                Title = title
            };
        }

        /// <summary>
        /// Picks settings by chart type: Pie gets a 3D area inclined 30 degrees, Column gets
        /// automatic X label orientation, and every other type, including the Line used by
        /// BuildLineChart, gets X labels rotated 270 degrees, no major grid lines and a Y label
        /// format from Constants.
        /// </summary>
        private static ChartArea GetArea(SeriesChartType type)
        {
            ChartArea objChartArea = new ChartArea();

            try
            {
                // Must match the ChartArea value GetSeries assigns; if the two differ, the series
                // no longer refers to this area.
                objChartArea.Name = Constants.level7StringOne();
                objChartArea.BackColor = System.Drawing.Color.White;
                objChartArea.AxisX.IsLabelAutoFit = false;

                objChartArea.AxisY.IsLabelAutoFit = false;

                objChartArea.AxisX.LabelStyle.Font = new System.Drawing.Font(Constants.level0String(), 10, System.Drawing.FontStyle.Regular);
                objChartArea.AxisY.LabelStyle.Font = new System.Drawing.Font(Constants.level0String(), 10, System.Drawing.FontStyle.Regular);

                if (type == SeriesChartType.Pie)
                {
                    objChartArea.AxisX.Interval = 1;
                    ChartArea3DStyle area = new ChartArea3DStyle();
                    area.Enable3D = true;
                    area.Inclination = 30;
                    area.PointGapDepth = 20;
                    objChartArea.Area3DStyle = area;
                }
                else if (type == SeriesChartType.Column)
                {
                    objChartArea.AxisX.TextOrientation = TextOrientation.Auto;
                    objChartArea.AxisX.Interval = 1;
                }
                else
                {
                    objChartArea.AxisX.TextOrientation = TextOrientation.Rotated270;
                    objChartArea.AxisX.MajorGrid.Enabled = false;
                    objChartArea.AxisX.Interval = 1;
                    // Goes with the Time Y value type set in the date-keyed GetSeries.
                    objChartArea.AxisY.IntervalType = DateTimeIntervalType.Seconds;
                    objChartArea.AxisY.LabelStyle.Format = Constants.level0StringSix();
                    objChartArea.AxisY.MajorGrid.Enabled = false;
                }
            }
            catch(Exception exp)
            {
                // The area keeps whatever was set before the exception and is still returned
                // below.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.level4String(), Constants.level0StringTwo(), exp.Message);
            }

            return objChartArea;
        }

        /// <summary>
        /// Adds one point per ChartData in list order; an empty list gives a series with no points.
        /// </summary>
        private static Series GetSeries(List<ChartData> data, SeriesChartType type)
        {
            Series objSeries = new System.Web.UI.DataVisualization.Charting.Series();

            try
            {
                objSeries.Name = Constants.level7StringOne();
                objSeries.IsValueShownAsLabel = false;
                objSeries.ChartType = type;

                if (type == SeriesChartType.Pie)
                {
                    foreach (ChartData item in data)
                    {
                        DataPoint point = objSeries.Points.Add(item.Value);

                        // Only positive values get a label: a point with Value 0 or less is still
                        // added, coloured and named in the legend, but shows no label text. A
                        // titled point's label formats the title together with the other Constants
                        // value.
                        if (item.Value > 0)
                        {
                            if (string.IsNullOrEmpty(item.Title))
                                point.Label = Constants.level0StringTwelve();
                            else
                                point.Label = string.Format(Constants.level0StringFour(), item.Title, Constants.level0StringTwelve());
                        }

                        point.BorderColor = System.Drawing.Color.Black;
                        point.LabelToolTip = item.Name;
                        point.LabelForeColor = System.Drawing.Color.White;
                        point.Color = item.Color;
                        point.LegendText = item.Name;
                    }
                }
                else
                {
                    // Each point's X axis label is the item's Name and its own label is the item's
                    // Title.
                    foreach (ChartData item in data)
                    {
                        DataPoint point = objSeries.Points.Add(item.Value);
                        point.Label = item.Title;
                        point.SetValueY(item.Value);
                        point.AxisLabel = item.Name;
                        point.IsVisibleInLegend = false;
                        point.LabelForeColor = System.Drawing.Color.Black;
                        point.BorderColor = System.Drawing.Color.Black;
                        point.Color = item.Color;
                    }

                    // Sets two custom series attributes keyed by Constants values, the second to
                    // 0.6 as text.
                    objSeries[Constants.level5StringFour()] = Constants.level0StringNine();
                    objSeries[Constants.level5StringFive()] = 0.6.ToString();
                }

                // Ties the series to the area GetArea named with the same value.
                objSeries.ChartArea = Constants.level7StringOne();
            }
            catch (Exception exp)
            {
                // The series is still returned below with whatever points were added before the
                // failure.
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.level4String(), Constants.level0StringOne(), exp.Message);
            }

            return objSeries;
        }

        /// <summary>
        /// Copies the dictionary into parallel X and Y lists, so points follow the dictionary's
        /// enumeration order; nothing is sorted here. An empty dictionary gives a series with no
        /// points.
        /// </summary>
        private static Series GetSeries(Dictionary<DateTime, double> Data)
        {
            Series objSeries = new System.Web.UI.DataVisualization.Charting.Series();

            try
            {
                List<DateTime> x = new List<DateTime>();
                List<double> y = new List<double>();

                objSeries.Name = Constants.level7StringOne();
                objSeries.IsValueShownAsLabel = false;
                objSeries.ChartType = SeriesChartType.Line;

                // Y values are typed as Time, matching the seconds interval and label format that
                // GetArea sets up for the Line type.
                objSeries.YValueType = ChartValueType.Time;


                foreach (var item in Data)
                {
                    x.Add(item.Key);
                    y.Add(item.Value);
                }

                // X comes first in DataBindXY here; each Y value lines up by index with its date
                // in x.
                objSeries.Points.DataBindXY(x, y);
            }
            catch (Exception exp)
            {
                Pelvera.Windows.Application.Logging.ErrorLog.ActiveErrorLogWriter.WriteToLog(Constants.level4String(), Constants.level0StringOne(), exp.Message);
            }

            return objSeries;
        }
    }

    /// <summary>
    /// Immutable input for one BuildChart point: Name becomes the legend text or axis label, Title
    /// the label text, Value the Y value and Color the point colour.
    /// </summary>
    public class ChartData
    {
        private readonly string _name = string.Empty;
        private readonly string _title = string.Empty;
        /// <summary>
        /// Backs the Value property.
        /// </summary>
        private readonly double _size = 0;
        private readonly System.Drawing.Color _color;

        public ChartData(string name, string title, double value, System.Drawing.Color color)
        {
            _name = name;
            _title = title;
            _size = value;
            _color = color;
        }

        public string Name
        {
            get
            {
                return _name;
            }
        }

        public string Title
        {
            get
            {
                return _title;
            }
        }

        public double Value
        {
            get
            {
                return _size;
            }
        }

        public System.Drawing.Color Color
        {
            get
            {
                return _color;
            }
        }
    }
}
