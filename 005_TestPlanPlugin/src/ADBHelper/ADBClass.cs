/*
 * Runs the adb.exe command-line tool as a hidden child process and turns its text output into
 * answers about Android devices and their files. Every public helper builds an argument string,
 * usually starting with "-s" and a device serial, and passes it to SendADBCommand. SendADBCommand
 * reads stdout and stderr asynchronously, waits with a 60 second limit, and returns stdout, a
 * "Timeout" string with any stderr, or an "Error" string. The listing helpers parse "ls -m -p"
 * output, where entries are separated by commas and directories end with "/". Anyone subscribed to
 * Callback receives each command line and its response.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.Threading;

namespace ADBHelper
{
    class ADBClass
    {
        /// <summary>
        /// Runs "adb version" and reports ADB as missing when the result contains "error" in any
        /// letter case. This matches the "Error" prefix that SendADBCommand returns when the
        /// process cannot be started, for example when adb.exe is not found.
        /// </summary>
        public bool IsADBInstalled()
        {
            string result = SendADBCommand("version");

            if (result.ToLower().Contains("error"))
            {
                return false;
            }

            return true;


        }
        // Diagnostic Callback
        public event CallbackEventHandler Callback;
        /// <summary>
        /// Receives diagnostic text: the command line prefixed with "$ ", the tab-prefixed stdout,
        /// a timeout notice, or an exception message.
        /// </summary>
        public delegate void CallbackEventHandler(string something);
        /// <summary>
        /// Send an ADB command and return the response as a string
        /// 
        /// If ADB crashes, lock timout in about 60secs
        /// </summary>
        /// <param name="arguments"></param>
        /// <returns>A string from the std out or a string of 'Error' + err message </returns>
        public string SendADBCommand(string arguments)
        {
            // The same limit is used for the exit wait and for each of the two end-of-stream
            // waits, so one call can block for up to 180 seconds in total.
            int timeout = 60000; // 60 second timeout
            try
            {
                using (Process process = new Process())
                {
                    // Shell execution must be off for the standard streams to be redirected.
                    process.StartInfo.UseShellExecute = false;
                    process.StartInfo.RedirectStandardOutput = true;
                    process.StartInfo.RedirectStandardError = true;
                    process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                    process.StartInfo.CreateNoWindow = true;
                    process.StartInfo.FileName = "adb.exe";

                    process.StartInfo.Arguments = arguments;

                    // Diagnostic Callback
                    if (Callback != null)
                    {
                        Callback("$ " + process.StartInfo.FileName + " " + process.StartInfo.Arguments + Environment.NewLine);
                    }

                    StringBuilder output = new StringBuilder();
                    StringBuilder error = new StringBuilder();

                    // Each handle is set when its stream reports end of data. Waiting on both
                    // handles ensures all output has been appended before the builders are read.
                    using (AutoResetEvent outputWaitHandle = new AutoResetEvent(false))
                    using (AutoResetEvent errorWaitHandle = new AutoResetEvent(false))
                    {
                        // A null Data value marks the end of the stream. Every other line is
                        // appended with a newline, so the returned text ends with
                        // Environment.NewLine.
                        process.OutputDataReceived += (sender, e) =>
                        {
                            if (e.Data == null)
                            {
                                outputWaitHandle.Set();
                            }
                            else
                            {
                                output.AppendLine(e.Data);
                            }
                        };

                        process.ErrorDataReceived += (sender, e) =>
                        {
                            if (e.Data == null)
                            {
                                errorWaitHandle.Set();
                            }
                            else
                            {
                                error.AppendLine(e.Data);
                            }
                        };

                        // The handlers are attached before Start, and asynchronous reading can
                        // only begin after Start, so this order must be kept.
                        process.Start();

                        process.BeginOutputReadLine();
                        process.BeginErrorReadLine();

                        // Short-circuit evaluation checks exit first, then the end of stdout, then
                        // the end of stderr. A failure at any stage falls through to the timeout
                        // branch.
                        if (process.WaitForExit(timeout) &&
                            outputWaitHandle.WaitOne(timeout) &&
                            errorWaitHandle.WaitOne(timeout))
                        {
                            // Diagnostic Callback
                            if (Callback != null)
                            {
                                Callback("\t" + output.ToString());
                            }

                            return output.ToString();
                        }
                        else
                        {      // Diagnostic Callback
                            if (Callback != null)
                            {
                                Callback("\tTimeout waiting for response");
                            }

                            // On timeout the process is killed and its stream handlers are
                            // stopped before it is disposed.
                            try
                            {
                                // Kill can throw if the process has already exited or cannot be
                                // terminated. Both cases are ignored so that cleanup still runs.
                                process.Kill();
                            }
                            catch (InvalidOperationException) { }
                            catch (System.ComponentModel.Win32Exception) { }
                            process.CancelOutputRead();
                            process.CancelErrorRead();
                            // Stdout is discarded here. The result is "Timeout " followed by
                            // whatever stderr text was collected.
                            return "Timeout " + error; ;
                        }
                    }
                }

            }
            catch (Exception ex)
            {

                // Diagnostic Callback
                if (Callback != null)
                {
                    Callback("Error: " + ex.Message);
                }

                // Any exception during setup or start is returned as "Error" joined directly to
                // the message, rather than being thrown to the caller.
                return "Error" + ex.Message;

            }


        }

        public string GetProductModel(string sno)
        {
            // Returns the raw stdout, including the trailing newline added by AppendLine, or a
            // "Timeout"/"Error" string.
            string result = SendADBCommand("-s " + sno + " shell getprop ro.product.model");

            return result;
        }

        public void pushFile(string sno, string sourcefile, string destination)
        {
            // The result is discarded, so a failed push is only visible through Callback.
            SendADBCommand("-s " + sno + " push \"" + sourcefile + "\" \"" + destination + "\"");
            
        }

        public void pullFile(string sno, string sourcefile, string destination)
        {

            // The "-a" option asks adb to keep the file's timestamp and mode.
            SendADBCommand("-s " + sno + " pull -a \"" + sourcefile + "\" \"" + destination + "\"");

        }

        public void deleteFile(string sno, string  destination)
        {
            // Single quotes stop the device shell from splitting the path or expanding wildcards
            // in it.
            SendADBCommand("-s " + sno + " shell rm  '" + EscapeSingleQuoted(destination) + "'");
        }

        public void deleteFolder(string sno, string destination)
        {
            SendADBCommand("-s " + sno + " shell rm -r  '" + EscapeSingleQuoted(destination) + "'");
        }

        // Keeps a value inside a single-quoted device shell argument
        private static string EscapeSingleQuoted(string value)
        {
            if (value == null)
                return value;

            // Replaces each quote with close-quote, escaped quote, reopen. For example, it's
            // becomes it'\''s, which the shell reads back as it's inside the surrounding quotes.
            // Null is returned unchanged.
            return value.Replace("'", "'\\''");
        }

        public string[] GetFileList(string sno, string filepath)
        {

            // filepath is single-quoted, so the device shell does not split or expand it.
            string list = SendADBCommand("-s " + sno + " shell ls -m -p '" + EscapeSingleQuoted(filepath) + "'");

            // Worked example: "a.txt, sub/,\r\nb.txt\r\n" on Windows becomes "a.txt, sub/,b.txt".
            // After splitting and trimming this gives a.txt, sub/ and b.txt.
            string[] items = list.Replace(Environment.NewLine, string.Empty).Split(',');

            string[] result = items.Select(s => s.Trim()).ToArray();
            List<string> filelist = new List<string>();
            foreach (string item in result)
            {
                // Entries containing "/" are directories marked by -p and are left out. Empty
                // entries, such as one after a trailing comma, are also dropped.
                if (!item.Contains("/")&& item !="")
                    filelist.Add(item);
            }

            return filelist.ToArray();
        }

        public string[] GetFolderList(string sno, string filepath)
        {


            string list = SendADBCommand("-s " + sno + " shell ls -m -p '" + EscapeSingleQuoted(filepath) + "'");

            string[] items = list.Replace(Environment.NewLine, string.Empty).Split(',');

            string[] result = items.Select(s => s.Trim()).ToArray();
            List<string> filelist = new List<string>();
            foreach (string item in result)
            {
                // Keeps only directory entries and removes their slash, so "sub/" becomes "sub".
                if (item.Contains("/") && item != "")
                    filelist.Add(item.Replace("/", string.Empty));
            }

            return filelist.ToArray();
        }

        public String[] GetDeviceList()
        {
            string list = SendADBCommand("devices");

            // Each line of "adb devices" output is either the header or "serial<TAB>state". A
            // carriage return left on a line is removed by the Trim below.
            string[] items = list.Split('\n');

            List<string> devices = new List<string>();
            foreach (string item in items)
            {
                string[] linedata = item.Split('\t');
                if (linedata.Count() > 1)
                {
                    // Only devices in the "device" state are returned, so "offline" or
                    // "unauthorized" entries and the tab-less header are skipped. For example,
                    // "emulator-5554\tdevice\r" yields emulator-5554.
                    if (linedata[1].Trim() == "device")
                    {
                        devices.Add(linedata[0]);
                    }
                }
            }

            return devices.ToArray();

        }
    }
}
