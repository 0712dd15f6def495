/*
 * Reads a data file named on the command line, turns its sections into lines, point sets,
 * histograms, highlight boxes and annotations, and renders them on a chart that is saved as a PNG
 * image. LoadData picks a parser from the plot-type argument. Each Process_* method walks the file
 * through the shared BsvReader and calls one Get_* reader per section. Each reader returns its
 * data together with the first field of the line that stopped it, and the caller uses that marker
 * to pick the next section. The Process_* methods collect the results and the running axis extents
 * in PlotState, which the Get_* readers never touch. After the file is closed, InitializeChart
 * sets the axes from those extents, PlotChart adds titles and series, and Form1_Load saves the
 * image.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using System.Windows.Forms.DataVisualization.Charting;
using System.ComponentModel;
using System.Text.RegularExpressions;

namespace WindowsFormsApplication2
{
    /// <summary>
    /// A window holding one chart. Parsing runs completely during Load, before any chart area or
    /// series is created, so the chart code reads nothing from the file and depends only on what
    /// PlotState holds by then.
    /// </summary>
    public class Form1 : Form
    {
        /// <summary>
        /// Shared parse result: command-line settings, axis labels, title, every collected series,
        /// and the X/Y extents. Each Process_* method widens those extents as it adds data, and
        /// InitializeChart, Add_Annotation and AddHilightBox read them back later.
        /// </summary>
        Plot_State_s PlotState;
        /// <summary>
        /// Created in LoadData over the open StreamReader. Every section reader advances this same
        /// instance, so each one starts on the line after the one where the previous reader
        /// stopped.
        /// </summary>
        public BsvReader BsvReader;
        /// <summary>
        /// Created and shown from the constructor before the designer code builds the controls.
        /// </summary>
        Splash_Screen splash_screen;
        /// <summary>
        /// Designer container for components; released in Dispose when it was created.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The only chart. InitializeComponent gives it a legend but no chart area, so
        /// ChartAreas[0] exists only after InitializeChart has added one.
        /// </summary>
        private System.Windows.Forms.DataVisualization.Charting.Chart chart1;

        /// <summary>
        /// The splash screen is shown before InitializeComponent, so it is up while the controls
        /// and the chart are created; the data file is not read until the Load event.
        /// </summary>
        public Form1()
        {
            splash_screen = new Splash_Screen();
            splash_screen.ShowSplash();
            InitializeComponent();
        }

        /// <summary>
        /// Load handler wired in InitializeComponent; the whole pipeline of parse, axis setup,
        /// series creation and image export runs here in sequence.
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
            try
            {
                // LoadData returns false for an unknown plot type, a missing file or an
                // unrecognised header, and also when the ADCIQ parser rejects the CW row. In that
                // case the chart stays empty and no image is written.
                if (LoadData())
                {
                    // The order matters. InitializeChart creates ChartAreas[0], which PlotChart
                    // writes axis titles into. Both must finish before SaveImage renders the chart
                    // to disk.
                    InitializeChart();
                    PlotChart();
                    // The image is written whether or not the window stays open. For Gen8 inputs,
                    // LoadData has already appended .png to the output name.
                    chart1.SaveImage(PlotState.OutPut_File_Name, ChartImageFormat.Png);
                    // A visibility argument of -H ends the program straight after saving, so the
                    // form closes without waiting for the user.
                    if (PlotState.Visibility == "-H")
                    {
                        Application.Exit();
                    }
                }
            }
            catch (Exception Exec)
            {
                // Any exception from parsing or rendering lands here, including index errors from
                // malformed rows. The message shows the full exception text followed by the input
                // file name, so the failing file can be identified.
                string ErrStr;
                ErrStr = Exec.ToString();
                ErrStr = ErrStr + "\n\nInput File: " + PlotState.File_Name;
                MessageBox.Show(ErrStr);
            }
        }

        /// <summary>
        /// Applies labels and title, fixes the rendering size and resolution, then adds every
        /// collected element. It writes into ChartAreas[0] and so expects InitializeChart to have
        /// run first.
        /// </summary>
        private void PlotChart()
        {
            chart1.ChartAreas[0].AxisX.Title = PlotState.Plot_X_Label;
            chart1.ChartAreas[0].AxisY.Title = PlotState.Plot_Y_Label;
            string Title = "";
            // A constellation header is split on single spaces, and only the token after the first
            // space is used as a title prefix. For "A B" and a title "T", the chart title becomes
            // "B T". The header must therefore contain a space.
            if (PlotState.Plot_Constellation != "")
            {
                char[] Splitter = { ' ' };
                string[] tmpstr = PlotState.Plot_Constellation.Split(Splitter);
                Title = tmpstr[1] + " ";
            }
            Title += PlotState.Plot_Title;
            chart1.Titles.Add(Title);
            // Sets the chart to 1024x768 and 1200 DPI rendering before series are added and before
            // Form1_Load saves the image.
            chart1.Size = new Size(1024, 768);
            chart1.RenderingDpiX = 1200;
            chart1.RenderingDpiY = 1200;
            Add_Chart_Elements(PlotState);
            // Requests a repaint of the visible chart so the newly added series appear on screen.
            chart1.Invalidate();
        }

        /// <summary>
        /// Reads x y pairs, one per line, into a single point list drawn with markers. It stops at
        /// a null line, a line exactly equal to "4444 4444", or a line starting with "***". It
        /// returns the list and the first space-separated field of the stopping line, so "*** 2"
        /// yields "***" and "4444 4444" yields "4444".
        /// </summary>
        private Point_Series_State Get_Point_Series_Data(BsvReader BsvReader)
        {
            Point_Series_State returnValue;
            char[] Splitter = { ' ' };
            string[] str;
            Point_List point_list = new Point_List();
            point_list.xVals = (new List<double>());
            point_list.yVals = (new List<double>());
            point_list.Add_Marker = true;
            // The extents start inverted, with the minimum at 99999.9 and the maximum at -99999.9,
            // so the first point with values inside that range replaces both ends.
            point_list.Y_Min = 99999.9;
            point_list.Y_Max = -99999.9;
            point_list.X_Min = 99999.9;
            point_list.X_Max = -99999.9;

            string CurrentLine = BsvReader.ReadLine();
            while ((CurrentLine != null) && (CurrentLine != "4444 4444") && (!CurrentLine.StartsWith("***")))
            {
                // Lines are split on single spaces and only the first two fields are used. A field
                // that fails to parse leaves 0 through TryParse, so "abc 5" adds the point (0, 5).
                str = CurrentLine.Split(Splitter);
                double x, y;
                double.TryParse(str[0], out x);
                double.TryParse(str[1], out y);
                point_list.xVals.Add(x);
                point_list.yVals.Add(y);
                if (y < point_list.Y_Min)
                    point_list.Y_Min = y;
                if (y > point_list.Y_Max)
                    point_list.Y_Max = y;
                if (x < point_list.X_Min)
                    point_list.X_Min = x;
                if (x > point_list.X_Max)
                    point_list.X_Max = x;
                // End of file is tested after the point is stored. The last line of the file is
                // therefore kept as data, and CurrentLine still holds it when the loop ends, so
                // the returned delimiter is that line's x text.
                if (BsvReader.ReachedEndOfFile())
                    break;
                CurrentLine = BsvReader.ReadLine();
            }
            returnValue.Point_List = point_list;
            str = CurrentLine.Split(Splitter);
            returnValue.Last_Delimiter = str[0];
            return returnValue;
        } /*Get_Point_Series_Data*/

        /// <summary>
        /// Sorts jammer power points into five marker lists using the type code in the third field,
        /// and reads until "6666 6666" or end of stream. Each list has its own legend name and
        /// marker shape; the callers colour them all the same, so only the marker tells the classes
        /// apart.
        /// </summary>
        private Point_List_Series_State Get_WBIQ_Jammer_Power_Data(BsvReader BsvReader)
        {
            char[] Splitter = { ' ' };
            string[] str;
            // Each list starts empty with inverted extents of ±99999.9, so the first point routed
            // to it sets all four bounds.
            Point_List point_list_LT50 = new Point_List();
            point_list_LT50.PointList_Name = "Jammer: BW <= 50Hz";
            point_list_LT50.xVals = (new List<double>());
            point_list_LT50.yVals = (new List<double>());
            point_list_LT50.Add_Marker = true;
            point_list_LT50.Y_Min = 99999.9;
            point_list_LT50.Y_Max = -99999.9;
            point_list_LT50.X_Min = 99999.9;
            point_list_LT50.X_Max = -99999.9;
            point_list_LT50.Add_Marker = true;
            point_list_LT50.Marker = MarkerStyle.Cross;

            Point_List point_list_GT50_LT1K = new Point_List();
            point_list_GT50_LT1K.PointList_Name = "Jammer: 50Hz < BW <= 1kHz";
            point_list_GT50_LT1K.xVals = new List<double>();
            point_list_GT50_LT1K.yVals = new List<double>();
            point_list_GT50_LT1K.Y_Min = 99999.9;
            point_list_GT50_LT1K.Y_Max = -99999.9;
            point_list_GT50_LT1K.X_Min = 99999.9;
            point_list_GT50_LT1K.X_Max = -99999.9;
            point_list_GT50_LT1K.Add_Marker = true;
            point_list_GT50_LT1K.Marker = MarkerStyle.Star10;

            Point_List point_list_GSM = new Point_List();
            point_list_GSM.PointList_Name = "GSM Blanking Jammer";
            point_list_GSM.xVals = new List<double>();
            point_list_GSM.yVals = new List<double>();
            point_list_GSM.Y_Min = 99999.9;
            point_list_GSM.Y_Max = -99999.9;
            point_list_GSM.X_Min = 99999.9;
            point_list_GSM.X_Max = -99999.9;
            point_list_GSM.Add_Marker = true;
            point_list_GSM.Marker = MarkerStyle.Square;

            Point_List point_list_GT1K_LT10K = new Point_List();
            point_list_GT1K_LT10K.PointList_Name = "Jammer: 1kHz < BW <= 10kHz";
            point_list_GT1K_LT10K.xVals = new List<double>();
            point_list_GT1K_LT10K.yVals = new List<double>();
            point_list_GT1K_LT10K.Y_Min = 99999.9;
            point_list_GT1K_LT10K.Y_Max = -99999.9;
            point_list_GT1K_LT10K.X_Min = 99999.9;
            point_list_GT1K_LT10K.X_Max = -99999.9;
            point_list_GT1K_LT10K.Add_Marker = true;
            point_list_GT1K_LT10K.Marker = MarkerStyle.Star4;

            Point_List point_list_GT10K = new Point_List();
            point_list_GT10K.PointList_Name = "Jammer: BW > 10kHz";
            point_list_GT10K.xVals = new List<double>();
            point_list_GT10K.yVals = new List<double>();
            point_list_GT10K.Y_Min = 99999.9;
            point_list_GT10K.Y_Max = -99999.9;
            point_list_GT10K.X_Min = 99999.9;
            point_list_GT10K.X_Max = -99999.9;
            point_list_GT10K.Add_Marker = true;
            point_list_GT10K.Marker = MarkerStyle.Triangle;

            // Each iteration handles one row. The switch routes the point to exactly one list, or
            // drops it when the code is unknown.
            string CurrentLine = BsvReader.ReadLine();
            while ((CurrentLine != null) && (CurrentLine != "6666 6666"))
            {
                str = CurrentLine.Split(Splitter);
                double x, y;
                int type;
                double.TryParse(str[0], out x);
                double.TryParse(str[1], out y);
                int.TryParse(str[2], out type);
                // The parsed integer is cast to Jammer_Types. A value matching none of the five
                // cases falls to default, and its point is dropped.
                Jammer_Types jammer_type = (Jammer_Types)type;
                switch (jammer_type)
                {
                    case Jammer_Types.GSM:
                        point_list_GSM.xVals.Add(x);
                        point_list_GSM.yVals.Add(y);
                        if (y < point_list_GSM.Y_Min)
                            point_list_GSM.Y_Min = y;
                        if (y > point_list_GSM.Y_Max)
                            point_list_GSM.Y_Max = y;
                        if (x < point_list_GSM.X_Min)
                            point_list_GSM.X_Min = x;
                        if (x > point_list_GSM.X_Max)
                            point_list_GSM.X_Max = x;
                        break;
                    case Jammer_Types.Bandwidth_lt_50:
                        point_list_LT50.xVals.Add(x);
                        point_list_LT50.yVals.Add(y);
                        if (y < point_list_LT50.Y_Min)
                            point_list_LT50.Y_Min = y;
                        if (y > point_list_LT50.Y_Max)
                            point_list_LT50.Y_Max = y;
                        if (x < point_list_LT50.X_Min)
                            point_list_LT50.X_Min = x;
                        if (x > point_list_LT50.X_Max)
                            point_list_LT50.X_Max = x;
                        break;
                    case Jammer_Types.Bandwidth_btw_50_1k:
                        point_list_GT50_LT1K.xVals.Add(x);
                        point_list_GT50_LT1K.yVals.Add(y);
                        if (y < point_list_GT50_LT1K.Y_Min)
                            point_list_GT50_LT1K.Y_Min = y;
                        if (y > point_list_GT50_LT1K.Y_Max)
                            point_list_GT50_LT1K.Y_Max = y;
                        if (x < point_list_GT50_LT1K.X_Min)
                            point_list_GT50_LT1K.X_Min = x;
                        if (x > point_list_GT50_LT1K.X_Max)
                            point_list_GT50_LT1K.X_Max = x;
                        break;
                    case Jammer_Types.Bandwidth_btw_1k_10k:
                        point_list_GT1K_LT10K.xVals.Add(x);
                        point_list_GT1K_LT10K.yVals.Add(y);
                        if (y < point_list_GT1K_LT10K.Y_Min)
                            point_list_GT1K_LT10K.Y_Min = y;
                        if (y > point_list_GT1K_LT10K.Y_Max)
                            point_list_GT1K_LT10K.Y_Max = y;
                        if (x < point_list_GT1K_LT10K.X_Min)
                            point_list_GT1K_LT10K.X_Min = x;
                        if (x > point_list_GT1K_LT10K.X_Max)
                            point_list_GT1K_LT10K.X_Max = x;
                        break;
                    case Jammer_Types.Bandwidth_gt_10k:
                        point_list_GT10K.xVals.Add(x);
                        point_list_GT10K.yVals.Add(y);
                        if (y < point_list_GT10K.Y_Min)
                            point_list_GT10K.Y_Min = y;
                        if (y > point_list_GT10K.Y_Max)
                            point_list_GT10K.Y_Max = y;
                        if (x < point_list_GT10K.X_Min)
                            point_list_GT10K.X_Min = x;
                        if (x > point_list_GT10K.X_Max)
                            point_list_GT10K.X_Max = x;
                        break;
                    default:
                        {
                            // For an unknown type, the next line is read and continue jumps back
                            // to the loop test, bypassing the end-of-file check at the bottom. At
                            // end of file, the break leaves only the switch, and the bottom check
                            // then ends the loop.
                            if (!BsvReader.ReachedEndOfFile())
                            {
                                CurrentLine = BsvReader.ReadLine();
                                continue;
                            }
                            break;
                        }
                }
                if (BsvReader.ReachedEndOfFile())
                    break;
                CurrentLine = BsvReader.ReadLine();
            }
            Point_List_Series_State returnValue;
            returnValue.Point_List = new List<Point_List>();
            // Only non-empty lists are returned, in this fixed order. The Process_Gen8_WBIQ_Plot
            // loop that advances its index only for non-empty lists relies on this.
            if (point_list_LT50.xVals.Count > 0)
                returnValue.Point_List.Add(point_list_LT50);
            if (point_list_GT50_LT1K.xVals.Count > 0)
                returnValue.Point_List.Add(point_list_GT50_LT1K);
            if (point_list_GSM.xVals.Count > 0)
                returnValue.Point_List.Add(point_list_GSM);
            if (point_list_GT1K_LT10K.xVals.Count > 0)
                returnValue.Point_List.Add(point_list_GT1K_LT10K);
            if (point_list_GT10K.xVals.Count > 0)
                returnValue.Point_List.Add(point_list_GT10K);

            // The delimiter is the first field of the line that stopped the loop. A "6666 6666"
            // line yields "6666", which sends the caller on to the input-tone section.
            str = CurrentLine.Split(Splitter);
            returnValue.Last_Delimiter = str[0];
            return returnValue;
        } /*Get_WBIQ_Jammer_Power_Data*/

        /// <summary>
        /// Collects multi-tone jammer power points into one cross-marker list until "3333 3333" or
        /// "******Start". Lines equal to "2222 2222" are skipped instead of ending the read, so
        /// several sub-blocks can feed the same list.
        /// </summary>
        private Point_List_Series_State Get_WBIQ_Multitone_Jammer_Power_Data(BsvReader BsvReader)
        {
            char[] Splitter = { ' ' };
            string[] str;
            Point_List point_list = new Point_List();
            point_list.PointList_Name = "Multi-Tone Jammer";
            point_list.xVals = (new List<double>());
            point_list.yVals = (new List<double>());
            point_list.Add_Marker = true;
            point_list.Y_Min = 99999.9;
            point_list.Y_Max = -99999.9;
            point_list.X_Min = 99999.9;
            point_list.X_Max = -99999.9;
            point_list.Add_Marker = true;
            point_list.Marker = MarkerStyle.Cross;

            string CurrentLine = BsvReader.ReadLine();
            while ((CurrentLine != null) && (CurrentLine != "3333 3333") && (CurrentLine != "******Start"))
            {
                // Only rows other than the "2222 2222" separator become points; the separator row
                // still passes through the end-of-file check and the next read.
                if (CurrentLine != "2222 2222")
                {
                    str = CurrentLine.Split(Splitter);
                    double x, y;
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                    point_list.xVals.Add(x);
                    point_list.yVals.Add(y);
                    if (y < point_list.Y_Min)
                        point_list.Y_Min = y;
                    if (y > point_list.Y_Max)
                        point_list.Y_Max = y;
                    if (x < point_list.X_Min)
                        point_list.X_Min = x;
                    if (x > point_list.X_Max)
                        point_list.X_Max = x;
                }
                if (BsvReader.ReachedEndOfFile())
                    break;

                CurrentLine = BsvReader.ReadLine();
            }
            Point_List_Series_State returnValue;
            returnValue.Point_List = new List<Point_List>();
            // With no points, an empty list is returned, and the caller's Count test then adds
            // nothing.
            if (point_list.xVals.Count > 0)
                returnValue.Point_List.Add(point_list);

            // "3333 3333" yields "3333", so the highlight box comes next. "******Start" is
            // returned whole, and the caller goes straight to the annotation.
            str = CurrentLine.Split(Splitter);
            returnValue.Last_Delimiter = str[0];
            return returnValue;
        } /*Get_WBIQ_Multitone_Jammer_Power_Data*/

        /// <summary>
        /// Splits the jammer spectrum into separate lines at each "8888 8888" row, and stops at
        /// "7777 7777" or end of stream. Every line after the first carries Insert_Null_Point.
        /// </summary>
        private Jammer_Series_State Get_WBIQ_Jammer_Spectrum_Data(BsvReader BsvReader)
        {
            char[] Splitter = { ' ' };
            string[] str;
            List<Line> Plot_Line_List = new List<Line>();
            Line Plot_Series = new Line();
            int Plot_Color_Index = 0;
            Plot_Series.xVals = new List<double>();
            Plot_Series.yVals = new List<double>();
            Plot_Series.Y_Min = 99999.9;
            Plot_Series.Y_Max = -99999.9;
            Plot_Series.X_Min = 99999.9;
            Plot_Series.X_Max = -99999.9;
            // The first read happens here; the loop then reads one row per pass until the
            // terminator, a null line, or the end-of-file check stops it.
            string CurrentLine = BsvReader.ReadLine();
            while ((CurrentLine != null) && (CurrentLine != "7777 7777"))
            {
                // A data row extends the current line and widens its own extents, which start at
                // ±99999.9 for each new line.
                if (CurrentLine != "8888 8888")
                {
                    str = CurrentLine.Split(Splitter);
                    double x, y;
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                    Plot_Series.xVals.Add(x);
                    Plot_Series.yVals.Add(y);
                    if (y < Plot_Series.Y_Min)
                        Plot_Series.Y_Min = y;
                    if (y > Plot_Series.Y_Max)
                        Plot_Series.Y_Max = y;
                    if (x < Plot_Series.X_Min)
                        Plot_Series.X_Min = x;
                    if (x > Plot_Series.X_Max)
                        Plot_Series.X_Max = x;
                }
                else
                {
                    // A separator row closes the current line into the result list and starts a
                    // fresh one with reset extents. Only closed lines are returned, so points
                    // between the last separator and the terminator do not reach the result. For
                    // example, data, 8888 8888, data, 8888 8888, 7777 7777 gives two lines.
                    Plot_Line_List.Add(Plot_Series);
                    Plot_Series = new Line();
                    Plot_Color_Index++;
                    Plot_Series.xVals = new List<double>();
                    Plot_Series.yVals = new List<double>();
                    Plot_Series.Y_Min = 99999.9;
                    Plot_Series.Y_Max = -99999.9;
                    Plot_Series.X_Min = 99999.9;
                    Plot_Series.X_Max = -99999.9;

                    // Marks the line for AddPolyLine, which flags its first point as empty. Lines
                    // from this reader go to Jammer_PolyLines, where Add_Jammers inserts its own
                    // gap points instead.
                    Plot_Series.Insert_Null_Point = true;
                }
                if (BsvReader.ReachedEndOfFile())
                    break;

                CurrentLine = BsvReader.ReadLine();
            }
            Jammer_Series_State returnValue;
            returnValue.Polyline = Plot_Line_List;
            // A "7777 7777" terminator yields "7777", which leads the caller into the jammer power
            // section.
            str = CurrentLine.Split(Splitter);
            returnValue.Last_Delimiter = str[0];
            return returnValue;
        } /*Get_WBIQ_Jammer_Spectrum_Data*/

        /// <summary>
        /// Uses the same splitting scheme as Get_WBIQ_Jammer_Spectrum_Data, but "4444 4444"
        /// separates the lines and either "3333 3333" or "2222 2222" ends the block.
        /// </summary>
        private Jammer_Series_State Get_WBIQ_Multitone_Jammer_Spectrum_Data(BsvReader BsvReader)
        {
            char[] Splitter = { ' ' };
            string[] str;
            List<Line> Plot_Line_List = new List<Line>();
            Line Plot_Series = new Line();
            int Plot_Color_Index = 0;
            Plot_Series.xVals = new List<double>();
            Plot_Series.yVals = new List<double>();
            Plot_Series.Y_Min = 99999.9;
            Plot_Series.Y_Max = -99999.9;
            Plot_Series.X_Min = 99999.9;
            Plot_Series.X_Max = -99999.9;
            string CurrentLine = BsvReader.ReadLine();
            while ((CurrentLine != null) && (CurrentLine != "3333 3333") && (CurrentLine != "2222 2222"))
            {
                // Rows other than the "4444 4444" separator extend the current line. A separator
                // closes the line into the list under the same rule as the jammer spectrum reader.
                if (CurrentLine != "4444 4444")
                {
                    str = CurrentLine.Split(Splitter);
                    double x, y;
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                    Plot_Series.xVals.Add(x);
                    Plot_Series.yVals.Add(y);
                    if (y < Plot_Series.Y_Min)
                        Plot_Series.Y_Min = y;
                    if (y > Plot_Series.Y_Max)
                        Plot_Series.Y_Max = y;
                    if (x < Plot_Series.X_Min)
                        Plot_Series.X_Min = x;
                    if (x > Plot_Series.X_Max)
                        Plot_Series.X_Max = x;
                }
                else
                {
                    Plot_Line_List.Add(Plot_Series);
                    Plot_Series = new Line();
                    Plot_Color_Index++;
                    Plot_Series.xVals = new List<double>();
                    Plot_Series.yVals = new List<double>();
                    Plot_Series.Y_Min = 99999.9;
                    Plot_Series.Y_Max = -99999.9;
                    Plot_Series.X_Min = 99999.9;
                    Plot_Series.X_Max = -99999.9;

                    Plot_Series.Insert_Null_Point = true;
                }
                if (BsvReader.ReachedEndOfFile())
                    break;

                CurrentLine = BsvReader.ReadLine();
            }
            Jammer_Series_State returnValue;
            returnValue.Polyline = Plot_Line_List;
            // A "2222" result leads the caller into the multitone power section; "3333" skips
            // straight to the wide-band highlight box.
            str = CurrentLine.Split(Splitter);
            returnValue.Last_Delimiter = str[0];
            return returnValue;
        } /*Get_WBIQ_Multitone_Jammer_Spectrum_Data*/

        /// <summary>
        /// Reads rows of three fields, x y1 y2, into two lines that share their x values: index 0
        /// gets y1 and index 1 gets y2. It stops at a null row, a row whose first field is "8888",
        /// any row without exactly three fields, or end of stream.
        /// </summary>
        private Double_Series_State GetDoubleSeries(BsvReader BsvReader)
        {
            List<Line> Plot_Line_List = new List<Line>();

            /* Even index PlotSeries represent Curve Type 1 */
            Line PlotSeries = new Line();
            // Each line starts empty, with extents inverted at ±99999.9.
            PlotSeries.xVals = new List<double>();
            PlotSeries.yVals = new List<double>();
            PlotSeries.Y_Min = 99999.9;
            PlotSeries.Y_Max = -99999.9;
            PlotSeries.X_Min = 99999.9;
            PlotSeries.X_Max = -99999.9;

            /* Odd index PlotSeries represent Curve Type 2 */
            Line PlotSeries_1 = new Line();
            PlotSeries_1.xVals = new List<double>();
            PlotSeries_1.yVals = new List<double>();
            PlotSeries_1.Y_Min = 99999.9;
            PlotSeries_1.Y_Max = -99999.9;
            PlotSeries_1.X_Min = 99999.9;
            PlotSeries_1.X_Max = -99999.9;

            // ReadNextLine returns a row as a list of fields. A null return, meaning nothing more
            // to read, ends the loop.
            List<string> str = BsvReader.ReadNextLine();

            while (str != null && str[0] != "8888") // 8888 is the dataset delimiter.
            {
                double x, y1 = 0, y2 = 0;
                // A row with a different field count ends the series instead of being skipped. A
                // marker row whose field count is not three therefore stops here, and its first
                // field becomes the delimiter the caller branches on.
                if (str.Count != 3)
                {
                    break;
                }
                double.TryParse(str[0], out x);
                double.TryParse(str[1], out y1);
                double.TryParse(str[2], out y2);
                // Both lines receive a point from every row, so they always have equal lengths and
                // identical x extents.
                PlotSeries.xVals.Add(x);
                PlotSeries.yVals.Add(y1);
                if (y1 < PlotSeries.Y_Min)
                    PlotSeries.Y_Min = y1;
                if (y1 > PlotSeries.Y_Max)
                    PlotSeries.Y_Max = y1;
                if (x < PlotSeries.X_Min)
                    PlotSeries.X_Min = x;
                if (x > PlotSeries.X_Max)
                    PlotSeries.X_Max = x;

                PlotSeries_1.xVals.Add(x);
                PlotSeries_1.yVals.Add(y2);
                if (y2 < PlotSeries_1.Y_Min)
                    PlotSeries_1.Y_Min = y2;
                if (y2 > PlotSeries_1.Y_Max)
                    PlotSeries_1.Y_Max = y2;
                if (x < PlotSeries_1.X_Min)
                    PlotSeries_1.X_Min = x;
                if (x > PlotSeries_1.X_Max)
                    PlotSeries_1.X_Max = x;

                if (BsvReader.ReachedEndOfFile())
                    break;
                str = BsvReader.ReadNextLine();
            }
            // Both lines are always returned, even when empty, so callers can index [0] and [1]
            // without a count check.
            Plot_Line_List.Add(PlotSeries);
            Plot_Line_List.Add(PlotSeries_1);
            // Last_Delimiter is the first field of the row that stopped the loop. When end of
            // stream stopped it, that is the x text of the last data row.
            return new Double_Series_State()
            {
                Polyline = Plot_Line_List,
                Last_Delimiter = str[0]
            };
        } /*GetDoubleSeries*/

        /// <summary>
        /// Reads one line of x y points for a basic plot, until a row whose first field is "***" or
        /// "******Start". It accepts three row layouts and drops points that repeat the one before.
        /// </summary>
        private Single_Series_State GetSingleSeries(BsvReader BsvReader)
        {
            // ±1e20 serve as inverted initial extents, as in LoadData, so the first point sets
            // every bound.
            const double MinX = -1e20;
            const double MaxX = +1e20;

            // The previous point starts at (-1e20, -1e20), so the first real point is always
            // stored unless it equals that pair.
            double Prev_X = -1e20;
            double Prev_Y = -1e20;

            Line Plot_Series = new Line();
            Plot_Series.xVals = new List<double>();
            Plot_Series.yVals = new List<double>();
            Plot_Series.Y_Min = MaxX;
            Plot_Series.Y_Max = MinX;
            Plot_Series.X_Min = MaxX;
            Plot_Series.X_Max = MinX;
            double x, y;

            // The first row is read before the loop; every later row is read at the bottom, after
            // the end-of-file test.
            List<string> str = BsvReader.ReadNextLine();

            while (str != null && (str[0] != "***" && str[0] != "******Start") )
            {
                // Two fields give x y. Three fields give x from the first and y from the third, or
                // x and y from the second and third when the first field is empty. Four fields
                // give x from the second and y from the fourth, so ["a", "3", "b", "7"] gives (3,
                // 7). Any other count ends the series.
                if (str.Count == 2)
                {
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                }
                else if (str.Count == 3)
                {
                    if (str[0] != "")
                    {
                        double.TryParse(str[0], out x);
                        double.TryParse(str[2], out y);
                    }
                    else
                    {
                        double.TryParse(str[1], out x);
                        double.TryParse(str[2], out y);
                    }
                }
                else if (str.Count == 4)
                {
                    double.TryParse(str[1], out x);
                    double.TryParse(str[3], out y);
                }
                else
                    break;
                // A point identical to the one before is skipped, so rows (1,5), (1,5), (2,5)
                // store only (1,5) and (2,5). Extents are updated either way, which changes
                // nothing for a repeat.
                if (x != Prev_X || y != Prev_Y)
                {
                    Plot_Series.xVals.Add(x);
                    Plot_Series.yVals.Add(y);
                }
                Prev_X = x;
                Prev_Y = y;
                if (y < Plot_Series.Y_Min)
                    Plot_Series.Y_Min = y;
                if (y > Plot_Series.Y_Max)
                    Plot_Series.Y_Max = y;
                if (x < Plot_Series.X_Min)
                    Plot_Series.X_Min = x;
                if (x > Plot_Series.X_Max)
                    Plot_Series.X_Max = x;
                if (BsvReader.ReachedEndOfFile())
                    break;
                str = BsvReader.ReadNextLine();
            }
            // The delimiter is the first field of the stopping row. "***" starts another basic
            // series and "******Start" the annotation in Process_Basic_Plot.
            return new Single_Series_State()
            {
                Polyline = Plot_Series,
                Last_Delimiter = str[0]
            };
        } /*GetSingleSeries*/

        /* Same as the above but stops on any of the WBIQ data set delimiters */
        private Single_Series_State Get_WBIQ_SingleSeries_Data(BsvReader BsvReader)
        {
            // Uses the same field layouts and duplicate skipping as GetSingleSeries; only the stop
            // set and the handling of 8888 differ. A change to the layouts has to be made in both
            // for them to keep reading rows the same way.
            const double MinX = -1e20;
            const double MaxX = +1e20;

            double Prev_X = -1e20;
            double Prev_Y = -1e20;

            Line Plot_Series = new Line();
            Plot_Series.xVals = new List<double>();
            Plot_Series.yVals = new List<double>();
            Plot_Series.Jammer_Type = new List<int>();
            Plot_Series.Y_Min = MaxX;
            Plot_Series.Y_Max = MinX;
            Plot_Series.X_Min = MaxX;
            Plot_Series.X_Max = MinX;
            double x, y;

            List<string> str = BsvReader.ReadNextLine();
            // Any of the seven WBIQ section markers ends the tone: 8888, 7777, 6666, 5555, 4444,
            // 3333 or 2222 in the first field.
            while (str != null && (str[0] != "8888" && str[0] != "7777" && str[0] != "6666" && str[0] != "5555" && str[0] != "4444" && str[0] != "3333" && str[0] != "2222"))
            {
                if (str.Count == 2)
                {
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                }
                else if (str.Count == 3)
                {
                    if (str[0] != "")
                    {
                        double.TryParse(str[0], out x);
                        double.TryParse(str[2], out y);
                    }
                    else
                    {
                        double.TryParse(str[1], out x);
                        double.TryParse(str[2], out y);
                    }
                }
                else if (str.Count == 4)
                {
                    double.TryParse(str[1], out x);
                    double.TryParse(str[3], out y);
                }
                else
                    break;
                // Consecutive duplicates are dropped as in GetSingleSeries, while the extents
                // still take in every row.
                if (x != Prev_X || y != Prev_Y)
                {
                    Plot_Series.xVals.Add(x);
                    Plot_Series.yVals.Add(y);
                }
                Prev_X = x;
                Prev_Y = y;
                if (y < Plot_Series.Y_Min)
                    Plot_Series.Y_Min = y;
                if (y > Plot_Series.Y_Max)
                    Plot_Series.Y_Max = y;
                if (x < Plot_Series.X_Min)
                    Plot_Series.X_Min = x;
                if (x > Plot_Series.X_Max)
                    Plot_Series.X_Max = x;
                if (BsvReader.ReachedEndOfFile())
                    break;
                str = BsvReader.ReadNextLine();
            }
            Single_Series_State returnValue;
            returnValue.Polyline = Plot_Series;

            // ====================================
            if (str[0] == "8888")
            {
                // An 8888 row here is passed over: one more row is read and its first field
                // becomes the delimiter. So "8888" followed by "5555 5555" returns "5555". At end
                // of stream the delimiter stays "8888".
                if (!BsvReader.ReachedEndOfFile())
                {
                    str = BsvReader.ReadNextLine();
                }
            }
            // ====================================
            returnValue.Last_Delimiter = str[0];
            return returnValue;
        } /*Get_WBIQ_SingleSeries_Data*/

        /// <summary>
        /// Reads exactly four corner rows and keeps their bounding box. For example, (10,-100),
        /// (10,-50), (20,-50), (20,-100) give X 10..20 and Y -100..-50.
        /// </summary>
        private HilightBox_Series_State GetHilightBox(BsvReader BsvReader)
        {
            const double MinX = -1e20;
            const double MaxX = +1e20;
            HilightBox HilightBox_Data = new HilightBox();
            // Valid starts true. It is cleared when end of stream comes first, when a row is null
            // or a section marker, or when a row has an unsupported field count; the partial
            // extents are kept in each case.
            HilightBox_Data.HilightBox_Valid = true;
            HilightBox_Data.Y_Min = MaxX;
            HilightBox_Data.Y_Max = MinX;
            HilightBox_Data.X_Min = MaxX;
            HilightBox_Data.X_Max = MinX;
            List<string> str = null;
            // Exactly four rows are expected. Each passes the end-of-file check, the marker check
            // and the layout check before it can widen the box.
            for (int i = 0; i < 4; i++)
            {
                if (BsvReader.ReachedEndOfFile())
                {
                    HilightBox_Data.HilightBox_Valid = false;
                    break;
                }
                // A marker row met here has already been consumed, so the caller cannot read it
                // again. It is also the value Last_Delimiter reports.
                str = BsvReader.ReadNextLine();
                if (str == null || str[0] == "8888" || str[0] == "7777" || str[0] == "6666" || str[0] == "5555" || str[0] == "4444" || str[0] == "3333" || str[0] == "2222")
                {
                    HilightBox_Data.HilightBox_Valid = false;
                    break;
                }
                double x, y;
                if (str.Count == 2)
                {
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                }
                else if (str.Count == 3)
                {
                    if (str[0] != "")
                    {
                        double.TryParse(str[0], out x);
                        double.TryParse(str[2], out y);
                    }
                    else
                    {
                        double.TryParse(str[1], out x);
                        double.TryParse(str[2], out y);
                    }
                }
                else if (str.Count == 4)
                {
                    double.TryParse(str[1], out x);
                    double.TryParse(str[3], out y);
                }
                else
                {
                    HilightBox_Data.HilightBox_Valid = false;
                    break;
                }
                // The box is the bounding rectangle of its corners, so the order of the four rows
                // does not matter.
                if (y < HilightBox_Data.Y_Min)
                    HilightBox_Data.Y_Min = y;
                if (y > HilightBox_Data.Y_Max)
                    HilightBox_Data.Y_Max = y;
                if (x < HilightBox_Data.X_Min)
                    HilightBox_Data.X_Min = x;
                if (x > HilightBox_Data.X_Max)
                    HilightBox_Data.X_Max = x;
            }
            HilightBox_Series_State returnValue;
            returnValue.HilightBox_Data = HilightBox_Data;
            // After four good rows, Last_Delimiter is the first field of the fourth corner row,
            // not a marker, so callers read the next line themselves. The empty string covers the
            // case where no row was read at all.
            if (str != null)
                returnValue.Last_Delimiter = str[0];
            else
                returnValue.Last_Delimiter = "";
            return returnValue;
        } /*GetHilightBox*/

        /// <summary>
        /// Reads histogram bars using the same field layouts until a row whose first field starts
        /// with "***". Unlike the line readers, it keeps repeated points.
        /// </summary>
        private Histogram_Series_State GetHistogramSeries(BsvReader BsvReader)
        {
            const double MinX = -1e20;
            const double MaxX = +1e20;
            Histogram Histogram_Data = new Histogram();
            Histogram_Data.xVals = new List<double>();
            Histogram_Data.yVals = new List<double>();
            Histogram_Data.Y_Min = MaxX;
            Histogram_Data.Y_Max = MinX;
            Histogram_Data.X_Min = MaxX;
            Histogram_Data.X_Max = MinX;
            List<string> str = BsvReader.ReadNextLine();
            // StartsWith accepts "***", "******Start", "******Hist" and any other star marker, so
            // any basic section can follow a histogram.
            while ((str != null) && (!str[0].StartsWith("***")))
            {
                double x, y;
                if (str.Count == 2)
                {
                    double.TryParse(str[0], out x);
                    double.TryParse(str[1], out y);
                }
                else if (str.Count == 3)
                {
                    if (str[0] != "")
                    {
                        double.TryParse(str[0], out x);
                        double.TryParse(str[2], out y);
                    }
                    else
                    {
                        double.TryParse(str[1], out x);
                        double.TryParse(str[2], out y);
                    }
                }
                else if (str.Count == 4)
                {
                    double.TryParse(str[1], out x);
                    double.TryParse(str[3], out y);
                }
                else
                    break;
                Histogram_Data.xVals.Add(x);
                Histogram_Data.yVals.Add(y);
                if (y < Histogram_Data.Y_Min)
                    Histogram_Data.Y_Min = y;
                if (y > Histogram_Data.Y_Max)
                    Histogram_Data.Y_Max = y;
                if (x < Histogram_Data.X_Min)
                    Histogram_Data.X_Min = x;
                if (x > Histogram_Data.X_Max)
                    Histogram_Data.X_Max = x;
                if (BsvReader.ReachedEndOfFile())
                    break;
                str = BsvReader.ReadNextLine();
            }

            // Returns the first field of the stopping row. Process_Basic_Plot then compares it
            // with "***", "******Hist" or "******Start".
            return new Histogram_Series_State()
            {
                Histogram_Data = Histogram_Data,
                Last_Delimiter = str[0]
            };
        } /*GetHistogramSeries*/

        /// <summary>
        /// Collects raw text lines, unsplit, until "******End". Each collected line becomes one
        /// line of the annotation box.
        /// </summary>
        private Annotation_State GetAnnotation(BsvReader BsvReader)
        {
            Annotation_State returnValue;
            Annotation Annotation = new Annotation();
            Annotation.Annotation_strings = new List<string>();
            // Lines are read whole with ReadLine rather than as fields, so spaces inside
            // annotation text are preserved.
            string str = BsvReader.ReadLine();
            while ((str != null) && (str != "******End"))
            {
                Annotation.Annotation_strings.Add(str);
                if (BsvReader.ReachedEndOfFile())
                    break;
                str = BsvReader.ReadLine();
            }
            returnValue.Annotation = Annotation;
            // ====================================
            if (str == "******End")
            {
                // After the end marker, one more line is read so the caller receives the next
                // section's marker. If the file ends at the marker, "******End" is returned, which
                // no caller compares against.
                if (!BsvReader.ReachedEndOfFile())
                {
                    str = BsvReader.ReadLine();
                }
            }
            // ====================================

            returnValue.Last_Delimiter = str;
            return returnValue;
        } /*GetAnnotation*/

        /// <summary>
        /// Builds the folded-spectrum plot. After an ffff header row, one double series supplies
        /// the combined energy line and the detection threshold, and an annotation may follow.
        /// </summary>
        private bool Process_Gen8_FoldedSpec_Plot(BsvReader BsvReader)
        {
            List<Line> Single_Series;
            Line energyLine;
            string Last_Delimiter;

            List<string> str = BsvReader.ReadNextLine();

            // Only a first field of ffff or FFFF starts the parse. The labels and lists below are
            // set only inside this branch.
            if (str[0] == "ffff" || str[0] == "FFFF")
            {
                // Setup the basic info.  This is from the GenericWBIQTestClass
                PlotState.Plot_X_Label = "Frequency (Hz, mod 1kHz)";
                PlotState.Plot_Y_Label = "Power Level (dBm)";
                PlotState.Plot_Constellation = "";
                // Every collection is recreated before filling, so the chart code can loop over
                // all of them even when a section is absent.
                PlotState.HilightBoxList = new List<HilightBox>();
                PlotState.PolyLine = new List<Line>();
                PlotState.Annotations = new List<Annotation>();
                PlotState.PointList = new List<Point_List>();
                PlotState.HistogramList = new List<Histogram>();
                PlotState.Jammer_PolyLines = new List<Line>();

                //==================================================================================
                // Combined mod-1kHz Signal Energy
                Double_Series_State Double_Series = GetDoubleSeries(BsvReader);
                // Column y1 of the double series becomes the energy line and column y2 the
                // threshold.
                Single_Series = Double_Series.Polyline;
                energyLine = Single_Series[0];
                energyLine.PolyLine_Name = "Combined mod-1kHz Signal Energy";
                energyLine.PolyLine_Color_Index = (int)Colors.Blue;
                // Extents widen only from a non-empty line, and the X maximum is not taken from
                // the data. When the line reaches past the current maximum, the maximum becomes
                // 1000, so starting from -1e20 any non-empty line gives an X axis ending at 1000.
                if (energyLine.xVals.Count > 0)
                {
                    if (energyLine.X_Min < PlotState.X_Min)
                        PlotState.X_Min = energyLine.X_Min;
                    if (energyLine.X_Max > PlotState.X_Max)
                        PlotState.X_Max = 1000;     // fixed to 1000
                    if (energyLine.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = energyLine.Y_Min;
                    if (energyLine.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = energyLine.Y_Max;
                }
                // The threshold shares the x values of the energy line; it is drawn dashed in red
                // beside the blue energy line.
                Line thresholdLine = Single_Series[1];
                // ====================================
                // Detection Threshold
                if (thresholdLine.xVals.Count > 0)
                {
                    thresholdLine.PolyLine_Name = "Detection Threshold";
                    thresholdLine.PolyLine_Color_Index = (int)Colors.Red;
                    thresholdLine.DashStyle = true;
                    if (thresholdLine.X_Min < PlotState.X_Min)
                        PlotState.X_Min = thresholdLine.X_Min;
                    if (thresholdLine.X_Max > PlotState.X_Max)
                        PlotState.X_Max = 1000;     // fixed to 1000
                    if (thresholdLine.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = thresholdLine.Y_Min;
                    if (thresholdLine.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = thresholdLine.Y_Max;
                }
                // The pair is plotted only when both lines have points. If either column is empty
                // both are dropped, even though one may already have widened the PlotState
                // extents.
                if (energyLine.xVals.Count > 0 && thresholdLine.xVals.Count > 0)
                {
                    PlotState.PolyLine.Add(energyLine);
                    PlotState.PolyLine.Add(thresholdLine);
                }
                //==================================================================================
                Last_Delimiter = Double_Series.Last_Delimiter;
                //========================= Get the annotation ================================
                if (Last_Delimiter == "******Start")
                {
                    // The annotation block is optional and is read only when the double series
                    // ended on its start marker.
                    Annotation_State Annotation_Series = GetAnnotation(BsvReader);
                    if (Annotation_Series.Annotation.Annotation_strings.Count > 0)
                        PlotState.Annotations.Add(Annotation_Series.Annotation);
                }
            }

            return true;
        } /*Process_Gen8_FoldedSpec_Plot*/

        /// <summary>
        /// Parses the Gen8 WBIQ layout. After a 9999 row, sections are tried in a fixed order:
        /// double series, 8888 jammer spectrum, 7777 jammer power, 6666 input tone, 5555 signal
        /// points, 4444 multitone spectrum, 2222 multitone power, 3333 wide-band box, annotation,
        /// and a UUUU trailer. Each section runs only when the previous step left its marker.
        /// plotMTJ decides whether the multitone data is drawn.
        /// </summary>
        private bool Process_Gen8_WBIQ_Plot(BsvReader BsvReader, bool plotMTJ)
        {
            Single_Series_State Single_Series;
            Double_Series_State Double_Series;
            List<Line> temp;
            Line polyLine;
            string Last_Delimiter;
            Jammer_Series_State Jammer_Series;
            Point_List_Series_State Point_List_Series;

            // Only a first field of 9999 starts the parse; otherwise the method returns true
            // without setting anything.
            List<string> str = BsvReader.ReadNextLine();

            if (str[0] == "9999")
            {
                // Setup the basic info.  This is from the GenericWBIQTestClass
                PlotState.Plot_X_Label = "Frequency [KHz]";
                PlotState.Plot_Y_Label = "Power Level [dBm]";
                PlotState.Plot_Constellation = "";
                PlotState.HilightBoxList = new List<HilightBox>();
                PlotState.PolyLine = new List<Line>();
                PlotState.Annotations = new List<Annotation>();
                PlotState.PointList = new List<Point_List>();
                PlotState.HistogramList = new List<Histogram>();
                PlotState.Jammer_PolyLines = new List<Line>();
                // ====================================
                // Spectrum
                Double_Series = GetDoubleSeries(BsvReader);
                // Column y1 is the spectrum (blue) and column y2 the noise floor (green). Both
                // share one x column.
                temp = Double_Series.Polyline;
                polyLine = temp[0];
                polyLine.PolyLine_Name = "Spectrum";
                polyLine.PolyLine_Color_Index = (int)Colors.Blue;
                if (polyLine.xVals.Count > 0)
                {
                    if (polyLine.X_Min < PlotState.X_Min)
                        PlotState.X_Min = polyLine.X_Min;
                    if (polyLine.X_Max > PlotState.X_Max)
                        PlotState.X_Max = polyLine.X_Max;
                    if (polyLine.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = polyLine.Y_Min;
                    if (polyLine.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = polyLine.Y_Max;
                }
                // The spectrum is kept aside because polyLine is reused for the noise floor. Both
                // join PolyLine only when each has points.
                Line spectrumLine = polyLine;
                // ====================================
                // Noise Floor
                polyLine = temp[1];
                if (polyLine.xVals.Count > 0)
                {
                    polyLine.PolyLine_Name = "Noise Floor";
                    polyLine.PolyLine_Color_Index = (int)Colors.Green;
                    if (polyLine.X_Min < PlotState.X_Min)
                        PlotState.X_Min = polyLine.X_Min;
                    if (polyLine.X_Max > PlotState.X_Max)
                        PlotState.X_Max = polyLine.X_Max;
                    if (polyLine.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = polyLine.Y_Min;
                    if (polyLine.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = polyLine.Y_Max;
                }
                if (spectrumLine.xVals.Count > 0 && polyLine.xVals.Count > 0)
                {
                    PlotState.PolyLine.Add(spectrumLine);
                    PlotState.PolyLine.Add(polyLine);
                }
                // ====================================
                Last_Delimiter = Double_Series.Last_Delimiter;
                //==================================================================================
                // At this point the delimiter might be '8888' (end of double series; the jammer
                // spectrum follows), '7777' (jammer power) or '6666' (begin input tone)
                if (Last_Delimiter == "8888")
                {
                    // The checks are plain ifs in sequence, so each section can only follow the
                    // sections before it. A marker that reappears after its step has passed is not
                    // handled.
                    Jammer_Series = Get_WBIQ_Jammer_Spectrum_Data(BsvReader);
                    Last_Delimiter = Jammer_Series.Last_Delimiter;
                    if (Jammer_Series.Polyline.Count > 0)
                    {
                        // Every segment gets the same name and colour and goes to
                        // Jammer_PolyLines, which Add_Jammers draws as one series with gaps.
                        for (int Linecount = Jammer_Series.Polyline.Count, index = 0; index < Linecount; index++)
                        {
                            Line tmpLine = Jammer_Series.Polyline[index];
                            tmpLine.PolyLine_Name = "Jammer Spectrum";
                            tmpLine.PolyLine_Color_Index = (int)Colors.Red;
                            if (tmpLine.X_Min < PlotState.X_Min)
                                PlotState.X_Min = tmpLine.X_Min;
                            if (tmpLine.X_Max > PlotState.X_Max)
                                PlotState.X_Max = tmpLine.X_Max;
                            if (tmpLine.Y_Min < PlotState.Y_Min)
                                PlotState.Y_Min = tmpLine.Y_Min;
                            if (tmpLine.Y_Max > PlotState.Y_Max)
                                PlotState.Y_Max = tmpLine.Y_Max;
                            PlotState.Jammer_PolyLines.Add(tmpLine);
                        }
                    }
                }
                if (Last_Delimiter == "7777")
                {
                    // Jammer power points keep the marker shapes set by the reader, so the five
                    // bandwidth classes stay distinguishable although all are coloured red.
                    Point_List_Series = Get_WBIQ_Jammer_Power_Data(BsvReader);
                    Last_Delimiter = Point_List_Series.Last_Delimiter;
                    if (Point_List_Series.Point_List.Count > 0)
                    {
                        // j advances only when the list has points. The loop ends because
                        // Get_WBIQ_Jammer_Power_Data returns only non-empty lists.
                        for (int j = 0; j < Point_List_Series.Point_List.Count; )
                        {
                            Point_List tmpPoint = Point_List_Series.Point_List[j];
                            if (tmpPoint.xVals.Count > 0)
                            {
                                tmpPoint.PointList_Color_Index = (int)Colors.Red;
                                if (tmpPoint.X_Min < PlotState.X_Min)
                                    PlotState.X_Min = tmpPoint.X_Min;
                                if (tmpPoint.X_Max > PlotState.X_Max)
                                    PlotState.X_Max = tmpPoint.X_Max;
                                if (tmpPoint.Y_Min < PlotState.Y_Min)
                                    PlotState.Y_Min = tmpPoint.Y_Min;
                                if (tmpPoint.Y_Max > PlotState.Y_Max)
                                    PlotState.Y_Max = tmpPoint.Y_Max;
                                PlotState.PointList.Add(tmpPoint);
                                j++;
                            }
                        }
                    }
                } //6666
                if (Last_Delimiter == "6666")
                {
                    // The input tone stops at any WBIQ marker, and an 8888 marker is stepped over,
                    // so the delimiter seen next is usually 5555 or a later section.
                    Single_Series = Get_WBIQ_SingleSeries_Data(BsvReader);
                    polyLine = Single_Series.Polyline;
                    Last_Delimiter = Single_Series.Last_Delimiter;
                    if (polyLine.xVals.Count > 0)
                    {
                        polyLine.PolyLine_Name = "Input Tone";
                        polyLine.PolyLine_Color_Index = (int)Colors.Black;
                        if (polyLine.X_Min < PlotState.X_Min)
                            PlotState.X_Min = polyLine.X_Min;
                        if (polyLine.X_Max > PlotState.X_Max)
                            PlotState.X_Max = polyLine.X_Max;
                        if (polyLine.Y_Min < PlotState.Y_Min)
                            PlotState.Y_Min = polyLine.Y_Min;
                        if (polyLine.Y_Max > PlotState.Y_Max)
                            PlotState.Y_Max = polyLine.Y_Max;
                        PlotState.PolyLine.Add(polyLine);
                    }
                } // 5555
                if (Last_Delimiter == "5555")
                {
                    // Signal points come from Get_Point_Series_Data, which stops at "4444 4444"
                    // and so leads into the multitone spectrum.
                    Point_Series_State Point_Series = Get_Point_Series_Data(BsvReader);
                    Point_List point_list = Point_Series.Point_List;
                    Last_Delimiter = Point_Series.Last_Delimiter;
                    point_list.PointList_Name = "Signal";
                    if (point_list.xVals.Count > 0)
                    {
                        point_list.Add_Marker = true;
                        point_list.Marker = MarkerStyle.Diamond;
                        point_list.PointList_Color_Index = (int)Colors.Black;
                        if (point_list.X_Min < PlotState.X_Min)
                            PlotState.X_Min = point_list.X_Min;
                        if (point_list.X_Max > PlotState.X_Max)
                            PlotState.X_Max = point_list.X_Max;
                        if (point_list.Y_Min < PlotState.Y_Min)
                            PlotState.Y_Min = point_list.Y_Min;
                        if (point_list.Y_Max > PlotState.Y_Max)
                            PlotState.Y_Max = point_list.Y_Max;
                        PlotState.PointList.Add(point_list);
                    }
                } //4444
                if (Last_Delimiter == "4444")
                {
                    // The multitone spectrum is always read so the reader moves past it. Only the
                    // -WM path, with plotMTJ true, adds it to the plot.
                    Jammer_Series = Get_WBIQ_Multitone_Jammer_Spectrum_Data(BsvReader);
                    Last_Delimiter = Jammer_Series.Last_Delimiter;
                    if (plotMTJ)
                    {
                        for (int Linecount = Jammer_Series.Polyline.Count, index = 0; index < Linecount; index++)
                        {
                            Line tmpLine = Jammer_Series.Polyline[index];
                            tmpLine.PolyLine_Name = "Multitone Jammer Spectrum";
                            tmpLine.PolyLine_Color_Index = (int)Colors.Magenta;
                            if (tmpLine.X_Min < PlotState.X_Min)
                                PlotState.X_Min = tmpLine.X_Min;
                            if (tmpLine.X_Max > PlotState.X_Max)
                                PlotState.X_Max = tmpLine.X_Max;
                            if (tmpLine.Y_Min < PlotState.Y_Min)
                                PlotState.Y_Min = tmpLine.Y_Min;
                            if (tmpLine.Y_Max > PlotState.Y_Max)
                                PlotState.Y_Max = tmpLine.Y_Max;
                            PlotState.Jammer_PolyLines.Add(tmpLine);
                        }
                    }
                } //2222
                if (Last_Delimiter == "2222")
                {
                    // As with the spectrum, the power data is consumed in any case, and its points
                    // are added only when plotMTJ is true.
                    Point_List_Series = Get_WBIQ_Multitone_Jammer_Power_Data(BsvReader);
                    Last_Delimiter = Point_List_Series.Last_Delimiter;
                    if (Point_List_Series.Point_List.Count > 0)
                    {
                        if (plotMTJ)
                        {
                            // The loop ends for the same reason as the jammer power loop: the
                            // reader returns only non-empty lists.
                            for (int j = 0; j < Point_List_Series.Point_List.Count; )
                            {
                                Point_List tmpPoint = Point_List_Series.Point_List[j];
                                if (tmpPoint.xVals.Count > 0)
                                {
                                    tmpPoint.PointList_Color_Index = (int)Colors.Magenta;
                                    if (tmpPoint.X_Min < PlotState.X_Min)
                                        PlotState.X_Min = tmpPoint.X_Min;
                                    if (tmpPoint.X_Max > PlotState.X_Max)
                                        PlotState.X_Max = tmpPoint.X_Max;
                                    if (tmpPoint.Y_Min < PlotState.Y_Min)
                                        PlotState.Y_Min = tmpPoint.Y_Min;
                                    if (tmpPoint.Y_Max > PlotState.Y_Max)
                                        PlotState.Y_Max = tmpPoint.Y_Max;
                                    PlotState.PointList.Add(tmpPoint);
                                    j++;
                                }
                            }
                        }
                    }

                } // 3333
                if (Last_Delimiter == "3333")
                {
                    // The wide-band jammer box is added whether or not all four corners were read.
                    // The next line is then read whole, so the following marker must match as a
                    // full line, such as "******Start".
                    HilightBox_Series_State HilightBox_Series = GetHilightBox(BsvReader);
                    HilightBox_Series.HilightBox_Data.HilightBox_Name = "Wide Band Jammer";
                    HilightBox_Series.HilightBox_Data.HilightBox_Color = Color.FromArgb(128, 255, 128, 0);
                    PlotState.HilightBoxList.Add(HilightBox_Series.HilightBox_Data);
                    Last_Delimiter = BsvReader.ReadLine();
                }
                //==========================================================================================
                // ANNOTATION *********
                if (Last_Delimiter == "******Start")    // if there is an annotation block, read it and store it.
                {
                    // Annotations are stored only when they hold text. Last_Delimiter then becomes
                    // the line after "******End", which the trailer check below compares.
                    Annotation_State Annotation_Series = GetAnnotation(BsvReader);
                    if (Annotation_Series.Annotation.Annotation_strings.Count > 0)
                        PlotState.Annotations.Add(Annotation_Series.Annotation);
                    Last_Delimiter = Annotation_Series.Last_Delimiter;
                }
                // A closing "UUUU UUUU" line switches the X axis label from KHz to MHz.
                if (Last_Delimiter == "UUUU UUUU")
                {
                    if (!BsvReader.ReachedEndOfFile())
                    {
                        Last_Delimiter = BsvReader.ReadLine();
                    }
                    PlotState.Plot_X_Label = "Frequency [MHz]";
                }
            }
            // The method returns true whenever it completes, so LoadData asks Form1_Load to draw
            // and save after this parser.
            return true;
        } /*Process_Gen8_WBIQ_Plot*/

        /// <summary>
        /// Parses the Gen8 ADC IQ layout: a CW state row, a 9999 row, then the same spectrum,
        /// jammer, tone and signal sections as the WBIQ parser. Here 4444 introduces band highlight
        /// boxes instead of multitone data, and 3333 a wide-band jammer box.
        /// </summary>
        private bool Process_Gen8_ADCIQ_Plot(BsvReader BsvReader)
        {
            bool CW_ACTIVE = false;
            List<Line> Double_Series;
            Line polyLine1;

            List<string> str = BsvReader.ReadNextLine();

            // The first row must name the CW state. Any other value returns false, so LoadData
            // reports failure and Form1_Load saves nothing.
            if (str[0] == "CW_ACTIVE")
            {
                CW_ACTIVE = true;
            }
            else if (str[0] == "CW_NOT_ACTIVE")
            {
                CW_ACTIVE = false;
            }
            else
            {
                return false;
            }

            // The CW row has been consumed, and the next row must start with 9999 for any section
            // to be read.
            str = BsvReader.ReadNextLine();

            if (str[0] == "9999")
            {
                // Setup the basic info.  This is from the GenericWBIQTestClass
                PlotState.Plot_X_Label = "Frequency [KHz]";
                // The CW state decides only the Y axis label: power in dBm when active, voltage in
                // dBv when not.
                if (CW_ACTIVE)
                {
                    PlotState.Plot_Y_Label = "Power Level [dBm]";
                }
                else
                {
                    PlotState.Plot_Y_Label = "Voltage level (dBv)";
                }
                PlotState.Plot_Constellation = "";
                // The collections are recreated so the chart code can loop over each of them even
                // when its section is missing from the file.
                PlotState.HilightBoxList = new List<HilightBox>();
                PlotState.PolyLine = new List<Line>();
                PlotState.Annotations = new List<Annotation>();
                PlotState.PointList = new List<Point_List>();
                PlotState.HistogramList = new List<Histogram>();
                PlotState.Jammer_PolyLines = new List<Line>();


                // ====================================
                // Spectrum and Noise Floor:
                Double_Series_State Double_Series_Data = GetDoubleSeries(BsvReader);
                // As in the WBIQ parser, y1 is the spectrum and y2 the noise floor, and the pair
                // is kept only when both have points.
                Double_Series = Double_Series_Data.Polyline;
                polyLine1 = Double_Series[0];
                polyLine1.PolyLine_Name = "Spectrum";
                polyLine1.PolyLine_Color_Index = (int)Colors.Blue;
                if (polyLine1.xVals.Count > 0)
                {
                    if (polyLine1.X_Min < PlotState.X_Min)
                        PlotState.X_Min = polyLine1.X_Min;
                    if (polyLine1.X_Max > PlotState.X_Max)
                        PlotState.X_Max = polyLine1.X_Max;
                    if (polyLine1.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = polyLine1.Y_Min;
                    if (polyLine1.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = polyLine1.Y_Max;
                }


                Line polyLine2 = Double_Series[1];
                if (polyLine2.xVals.Count > 0)
                {
                    polyLine2.PolyLine_Name = "Noise Floor";
                    polyLine2.PolyLine_Color_Index = (int)Colors.Green;
                    if (polyLine2.X_Min < PlotState.X_Min)
                        PlotState.X_Min = polyLine2.X_Min;
                    if (polyLine2.X_Max > PlotState.X_Max)
                        PlotState.X_Max = polyLine2.X_Max;
                    if (polyLine2.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = polyLine2.Y_Min;
                    if (polyLine2.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = polyLine2.Y_Max;
                }
                if (polyLine1.xVals.Count > 0 && polyLine2.xVals.Count > 0)
                {
                    PlotState.PolyLine.Add(polyLine1);
                    PlotState.PolyLine.Add(polyLine2);
                }
                // ====================================
                string Last_Delimiter = Double_Series_Data.Last_Delimiter;
                //==================================================================================
                // At this point the delimiter might be '8888' (end of double series; the jammer
                // spectrum follows), '7777' (jammer power) or '6666' (begin input tone)
                if (Last_Delimiter == "8888")
                {
                    // Jammer spectrum lines are merged later by Add_Jammers into one gapped red
                    // series.
                    Jammer_Series_State Jammer_Series = Get_WBIQ_Jammer_Spectrum_Data(BsvReader);

                    Last_Delimiter = Jammer_Series.Last_Delimiter;
                    if (Jammer_Series.Polyline.Count > 0)
                    {
                        for (int Linecount = Jammer_Series.Polyline.Count, index = 0; index < Linecount; index++)
                        {
                            Line tmpLine = Jammer_Series.Polyline[index];
                            tmpLine.PolyLine_Name = "Jammer Spectrum";
                            tmpLine.PolyLine_Color_Index = (int)Colors.Red;
                            if (tmpLine.X_Min < PlotState.X_Min)
                                PlotState.X_Min = tmpLine.X_Min;
                            if (tmpLine.X_Max > PlotState.X_Max)
                                PlotState.X_Max = tmpLine.X_Max;
                            if (tmpLine.Y_Min < PlotState.Y_Min)
                                PlotState.Y_Min = tmpLine.Y_Min;
                            if (tmpLine.Y_Max > PlotState.Y_Max)
                                PlotState.Y_Max = tmpLine.Y_Max;
                            PlotState.Jammer_PolyLines.Add(tmpLine);
                        }
                    }
                }
                // 7777
                if (Last_Delimiter == "7777")
                {
                    // This loop increments j unconditionally, so it does not depend on the reader
                    // returning only non-empty lists.
                    Point_List_Series_State Point_List_Series = Get_WBIQ_Jammer_Power_Data(BsvReader);
                    Last_Delimiter = Point_List_Series.Last_Delimiter;
                    if (Point_List_Series.Point_List.Count > 0)
                    {
                        for (int j = 0; j < Point_List_Series.Point_List.Count; j++)
                        {
                            Point_List tmpPoint = Point_List_Series.Point_List[j];
                            if (tmpPoint.xVals.Count > 0)
                            {
                                tmpPoint.PointList_Color_Index = (int)Colors.Red;
                                if (tmpPoint.X_Min < PlotState.X_Min)
                                    PlotState.X_Min = tmpPoint.X_Min;
                                if (tmpPoint.X_Max > PlotState.X_Max)
                                    PlotState.X_Max = tmpPoint.X_Max;
                                if (tmpPoint.Y_Min < PlotState.Y_Min)
                                    PlotState.Y_Min = tmpPoint.Y_Min;
                                if (tmpPoint.Y_Max > PlotState.Y_Max)
                                    PlotState.Y_Max = tmpPoint.Y_Max;
                                PlotState.PointList.Add(tmpPoint);
                            }
                        }
                    }
                }
                // 6666
                if (Last_Delimiter == "6666")
                {
                    // The input tone stops at any WBIQ marker; an 8888 marker is stepped over, and
                    // the row after it becomes the delimiter.
                    Single_Series_State Single_Series = Get_WBIQ_SingleSeries_Data(BsvReader);
                    Line tempLine = Single_Series.Polyline;
                    Last_Delimiter = Single_Series.Last_Delimiter;
                    if (tempLine.xVals.Count > 0)
                    {
                        tempLine.PolyLine_Name = "Input Tone";
                        tempLine.PolyLine_Color_Index = (int)Colors.Black;
                        if (tempLine.X_Min < PlotState.X_Min)
                            PlotState.X_Min = tempLine.X_Min;
                        if (tempLine.X_Max > PlotState.X_Max)
                            PlotState.X_Max = tempLine.X_Max;
                        if (tempLine.Y_Min < PlotState.Y_Min)
                            PlotState.Y_Min = tempLine.Y_Min;
                        if (tempLine.Y_Max > PlotState.Y_Max)
                            PlotState.Y_Max = tempLine.Y_Max;
                        PlotState.PolyLine.Add(tempLine);
                    }
                } // 5555
                if (Last_Delimiter == "5555")
                {
                    // Signal points end at "4444 4444", which here leads into the band boxes.
                    Point_Series_State Point_Series = Get_Point_Series_Data(BsvReader);
                    Point_List point_list = Point_Series.Point_List;
                    Last_Delimiter = Point_Series.Last_Delimiter;
                    point_list.PointList_Name = "Signal";
                    if (point_list.xVals.Count > 0)
                    {
                        point_list.Add_Marker = true;
                        point_list.Marker = MarkerStyle.Diamond;
                        point_list.PointList_Color_Index = (int)Colors.Black;
                        if (point_list.X_Min < PlotState.X_Min)
                            PlotState.X_Min = point_list.X_Min;
                        if (point_list.X_Max > PlotState.X_Max)
                            PlotState.X_Max = point_list.X_Max;
                        if (point_list.Y_Min < PlotState.Y_Min)
                            PlotState.Y_Min = point_list.Y_Min;
                        if (point_list.Y_Max > PlotState.Y_Max)
                            PlotState.Y_Max = point_list.Y_Max;
                        PlotState.PointList.Add(point_list);
                    }
                } // 4444
                if (Last_Delimiter == "4444")
                {
                    // Two boxes always follow 4444: the first is drawn as the GPS band and the
                    // second as GLO. Each consumes up to four rows.
                    HilightBox_Series_State HilightBox_Series = GetHilightBox(BsvReader);
                    HilightBox_Series_State HilightBoxGLO_Series = GetHilightBox(BsvReader);

                    // The BDS and GAL states start from defaults, so both exist when the peek
                    // below skips reading them.
                    HilightBox_Series_State HilightBoxBDS_Series = new HilightBox_Series_State(); // remove unassigned warning
                    HilightBox_Series_State HilightBoxGAL_Series = new HilightBox_Series_State(); // remove unassigned warning
                    // Peeks without consuming so the two optional band boxes are read only when
                    // the next line is not a "3333" or "****" delimiter. The peeked line is then
                    // read as the next delimiter further down.
                    string buffer = BsvReader.PeekLine();
                    // PeekLine looks at the next line without consuming it. A 3333 or star line
                    // there means no BDS and GAL boxes follow, and it is left for the delimiter
                    // read below.
                    if (!buffer.StartsWith("3333") && !buffer.StartsWith("****"))
                    {
                        HilightBoxBDS_Series = GetHilightBox(BsvReader);
                        HilightBoxGAL_Series = GetHilightBox(BsvReader);
                    }
                    else
                    {
                        HilightBoxBDS_Series.HilightBox_Data.HilightBox_Valid = false;
                        HilightBoxGAL_Series.HilightBox_Data.HilightBox_Valid = false;
                    }

                    // A band box is drawn only when it has a non-zero X edge and all four corners
                    // were read. Rows with x of 0 at both ends give X_Min = X_Max = 0 and suppress
                    // the box even when it is valid.
                    if (HilightBoxGLO_Series.HilightBox_Data.X_Min != 0.0 || HilightBoxGLO_Series.HilightBox_Data.X_Max != 0.0)
                    {
                        if (HilightBoxGLO_Series.HilightBox_Data.HilightBox_Valid == true)
                        {
                            HilightBoxGLO_Series.HilightBox_Data.HilightBox_Name = "GLO Band";
                            HilightBoxGLO_Series.HilightBox_Data.HilightBox_Color = Color.FromArgb(128, 128, 255, 255);
                            PlotState.HilightBoxList.Add(HilightBoxGLO_Series.HilightBox_Data);
                        }
                    }
                    if (HilightBoxBDS_Series.HilightBox_Data.X_Min != 0.0 || HilightBoxBDS_Series.HilightBox_Data.X_Max != 0.0)
                    {
                        if (HilightBoxBDS_Series.HilightBox_Data.HilightBox_Valid == true)
                        {
                            HilightBoxBDS_Series.HilightBox_Data.HilightBox_Name = "BDS Band";
                            HilightBoxBDS_Series.HilightBox_Data.HilightBox_Color = Color.FromArgb(128, 255, 0, 255);
                            PlotState.HilightBoxList.Add(HilightBoxBDS_Series.HilightBox_Data);
                        }
                    }
                    if (HilightBoxGAL_Series.HilightBox_Data.X_Min != 0.0 || HilightBoxGAL_Series.HilightBox_Data.X_Max != 0.0)
                    {
                        if (HilightBoxGAL_Series.HilightBox_Data.HilightBox_Valid == true)
                        {
                            HilightBoxGAL_Series.HilightBox_Data.HilightBox_Name = "GAL Band";
                            HilightBoxGAL_Series.HilightBox_Data.HilightBox_Color = Color.FromArgb(128, 0, 255, 0);
                            PlotState.HilightBoxList.Add(HilightBoxGAL_Series.HilightBox_Data);
                        }
                    }
                    // The hi-lite of GPS is always there.
                    if (HilightBox_Series.HilightBox_Data.HilightBox_Valid == true)
                    {
                        // Unlike the other bands, GPS needs only a valid read, not a non-zero X
                        // edge.
                        HilightBox_Series.HilightBox_Data.HilightBox_Name = "GPS Band";
                        HilightBox_Series.HilightBox_Data.HilightBox_Color = Color.FromArgb(255, 255, 255, 0);
                        PlotState.HilightBoxList.Add(HilightBox_Series.HilightBox_Data);
                    }

                    // Instead of simply reading the next line
                    // we need to also check for the existance/non-existance of our hilight bands, we already read ahead (in buffer) for this reason.
                    if (HilightBox_Series.HilightBox_Data.HilightBox_Valid == true &&
                        HilightBoxGLO_Series.HilightBox_Data.HilightBox_Valid == true &&
                        HilightBoxBDS_Series.HilightBox_Data.HilightBox_Valid == true &&
                        HilightBoxGAL_Series.HilightBox_Data.HilightBox_Valid == true)
                    {
                        // Both branches read the next row and keep its first field. ?[0] yields
                        // null when the reader returns null at end of stream, and null matches no
                        // later branch.
                        str = BsvReader.ReadNextLine();
                        Last_Delimiter = str?[0];
                    }
                    else
                    {
                        Last_Delimiter = BsvReader.ReadNextLine()?[0];
                    }
                } // 3333
                // Reached directly from the signal points, from the band boxes, or after a
                // WBIQ-style jammer section. It is handled the same way as in the WBIQ parser.
                if (Last_Delimiter == "3333")
                {
                    HilightBox_Series_State HilightBox_Series = GetHilightBox(BsvReader);
                    HilightBox_Series.HilightBox_Data.HilightBox_Name = "Wide Band Jammer";
                    HilightBox_Series.HilightBox_Data.HilightBox_Color = Color.FromArgb(128, 255, 128, 0);
                    PlotState.HilightBoxList.Add(HilightBox_Series.HilightBox_Data);
                    Last_Delimiter = BsvReader.ReadLine();
                }
                //==========================================================================================
                if (Last_Delimiter == "******Start")    // if there is an annotation block, read it and store it.
                {
                    // The annotation is the last section this parser reads; anything after it is
                    // ignored.
                    Annotation_State Annotation_Series = GetAnnotation(BsvReader);
                    if (Annotation_Series.Annotation.Annotation_strings.Count > 0)
                        PlotState.Annotations.Add(Annotation_Series.Annotation);
                }
            }
            return true;
        } /*Process_Gen8_ADCIQ_Plot*/

        /// <summary>
        /// Parses basic and constellation plots after their headers have been read. Each pass
        /// dispatches on the current marker and on LastLineRead: a bare "***" line starts a line
        /// series, "***" followed by whitespace and digits starts a point series, "******Hist" a
        /// histogram, and "******Start" an annotation.
        /// </summary>
        private bool Process_Basic_Plot(BsvReader BsvReader, string Last_Delimiter)
        {
            // Matches three asterisks, whitespace and digits anywhere in the line, for example
            // "*** 3". A bare "***" does not match.
            const string BasicANDConstPlotSeriesDelimiterRegExPattern = "\\*\\*\\*\\s+\\d+";
            // Counts every series of any kind and indexes the titles read from the header, so the
            // third series, whatever its type, takes title 2.
            int Plot_Series_Counter = 0;
            // Colour index into Get_Color. It wraps after 5, so basic plots use only the first six
            // table entries and never white.
            int Plot_Color_Index = 0;

            Regex BasicANDConstPlotSeriesDelimiterRegex = new Regex(BasicANDConstPlotSeriesDelimiterRegExPattern);
            // All collections are recreated, so the chart code can iterate them even when the file
            // holds no section of a kind.
            PlotState.PolyLine = new List<Line>();
            PlotState.Annotations = new List<Annotation>();
            PlotState.PointList = new List<Point_List>();
            PlotState.HilightBoxList = new List<HilightBox>();
            PlotState.HistogramList = new List<Histogram>();
            PlotState.Jammer_PolyLines = new List<Line>();

            // The loop runs until end of file. Each branch consumes lines and leaves the next
            // section delimiter in Last_Delimiter; a line that starts no section is skipped.
            while (!BsvReader.ReachedEndOfFile())
            {
                // LastLineRead is checked because Last_Delimiter holds only the first field, and
                // "***" alone cannot distinguish a line series from "*** 3".
                if (Last_Delimiter == "***" && !BasicANDConstPlotSeriesDelimiterRegex.IsMatch(BsvReader.LastLineRead()))
                {
                    // GetSingleSeries drops consecutive duplicate points and stops at the next
                    // "***" or "******Start" row.
                    Single_Series_State Single_Series = GetSingleSeries(BsvReader);
                    Line PolyLine = Single_Series.Polyline;
                    PolyLine.PolyLine_Name = BsvReader.GetPlot_Series_Title(Plot_Series_Counter);
                    Last_Delimiter = Single_Series.Last_Delimiter;
                    PolyLine.PolyLine_Color_Index = Plot_Color_Index++;
                    if (PolyLine.X_Min < PlotState.X_Min)
                        PlotState.X_Min = PolyLine.X_Min;
                    if (PolyLine.X_Max > PlotState.X_Max)
                        PlotState.X_Max = PolyLine.X_Max;
                    if (PolyLine.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = PolyLine.Y_Min;
                    if (PolyLine.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = PolyLine.Y_Max;
                    // A flat series would give a zero-height Y range, so it is widened by 1 each
                    // way: 5..5 becomes 4..6. Only this branch does this; InitializeChart handles
                    // flat ranges elsewhere.
                    if (PlotState.Y_Min == PlotState.Y_Max)
                    {
                        PlotState.Y_Min -= 1.0;
                        PlotState.Y_Max += 1.0;
                    }
                    PlotState.PolyLine.Add(PolyLine);
                    // Cycle through six colors
                    if (Plot_Color_Index == 6)
                        Plot_Color_Index = 0;
                    Plot_Series_Counter++;
                }
                else if (BasicANDConstPlotSeriesDelimiterRegex.IsMatch(BsvReader.LastLineRead()))
                {
                    // A numbered "***" header turns the following x y rows into markers instead of
                    // a line. The reader stops at the next "***" line.
                    Point_Series_State Point_Series = Get_Point_Series_Data(BsvReader);
                    Point_List point_list = Point_Series.Point_List;
                    point_list.PointList_Name = BsvReader.GetPlot_Series_Title(Plot_Series_Counter);
                    Last_Delimiter = Point_Series.Last_Delimiter;
                    point_list.PointList_Color_Index = Plot_Color_Index++;
                    if (point_list.X_Min < PlotState.X_Min)
                        PlotState.X_Min = point_list.X_Min;
                    if (point_list.X_Max > PlotState.X_Max)
                        PlotState.X_Max = point_list.X_Max;
                    if (point_list.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = point_list.Y_Min;
                    if (point_list.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = point_list.Y_Max;
                    PlotState.PointList.Add(point_list);
                    // Cycle through six colors
                    if (Plot_Color_Index == 6)
                        Plot_Color_Index = 0;
                    Plot_Series_Counter++;
                }
                else if (Last_Delimiter == "******Hist")
                {
                    // Histograms take a title and colour from the same counters as lines and
                    // points, so a histogram uses up one title and one colour slot.
                    Histogram_Series_State Histogram_Series = GetHistogramSeries(BsvReader);
                    Histogram Histogram_Data = Histogram_Series.Histogram_Data;
                    Histogram_Data.Histogram_Name = BsvReader.GetPlot_Series_Title(Plot_Series_Counter);
                    Last_Delimiter = Histogram_Series.Last_Delimiter;
                    Histogram_Data.Histogram_Color_Index = Plot_Color_Index++;
                    if (Histogram_Data.X_Min < PlotState.X_Min)
                        PlotState.X_Min = Histogram_Data.X_Min;
                    if (Histogram_Data.X_Max > PlotState.X_Max)
                        PlotState.X_Max = Histogram_Data.X_Max;
                    if (Histogram_Data.Y_Min < PlotState.Y_Min)
                        PlotState.Y_Min = Histogram_Data.Y_Min;
                    if (Histogram_Data.Y_Max > PlotState.Y_Max)
                        PlotState.Y_Max = Histogram_Data.Y_Max;
                    PlotState.HistogramList.Add(Histogram_Data);
                    // Cycle through six colors
                    if (Plot_Color_Index == 6)
                        Plot_Color_Index = 0;
                    Plot_Series_Counter++;
                }
                else if (Last_Delimiter == "******Start")
                {
                    // The annotation reader returns the line after "******End", which becomes the
                    // marker for the next pass.
                    Annotation_State Annotation_Series = GetAnnotation(BsvReader);
                    if (Annotation_Series.Annotation.Annotation_strings.Count > 0)
                        PlotState.Annotations.Add(Annotation_Series.Annotation);
                    Last_Delimiter = Annotation_Series.Last_Delimiter;
                }
                else
                    Last_Delimiter = BsvReader.ReadLine();
            } // -- end of while WHILE (!EoF)
            // Returns true whenever the loop ends, which happens only at end of file.
            return true;
        } /*Process_Basic_Plot*/

        /// <summary>
        /// Reads four positional arguments (plot type, visibility, input file, output file), opens
        /// the input, and hands the reader to the parser chosen by the plot type. Returns whether
        /// Form1_Load should draw and save the chart.
        /// </summary>
        private bool LoadData()
        {
            // args[0] is the program path, so the user arguments start at index 1.
            string[] args = Environment.GetCommandLineArgs();
            bool returnVal = false;
            try
            {
                PlotState.Test_Type = args[1];
                PlotState.Visibility = args[2];
                PlotState.File_Name = args[3];
                PlotState.OutPut_File_Name = args[4];
            }
            catch
            {
                // Missing arguments are only reported, and execution goes on. If the file name is
                // among them, File.Exists then reports false for the unset name.
                Console.WriteLine("GNSS_Plot: Invalid Command Line.");
            }

            if (File.Exists(PlotState.File_Name))
            {
                // The using block closes the file once parsing returns; everything the chart needs
                // is in PlotState by then.
                using (StreamReader CurrentReader = new StreamReader(PlotState.File_Name))
                {
                    // The extents start inverted at ±1e20, so the first series added by any parser
                    // sets all four bounds.
                    PlotState.X_Min = 1e20;
                    PlotState.X_Max = -1e20;
                    PlotState.Y_Min = 1e20;
                    PlotState.Y_Max = -1e20;
                    BsvReader = new BsvReader(CurrentReader, true);
                    if (PlotState.Test_Type == "-B" || PlotState.Test_Type == "-b" ||
                        PlotState.Test_Type == "-C" || PlotState.Test_Type == "-c")
                        // -C is for constellation plot
                    {
                        // The header reader returns the marker that follows the headers, and that
                        // marker seeds the dispatch in Process_Basic_Plot. Title, labels and
                        // constellation also come from the header.
                        string Plot_Last_Delimiter = BsvReader.Get_Basic_Plot_Headers(CurrentReader);
                        PlotState.Plot_Title = BsvReader.GetPlotTitle();
                        PlotState.Plot_X_Label = BsvReader.GetPlot_X_Label();
                        PlotState.Plot_Y_Label = BsvReader.GetPlot_Y_Label();
                        PlotState.Plot_Constellation = BsvReader.GetPlot_Constellation();

                        returnVal = Process_Basic_Plot(BsvReader, Plot_Last_Delimiter);
                    }
                    else if (PlotState.Test_Type == "-W" || PlotState.Test_Type == "-w")
                    {
                        // The first row names the engine, and that name selects the parser.
                        List<string> first_line = BsvReader.ReadNextLine();
                        if (first_line.Count >= 1)
                        {
                            PlotState.Engine = first_line[0];

                            if (first_line[0] == "Gen7")
                            {
                                PlotState.Engine = first_line[0];
                            }
                            else if (first_line[0] == "Gen8_ADCIQ")
                            {
                                // .png is appended only for Gen8 and Gen8_ADCIQ inputs; the "9999
                                // 9999" case keeps the output name as given.
                                PlotState.OutPut_File_Name += ".png";
                                PlotState.Plot_Title = PlotState.File_Name;

                                returnVal = Process_Gen8_ADCIQ_Plot(BsvReader);
                            }
                            else if (first_line[0] == "Gen8")
                            {
                                PlotState.OutPut_File_Name += ".png";
                                PlotState.Plot_Title = PlotState.File_Name;

                                // -W passes plotMTJ false, so multitone sections are read past but
                                // not drawn.
                                returnVal = Process_Gen8_WBIQ_Plot(BsvReader, false);
                            }
                            else if (first_line[0] == "9999 9999")
                            {
                                PlotState.Plot_Title = PlotState.File_Name;

                                returnVal = Process_Gen8_WBIQ_Plot(BsvReader, false);
                            }
                        }
                        else
                        {
                            Console.WriteLine("GNSS_Plot: Invalid WBIQ Plot File.");
                        }
                    }
                    // End of '-W'
                    else if (PlotState.Test_Type == "-WM" || PlotState.Test_Type == "-wm")
                    {
                        List<string> first_line = BsvReader.ReadNextLine();
                        if (first_line.Count >= 1)
                        {
                            PlotState.Engine = first_line[0];

                            if (first_line[0] == "Gen7")
                            {
                                PlotState.Engine = first_line[0];
                            }
                            else if (first_line[0] == "Gen8_ADCIQ")
                            {
                                PlotState.OutPut_File_Name += ".png";
                                PlotState.Plot_Title = PlotState.File_Name;

                                returnVal = Process_Gen8_ADCIQ_Plot(BsvReader);
                            }
                            else if (first_line[0] == "Gen8")
                            {
                                PlotState.OutPut_File_Name += ".png";
                                PlotState.Plot_Title = PlotState.File_Name;

                                // -WM passes plotMTJ true, so multitone spectrum and power are
                                // drawn in magenta.
                                returnVal = Process_Gen8_WBIQ_Plot(BsvReader, true);
                            }
                            else if (first_line[0] == "9999 9999")
                            {
                                PlotState.Plot_Title = PlotState.File_Name;

                                returnVal = Process_Gen8_WBIQ_Plot(BsvReader, true);
                            }
                        }
                        else
                        {
                            Console.WriteLine("GNSS_Plot: Invalid WBIQ Plot File.");
                        }
                    }
                    else if (PlotState.Test_Type == "-N" || PlotState.Test_Type == "-n")
                    {
                        // -N parses nothing and returns false, so no chart is drawn or saved.
                        returnVal = false;
                    }
                    else if (PlotState.Test_Type == "-F" || PlotState.Test_Type == "-f")
                    {
                        // -F accepts only a Gen8 engine row and then reads the folded-spectrum
                        // layout.
                        List<string> first_line = BsvReader.ReadNextLine();
                        if (first_line.Count >= 1)
                        {
                            PlotState.Engine = first_line[0];


                            if (first_line[0] == "Gen8")
                            {
                                PlotState.OutPut_File_Name += ".png";
                                PlotState.Plot_Title = PlotState.File_Name;
                                returnVal = Process_Gen8_FoldedSpec_Plot(BsvReader);
                            }
                        }
                    }
                    else
                    {
                        // Any other plot type is reported, and no chart is produced.
                        returnVal = false;
                        Console.WriteLine("GNSS_Plot: Unknown Plot Type.");
                    }
                }      // -- end of 'using' gaurd for StreamReader
            }
            else
            {
                returnVal = false;
                Console.WriteLine("GNSS_Plot: Couldn't Open Data File.");
            }
            return returnVal;
        }

        /// <summary>
        /// Creates the only chart area and sets the axis limits from the PlotState extents. It
        /// widens flat ranges and trims limits to two decimals.
        /// </summary>
        private void InitializeChart()
        {
            ChartArea ChartArea_1 = new ChartArea();
            ChartArea_1.AxisX.MajorGrid.LineColor = Color.LightGray;
            ChartArea_1.AxisY.MajorGrid.LineColor = Color.LightGray;
            ChartArea_1.AxisX.LabelStyle.Font = new Font("Consolas", 8);
            ChartArea_1.AxisY.LabelStyle.Font = new Font("Consolas", 8);
            // A zero-width range is widened by 10% of its value each way: 50..50 becomes 45..55
            // and -50..-50 becomes -55..-45. Math.Sign(0) is 0, so 0..0 stays unchanged.
            if (PlotState.X_Min == PlotState.X_Max)
            {
                PlotState.X_Min -= PlotState.X_Min * 0.1 * Math.Sign(PlotState.X_Min);
                PlotState.X_Max += PlotState.X_Max * 0.1 * Math.Sign(PlotState.X_Max);
            }
            if (PlotState.Y_Min == PlotState.Y_Max)
            {
                PlotState.Y_Min -= PlotState.Y_Min * 0.1 * Math.Sign(PlotState.Y_Min);
                PlotState.Y_Max += PlotState.Y_Max * 0.1 * Math.Sign(PlotState.Y_Max);
            }

            // Values of magnitude 1 or more are truncated toward zero to two decimals: 12.345
            // gives 12.34 and -12.345 gives -12.34. Smaller values are used unchanged, keeping
            // their full precision.
            if (PlotState.X_Min >= 1 || PlotState.X_Min <= -1)
            {
                long tmpLong = (long)(PlotState.X_Min * 100);
                ChartArea_1.AxisX.Minimum = tmpLong / 100.0;
            }
            else
            {
                ChartArea_1.AxisX.Minimum = PlotState.X_Min;
            }
            if (PlotState.X_Max >= 1 || PlotState.X_Max <= -1)
            {
                long tmp_Long = (long)(PlotState.X_Max * 100);
                ChartArea_1.AxisX.Maximum = tmp_Long / 100.0;
            }
            else
            {
                ChartArea_1.AxisX.Maximum = PlotState.X_Max;
            }
            if (PlotState.Y_Min >= 1 || PlotState.Y_Min <= -1)
            {
                long tmp = (long)(PlotState.Y_Min * 100);
                ChartArea_1.AxisY.Minimum = tmp / 100.0;
            }
            else
            {
                ChartArea_1.AxisY.Minimum = (PlotState.Y_Min);
            }
            // With annotations, the Y maximum gains a tenth of the span, the height at which
            // Add_Annotation anchors its text. For Y 0..100 the maximum becomes (110*100+1)/100 =
            // 110.01; the added 1 keeps truncation from cutting below that height.
            if (PlotState.Annotations.Count > 0)
            {
                double tmpYMAX = (PlotState.Y_Max - PlotState.Y_Min) / 10;
                if (PlotState.Y_Max >= 1 || PlotState.Y_Max <= -1)
                {
                    long tmp = (long)((PlotState.Y_Max + tmpYMAX) * 100 + 1);
                    ChartArea_1.AxisY.Maximum = (tmp / 100.0);
                }
                else
                {
                    ChartArea_1.AxisY.Maximum = (PlotState.Y_Max + tmpYMAX);
                }
            }
            else
            {
                // Without annotations, the Y maximum follows the same two-decimal truncation as
                // the other limits.
                if (PlotState.Y_Max >= 1 || PlotState.Y_Max <= -1)
                {
                    long tmp = (long)(PlotState.Y_Max * 100);
                    ChartArea_1.AxisY.Maximum = tmp / 100.0;
                }
                else
                {
                    ChartArea_1.AxisY.Maximum = (PlotState.Y_Max);
                }
            }

            // The plot background gray is set here; the grid lines set above are light gray.
            ChartArea_1.BackColor = Color.FromArgb(125, 128, 128);
            chart1.ChartAreas.Add(ChartArea_1);
        } /*InitializeChart*/

        /// <summary>
        /// Adds one PlotState.PolyLine entry as a line series. The series is then fetched back by
        /// name for colour, dash style and data, so its name links these steps.
        /// </summary>
        private void AddPolyLine(int PolyLineIndex)
        {
            string SeriesName = PlotState.PolyLine[PolyLineIndex].PolyLine_Name;
            Series SeriesTemp = new Series();
            SeriesTemp.Name = SeriesName;
            SeriesTemp.LegendText = "";
            SeriesTemp.ChartType = SeriesChartType.Line;
            SeriesTemp.XValueType = ChartValueType.Double;
            SeriesTemp.YAxisType = AxisType.Primary;
            SeriesTemp.YValueType = ChartValueType.Double;
            chart1.Series.Add(SeriesTemp);
            int ColorIndex = PlotState.PolyLine[PolyLineIndex].PolyLine_Color_Index;
            // Get_Color turns the stored index into an R, G, B triple; the index must be within
            // the seven-entry table.
            List<int> ColorIndexList = Get_Color(ColorIndex);
            int R_Color = ColorIndexList[0];
            int G_Color = ColorIndexList[1];
            int B_Color = ColorIndexList[2];
            chart1.Series[SeriesName].Color = Color.FromArgb(R_Color, G_Color, B_Color);
            if (PlotState.PolyLine[PolyLineIndex].DashStyle == true)
                chart1.Series[SeriesName].BorderDashStyle = ChartDashStyle.Dash;
            // DataBindXY pairs the x and y lists element by element. Both lists are filled
            // together by the readers, so they have equal length.
            chart1.Series[SeriesName].Points.DataBindXY(PlotState.PolyLine[PolyLineIndex].xVals, PlotState.PolyLine[PolyLineIndex].yVals);
            // Insert_Null_Point marks the first bound point as empty; the spectrum readers set it
            // on every segment after the first.
            if (PlotState.PolyLine[PolyLineIndex].Insert_Null_Point == true)
                chart1.Series[SeriesName].Points[0].IsEmpty = true;

        }/*void  AddPolyLine (int PolyLineIndex)*/

        /// <summary>
        /// Draws a histogram as a filled area series through its bar points, coloured from the
        /// six-entry cycle of the basic plot.
        /// </summary>
        private void AddHistogram(int HistogramIndex)
        {
            string SeriesName = PlotState.HistogramList[HistogramIndex].Histogram_Name;
            Series SeriesTemp = new Series();
            SeriesTemp.Name = SeriesName;
            SeriesTemp.LegendText = "";
            SeriesTemp.ChartType = SeriesChartType.Area;
            SeriesTemp.XValueType = ChartValueType.Double;
            SeriesTemp.YAxisType = AxisType.Primary;
            SeriesTemp.YValueType = ChartValueType.Double;
            chart1.Series.Add(SeriesTemp);
            int ColorIndex = PlotState.HistogramList[HistogramIndex].Histogram_Color_Index;
            List<int> ColorIndexList = Get_Color(ColorIndex);
            int R_Color = ColorIndexList[0];
            int G_Color = ColorIndexList[1];
            int B_Color = ColorIndexList[2];
            chart1.Series[SeriesName].Color = Color.FromArgb(R_Color, G_Color, B_Color);
            chart1.Series[SeriesName].Points.DataBindXY(PlotState.HistogramList[HistogramIndex].xVals, PlotState.HistogramList[HistogramIndex].yVals);
        }/*void  AddHistogram (int HistogramIndex)*/

        /// <summary>
        /// Places one annotation's text in a rectangle anchored to a one-point series. The point
        /// sits a quarter of the way across the X range and a tenth of the Y span above Y_Max.
        /// </summary>
        private void Add_Annotation(Plot_State_s Plot_State, int Annotation_Index)
        {
            // An index past the end of the list is ignored, and no series is added.
            if (Plot_State.Annotations.Count > Annotation_Index)
            {
                Annotation tmp_Annotation = Plot_State.Annotations[Annotation_Index];
                int Annotation_Line_Counter = 0;

                // The first annotation's series is named "Annotation", later ones "Annotation 2",
                // "Annotation 3" and so on, as chart1 needs distinct series names.
                string seriesName = Annotation_Index == 0 ? "Annotation" : "Annotation " + (Annotation_Index + 1);
                Series SeriesTemp = new Series();
                SeriesTemp.Name = seriesName;
                SeriesTemp.ChartType = SeriesChartType.Point;
                SeriesTemp.XValueType = ChartValueType.Double;
                SeriesTemp.YAxisType = AxisType.Primary;
                SeriesTemp.YValueType = ChartValueType.Double;
                chart1.Series.Add(SeriesTemp);
                List<double> xVals = new List<double>();
                List<double> yVals = new List<double>();
                // For example, X 0..100 and Y -120..-20 place the anchor at (25, -10).
                double tmpX = Plot_State.X_Min + (Plot_State.X_Max - Plot_State.X_Min) / 4;
                double tmpY = Plot_State.Y_Max + (Plot_State.Y_Max - Plot_State.Y_Min) / 10;

                xVals.Add(tmpX);
                yVals.Add(tmpY);
                chart1.Series[seriesName].Points.DataBindXY(xVals, yVals);
                string tmpAnnotation;
                // The lines are joined with newlines and end with a trailing newline. The list
                // always has at least one entry, because the callers store only non-empty
                // annotations.
                tmpAnnotation = tmp_Annotation.Annotation_strings[0];
                for (Annotation_Line_Counter = 1; Annotation_Line_Counter < tmp_Annotation.Annotation_strings.Count; Annotation_Line_Counter++)
                {
                    tmpAnnotation = tmpAnnotation + "\n" + tmp_Annotation.Annotation_strings[Annotation_Line_Counter];
                }
                tmpAnnotation += "\n";
                RectangleAnnotation MyChartAnnotation = new RectangleAnnotation();
                MyChartAnnotation.Text = tmpAnnotation;
                MyChartAnnotation.IsMultiline = true;
                // The rectangle follows this data point, so its position moves with the axis scale
                // InitializeChart set.
                MyChartAnnotation.AnchorDataPoint = chart1.Series[seriesName].Points[0];
                MyChartAnnotation.Visible = true;
                chart1.Annotations.Add(MyChartAnnotation);
            }
        }/*void  Add_Annotation (Plot_State_s Plot_State, int Annotation_Index)*/


        /// <summary>
        /// Merges every jammer line into one series named and coloured after the first line. Each
        /// line is preceded by an empty placeholder point, so consecutive lines are not joined.
        /// </summary>
        private void Add_Jammers()
        {
            if (PlotState.Jammer_PolyLines.Count > 0)
            {
                string SeriesName = PlotState.Jammer_PolyLines[0].PolyLine_Name;
                Series SeriesTemp = new Series();
                SeriesTemp.Name = SeriesName;
                SeriesTemp.LegendText = "";
                SeriesTemp.ChartType = SeriesChartType.Line;
                SeriesTemp.XValueType = ChartValueType.Double;
                SeriesTemp.YAxisType = AxisType.Primary;
                SeriesTemp.YValueType = ChartValueType.Double;
                chart1.Series.Add(SeriesTemp);
                int ColorIndex = PlotState.Jammer_PolyLines[0].PolyLine_Color_Index;
                List<int> ColorIndexList = Get_Color(ColorIndex);
                int R_Color = ColorIndexList[0];
                int G_Color = ColorIndexList[1];
                int B_Color = ColorIndexList[2];
                chart1.Series[SeriesName].Color = Color.FromArgb(R_Color, G_Color, B_Color);
                // When both jammer and multitone jammer lines are present, all share the first
                // line's name and colour in this single series.
                int PolyLine_Jammer_Count = PlotState.Jammer_PolyLines.Count;
                int pointIdx = 0;
                List<double> temp = new List<double>();
                List<double> temp2 = new List<double>();
                List<int> EmptyPointList = new List<int>(); // Indexes of the separator points between jammer lines
                int currentPointIndex = 0;
                // For example, lines of 3 and 2 points bind 7 points, with the (0,0) placeholders
                // at indexes 0 and 4.
                for (int i = 0; i < PolyLine_Jammer_Count; i++)
                {
                    // Insert an empty separator point at the beginning of each jammer line
                    temp.Add(0);
                    temp2.Add(0);
                    EmptyPointList.Add(currentPointIndex);
                    currentPointIndex++;
                    for (pointIdx = 0; pointIdx < PlotState.Jammer_PolyLines[i].xVals.Count; pointIdx++)
                    {
                        temp.Add(PlotState.Jammer_PolyLines[i].xVals[pointIdx]);
                        temp2.Add(PlotState.Jammer_PolyLines[i].yVals[pointIdx]);
                        currentPointIndex++;
                    }
                }/*for i*/
                // The points exist only after binding, so the placeholders are flagged empty in a
                // second pass over the recorded indexes.
                chart1.Series[SeriesName].Points.DataBindXY(temp, temp2);
                int EmptyPointCount = EmptyPointList.Count;
                currentPointIndex = 0;
                for (; currentPointIndex < EmptyPointCount; )
                {
                    chart1.Series[SeriesName].Points[EmptyPointList[currentPointIndex]].IsEmpty = true;
                    currentPointIndex++;
                }
            }
        }/*void  Add_Jammers ()*/

        /// <summary>
        /// Draws one point list as markers of size 10, using the shape the parser assigned to that
        /// list.
        /// </summary>
        private void AddPointList(int PointList_Index)
        {
            string SeriesName = PlotState.PointList[PointList_Index].PointList_Name;
            Series SeriesTemp = new Series();
            SeriesTemp.Name = SeriesName;
            SeriesTemp.LegendText = "";
            SeriesTemp.ChartType = SeriesChartType.Point;
            SeriesTemp.XValueType = ChartValueType.Double;
            SeriesTemp.YAxisType = AxisType.Primary;
            SeriesTemp.YValueType = ChartValueType.Double;
            chart1.Series.Add(SeriesTemp);
            int ColorIndex = PlotState.PointList[PointList_Index].PointList_Color_Index;
            List<int> ColorIndexList = Get_Color(ColorIndex);
            int R_Color = ColorIndexList[0];
            int G_Color = ColorIndexList[1];
            int B_Color = ColorIndexList[2];
            chart1.Series[SeriesName].Color = Color.FromArgb(R_Color, G_Color, B_Color);
            // The marker shape is what separates the jammer bandwidth classes, which share one
            // colour.
            chart1.Series[SeriesName].MarkerStyle = PlotState.PointList[PointList_Index].Marker;
            chart1.Series[SeriesName].MarkerSize = 10;
            chart1.Series[SeriesName].Points.DataBindXY(PlotState.PointList[PointList_Index].xVals, PlotState.PointList[PointList_Index].yVals);
        } /*void  AddPointList (int PointList_Index)*/

        /// <summary>
        /// Draws a highlight box as a six-point area series spanning the whole plot width. It runs
        /// at height Ypeek from PlotState.X_Min to the box's X_Min, drops to PlotState.Y_Min across
        /// the box, then returns to Ypeek up to PlotState.X_Max. The box's own Y extents are not
        /// used.
        /// </summary>
        private void AddHilightBox(int HilightBoxIndex)
        {
            string SeriesName = PlotState.HilightBoxList[HilightBoxIndex].HilightBox_Name;
            Series SeriesTemp = new Series();
            SeriesTemp.Name = SeriesName;
            SeriesTemp.LegendText = "";
            SeriesTemp.ChartType = SeriesChartType.Area;
            SeriesTemp.XValueType = ChartValueType.Double;
            SeriesTemp.YAxisType = AxisType.Primary;
            SeriesTemp.YValueType = ChartValueType.Double;
            chart1.Series.Add(SeriesTemp);
            chart1.Series[SeriesName].Color = PlotState.HilightBoxList[HilightBoxIndex].HilightBox_Color;
            List<double> Plot_X_Values = new List<double>();
            Plot_X_Values.Add(PlotState.X_Min);
            Plot_X_Values.Add(PlotState.HilightBoxList[HilightBoxIndex].X_Min);
            Plot_X_Values.Add(PlotState.HilightBoxList[HilightBoxIndex].X_Min);
            Plot_X_Values.Add(PlotState.HilightBoxList[HilightBoxIndex].X_Max);
            Plot_X_Values.Add(PlotState.HilightBoxList[HilightBoxIndex].X_Max);
            Plot_X_Values.Add(PlotState.X_Max);

            // With plot X 0..100, Y -120..-20 and a box at X 40..60, Ypeek is -10 and the points
            // are (0,-10), (40,-10), (40,-120), (60,-120), (60,-10), (100,-10).
            double Ypeek = PlotState.Y_Max + (PlotState.Y_Max - PlotState.Y_Min) / 10; //Make sure the hi-lite are this height above the visible plot
            List<double> Plot_Y_Values = new List<double>();
            Plot_Y_Values.Add(Ypeek);
            Plot_Y_Values.Add(Ypeek);
            Plot_Y_Values.Add(PlotState.Y_Min);
            Plot_Y_Values.Add(PlotState.Y_Min);
            Plot_Y_Values.Add(Ypeek);
            Plot_Y_Values.Add(Ypeek);
            chart1.Series[SeriesName].Points.DataBindXY(Plot_X_Values, Plot_Y_Values);

        }/*void  AddHilightBox (int HilightBoxIndex)*/

        /// <summary>
        /// Adds everything collected in PlotState to chart1 in a fixed sequence: highlight boxes,
        /// lines, point lists, the merged jammer series, histograms, then annotations. This is the
        /// order in which they enter chart1.Series.
        /// </summary>
        private void Add_Chart_Elements(Plot_State_s Plot_State)
        {
            int PointList_Count, i;
            int HilightBox_Count, j;
            int PolyLine_Count, k;
            int HistogramCount, l;

            for (HilightBox_Count = PlotState.HilightBoxList.Count, j = 0; j < HilightBox_Count; j++)
            {
                AddHilightBox(j);
            }
            for (PolyLine_Count = PlotState.PolyLine.Count, k = 0; k < PolyLine_Count; k++)
            {
                AddPolyLine(k);
            }
            for (PointList_Count = PlotState.PointList.Count, i = 0; i < PointList_Count; i++)
            {
                AddPointList(i);
            }
            // All jammer lines become one series, so Add_Jammers is called once rather than per
            // line.
            int Jammer_Polyline_Count = PlotState.Jammer_PolyLines.Count;
            if (Jammer_Polyline_Count > 0)
            {
                Add_Jammers();
            }
            for (HistogramCount = PlotState.HistogramList.Count, l = 0; l < HistogramCount; l++)
            {
                AddHistogram(l);
            }
            for (int Annotation_Count = PlotState.Annotations.Count, Annotation_Index = 0; Annotation_Index < Annotation_Count; Annotation_Index++)
            {
                // Only annotations receive the Plot_State argument; every other helper reads the
                // PlotState field directly.
                Add_Annotation(Plot_State, Annotation_Index);
            }
        }/*void  Add_Chart_Elements (Plot_State_s Plot_State)*/

        /// <summary>
        /// Maps a colour index to an R, G, B list from a fixed seven-entry table. The index must
        /// lie in 0..6; for example, 3 gives 255, 0, 255.
        /// </summary>
        private List<int> Get_Color(int Color_Index)
        {
            int[,] Ind = new int[7, 3] { {0, 0, 255}, {255, 0, 0}, {0, 255, 0}, {255, 0, 255}, {0, 0, 0}, {0, 255, 255}, {255, 255, 255} }; //BLUE, RED, GREEN, MAGENTA,  BLACK, CYAN, WHITE
            List<int> returnValue = new List<int>();
            returnValue.Add(Ind[Color_Index, 0]);
            returnValue.Add(Ind[Color_Index, 1]);
            returnValue.Add(Ind[Color_Index, 2]);
            return returnValue;
        } /* Get_Color */

        /// <summary>
        /// Disposes the designer components when disposing is true, then lets the base form release
        /// its own resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataVisualization.Charting.Legend legend1 = new System.Windows.Forms.DataVisualization.Charting.Legend();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Form1));
            this.chart1 = new System.Windows.Forms.DataVisualization.Charting.Chart();
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).BeginInit();
            this.SuspendLayout();
            // 
            // chart1
            // 
            this.chart1.Dock = System.Windows.Forms.DockStyle.Fill;
            legend1.Name = "Legend1";
            this.chart1.Legends.Add(legend1);
            this.chart1.Location = new System.Drawing.Point(0, 0);
            this.chart1.Name = "chart1";
            this.chart1.Size = new System.Drawing.Size(1008, 730);
            this.chart1.TabIndex = 0;
            this.chart1.Text = "chart1";
            // 
            // Form1
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(1008, 730);
            this.Controls.Add(this.chart1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Form1";
            this.Text = "GNSS_Plot";
            this.Load += new System.EventHandler(this.Form1_Load);
            ((System.ComponentModel.ISupportInitialize)(this.chart1)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

    }
}
