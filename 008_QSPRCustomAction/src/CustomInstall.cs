/*
 * Provides the setup package's custom install actions. Install reads the target folder from the
 * "dst" parameter and saves it in the installer state; Uninstall later reads that saved folder
 * back to undo the COM registration. The install path first requires the .NET 4 Client registry
 * entry. It then registers two assemblies with regasm, adds the bin folder to the front of the
 * machine Path, creates two local Windows groups, fills one of them with the Administrators
 * members and swaps in new config files. Every install step except the framework check catches and
 * logs its own errors, so only that check can fail the install. All progress is appended through
 * WriteLogMsg to one fixed log file.
 */
using System;
using System.ComponentModel;
using System.Configuration.Install;
using System.Diagnostics;
using System.IO;
using System.Text;
using Microsoft.Win32;
using System.Collections;
using System.DirectoryServices;

namespace QSPRCustomAction
{
    /// <summary>
    /// RunInstaller(true) lets the installer tooling find this class and call its Install,
    /// Uninstall, Rollback and Commit overrides.
    /// </summary>
    [RunInstaller(true)]
    public class CustomInstall : Installer
    {
        /// <summary>
        /// Name of the machine-level environment variable that SetPathVariable reads and rewrites.
        /// </summary>
        private const string PATH_VARIABLE = "Path";
        /// <summary>
        /// Local group names and descriptions used when the two groups are created;
        /// AddAdminUsersToQSPRPowerUsersGroup looks up the power group by this same name.
        /// </summary>
        private const string QTM_POWER_USERS = "QSPR Power Users";
        private const string QTM_GROUP_DESCRIPTION = "QSPR Power Users have Engineer Privileges to run QSPR";
        private const string QTM_TECH_USERS = "QSPR Tech Users";
        private const string QTM_TECH_GROUP_DESCRIPTION = "QSPR Tech Users have Technician Privileges to run QSPR";
        public CustomInstall()
        {
        }
        public override void Install(IDictionary stateSaver)
        {
            base.Install(stateSaver);
            // WriteLogMsg appends, so the leading blank lines separate this run from earlier runs
            // in the same log file.
            this.WriteLogMsg("\n\nBegin Install");
            this.WriteLogMsg("Computer Name: " + Environment.MachineName + "\nOS: " + Environment.OSVersion
                + "\nVersion: " + Environment.Version  + "\nUserName: " + Environment.UserName);
            String strDst = "";            
            // Context.Parameters is a StringDictionary, which stores its keys in lower case, so
            // comparing with lower-case "dst" matches however the setup passed it; if no "dst" key
            // is present, strDst stays empty.
            foreach (DictionaryEntry de in Context.Parameters)
            {
                if (de.Key.ToString().Equals("dst"))
                {
                    strDst = de.Value.ToString();
                    break;
                }
            }
            // The folder is saved because Uninstall only receives this saved state, not the
            // install-time parameters. The value is used by plain concatenation with "bin\\"
            // below, so it must end in a backslash, e.g. "C:\\App\\" gives
            // "C:\\App\\bin\\QSPR.exe".
            stateSaver.Add("dst", strDst);
            // Logging properties passed to CustomActions            
            
            foreach (DictionaryEntry de in Context.Parameters)
            {
                this.WriteLogMsg(de.Key.ToString() + "=" + de.Value.ToString());
            }

            // Runs before QSPR3_Install, so the old runtime DLLs and shortcut are cleared from the
            // target folder before registration and config steps.
            this.DeleteMFCfiles(strDst);
            QSPR3_Install(strDst);
                       
        }

        public override void Uninstall(IDictionary savedState)
        {
            base.Uninstall(savedState);
            this.WriteLogMsg("\n\nBegin Uninstall");
            String strDst = "";
            // Looks up the folder that Install stored under "dst"; if the key is missing, strDst
            // stays empty and regasm is pointed at the relative path "bin\\<name>.dll".
            foreach (DictionaryEntry de in savedState)
            {
                if (de.Key.ToString().Equals("dst"))
                {
                    strDst = de.Value.ToString();
                    break;
                }
            }           
            this.QSPR3_Uninstall(strDst);
        }

        public override void Commit(IDictionary stateSaver)
        {
            base.Commit(stateSaver);
        }

        /// <summary>
        /// Maps the .xtt extension to a file type whose open command starts bin\QSPR.exe under dst
        /// with the clicked file, and whose icon is bin\tree.ico. With dst "C:\\App\\", the command
        /// becomes "\"C:\\App\\bin\\QSPR.exe\" \"%1\"".
        /// </summary>
        public void RegisterXTTFileType(string dst)
        {
            // Delete the Older file types if they exists in the registry
            Registry.ClassesRoot.DeleteSubKeyTree(".xtt", false);
            Registry.ClassesRoot.Close();    

            // Createkey for QSPR
            RegistryKey clsRoot = Registry.ClassesRoot.CreateSubKey(".xtt");

            // Create the sub-keys          
            clsRoot.CreateSubKey("QSPR XTT Test Tree");

            // Set the values for the file types
            clsRoot.SetValue("", "QSPR XTT Test Tree");
            Registry.ClassesRoot.Close();

            // Passing false to DeleteSubKeyTree makes a missing key a no-op rather than an
            // exception, here and for ".xtt" above.
            Registry.ClassesRoot.DeleteSubKeyTree("QSPR Test Tree", false);
            Registry.ClassesRoot.Close();     
            
            // The file type key name must equal the default value written to ".xtt" above, because
            // Windows follows that value to find the shell\open\command and DefaultIcon entries.
            RegistryKey RootKeyXTT = Registry.ClassesRoot.CreateSubKey("QSPR XTT Test Tree");
            RegistryKey commandKey = RootKeyXTT.CreateSubKey("shell").CreateSubKey("open").CreateSubKey("command");
            commandKey.SetValue("", "\"" + dst + "bin\\QSPR.exe" + "\" \"%1\"");
            RegistryKey icon = RootKeyXTT.CreateSubKey("DefaultIcon");
            icon.SetValue("", dst + "bin\\tree.ico");

            Registry.ClassesRoot.Close();
        }
      
        public override void Rollback(IDictionary savedState)
        {
            base.Rollback(savedState);
            String strDst = "";
            foreach (DictionaryEntry de in savedState)
            {
                if (de.Key.ToString().Equals("dst"))
                {
                    strDst = de.Value.ToString();
                    break;
                }
            }
        }

        public void BackupWorkspaceConfig() 
        {
            // The path is built on the system drive root, e.g. SystemDirectory
            // "C:\\Windows\\system32" gives root "C:\\", followed by a fixed configuration folder.
            String pathWkspcFile = Path.GetPathRoot(Environment.SystemDirectory) + @"Talvavan\QSPR\QSPRConfigurations\Workspace.config";  
            if (File.Exists(pathWkspcFile))
            {
                try
                {
                    // Overwrites any earlier .old copy; copy errors are swallowed, so a failed
                    // backup never stops the caller.
                    System.IO.File.Copy(pathWkspcFile, pathWkspcFile + ".old", true);
                }
                catch { }
            }
        
        }

        #region 3.0 installer actions
        public void QSPR3_Install(string dst)
        {
            string strExeName = dst + "bin\\QSPR.exe";       
            WriteLogMsg("In QSPR3_Install");
            // Runs first and is the only step that rethrows, so a missing framework aborts the
            // install before any registry, Path or group change is made.
            CheckDotNetFramework();
            RegisterAutomationInterface(dst, "QSPRAutomationInterface");
            RegisterAutomationInterface(dst, "QSPRSchedulerWrapper");
            SetPathVariable(dst);
            // Group creation must come before AddAdminUsersToQSPRPowerUsersGroup, which looks the
            // power group up by name and adds members to it.
            AddQSPRPowerUsersGroup();
            AddQSPRTechUsersGroup();
            AddAdminUsersToQSPRPowerUsersGroup();
            LogInstallProperties();

            //Change the workspace config and feature config files for updated ones if there are some
            UpdateQSPRConfigFiles();                   
        }

        /// <summary>
        /// Logs the properties passed to the custom actions during installation.
        /// </summary>
        private void LogInstallProperties()
        {
            StringBuilder propertiesLog = new StringBuilder();
            if (Context.Parameters.Count > 0)
            {
                // Keys come back in lower case because of how StringDictionary stores them.
                foreach (string key in Context.Parameters.Keys)
                {
                    propertiesLog.AppendLine(string.Format("Name={0}; Value= {1}", key, Context.Parameters[key]));
                }
            }
            WriteLogMsg("Properties passed to Custom Actions:\n" + propertiesLog.ToString());
        }

        private void UpdateQSPRConfigFiles()
        {
            WriteLogMsg("\n\nUpdating QSPR config files");
            try
            {
                //Laoding workspace/feature config files template
                String strSetting = Context.Parameters["USERSELECTION"].ToString();
                String strExePath = Context.Parameters["dst"].ToString();
                String pathWkspcFile = Path.GetPathRoot(Environment.SystemDirectory) + @"Talvavan\QSPR\QSPRConfigurations\Workspace.config";
                String newpathWkspcFile = Path.GetPathRoot(Environment.SystemDirectory) + @"Talvavan\QSPR\QSPRConfigurations\Workspace_NEW.config";
                String pathFeatureFile = strExePath + @"bin\Feature.config";
                String newpathFeatureFile = strExePath + @"bin\Feature_NEW.config";

                WriteLogMsg("\n\nUSERSELECTION=" + strSetting);
                // Only the value "2" keeps the existing files; any other value, including an empty
                // string, replaces each target for which a *_NEW file exists.
                if (strSetting != "2")
                {

                    WriteLogMsg("\n\nReplacing workspace config with new file");
                    if (File.Exists(newpathWkspcFile))
                    {
                        try
                        {
                            WriteLogMsg("\n\nCopying new workspace config");
                            if (File.Exists(pathWkspcFile))
                            {
                                // Make sure the file is not read only
                                File.SetAttributes(pathWkspcFile, File.GetAttributes(pathWkspcFile) & ~FileAttributes.ReadOnly);
                            }
                            // This is a copy, not a move, so Workspace_NEW.config stays in place
                            // and would be applied again on a later install.
                            File.Copy(newpathWkspcFile, pathWkspcFile, true);
                            WriteLogMsg("\n\nFile successfully copied");
                        }
                        catch (Exception e) { 
                            WriteLogMsg("\n\nEXCEPTION copying new workspace config: " + e.ToString());
                        }
                    }

                    WriteLogMsg("\n\nReplacing feature config with new file");
                    if (File.Exists(newpathFeatureFile))
                    {
                        try
                        {
                            WriteLogMsg("\n\nCopying new feature config");
                            if (File.Exists(pathFeatureFile))
                            {
                                // Make sure the file is not read only
                                File.SetAttributes(pathFeatureFile, File.GetAttributes(pathFeatureFile) & ~FileAttributes.ReadOnly);
                            }
                            // Each file has its own try block, so a failure on the workspace copy
                            // does not stop the feature config from being replaced.
                            File.Copy(newpathFeatureFile, pathFeatureFile, true);
                            WriteLogMsg("\n\nFile successfully copied");
                        }
                        catch (Exception e) {
                            WriteLogMsg("\n\nEXCEPTION copying new feature config: " + e.ToString());
                        }
                    }
                }
            }
            catch(Exception e)
            {
                WriteLogMsg("\n\nEXCEPTION updating QSPR config files: " + e.ToString());
            }
            WriteLogMsg("\n\nUpdate QSPR config files done");
        }
        public void QSPR3_Uninstall(string dst)
        {
            UnregisterAutomationInterface(dst, "QSPRAutomationInterface");
            UnregisterAutomationInterface(dst, "QSPRSchedulerWrapper");
        }

        private void RegisterAutomationInterface(string dst, string dllNameWithoutExtension)
        {
            try
            {
                WriteLogMsg("Register automation interface");
                // Uses the fixed .NET 4 32-bit regasm path; if the executable is missing,
                // Process.Start throws, and the catch below logs the error without failing the
                // install.
                ProcessStartInfo pinfo = new ProcessStartInfo(@"C:\Windows\Microsoft.NET\Framework\v4.0.30319\regasm");
                pinfo.WindowStyle = ProcessWindowStyle.Minimized;
                string sourceFilePath = Path.Combine(Path.Combine(dst, "bin"), string.Format("{0}.dll", dllNameWithoutExtension));
                string targetFilePath = Path.Combine(Path.Combine(dst, "bin"), string.Format("{0}.tlb", dllNameWithoutExtension));
                // /tlb writes a type library next to the DLL and /codebase records the DLL's file
                // location in the registration. With dst "C:\\App", the arguments are
                // "\"C:\\App\\bin\\X.dll\" /tlb:\"C:\\App\\bin\\X.tlb\" /codebase".
                pinfo.Arguments = string.Format(@"""{0}"" /tlb:""{1}"" /codebase", sourceFilePath, targetFilePath);
                Process proc = Process.Start(pinfo);            
                // Waiting matters because the tlb check below would otherwise run before regasm
                // has written the file.
                proc.WaitForExit();
                // Success is judged only by the tlb file existing; regasm's exit code is not read.
                if (!File.Exists(targetFilePath))
                {
                    WriteLogMsg("Error registering QSPR automation, tlb was not created: " + targetFilePath);
                }
                else
                {
                    WriteLogMsg("Generated tlb file " + targetFilePath);
                    WriteLogMsg("Registered " + sourceFilePath);
                }
            }
            catch (Exception e) {
                WriteLogMsg(string.Format(@"RegisterAutomationInterface failed, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
            }
        }
       
        private void UnregisterAutomationInterface(string dst, string dllNameWithoutExtension)
        {
            try
            {
                WriteLogMsg("UnRegister automation interface");                
                ProcessStartInfo pinfo = new ProcessStartInfo(@"C:\Windows\Microsoft.NET\Framework\v4.0.30319\regasm");
                pinfo.WindowStyle = ProcessWindowStyle.Minimized;
                string sourceFilePath = Path.Combine(Path.Combine(dst, "bin"), string.Format("{0}.dll", dllNameWithoutExtension));
                pinfo.Arguments = string.Format(@"/unregister ""{0}"" ", sourceFilePath);
                // The process is awaited, so "UnRegistered" is logged after regasm finishes,
                // whatever its outcome.
                Process.Start(pinfo).WaitForExit();
                WriteLogMsg("UnRegistered " + sourceFilePath);
            }
            catch (Exception e) {
                WriteLogMsg(string.Format(@"UnregisterAutomationInterface, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
            }
        }
        private void SetPathVariable(string dst)
        {
            try
            {
                WriteLogMsg("Setting Path variable");
                // Reads and writes the machine-wide value, not the process copy, so the change
                // reaches new processes. A null Path makes ToUpper throw, which the catch logs.
                String path = Environment.GetEnvironmentVariable(PATH_VARIABLE, EnvironmentVariableTarget.Machine);
                // The check is a case-insensitive substring search, e.g. Path
                // "C:\\Windows;D:\\APP\\bin" with dst "d:\\app" already contains "D:\\APP\\BIN",
                // so nothing is added and repeated installs do not duplicate the entry.
                if (path.ToUpper().IndexOf(Path.Combine(dst, "bin").ToUpper().Trim()) == -1)
                {
                    // The bin folder goes in front, so its executables and DLLs are found before
                    // same-named ones later in Path.
                    Environment.SetEnvironmentVariable(PATH_VARIABLE, Path.Combine(dst, "bin") + ";" + path, EnvironmentVariableTarget.Machine);
                    WriteLogMsg("Adding QSPR directory");
                }
            }
            catch (Exception e) {
                WriteLogMsg(string.Format(@"Failed to set path variable, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
            }
        }

        private void AddAdminUsersToQSPRPowerUsersGroup()
        {
            try
            {
                WriteLogMsg("Getting admin users to add to QSPR Power Users group");
                DirectoryEntry machine = new DirectoryEntry(@"WinNT://" + Environment.MachineName + ",computer");
                WriteLogMsg("Found QSPR Power Users Group");
                // If the lookup fails, the outer catch logs it and no members are added.
                DirectoryEntry group = machine.Children.Find(QTM_POWER_USERS, "group");
                if (group != null)
                {
                    using (DirectoryEntry administratorsGroup = new DirectoryEntry(@"WinNT://./Administrators,group"))
                    {
                        // The WinNT provider returns members only through the COM "Members" call,
                        // so each item is wrapped in its own DirectoryEntry to read its ADsPath.
                        foreach (object member in (IEnumerable)administratorsGroup.Invoke("Members"))
                        {
                            DirectoryEntry de = new DirectoryEntry(member);
                            // A per-member try lets one failed add, for example a member already
                            // in the group, be logged without skipping the remaining
                            // administrators.
                            try
                            {
                                group.Invoke("Add", new object[] { de.Path.ToString() });
                                WriteLogMsg("Added user " + de.Path.ToString());
                            }
                            catch (Exception e)
                            {
                                WriteLogMsg(string.Format(@"Failed to add user,{2} Error: {0}, InnerException: {1}", e.Message, e.InnerException, de.Path.ToString()));
                            }
                            finally
                            {
                                if (de != null)
                                    de.Dispose();
                            }
                        }
                    }
                }                    
                WriteLogMsg("Done adding admin users to QSPR Power Users group");
            }
            catch (Exception e)
            {
                WriteLogMsg(string.Format(@"Failed on adding admin user to group, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
            }
        }

        private void AddQSPRTechUsersGroup()
        {
            try
            {
                WriteLogMsg("Start to create QSPR Tech Users group");
                WriteLogMsg("Getting WinNT directory");
                DirectoryEntry machine = new DirectoryEntry(@"WinNT://" + Environment.MachineName + ",computer");
                WriteLogMsg("Setup QSPR Tech Users group");
                // Children.Add only stages the new group; nothing exists on the machine until
                // CommitChanges. If the group already exists, the resulting error is logged and
                // the install continues.
                DirectoryEntry group = machine.Children.Add(QTM_TECH_USERS, "group");
                WriteLogMsg("setup QSPR Tech Users group's description");                
                // Description is set through the ADSI Put method, because the WinNT group is
                // edited through its COM interface.
                group.Invoke("Put", new object[] { "Description", QTM_TECH_GROUP_DESCRIPTION });
                WriteLogMsg("Adding QSPR Tech Users group");
                group.CommitChanges();
                WriteLogMsg("Done creating QSPR Tech Users group");
            }
            catch (Exception e)
            {
                WriteLogMsg(string.Format(@"Failed to create QSPR Tech Users group, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
            }
        }

        private void AddQSPRPowerUsersGroup()
        {
            try
            {
                WriteLogMsg("Start to create QSPR Power Users group");
                WriteLogMsg("Getting WinNT directory");
                DirectoryEntry machine = new DirectoryEntry(@"WinNT://" + Environment.MachineName + ",computer");
                WriteLogMsg("setup QSPR Power Users group");
                DirectoryEntry group = machine.Children.Add(QTM_POWER_USERS, "group");   
                WriteLogMsg("setup group description");                
                group.Invoke("Put", new object[] { "Description", QTM_GROUP_DESCRIPTION });
                WriteLogMsg("Adding QSPR Power Users group");
                group.CommitChanges();
                WriteLogMsg("Done creating QSPR Power Users group");
            }
            catch (Exception e)
            {
                WriteLogMsg(string.Format(@"Failed to create QSPR Power Users group, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
            }
        }

        private void CheckDotNetFramework()
        {
            try{
                // OpenSubKey returns null when the key is absent, so the GetValue call then
                // throws. The catch turns that into the exception that fails the install.
                RegistryKey key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client");
                WriteLogMsg("open subkey to read .net framework");
                String version = key.GetValue("Version").ToString();
                WriteLogMsg(".net framework version is " + version);
            } catch(Exception e) {                
                WriteLogMsg(string.Format(@"Failed to find .net framework 4.0 Client installation, Error: {0}, InnerException: {1}", e.Message, e.InnerException)); 
                // Rethrowing from Install makes the installer framework treat the install as
                // failed.
                throw new Exception(".NET Framework 4.0 Client Profile is REQUIRED to run the application.  Please install .NET Framework 4.0 CP from http://www.microsoft.com/en-us/download/details.aspx?id=24872. ");
            }
        }

        private void WriteLogMsg(string text)
        {   
           try
           {   
            // The log folder is fixed on drive C and created on first use; every call opens,
            // appends one timestamped line, and closes the file.
            string sDir = @"C:\Log";
            if (!Directory.Exists(sDir))
            {
                Directory.CreateDirectory(sDir);
            }

            using (StreamWriter writer = new StreamWriter(@"C:\Log\QSPR_Ext_Installer.log", true))
            {
                writer.WriteLine(string.Format("{0} - ",DateTime.Now) + text);
            }
          }
          catch(Exception) {
          }
        }

        #endregion

        public void DeleteMFCfiles(string dst)
        {
            // Paths are built by concatenation, so dst needs its trailing backslash, or the names
            // would be joined onto the folder name itself.
            string pathMFC71 = dst + "mfc71.dll";
            string pathMFC71U = dst + "mfc71u.dll";
            string pathMSVCP71 = dst + "msvcp71.dll";
            string pathMSVCR71 = dst + "msvcr71.dll";
            string shortcut = dst + "QSPR.lnk";

            try
            {
                // File.Delete does nothing for a missing file, but any other error, such as a
                // locked file, skips the remaining deletions and is ignored.
                File.Delete(pathMFC71);
                File.Delete(pathMFC71U);
                File.Delete(pathMSVCP71);
                File.Delete(pathMSVCR71);
                File.Delete(shortcut);
            }
            catch { }
        }

        private void InitializeComponent()
        {
        }
        
    }
}
