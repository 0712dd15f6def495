/*
 * Plain data types that describe a chart: enums for jammer categories and colour indices, and
 * structs for polylines, point lists, highlight boxes, histograms and annotation text, each with
 * its own axis bounds, all gathered into Plot_State_s. The *_Series_State structs pair one or more
 * of these items with a Last_Delimiter string. Because they are all structs, a copy shares the
 * List fields of its source.
 */
using System.Collections.Generic;
using System.Collections.Concurrent;
using System.Windows.Forms.DataVisualization.Charting;
using System.Drawing;

/// <summary>
/// Members take consecutive values from 0, so GSM is 0 and Bandwidth_gt_10k is 4.
/// </summary>
enum Jammer_Types : int
{
    GSM = 0,
    Bandwidth_lt_50,
    Bandwidth_btw_50_1k,
    Bandwidth_btw_1k_10k,
    Bandwidth_gt_10k,
}

/// <summary>
/// Values run from 0 to 6 in declaration order, and this enum is separate from the
/// System.Drawing.Color used by HilightBox.
/// </summary>
enum Colors : int
{
    Blue = 0,
    Red,
    Green,
    Magenta,
    Black,
    Cyan,
    White,
}

/// <summary>
/// A Line read from a List&lt;Line&gt; is a copy, so a changed field must be written back to the
/// list; its Lists are references, so the copy and the original still share xVals, yVals and
/// Jammer_Type.
/// </summary>
struct Line
{
    public string PolyLine_Name;
    public int PolyLine_Color_Index;
    public bool Insert_Null_Point;
    public bool Add_Marker;
    public int Marker_Color;
    public bool DashStyle;
    /// <summary>
    /// Stored as int rather than Jammer_Types, so values need a cast before they can be compared
    /// with that enum.
    /// </summary>
    public List<int> Jammer_Type;
    public List<double> xVals;
    public List<double> yVals;
    public double Y_Min;
    public double Y_Max;
    public double X_Min;
    public double X_Max;
}

struct Point_List
{
    public string PointList_Name;
    public int PointList_Color_Index;
    public bool Add_Marker;
    public List<double> xVals;
    public List<double> yVals;
    public MarkerStyle Marker;
    public double Y_Min;
    public double Y_Max;
    public double X_Min;
    public double X_Max;
}

struct HilightBox
{
    public string HilightBox_Name;
    /// <summary>
    /// Holds a System.Drawing.Color directly, unlike the other structs, which keep an int colour
    /// index.
    /// </summary>
    public Color HilightBox_Color;
    public bool HilightBox_Valid;
    public double Y_Min;
    public double Y_Max;
    public double X_Min;
    public double X_Max;
}

struct Histogram
{
    public string Histogram_Name;
    public int Histogram_Color_Index;
    public List<double> xVals;
    public List<double> yVals;
    public double Y_Min;
    public double Y_Max;
    public double X_Min;
    public double X_Max;
}

struct Annotation
{
    public List<string> Annotation_strings;
}
/// <summary>
/// In a default instance every List field is null and must be created before it is used.
/// </summary>
struct Plot_State_s
{
    public string Test_Type;
    public string Visibility;
    public string File_Name;
    public string OutPut_File_Name;
    public string Engine;
    public string Plot_Title;
    public string Plot_X_Label;
    public string Plot_Y_Label;
    public string Plot_Constellation;
    public double Y_Min;
    public double Y_Max;
    public double X_Min;
    public double X_Max;
    public List<Line> PolyLine;
    public List<Point_List> PointList;
    public List<HilightBox> HilightBoxList;
    public List<Histogram> HistogramList;
    public List<Annotation> Annotations;
    public List<Line> Jammer_PolyLines;
}

struct Single_Series_State
{
    public Line Polyline;
    public string Last_Delimiter;
}

struct Double_Series_State
{
    public List<Line> Polyline;
    public string Last_Delimiter;
}

struct Jammer_Series_State
{
    public List<Line> Polyline;
    public string Last_Delimiter;
}

struct Point_Series_State
{
    public Point_List Point_List;
    public string Last_Delimiter;
}

struct Point_List_Series_State
{
    public List<Point_List> Point_List;
    public string Last_Delimiter;
}

struct HilightBox_Series_State
{
    public HilightBox HilightBox_Data;
    public string Last_Delimiter;
}

struct Histogram_Series_State
{
    public Histogram Histogram_Data;
    public string Last_Delimiter;
}

struct Annotation_State
{
    public Annotation Annotation;
    public string Last_Delimiter;
}
