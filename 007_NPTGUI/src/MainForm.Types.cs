/*
 * Declares types that MainForm uses to exchange data with native code. They are a record for one
 * set of per-chain readings, a set of process exit codes, and three Cdecl delegate types. Through
 * those delegates, native code can ask whether to stop, hand back RSSI readings and report error
 * text.
 */
using ToolsManagement;
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Security.Principal;
using System.Xml.XPath;
using System.Drawing.Imaging;


namespace NPTGUI
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// One row of readings for up to four chains, C0 to C3. Each chain carries its channel,
        /// frequency, RSSI and a list of raw RSSI values, and the row is tagged with a timestamp,
        /// mode and band as text. Because this is a struct, a copy shares the same List instances
        /// as the original.
        /// </summary>
        private struct Result
        
        {
            public Int32 channelC0;

            public double freqC0;

            public double rssiC0;

            public List<double> rawrssiC0list;

            public Int32 channelC1;

            public double freqC1;

            public double rssiC1;

            public List<double> rawrssiC1list;

            public Int32 channelC2;

            public double freqC2;

            public double rssiC2;

            public List<double> rawrssiC2list;

            public Int32 channelC3;

            public double freqC3;

            public double rssiC3;

            public List<double> rawrssiC3list;

            public string DateTimeStamp;

            public string Mode;

            public string Band;
        }


        /// <summary>
        /// Nonzero process exit codes; 0, the default exit code, is not one of them.
        /// </summary>
        public enum AppExitErrorCodes {
        ERROR_COMMAND_FAIL = 1,
        ERROR_INPUT_VALIDATION = 2,
        ERROR_DEVICE_CONNECTION_FAILED = 3
    }


        //callback to check if stop or abort button is pressed
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        unsafe delegate char checkAbortCallBackDelegateType( );


        //rssi callback delegate info
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        unsafe delegate void rssiCallBackDelegateType(Int32 channelC0,
                                                      double freqC0,
                                                        double rssiC0,
                                                        IntPtr rawrssic0buffer,
                                                        Int32 channelC1,
                                                        double freqC1,     
                                                        double rssiC1,
                                                        IntPtr rawrssiC1buffer,
                                                        Int32 channelC2,
                                                        double freqC2,
                                                        double rssiC2,
                                                        IntPtr rawrssiC2buffer,
                                                        Int32 channelC3,
                                                        double freqC3,
                                                        double rssiC3,
                                                        IntPtr rawrssiC3buffer,
                                                        Int32 rawbuffersize);


        //error call back info
        [UnmanagedFunctionPointer(CallingConvention.Cdecl)]
        unsafe delegate void errorMessageCallBackDelegateType(IntPtr msg);

        
    }
}
