/*
 * Runs the built GNSS_Plot.exe under Mono for each plot type, with a data file written into a
 * scratch folder. Start writes the data and launches the process; Plot waits for it to exit, loads
 * the saved picture as ARGB pixels and crops it to the plot area with InPlotArea. Shows then tests
 * whether a colour appears there. Two tests use the process directly: one checks a type that keeps
 * running and saves nothing, and one checks the message for a missing data file.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Xunit;

namespace WindowsFormsApplication2.Tests
{
    // Runs the built program as a user would: TYPE -H DATAFILE OUTFILE, then looks at the picture.
    public class PlotJobTests : IDisposable
    {
        /// <summary>
        /// {0} fills the line after the series titles; it is empty for the basic plot and holds a
        /// constellation name for the constellation test.
        /// </summary>
        const string Basic = "My Plot Title\nX Label\nY Label\nSeries A;Points B;Hist C\n{0}\n***\n1 10\n2 10\n3 15\n*** 1\n1 12\n2 13\n******Hist\n0 3\n1 4\n";
        const string Wbiq = "Gen8\n9999 9999\n100 -50 -90\n200 -50 -90\n300 -55 -90\n8888 8888\n150 -60\n170 -60\n8888 8888\n7777 7777\n150 -45 1\n6666 6666\n120 -30\n5555 5555\n130 -35\n4444 4444\n170 -70\n180 -70\n4444 4444\n2222 2222\n175 -66\n3333 3333\n100 -100\n100 -20\n110 -100\n110 -20\n";
        const string AdcIq = "Gen8_ADCIQ\nCW_ACTIVE\n9999 9999\n100 -50 -90\n200 -40 -90\n4444 4444\n120 -100\n120 -20\n130 -100\n130 -20\n140 -100\n140 -20\n150 -100\n150 -20\n";
        const string Folded = "Gen8\nffff\n0 -50 -60\n500 -50 -60\n999 -52 -60\n";

        readonly string scratch = Path.Combine(Path.GetTempPath(), "gnss-plot-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            // Every test calls Start, which creates the folder this removes.
            Directory.Delete(scratch, true);
        }

        Process Start(string type, string data, string dataFile = "data.txt")
        {
            Directory.CreateDirectory(scratch);
            // The data is always written as data.txt; a different dataFile names a path that was
            // never written, which is how the missing-file case is made.
            File.WriteAllText(Path.Combine(scratch, "data.txt"), data);
            string exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GNSS_Plot.exe");
            // The picture path is given without an extension. The tests expect "out" for -B and -C
            // and "out.png" for the other types.
            var start = new ProcessStartInfo("mono", $"\"{exe}\" {type} -H \"{Path.Combine(scratch, dataFile)}\" \"{Path.Combine(scratch, "out")}\"")
            {
                UseShellExecute = false,
                RedirectStandardOutput = true,
            };
            return Process.Start(start);
        }

        // Runs a job to its end and returns the colours inside the plot area of the picture it saved.
        int[] Plot(string type, string data, string pictureName)
        {
            using (Process process = Start(type, data))
            {
                // The process is killed before the assertion so a hung run fails the test without
                // outliving it.
                bool exited = process.WaitForExit(20000);
                if (!exited)
                    process.Kill();
                Assert.True(exited, "the program did not exit after saving");
                Assert.Equal(0, process.ExitCode);
            }
            using (var picture = new Bitmap(Path.Combine(scratch, pictureName)))
            {
                // Each 32-bit ARGB pixel fills one int and the stride is exactly four bytes per
                // pixel, so the rows copy back to back.
                BitmapData bits = picture.LockBits(new Rectangle(Point.Empty, picture.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb);
                int[] pixels = new int[picture.Width * picture.Height];
                Marshal.Copy(bits.Scan0, pixels, 0, pixels.Length);
                picture.UnlockBits(bits);
                return InPlotArea(pixels, picture.Width);
            }
        }

        // The plot area is the block around the area's grey background out to the white margin
        // that parts it from the legend, whose swatches carry the series colours too.
        static int[] InPlotArea(int[] pixels, int width)
        {
            int grey = Color.FromArgb(125, 128, 128).ToArgb();
            int[] greys = Enumerable.Range(0, pixels.Length).Where(i => pixels[i] == grey).ToArray();
            // These are the bounds of every pixel of the exact background grey.
            int left = greys.Min(i => i % width), right = greys.Max(i => i % width), top = greys.Min() / width, bottom = greys.Max() / width;
            Func<int, int, int, int, bool> white = (x0, x1, y0, y1) =>
                Enumerable.Range(y0, y1 - y0 + 1).Any(y => Enumerable.Range(x0, x1 - x0 + 1).Any(x => pixels[y * width + x] == Color.White.ToArgb()));
            while (!white(left - 1, left - 1, top, bottom)) left--;
            while (!white(right + 1, right + 1, top, bottom)) right++;
            while (!white(left, right, top - 1, top - 1)) top--;
            while (!white(left, right, bottom + 1, bottom + 1)) bottom++;
            return pixels.Where((p, i) => i % width >= left && i % width <= right && i / width >= top && i / width <= bottom).ToArray();
        }

        static bool Shows(int[] pixels, int red, int green, int blue)
        {
            // A colour counts as shown when more than 5 pixels are within 39 of it on every
            // channel. For example, (30, 10, 220) matches blue (0, 0, 255).
            return pixels.Count(p => Math.Abs(((p >> 16) & 255) - red) < 40 && Math.Abs(((p >> 8) & 255) - green) < 40 && Math.Abs((p & 255) - blue) < 40) > 5;
        }

        [Fact]
        public void BasicPlotDrawsLinePointsAndHistogramUnderTheGivenName()
        {
            int[] pixels = Plot("-B", string.Format(Basic, ""), "out");
            Assert.True(Shows(pixels, 0, 0, 255), "line");
            Assert.True(Shows(pixels, 255, 0, 0), "points");
            Assert.True(Shows(pixels, 0, 255, 0), "histogram");

            // A row of five fields ends the line; reading goes on at the next section.
            pixels = Plot("-B", string.Format(Basic, "").Replace("2 10\n", "2 10 0 0 0\n"), "out");
            Assert.True(Shows(pixels, 255, 0, 0), "points after the five-field row");
            Assert.True(Shows(pixels, 0, 255, 0), "histogram after the five-field row");
        }

        [Fact]
        public void ConstellationPlotDrawsItsSeries()
        {
            int[] pixels = Plot("-C", string.Format(Basic, "Constellation GPS"), "out");
            Assert.True(Shows(pixels, 0, 0, 255));
            Assert.True(Shows(pixels, 0, 255, 0));
        }

        [Fact]
        public void WideBandPlotDrawsSpectrumNoiseJammersAndBoxButNoMultitone()
        {
            int[] pixels = Plot("-W", Wbiq, "out.png");
            Assert.True(Shows(pixels, 0, 0, 255), "spectrum");
            Assert.True(Shows(pixels, 0, 255, 0), "noise floor");
            Assert.True(Shows(pixels, 255, 0, 0), "jammers");
            Assert.True(Shows(pixels, 190, 128, 64), "wide band jammer box");
            // Plain -W must not draw the multitone colour that -WM adds in the next test.
            Assert.False(Shows(pixels, 255, 0, 255), "multitone jammer");
        }

        [Fact]
        public void WideBandMultitonePlotAddsMultitoneJammers()
        {
            Assert.True(Shows(Plot("-WM", Wbiq, "out.png"), 255, 0, 255));
        }

        [Fact]
        public void AdcIqPlotDrawsGnssBands()
        {
            int[] pixels = Plot("-W", AdcIq, "out.png");
            Assert.True(Shows(pixels, 0, 0, 255), "spectrum");
            Assert.True(Shows(pixels, 255, 255, 0), "GPS band");
        }

        [Fact]
        public void FoldedSpectrumDrawsEnergyAndThreshold()
        {
            int[] pixels = Plot("-F", Folded, "out.png");
            Assert.True(Shows(pixels, 0, 0, 255), "energy");
            Assert.True(Shows(pixels, 255, 0, 0), "threshold");
        }

        [Fact]
        public void NothingPlotSavesNoPictureAndStaysOpen()
        {
            using (Process process = Start("-N", Basic))
            {
                // If the process is still running after 3 seconds, WaitForExit returns false; the
                // process is then killed so it doesn't outlive the test.
                Assert.False(process.WaitForExit(3000));
                process.Kill();
            }
            Assert.False(Directory.EnumerateFiles(scratch, "out*").Any());
        }

        [Fact]
        public void MissingDataFileIsReported()
        {
            using (Process process = Start("-B", "", "missing.txt"))
            {
                // Only the first line of standard output is read; the process is killed afterwards
                // in case it keeps running.
                Assert.Equal("GNSS_Plot: Couldn't Open Data File.", process.StandardOutput.ReadLine());
                process.Kill();
            }
        }
    }
}
