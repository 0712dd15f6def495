/*
 * Entry point that starts the main window either in plain GUI mode or in command-line mode. With
 * no arguments, MainForm gets a parameter object with commandLineMode false. Otherwise
 * PopulateCommandLineObject turns the arguments into a CommandLineParameters object, MainForm is
 * built from it, and the message loop runs only when the form does not report auto-close. Parsing
 * takes two passes: a scan for help or version requests, which return at once with text in
 * errorString, then a pass that reads each /key=value pair into its field. Bad arguments never
 * throw here; they are recorded in errorString.
 */
using System;
using System.Linq;
using System.Diagnostics;
using System.Windows.Forms;
using System.Reflection;


namespace NPTGUI
{
    static class Program
    {

        #region Interop calls
        /// <summary>
        /// File name of the native wrapper; the version request reads its file version from the
        /// application's base directory.
        /// </summary>
        internal const string nptDllName = "SubSysNPT_NET.dll";
        #endregion

        /// <summary>
        /// Windows Forms needs a single-threaded apartment on the UI thread, which STAThread sets
        /// for Main.
        /// </summary>
        [STAThread]
        static void Main(string[] args)
        {
            CommandLineParameters cmdParams;

            // Any argument at all, even an unknown one, selects command-line mode.
            if (args.Length == 0)
            {
                // Initialize is not called on this path, so every argument string stays null and
                // helpMode stays false. Only commandLineMode is set, to the value it already has
                // by default.
                cmdParams = new CommandLineParameters();
                cmdParams.commandLineMode = false;
                
                //normal gui mode
                Application.EnableVisualStyles();
                // Must run before any window is created; Windows Forms throws
                // InvalidOperationException if this is called after the first window exists.
                Application.SetCompatibleTextRenderingDefault(false);
                // Blocks until the main form closes.
                Application.Run(new MainForm(cmdParams));
            }
            else
            {
                //command line mode
                CommandLineParameters commandLine = PopulateCommandLineObject(args);
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                // The form is constructed before the decision below. If it reports auto-close,
                // Application.Run is skipped, the form is never shown, and Main returns with the
                // exit code taken from the form.
                MainForm mainForm = new MainForm(commandLine);
                // Help, version and invalid arguments with /autocloseapp=true end the tool here.
                if (mainForm.AutoCloseApp_CLI)
                    Environment.ExitCode = mainForm.appExitErrorCode;
                else
                    Application.Run(mainForm);
            }
        }

        /// <summary>
        /// Builds the parameter object in two passes over args. The first pass looks only for help
        /// and version requests. The second reads every /key=value argument into its field and
        /// records format or key errors in errorString. The result always has commandLineMode true,
        /// since Main calls this only with at least one argument.
        /// </summary>
        private static CommandLineParameters PopulateCommandLineObject(string[] args)
        {
            CommandLineParameters commandLine = new CommandLineParameters();
            // Every argument field starts as an empty string, so fields not named on the command
            // line read as "".
            commandLine.Initialize();
            
            // Help and version are checked in this separate pass so they win over every other
            // argument, wherever they appear. The first argument matching either one returns at
            // once, and no other argument is parsed.
            foreach (var x in args)
            {
 
                // Set inside the loop, which runs at least once because Main passes a non-empty
                // array.
                commandLine.commandLineMode = true;

                //case where help was asked for
                if (x.Contains("help"))
                {
                    commandLine.helpMode = true;

                    // errorString carries the help text back: a sample usage line plus the key
                    // list from GetAllArguments, one key per line.
                    commandLine.errorString =
                           Environment.NewLine +
                           "#################COMMAND LINE HELP############################" + Environment.NewLine +
                           " SAMPLE USAGE IS :" + Environment.NewLine + Environment.NewLine +
                           "QDART_NoiseProfilingTool.exe /logfileprefix=LTETest1 /tech=LTE /band=LTE_B1 /txon=false /txpower=15 /run=true /autocloseapp=true /logfolderpath=c:\\temp\\npt5\\Validation /chartymax=-80 /chartymin=-120 " + Environment.NewLine + Environment.NewLine +
                           "Valid arguments are below : " + Environment.NewLine +
                           commandLine.GetAllArguments() +                            
                           Environment.NewLine +
                           "################################################";
                    return commandLine;
                }


                //case where version was asked for
                if (x.Contains("version"))
                {
                    // Version output sets the same helpMode flag as the help path.
                    commandLine.helpMode = true;

                    // Reads the file version of the native wrapper from the application's base
                    // directory; this throws FileNotFoundException if the DLL is not there.
                    FileVersionInfo localFileVersionInfo = FileVersionInfo.GetVersionInfo(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, nptDllName));
                    // Version of this executable's assembly, formatted as
                    // major.minor.build.revision, e.g. 1.2.3.4.
                    string localNptVersion = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();


                    // The DLL part uses FileVersion, the string stored in the file's version
                    // resource, which can differ from the assembly version above.
                    commandLine.errorString =
                          Environment.NewLine +
                          Environment.NewLine +
                          "SubSysNPT_NET.dll [ Version " + localFileVersionInfo.FileVersion + "]" +
                          Environment.NewLine +
                          "QDART Noise Profiling Tool (Standalone) Version: [ Version " + localNptVersion + "]" +
                          Environment.NewLine +
                          "Copyright (c) Talvavan Technologies Incorporated 2015-2020. All rights reserved";
                    return commandLine;
                }

            }


            // Second pass: each argument is parsed on its own and later ones overwrite earlier
            // ones, so /tech=A /tech=B leaves tech as B.
            for (int i = 0; i < args.Count(); ++i)
            {
                // Reset per argument so nothing carries over from the previous one.
                string argitem = "";
                string argtype = "";
                string argvalue = "";

                //processing for item start like /logfileprefix=  
                if (args[i].Substring(0, 1) == "/")
                {
                    // Drops the slash: /tech=LTE becomes tech=LTE.
                    argitem = args[i].Substring(1);
                    if (argitem.Contains("="))
                    {
                        //split arg=value pair
                        string[] pair = argitem.Split(new char[] { '=' }); ;
                        // Always true here, because argitem contains '=' and Split therefore gives
                        // at least two parts. /tech= gives tech and an empty value, which is
                        // stored as empty.
                        if (pair.Length > 1)
                        {
                            argtype = pair[0];
                            argvalue = pair[1]; 
                            // Only the key is lowercased; /TECH=LTE and /tech=LTE reach the same
                            // case, while the value keeps its case.
                            argtype = argtype.ToLower(); //one less item to deal with 

                            // Each case copies the value text into one field without checking it;
                            // the keys match the list in GetAllArguments.
                            switch (argtype)
                            {
                                case "tech":
                                    commandLine.tech = argvalue;
                                    break;

                                case "band":
                                    commandLine.band = argvalue;
                                    break;

                                case "rxbw":
                                    commandLine.rxBW = argvalue;
                                    break;

                                case "txbw":
                                    commandLine.txBW = argvalue;
                                    break;

                                case "txpower":
                                    commandLine.txPower = argvalue;
                                    break;

                                case "txon":
                                    commandLine.txON = argvalue;
                                    break;

                                case "forcemaxpower":
                                    commandLine.forceMaxPower = argvalue;
                                    break;

                                case "run":
                                    commandLine.run = argvalue;
                                    break;

                                case "chipid":
                                    commandLine.chipID = argvalue;
                                    break;

                                case "autocloseapp":
                                    commandLine.autoCloseApp = argvalue;
                                    break;

                                case "samplenum":
                                    commandLine.sampleNum = argvalue;
                                    break;

                                case "logfolderpath":
                                    commandLine.logFolderpath = argvalue;
                                    break;

                                case "diversity":
                                    commandLine.diversity = argvalue;
                                    break;

                                case "targettype":
                                    commandLine.targetType = argvalue;
                                    break;

                                case "chartymax":
                                    commandLine.chartymax = argvalue;
                                    break;

                                case "chartymin":
                                    commandLine.chartymin = argvalue;
                                    break;

                                case "onlineonexit":
                                    commandLine.onlineOnExit = argvalue;
                                    break;

                                case "limittesting":
                                    commandLine.limitTesting = argvalue;
                                    break;

                                // The key parentdatafile fills parentdatafilepath.
                                case "parentdatafile":
                                    commandLine.parentdatafilepath = argvalue;
                                    break;

                                case "deltalimitrx0":
                                    commandLine.deltaLimitRX0 = argvalue;
                                    break;

                                case "deltalimitrx1":
                                    commandLine.deltaLimitRX1 = argvalue;
                                    break;

                                case "limitrx0":
                                    commandLine.limitRX0 = argvalue;
                                    break;

                                case "limitrx1":
                                    commandLine.limitRX1 = argvalue;
                                    break;

                                case "calmode":
                                    commandLine.calMode = argvalue;
                                    break;

                                case "siggenlevel":
                                    commandLine.sigGenLevel = argvalue;
                                    break;

                                case "siggenoffset":
                                    commandLine.sigGenOffset = argvalue;
                                    break;

                                //channel lists
                                case "chlist1start":
                                    commandLine.channelStart1 = argvalue;
                                    break;
 
                                case "chlist2start":
                                    commandLine.channelStart2 = argvalue;
                                    break;

                                case "chlist3start":
                                    commandLine.channelStart3 = argvalue;
                                    break;

                                case "chlist4start":
                                    commandLine.channelStart4 = argvalue;
                                    break;

                                case "chlist5start":
                                    commandLine.channelStart5 = argvalue;
                                    break;

                                case "chlist1stop":
                                    commandLine.channelStop1 = argvalue;
                                    break;

                                case "chlist2stop":
                                    commandLine.channelStop2 = argvalue;
                                    break;

                                case "chlist3stop":
                                    commandLine.channelStop3 = argvalue;
                                    break;


                                case "chlist4stop":
                                    commandLine.channelStop4 = argvalue;
                                    break;

                                case "chlist5stop":
                                    commandLine.channelStop5 = argvalue;
                                    break;

                                case "chlist1step":
                                    commandLine.channelStep1 = argvalue;
                                    break;

                                case "chlist2step":
                                    commandLine.channelStep2 = argvalue;
                                    break;

                                case "chlist3step":
                                    commandLine.channelStep3 = argvalue;
                                    break;

                                case "chlist4step":
                                    commandLine.channelStep4 = argvalue;
                                    break;

                                case "chlist5step":
                                    commandLine.channelStep5 = argvalue;
                                    break;

                                //gnss reference channel
                                case "gnsschan":
                                    commandLine.gnssChan = argvalue;
                                    break;

                                
                                //file prefix for csv and log file
                                case "logfileprefix":
                                    commandLine.logFilePrefix = argvalue;
                                    break;

                                case "startdelay":
                                    commandLine.startDelay = argvalue;
                                    break;


                                case "startrb":
                                    commandLine.startRB = argvalue;
                                    break;


                                case "numrb":
                                    commandLine.numRB = argvalue;
                                    break;

                                case "chainsub":
                                    commandLine.chainsub = argvalue;
                                    break;

                                case "siggencontrol":
                                    commandLine.sigGenControl = argvalue;
                                    break;

                                case "rfmodemtype":
                                    commandLine.rfModemType = argvalue;
                                    break;

                                case "wlanmeasmode":
                                    commandLine.WLANMeasMode = argvalue;
                                    break;

                                case "antennaswitch":
                                    commandLine.antennaSwitch = argvalue;
                                    break;

                                case "ftmdaemon":
                                    commandLine.ftmDaemon = argvalue;
                                    break;

                                case "rx2rx3":
                                    commandLine.Rx2Rx3 = argvalue;
                                    break;

                                case "deltalimitrx2":
                                    commandLine.deltaLimitRX2 = argvalue;
                                    break;

                                case "deltalimitrx3":
                                    commandLine.deltaLimitRX3 = argvalue;
                                    break;

                                case "limitrx2":
                                    commandLine.limitRX2 = argvalue;
                                    break;

                                case "limitrx3":
                                     commandLine.limitRX3 = argvalue;
                                     break;
                                case "averagingtype":
                                    commandLine.averagingType = argvalue;
                                    break;

                                case "marktransients":
                                    commandLine.markTransients = argvalue;
                                    break;
                                // Also matches /beamID=..., because the key was lowercased; the
                                // help list prints it as beamID.
                                case "beamid":
                                    commandLine.beamID = argvalue;
                                    break;

                                case "wlanphyid":
                                    commandLine.wlanphyid = argvalue;
                                    break;

                                // Unknown key: the message names the lowercased key and appends
                                // every valid key, replacing any earlier error text. Parsing
                                // continues with the next argument.
                                default:
                                    commandLine.errorString = "Invalid command line argument: " + argtype + Environment.NewLine;
                                    commandLine.errorString += commandLine.GetAllArguments();
                                    break;
                            }

                        }
                    }
                    else
                    {
                        // Reached for an argument such as /tech with no '='; argitem is shown
                        // without its slash.
                        commandLine.errorString = "Invalid command line argument format: " + argitem + ". Are you missing an = sign ?" + Environment.NewLine;
                    }
                }
                else
                {
                    // Reached when the first character is not '/'; the whole argument is shown as
                    // typed.
                    commandLine.errorString = "Invalid command line argument format: " + args[i] + ". Are you missing a / prefix ?" + Environment.NewLine;
                }
            }//end for
            // The caller receives all parsed fields together with whatever errorString the last
            // bad argument left. An empty errorString means every argument was accepted.
            return commandLine;
        }
    }
}
