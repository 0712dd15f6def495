/*
 * Holds the raw text of every command-line setting as a plain public field, plus flags for
 * command-line and help mode and a message string. The parser in Program calls Initialize first,
 * so every unset argument reads as an empty string. It then copies each /key=value value into the
 * matching field without converting it. GetAllArguments produces the list of recognized keys that
 * the parser puts into help and error messages. Adding an argument means adding a field, resetting
 * it in Initialize, listing it in GetAllArguments and adding a case to the parser's switch.
 */
using System;

namespace NPTGUI
{
    /// <summary>
    /// All members are public and mutable, and callers read and write the fields directly. Nothing
    /// here checks or converts values, so "15", "abc" and "" are all stored the same way.
    /// </summary>
    public class CommandLineParameters
    {

        //boolean variable to show which mode app was run in
        public bool commandLineMode;

        //boolean variable to show if app was run in helpmode. in this case app should only display help to user and exit
        public bool helpMode;

        //stores full arg list for help mode
        public string fullArgList;

        //variables which store all the command line input argument strings
        public string tech;
        /// <summary>
        /// Like tech, each of these fields keeps the value text exactly as typed after '='. Only
        /// the key is lowercased by the parser, so /tech=LTE stores "LTE".
        /// </summary>
        public string band;
        public string chipID;
        public string txPower;
        public string rxBW;
        public string txBW;
        public string targetType;
        public string txON;
        public string calMode;
        public string sigGenLevel;
        public string sigGenOffset;
        public string sampleNum;
        public string forceMaxPower;
        public string startDelay;
        public string run;
        public string autoCloseApp;
        public string logFolderpath;
        public string diversity;
        public string chartymax;
        public string chartymin;
        public string onlineOnExit;
        public string limitTesting;
        public string deltaLimitRX0;
        public string deltaLimitRX1;
        public string limitRX0;
        public string limitRX1;
        /// <summary>
        /// Set by the key parentdatafile, not parentdatafilepath; the field name and the key
        /// differ.
        /// </summary>
        public string parentdatafilepath;
        /// <summary>
        /// Five channel lists, each a start/stop/step triple filled from the keys chlist1start to
        /// chlist5step. Any list not given stays empty after Initialize.
        /// </summary>
        public string channelStart1;
        public string channelStart2;
        public string channelStart3;
        public string channelStart4;
        public string channelStart5;
        public string channelStop1;
        public string channelStop2;
        public string channelStop3;
        public string channelStop4;
        public string channelStop5;
        public string channelStep1;
        public string channelStep2;
        public string channelStep3;
        public string channelStep4;
        public string channelStep5;
        public string gnssChan;
        /// <summary>
        /// Not an argument: the parser writes help or version text here, or a message for a bad
        /// argument. Each bad argument replaces the previous message, and an unknown key's message
        /// also carries the full key list.
        /// </summary>
        public string errorString;
        public string logFilePrefix;
        public string startRB;
        public string numRB;
        public string chainsub;
        public string sigGenControl;
        public string rfModemType;
        public string WLANMeasMode;
        public string antennaSwitch;
        public string ftmDaemon;
        /// <summary>
        /// Filled from the key rx2rx3.
        /// </summary>
        public string Rx2Rx3;
        public string deltaLimitRX2;
        public string deltaLimitRX3;
        public string limitRX2;
        public string limitRX3;
        public string averagingType;
        public string markTransients;
        /// <summary>
        /// Filled from the key beamid; the parser lowercases keys, so /beamID=... and /beamid=...
        /// both land here.
        /// </summary>
        public string beamID;
        public string wlanphyid;

        /// <summary>
        /// Resets both mode flags and every argument string to empty, so unset arguments read as ""
        /// rather than null; fullArgList is left as it was. The parser calls this before reading
        /// args, but the no-argument path in Main creates the object without calling it.
        /// </summary>
        public void Initialize()
        {
            commandLineMode = false;
            helpMode = false;
            
            tech = "";
            band = "";
            chipID = "";
            txPower = "";
            rxBW = "";
            txBW = "";
            targetType = "";
            txON = "";
            calMode = "";
            sigGenLevel = "";
            sigGenOffset = "";
            sampleNum = "";
            forceMaxPower = "";
            startDelay = "";
            run = "";
            autoCloseApp = "";
            logFolderpath = "";
            diversity = "";
            chartymax = "";
            chartymin = "";
            onlineOnExit = "";
            limitTesting = "";
            parentdatafilepath = "";
            deltaLimitRX0 = "";
            deltaLimitRX1 = "";
            limitRX0 = "";
            limitRX1 = "";
            channelStart1 = "";
            channelStart2 = "";
            channelStart3 = "";
            channelStart4 = "";
            channelStart5 = "";
            channelStop1 = "";
            channelStop2 = "";
            channelStop3 = "";
            channelStop4 = "";
            channelStop5 = "";
            channelStep1 = "";
            channelStep2 = "";
            channelStep3 = "";
            channelStep4 = "";
            channelStep5 = "";
            gnssChan = "";
            errorString = "";
            logFilePrefix = "";
            startRB = "";
            numRB = "";
            chainsub = "";
            sigGenControl = "";
            rfModemType = "";
            WLANMeasMode = "";
            antennaSwitch = "";
            ftmDaemon = "";
            Rx2Rx3 = "";
            deltaLimitRX2 = "";
            deltaLimitRX3 = "";
            limitRX2 = "";
            limitRX3 = "";
            averagingType = "";
            markTransients = "";
            beamID = "";
            wlanphyid = "";
        }

        /// <summary>
        /// Concatenates each recognized key on its own line, caches the text in fullArgList and
        /// returns it. The keys are in the same order as the parser's switch. They are the names
        /// the parser matches, which differ from some field names (parentdatafile, chlist1start).
        /// Example: the first two entries give "tech" + NewLine + "band" + NewLine.
        /// </summary>
        public string GetAllArguments()
        {
            fullArgList = AppendNewLine("tech") +
                              AppendNewLine("band") +
                              AppendNewLine("rxbw") +
                              AppendNewLine("txbw") +
                              AppendNewLine("txpower") +  
                              AppendNewLine("txon") +                              
                              AppendNewLine("forcemaxpower") +
                              AppendNewLine("run") +
                              AppendNewLine("chipid") +
                               AppendNewLine("autocloseapp") +
                               AppendNewLine("samplenum") +                              
                               AppendNewLine("logfolderpath") +
                               AppendNewLine("diversity") +                               
                               AppendNewLine("targettype") +
                               AppendNewLine("chartymax") +
                               AppendNewLine("chartymin") +
                               AppendNewLine("onlineonexit") +
                               AppendNewLine("limittesting") +
                               AppendNewLine("parentdatafile") +
                               AppendNewLine("deltalimitrx0") +
                               AppendNewLine("deltalimitrx1") +
                               AppendNewLine("limitrx0") +
                               AppendNewLine("limitrx1") +                               
                               AppendNewLine("calmode") +
                               AppendNewLine("siggenlevel") +
                               AppendNewLine("siggenoffset") +
                               AppendNewLine("chlist1start") +
                                AppendNewLine("chlist2start") +
                               AppendNewLine("chlist3start") +
                               AppendNewLine("chlist4start") +
                               AppendNewLine("chlist5start") +
                               AppendNewLine("chlist1stop") +
                               AppendNewLine("chlist2stop") +
                               AppendNewLine("chlist3stop") +
                               AppendNewLine("chlist4stop") +
                               AppendNewLine("chlist5stop") +
                               AppendNewLine("chlist1step") +
                               AppendNewLine("chlist2step") +
                               AppendNewLine("chlist3step") +
                               AppendNewLine("chlist4step") +
                               AppendNewLine("chlist5step") +
                               AppendNewLine("gnsschan") +
                               AppendNewLine("logfileprefix") +
                               AppendNewLine("startdelay") +
                               AppendNewLine("startrb") +
                               AppendNewLine("numrb") +
                               AppendNewLine("chainsub") +
                               AppendNewLine("siggencontrol") +
                               AppendNewLine("rfmodemtype") +
                               AppendNewLine("wlanmeasmode") +
                               AppendNewLine("antennaswitch") +
                               AppendNewLine("ftmdaemon") +
                               AppendNewLine("rx2rx3") +
                               AppendNewLine("deltalimitrx2") +
                               AppendNewLine("deltalimitrx3") +
                               AppendNewLine("limitrx2") +
                               AppendNewLine("limitrx3") +
                               AppendNewLine("averagingtype") +
                               AppendNewLine("marktransients") +
                               AppendNewLine("beamID") +
                               AppendNewLine("wlanphyid");
            return fullArgList;
        }

        /// <summary>
        /// Returns the text with Environment.NewLine added, so on Windows "tech" becomes
        /// "tech\r\n". Assigning to txt only changes the local parameter, not the caller's string.
        /// </summary>
        private static string AppendNewLine(string txt)
        {
            return txt += Environment.NewLine;
        }
    }
}
