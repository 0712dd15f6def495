/*
 * Checks whether a newer installer exists for a plugin DLL by comparing the installed file's
 * version with a version parsed from an installer's file name. RunDLLUpdate finds the installed
 * DLL and reads its version through GetDLLVersion. It then maps the DLL's share folder from
 * DLL_LIST onto a network root, picks the newest installer there with GetPotentialUpdate, and
 * parses that name with GetParsedVersion. Results come back through two out strings, and any
 * exception becomes a false result carrying its text.
 */
using System;
using System.IO;
using System.Collections.Generic;

namespace TestPlanPlugin
{
    class DLLUpdateChecker
    {
        /// <summary>
        /// Keys are the DLL names RunDLLUpdate accepts, and values are the share folders holding
        /// their installers; the drive prefix is rewritten to a network path before use.
        /// </summary>
        public static Dictionary<string, string> DLL_LIST = new Dictionary<string, string> { { "EvlaRix.dll", @"S:\Set Up Files\DLL Updates\SubSysNPT\NPT_Plugins" },
                                                                                             { "SubSysNPT_NET.dll", @"S:\Set Up Files\DLL Updates\SubSysNPT\Latest" } };
        public static string DLL_PATH = @"C:\HTE\Tools\SUITE-3G-EV\Bin";

        /// <summary>
        /// Returns true only when the parsed installer version is strictly greater than the
        /// installed one, with updateOutput holding the installer path and versionString the new
        /// version. Otherwise updateOutput is empty, a not-found message or exception text.
        /// </summary>
        public static Boolean RunDLLUpdate(string singleDLL, out string updateOutput, out string versionString)
        {
            updateOutput = String.Empty;
            versionString = String.Empty;
            try
            {
                String dllFile = string.Empty;

                // Special case for EvlaRix since it's buried in 
                // Different folder than the other DLLs
                if (singleDLL == "EvlaRix.dll")
                {
                    String path1 = @"C:\Program Files\Talvavan\QDART\QSPRPlugins" + "\\" + "EvlaRix.dll";
                    String path2 = @"C:\Program Files (x86)\Qualcomm\QDART\QSPRPlugins" + "\\" + "EvlaRix.dll";
                    // The first existing install location wins; if neither exists, dllFile stays
                    // empty and the not-found branch runs.
                    if (File.Exists(path1))
                    {
                        dllFile = path1;
                    }
                    else if (File.Exists(path2))
                    {
                        dllFile = path2;
                    }
                }
                else
                {
                   dllFile = Path.Combine(DLL_PATH, singleDLL);
                }
                

                if (dllFile != String.Empty && File.Exists(dllFile))
                {
                    Version currentDLLVersion = GetDLLVersion(dllFile);
                    // When no installer is found, the null path makes the parsing step throw, and
                    // the catch reports the exception text.
                    String newestInstallerPath = GetPotentialUpdate(DLL_LIST[singleDLL].Replace(@"S:\", @"\\fileserver.example\share\SUITE_SERVER\"));                    

                    string guessVersionString = GetParsedVersion(Path.GetFileNameWithoutExtension(newestInstallerPath));

                    if (guessVersionString != null)
                    {
                        Version guessVersionDLLVersion = new Version(guessVersionString);

                        // The network path has a DLL that's further along than the installed one
                        if (guessVersionDLLVersion > currentDLLVersion)
                        {
                            updateOutput = newestInstallerPath;
                            versionString = guessVersionDLLVersion.ToString();                            
                            return true;
                        }
                    }
                }
                else
                {
                    updateOutput = "Could not find: " + singleDLL;
                    return false;
                }
                
                return false;                
            }
            catch (Exception e)
            {
                updateOutput = e.ToString();
                return false;
            }
        }

        public static Version GetDLLVersion(string fullPath)
        {
            System.Diagnostics.FileVersionInfo FVI = System.Diagnostics.FileVersionInfo.GetVersionInfo(fullPath);
            Version version = new Version(FVI.FileVersion.Replace(", ", "."));
            return version;
        }

        private static string GetPotentialUpdate(string exePath)
        {
            string newestExe = null;

            try
            {
                // New-style names are searched first, and the legacy pattern is tried only when
                // none match.
                var exeFiles=  Directory.GetFiles(exePath, @"*_NPT*.exe");

                // Legacy
                if (exeFiles == null || exeFiles.Length == 0)
                {
                    exeFiles = Directory.GetFiles(exePath, @"*NPTPluginInstall*.exe");
                }

                foreach (var exe in exeFiles)
                {
                    if (newestExe == null)
                    {
                        newestExe = exe;
                    }
                    else
                    {
                        var newestExeTimeStamp = File.GetLastWriteTime(newestExe);
                        var exeTimeStamp = File.GetLastWriteTime(exe);

                        // The strict comparison keeps the earlier file when timestamps are equal.
                        if (exeTimeStamp > newestExeTimeStamp)
                        {
                            newestExe = exe;
                        }
                    }
                }
            }
            catch (Exception)
            {
                // Any listing error, such as an unreachable folder, yields null instead of
                // throwing.
                return null;
            }

            return newestExe;
        }

        // Version string can be what we return from file name EXCEPT FOR OLD BAD SBSY EXE FILE
        private static string GetParsedVersion(string fileName)
        {
            if (fileName.Contains("SBSY"))
            {
                // The +5 skips the four-character marker and the one character after it. Example:
                // if the text between the markers is 4.1-05, replacing "-0" gives 4.1.5, which has
                // three parts and is returned.
                int startIndex = fileName.IndexOf("_NPT") + 5;
                int endIndex = fileName.IndexOf("-QDART");

                int length = endIndex - startIndex;
                string subString = fileName.Substring(startIndex, length);

                subString = subString.Replace("-0", ".");

                // Should only have two . Otherwise some other regular install EXE
                char[] sep = { '.' };
                var split = subString.Split(sep, StringSplitOptions.RemoveEmptyEntries);
                if (split.Length == 3)
                {
                    return subString;
                }

            }
            else
            {
                int startIndex = fileName.IndexOf("_V")+2;

                var subString = fileName.Substring(startIndex, fileName.Length - startIndex);

                char[] sep = { '.' };
                var split = subString.Split(sep, StringSplitOptions.RemoveEmptyEntries);

                if (split.Length == 4)
                {
                    return subString;
                }
            }

            // Return null if got here, probably opened up with notepad and ruined the name or the exe is all changed up to something unexpected
            return null;
        }

    }
}
