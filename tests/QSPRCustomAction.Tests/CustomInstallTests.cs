/*
 * Checks that CustomInstall removes old files, saves the target folder in the install state and
 * logs its steps when the .NET client key is present. It also checks that the install throws and
 * can still be rolled back with the state it left when that key is absent. The static constructor
 * gives the run its own registry store before any test touches the registry. NewInstaller makes a
 * per-test scratch folder the current directory and creates a C:/Log folder under it. The log
 * written to the literal C:\Log path is then read from there.
 */
using System;
using System.Collections;
using System.Configuration.Install;
using System.Diagnostics;
using System.IO;
using Microsoft.Win32;
using Xunit;

namespace QSPRCustomAction.Tests
{
    public class CustomInstallTests : IDisposable
    {
        /// <summary>
        /// The installer reads the Version value under this key into its log; with the key absent,
        /// Install throws "Client Profile is REQUIRED".
        /// </summary>
        const string ClientKey = @"SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Client";
        /// <summary>
        /// xUnit builds a new instance for each test, so every test gets its own scratch folder,
        /// which Dispose removes.
        /// </summary>
        readonly string scratch = Path.Combine(Path.GetTempPath(), "qspr-install-" + Guid.NewGuid().ToString("N"));

        static CustomInstallTests()
        {
            // Mono keeps the registry in files; the tests use a store of their own, removed when they end.
            string store = Path.Combine(Path.GetTempPath(), "qspr-registry-" + Guid.NewGuid().ToString("N"));
            // Set in the static constructor so it is in place before the first Registry call of
            // any test.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", store);
            // The store is deleted recursively once, when the domain unloads, not after each test.
            AppDomain.CurrentDomain.DomainUnload += (sender, e) => Directory.Delete(store, true);
        }

        public void Dispose()
        {
            // Directory.Delete can't remove the literal C:\Log name while paths are mapped.
            Process.Start("rm", "-rf " + scratch).WaitForExit();
        }

        CustomInstall NewInstaller(string dst)
        {
            // Makes scratch/C:/Log so the installer's log under the C:\Log name has a folder to go
            // to once scratch is the current directory.
            Directory.CreateDirectory(Path.Combine(scratch, "C:", "Log"));
            // The current directory is process-wide, so it is set again for each installer.
            Environment.CurrentDirectory = scratch;
            var installer = new CustomInstall { Context = new InstallContext() };
            // dst keeps its trailing separator, and the tests expect exactly this string back as
            // state["dst"].
            installer.Context.Parameters["dst"] = dst;
            installer.Context.Parameters["USERSELECTION"] = "1";
            return installer;
        }

        static void SetClientKey(bool present)
        {
            // DeleteSubKeyTree with false does not throw when the key is already missing, so
            // either test can run first.
            if (present)
                using (RegistryKey key = Registry.LocalMachine.CreateSubKey(ClientKey))
                    key.SetValue("Version", "4.8.03761");
            else
                Registry.LocalMachine.DeleteSubKeyTree(ClientKey, false);
        }

        [Fact]
        public void InstallRemovesOldFilesSavesDstAndLogsSteps()
        {
            SetClientKey(true);
            // The trailing separator lets dst + file name form a full path.
            string dst = Path.Combine(scratch, "inst") + Path.DirectorySeparatorChar;
            Directory.CreateDirectory(dst);
            // mfc71.dll and QSPR.lnk are the old files the install is expected to delete.
            File.WriteAllText(dst + "mfc71.dll", "");
            File.WriteAllText(dst + "QSPR.lnk", "");
            var state = new Hashtable();

            CustomInstall installer = NewInstaller(dst);
            // Install and Commit share one state Hashtable, as an installer host passes it.
            installer.Install(state);
            installer.Commit(state);

            Assert.False(File.Exists(dst + "mfc71.dll"));
            Assert.False(File.Exists(dst + "QSPR.lnk"));
            Assert.Equal(dst, state["dst"]);
            string log = File.ReadAllText(@"C:\Log\QSPR_Ext_Installer.log");
            Assert.Contains("Begin Install", log);
            Assert.Contains(".net framework version is 4.8.03761", log);
            Assert.Contains("Update QSPR config files done", log);
        }

        [Fact]
        public void InstallStopsWithoutDotNetClientKeyAndRollsBackWithTheStateItLeft()
        {
            SetClientKey(false);
            string dst = scratch + Path.DirectorySeparatorChar;
            CustomInstall installer = NewInstaller(dst);
            var state = new Hashtable();

            // As the example does the installer host's part: a failed install is rolled back with its state.
            Exception e = Assert.Throws<Exception>(() => installer.Install(state));
            // Rollback gets the same Hashtable that the failed Install left behind.
            installer.Rollback(state);

            Assert.Contains("Client Profile is REQUIRED", e.Message);
            // dst is saved to the state before the client key check throws.
            Assert.Equal(dst, state["dst"]);
            // The absence of the last log step shows that the install stopped before updating the
            // config files.
            Assert.DoesNotContain("Update QSPR config files done", File.ReadAllText(@"C:\Log\QSPR_Ext_Installer.log"));
        }
    }
}
