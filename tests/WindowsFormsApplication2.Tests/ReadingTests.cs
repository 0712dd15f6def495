/*
 * Tests BsvReader's line reading and Form1's section parsing on text held in memory, with no
 * process or window. Text wraps a string in a StreamReader, and Parse builds a Form1 without
 * running its constructor, calls one private Process_* method and returns the PlotState it filled.
 * Field and Names then read the public fields of that state by reflection, so series names and
 * values can be compared.
 */
using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Text;
using Xunit;

namespace WindowsFormsApplication2.Tests
{
    // The reading rules of BsvReader and the section parsing of Form1, on text held in memory.
    public class ReadingTests
    {
        static StreamReader Text(string text)
        {
            // ASCII is enough because every test text is plain ASCII.
            return new StreamReader(new MemoryStream(Encoding.ASCII.GetBytes(text)));
        }

        // Runs one of Form1's Process_* methods on the text and returns its PlotState.
        static object Parse(string method, string text, params object[] more)
        {
            StreamReader stream = Text(text);
            var reader = new BsvReader(stream, true);
            // No constructor runs, so no window or control is created; only what the Process_*
            // method sets is present.
            var form = (Form1)FormatterServices.GetUninitializedObject(typeof(Form1));
            // The finalizer is suppressed so it never runs on this half-built form.
            GC.SuppressFinalize(form);
            // The basic plot needs its headers read first and takes the line they stopped at. The
            // other types get the reader followed by any extra arguments.
            object[] arguments = method == "Process_Basic_Plot"
                ? new object[] { reader, reader.Get_Basic_Plot_Headers(stream) }
                : new object[] { reader }.Concat(more).ToArray();
            const BindingFlags inside = BindingFlags.NonPublic | BindingFlags.Instance;
            // Each Process_* method returns true on success, so anything else fails the test
            // before the state is read.
            Assert.Equal(true, typeof(Form1).GetMethod(method, inside).Invoke(form, arguments));
            return typeof(Form1).GetField("PlotState", inside).GetValue(form);
        }

        static object Field(object value, string name)
        {
            // GetField(name) finds only public fields, so the state's lists and names must be
            // public.
            return value.GetType().GetField(name).GetValue(value);
        }

        static string[] Names(object state, string list, string nameField)
        {
            return ((IEnumerable)Field(state, list)).Cast<object>().Select(item => (string)Field(item, nameField)).ToArray();
        }

        [Fact]
        public void ReaderSplitsOnSingleSpacesPeeksAheadAndEndsWithNull()
        {
            var reader = new BsvReader(Text(" 1  2\nnext line\nlast\n"), true);
            // Splitting is on every single space, so " 1  2" gives an empty field for the leading
            // space and another between the two spaces.
            Assert.Equal(new[] { "", "1", "", "2" }, reader.ReadNextLine());
            // PeekLine shows the next line without consuming it, as the following ReadNextLine
            // proves.
            Assert.Equal("next line", reader.PeekLine());
            Assert.Equal(new[] { "next", "line" }, reader.ReadNextLine());
            Assert.Equal("next line", reader.LastLineRead());
            Assert.Equal("last", reader.PeekLine());
            Assert.Equal("last", reader.ReadLine());
            Assert.True(reader.ReachedEndOfFile());
            // After the last line, ReadNextLine returns null rather than an empty array.
            Assert.Null(reader.ReadNextLine());
        }

        [Fact]
        public void BasicHeaderSplitsSeriesTitlesAndSkipsToFirstSection()
        {
            StreamReader stream = Text("Title\nX\nY\nA;B\nConstellation GPS\nskipped\n*** 1\n1 2\n");
            var reader = new BsvReader(stream, true);
            // Lines after the header block are skipped up to the first "***" marker, which is both
            // returned and recorded as the last line read.
            Assert.Equal("*** 1", reader.Get_Basic_Plot_Headers(stream));
            Assert.Equal("*** 1", reader.LastLineRead());
            Assert.Equal(new[] { "Title", "X", "Y", "B", "Constellation GPS" },
                new[] { reader.GetPlotTitle(), reader.GetPlot_X_Label(), reader.GetPlot_Y_Label(), reader.GetPlot_Series_Title(1), reader.GetPlot_Constellation() });

            stream = Text("Title\nX\nY\n\n\n***\n");
            reader = new BsvReader(stream, true);
            reader.Get_Basic_Plot_Headers(stream);
            // With an empty series line, the first series title falls back to the plot title.
            Assert.Equal("Title", reader.GetPlot_Series_Title(0));
        }

        [Fact]
        public void BasicSectionsFollowTheirMarkersInAnyOrder()
        {
            object state = Parse("Process_Basic_Plot",
                "T\nX\nY\nPoints;Note;Line;Hist\n\n*** 1\n1 1\n2 2\n******Start\nfirst\nsecond\n******End\n***\n 1  5\n1 5\n3 6\n******Hist\n0 3\n1 4\n");
            Assert.Equal(new[] { "Points" }, Names(state, "PointList", "PointList_Name"));
            Assert.Equal(new[] { "Note" }, Names(state, "PolyLine", "PolyLine_Name"));
            object line = ((IList)Field(state, "PolyLine"))[0];
            // The row " 1  5" splits into empty fields and is not taken as a point, so only 1 5
            // and 3 6 remain.
            Assert.Equal(new[] { 1.0, 3.0 }, Field(line, "xVals"));
            Assert.Equal(new[] { 5.0, 6.0 }, Field(line, "yVals"));
            Assert.Equal(new[] { "Line" }, Names(state, "HistogramList", "Histogram_Name"));
            object annotation = ((IList)Field(state, "Annotations")).Cast<object>().Single();
            Assert.Equal(new[] { "first", "second" }, Field(annotation, "Annotation_strings"));
        }

        [Fact]
        public void WideBandSectionsEndAtTheirMarkers()
        {
            object state = Parse("Process_Gen8_WBIQ_Plot",
                "9999 9999\n100 -50 -90\n200 -40 -90\n8888 8888\n150 -60\n160 -45\n8888 8888\n7777 7777\n150 -45 1\n250 -47 0\n260 -47 9\n6666 6666\n120 -30\n5555 5555\n130 -35\n4444 4444\n170 -70\n4444 4444\n2222 2222\n175 -66\n3333 3333\n100 -100\n100 -20\n110 -100\n110 -20\n******Start\nnote\n******End\nUUUU UUUU\n", true);
            Assert.Equal(new[] { "Spectrum", "Noise Floor", "Input Tone" }, Names(state, "PolyLine", "PolyLine_Name"));
            Assert.Equal(new[] { "Jammer: BW <= 50Hz", "GSM Blanking Jammer", "Signal", "Multi-Tone Jammer" }, Names(state, "PointList", "PointList_Name"));
            Assert.Equal(new[] { "Jammer Spectrum", "Multitone Jammer Spectrum" }, Names(state, "Jammer_PolyLines", "PolyLine_Name"));
            Assert.Equal(new[] { "Wide Band Jammer" }, Names(state, "HilightBoxList", "HilightBox_Name"));
            Assert.Single((IList)Field(state, "Annotations"));
            Assert.Equal("Frequency [MHz]", Field(state, "Plot_X_Label"));
        }

        [Fact]
        public void AdcIqReadsTwoBandsThenWideBandJammerAndAnnotation()
        {
            object state = Parse("Process_Gen8_ADCIQ_Plot",
                "CW_NOT_ACTIVE\n9999 9999\n100 -50 -90\n200 -40 -90\n4444 4444\n120 -100\n120 -20\n130 -100\n130 -20\n140 -100\n140 -20\n150 -100\n150 -20\n3333 3333\n160 -100\n160 -20\n170 -100\n170 -20\n******Start\nnote\n******End\n");
            Assert.Equal("Voltage level (dBv)", Field(state, "Plot_Y_Label"));
            Assert.Equal(new[] { "GLO Band", "GPS Band", "Wide Band Jammer" }, Names(state, "HilightBoxList", "HilightBox_Name"));
            object annotation = ((IList)Field(state, "Annotations")).Cast<object>().Single();
            Assert.Equal(new[] { "note" }, Field(annotation, "Annotation_strings"));
        }
    }
}
