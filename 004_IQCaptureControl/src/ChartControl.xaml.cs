/*
 * Hosts a WinForms Super2d3dGraph line chart inside a WPF user control and fills it from
 * comma-separated files. The graph is created only when the control loads, so DrawMultipleSeries
 * and ResetChart work only after that, and SaveChart does nothing before it. DrawMultipleSeries
 * skips a seven-line header in each file, takes column 0 as X labels and columns 1 to 4 as series,
 * and passes every series to the graph before one refresh. SaveChart writes the current image as a
 * JPEG, and ResetChart clears and redraws the chart.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms.Integration;
using Super2d3dGraphLibrary;

namespace IQCaptureControl
{
    /// <summary>
    /// Interaction logic for ChartControl.xaml
    /// </summary>
    public partial class ChartControl : UserControl
    {
        /// <summary>
        /// Stays null until UserControl_Loaded runs; DrawMultipleSeries and ResetChart use it
        /// without a null check.
        /// </summary>
        public Super2d3dGraph super2d3dGraphCurrent;
        public ChartControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Builds the graph and places it in grid1 through a WindowsFormsHost, because the chart is
        /// a WinForms control.
        /// </summary>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            WindowsFormsHost host = new WindowsFormsHost();
            super2d3dGraphCurrent = new Super2d3dGraph();
            super2d3dGraphCurrent.Style = Super2d3dGraphLibrary.STYLE2D3D.STYLE2D_LINE;	
            super2d3dGraphCurrent.LicenseeIdentifier = "YOUR_LICENSEE_IDENTIFIER";
            host.Child = super2d3dGraphCurrent;
            grid1.Children.Add(host);
        }

        /// <summary>
        /// noOfSeriesPerFile sizes the series array together with the file count. An empty list
        /// returns before the graph is touched.
        /// </summary>
        public void DrawMultipleSeries(List<string> filePath, string title, int noOfSeriesPerFile)
        {
            if (filePath.Count == 0)
                return;
            // Turned off while the many properties and series are set; the RefreshChart call at
            // the end draws the result once.
            super2d3dGraphCurrent.AutoRefresh = false;
            super2d3dGraphCurrent.Style = STYLE2D3D.STYLE2D_LINE;
            super2d3dGraphCurrent.Title = title;
            super2d3dGraphCurrent.ShowValues = false;
            super2d3dGraphCurrent.ShowDataTable = false;
            super2d3dGraphCurrent.XAxisDividersCount = 5;
            super2d3dGraphCurrent.ShowSurface = false;
            super2d3dGraphCurrent.ShowPoints = false;
            super2d3dGraphCurrent.WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID;
            super2d3dGraphCurrent.ShowDividersX = true;
            super2d3dGraphCurrent.ShowLegend = true;
            super2d3dGraphCurrent.ZoomEnabled = false;
            super2d3dGraphCurrent.ZoomMode = ZOOM_MODE.XAXIS_ONLY;
            // X-axis labels come from column 0. The index restarts at 0 for each file, so later
            // files overwrite earlier labels. The array grows when a file has more than 10000
            // data lines.
            string[] itemsLegend = new string[10000];
            super2d3dGraphCurrent.SeriesLegend = new string[] {"Series0","Series1","Series2","Series3"};
            super2d3dGraphCurrent.LegendText = "";
            super2d3dGraphCurrent.SeriesColor = new System.Drawing.Color[] {System.Drawing.Color.MediumBlue,
                                                                      System.Drawing.Color.LightBlue,
                                                                      System.Drawing.Color.PaleGreen,
                                                                      System.Drawing.Color.SandyBrown};
            super2d3dGraphCurrent.SeriesLineStyle = new System.Drawing.Pen[] {new System.Drawing.Pen(System.Drawing.Color.MediumBlue),
                                                                        new System.Drawing.Pen(System.Drawing.Color.LightBlue),
                                                                        new System.Drawing.Pen(System.Drawing.Color.PaleGreen),
                                                                        new System.Drawing.Pen(System.Drawing.Color.SandyBrown)};
            // Worked example: 2 files with 4 series each give 8 slots. If the first file has only
            // columns 0 and 1, it fills slot 0, the second file starts at slot 1, and unfilled
            // slots stay null.
            System.Collections.ArrayList[] arrayList = new System.Collections.ArrayList[noOfSeriesPerFile * filePath.Count];
            // j is the next free slot in arrayList and carries across files, so each file's series
            // follow the previous file's.
            int j = 0;
            foreach (string path in filePath)
            {
                // A null entry ends the whole method, and no series are handed to the graph.
                if (path == null)
                    return;
                System.Collections.ArrayList argumentList = new System.Collections.ArrayList();
                System.Collections.ArrayList argumentListMagInPhase = new System.Collections.ArrayList();
                System.Collections.ArrayList argumentListMagQuadrature = new System.Collections.ArrayList();
                System.Collections.ArrayList argumentListMagTotal = new System.Collections.ArrayList();
                // Read the file line by line.
                System.IO.StreamReader file = new System.IO.StreamReader(path);
                try
                {
                    //Skip the first seven lines
                    file.ReadLine(); file.ReadLine(); file.ReadLine(); file.ReadLine(); file.ReadLine(); file.ReadLine(); file.ReadLine();
                    // Counts the data lines of this file and indexes itemsLegend, so its final
                    // value is the number of labels written.
                    int i = 0;
                    // Peek returns -1 at the end of the stream, which ends the loop.
                    while (file.Peek() >= 0)
                    {
                        Double val;
                        string line = file.ReadLine();
                        string[] argument = line.Split(',');
                        if (i >= itemsLegend.Length)
                            Array.Resize(ref itemsLegend, itemsLegend.Length * 2);
                        itemsLegend[i++] = argument[0];
                        // Column 1 uses Parse, not TryParse, so a line with no second field or a
                        // non-numeric one throws; the finally block still disposes the reader
                        // before the exception leaves.
                        argumentList.Add(Double.Parse(argument[1]));
                        // Fields 2, 3 and 4 are optional and read only when present.
                        if (argument.Length > 2)
                        {
                            // A field that fails to parse is left out of its list rather than
                            // stopping the read.
                            if (Double.TryParse(argument[2], out val))
                                argumentListMagInPhase.Add(Double.Parse(argument[2]));
                            if (argument.Length > 3 && Double.TryParse(argument[3], out val))
                                argumentListMagQuadrature.Add(Double.Parse(argument[3]));
                            if (argument.Length > 4 && Double.TryParse(argument[4], out val))
                                argumentListMagTotal.Add(Double.Parse(argument[4]));
                        }
                    }
                    // The column 1 list is always stored, even when empty. The optional lists are
                    // stored only when they hold values, so a file adds between one and four
                    // series in column order.
                    arrayList[j++] = argumentList;
                    if (argumentListMagInPhase.Count > 0)
                        arrayList[j++] = argumentListMagInPhase;
                    if (argumentListMagQuadrature.Count > 0)
                        arrayList[j++] = argumentListMagQuadrature;
                    if (argumentListMagTotal.Count > 0)
                        arrayList[j++] = argumentListMagTotal;
                }
                finally
                {
                    // Runs whether the read ends normally or by an exception, so the file handle
                    // is released either way.
                    if (file != null)
                        file.Dispose();
                }
            }
            super2d3dGraphCurrent.Series = arrayList;
            // Entries past the last data line stay null, because the array keeps its 10000-slot or
            // doubled length.
            super2d3dGraphCurrent.ItemsLegend = itemsLegend;
            super2d3dGraphCurrent.RefreshChart();
        }

        public void SaveChart(string path)
        {
            string saveImagePath;
            if (super2d3dGraphCurrent != null)
            {
                // The name is the chart title followed by the local time to the second and ".jpg",
                // combined onto the given folder.
                saveImagePath = Path.Combine(path, super2d3dGraphCurrent.Title + DateTime.Now.ToString("yyyyMMddHHmmss") + ".jpg");
                super2d3dGraphCurrent.Image.Save(saveImagePath, System.Drawing.Imaging.ImageFormat.Jpeg);
            }
        }
        
        public void ResetChart()
        {
            // Needs UserControl_Loaded to have run, because the graph field is assigned only
            // there.
            super2d3dGraphCurrent.Reset(true);
            super2d3dGraphCurrent.RefreshChart();
        }
    }
}
