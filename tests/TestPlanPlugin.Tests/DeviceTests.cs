/*
 * Tests the search of DLLUpdateChecker for a newer installer, the phone and PC file item
 * providers, and ADBClass against a per-test scratch folder. The phone tests put the repository's
 * stubs/adb folder first on PATH and set ADB_STANDIN_ROOT to scratch. Each folder under scratch
 * named by a serial then serves as that phone's file system. Each test writes the files first and
 * then checks what the code under test reads back.
 */
using System;
using System.IO;
using System.Linq;
using ADBHelper;
using EvlaRix;
using TestPlanPlugin;
using Xunit;

namespace TestPlanPluginTests
{
    public class DeviceTests : IDisposable
    {
        /// <summary>
        /// Unique per test instance; only some tests create it.
        /// </summary>
        readonly string scratch = Path.Combine(Path.GetTempPath(), "npt-devices-" + Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            if (Directory.Exists(scratch))
                Directory.Delete(scratch, true);
        }

        [Theory]
        [InlineData("SUITE_NPT_V99.1.2.3.exe", true, "99.1.2.3")]
        [InlineData("SBSY4_NPT_99-01-02-QDART.exe", true, "99.1.2")]
        [InlineData("SUITE_NPT_V1.0.0.0.exe", false, "")]
        [InlineData("SUITE_NPT_V99.1.exe", false, "")]
        public void DLLUpdate_FindsAnInstallerNewerThanTheInstalledDll(string installer, bool newer, string version)
        {
            // The installed SubSysNPT_NET.dll stands here as a copy of 005's own assembly, version 1.0.0.0.
            Directory.CreateDirectory(Path.Combine(scratch, "share"));
            File.Copy(typeof(TestPlan).Assembly.Location, Path.Combine(scratch, "SubSysNPT_NET.dll"));
            File.WriteAllText(Path.Combine(scratch, "share", "SUITE_NPT_V1.0.0.1.exe"), "");
            File.WriteAllText(Path.Combine(scratch, "share", installer), "");
            // Pushes the case's installer one minute ahead, so it is the newest file in the share
            // folder.
            File.SetLastWriteTime(Path.Combine(scratch, "share", installer), DateTime.Now.AddMinutes(1));
            // DLL_PATH and DLL_LIST are static, so these settings outlast the test.
            DLLUpdateChecker.DLL_PATH = scratch;
            DLLUpdateChecker.DLL_LIST["SubSysNPT_NET.dll"] = Path.Combine(scratch, "share");

            string path, found;
            // On false, both out values come back as empty strings.
            Assert.Equal(newer, DLLUpdateChecker.RunDLLUpdate("SubSysNPT_NET.dll", out path, out found));
            Assert.Equal(version, found);
            Assert.Equal(newer ? Path.Combine(scratch, "share", installer) : "", path);
        }

        // The adb stand-in serves each folder under ADB_STANDIN_ROOT as one phone.
        static void UsePhonesIn(string root)
        {
            // Climbs four folders from the test output to the repository root, so this depends on
            // the build output layout.
            string repository = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."));
            // Prepended, so this adb is found before any other adb on PATH.
            Environment.SetEnvironmentVariable("PATH", Path.Combine(repository, "stubs", "adb") + Path.PathSeparator + Environment.GetEnvironmentVariable("PATH"));
            Environment.SetEnvironmentVariable("ADB_STANDIN_ROOT", root);
        }

        [Fact]
        public void FileManager_ListsTheReportFoldersOnThePhoneAndOnThePC()
        {
            UsePhonesIn(scratch);
            // Phone NPT0002 gets one report run holding two files.
            string run = Path.Combine(scratch, "NPT0002", "sdcard", "npt", "report", "Run1");
            Directory.CreateDirectory(run);
            File.WriteAllText(Path.Combine(run, "result.xml"), "<r />");
            File.WriteAllText(Path.Combine(run, "trace.log"), "");
            string pc = Path.Combine(scratch, "pc");
            Directory.CreateDirectory(Path.Combine(pc, "Run1"));
            File.WriteAllText(Path.Combine(pc, "Run1", "result.xml"), "<r />");
            File.WriteAllText(Path.Combine(pc, "notes.txt"), "");

            // Single checks that the report folder holds one entry, a folder.
            var device = (Folder_Item)new ItemProvider_LA().GetItems("NPT0002", "/sdcard/npt/report/").Single();
            Assert.Equal(new[] { "Run1", "/sdcard/npt/report/Run1" }, new[] { device.Name, device.Path });
            // Child paths are device paths joined with '/', listed here in name order.
            Assert.Equal(new[] { "/sdcard/npt/report/Run1/result.xml", "/sdcard/npt/report/Run1/trace.log" },
                         device.Items.Select(i => i.Path));

            var onPC = new ItemProvider_PC().GetItems(pc);
            Assert.Equal(new[] { "Run1", "notes.txt" }, onPC.Select(i => i.Name));
            // PC items carry full local paths, and folders list their files as children.
            Assert.Equal(Path.Combine(pc, "Run1", "result.xml"), ((Folder_Item)onPC[0]).Items.Single().Path);
            Assert.IsType<File_Item>(onPC[1]);
            // A missing folder gives an empty list, not an exception.
            Assert.Empty(new ItemProvider_PC().GetItems(Path.Combine(pc, "missing")));
        }

        [Fact]
        public void ADB_ListsThePhoneAndPushesListsAndDeletesAFile()
        {
            UsePhonesIn(scratch);
            Directory.CreateDirectory(Path.Combine(scratch, "NPT0001", "system"));
            // GetProductModel reads the ro.product.model line from this file, and the result is
            // compared after Trim.
            File.WriteAllText(Path.Combine(scratch, "NPT0001", "system", "build.prop"), "ro.product.model=SDM855\n");
            string testCases = Path.Combine(scratch, "NPT0001", "sdcard", "NPT", "testcases");
            string file = Path.Combine(scratch, "Plan_OnDevice.xml");
            File.WriteAllText(file, "<source />");
            var adb = new ADBClass();

            Assert.True(adb.IsADBInstalled());
            Assert.Equal(new[] { "NPT0001" }, adb.GetDeviceList());
            Assert.Equal("SDM855", adb.GetProductModel("NPT0001").Trim());
            // The double leading slash in the destination still lands the file under
            // sdcard/NPT/testcases.
            adb.pushFile("NPT0001", file, "//sdcard/NPT/testcases/A_OnDevice.xml");
            adb.pushFile("NPT0001", file, "//sdcard/NPT/testcases/Plan_OnDevice.xml");
            // A subfolder is added so the listings show that GetFileList returns files only.
            Directory.CreateDirectory(Path.Combine(testCases, "old"));
            Assert.Equal("<source />", File.ReadAllText(Path.Combine(testCases, "Plan_OnDevice.xml")));
            // The file manager lists the phone's test cases in the folder it names.
            Assert.Equal(new[] { "A_OnDevice.xml", "Plan_OnDevice.xml" }, adb.GetFileList("NPT0001", OnDeviceFileManagerWindow.DeviceTestCaseFolder));
            // Deletes with a single-slash path, and the file is gone from the next listing.
            adb.deleteFile("NPT0001", "/sdcard/NPT/testcases/A_OnDevice.xml");
            Assert.Equal(new[] { "Plan_OnDevice.xml" }, adb.GetFileList("NPT0001", OnDeviceFileManagerWindow.DeviceTestCaseFolder));
        }
    }
}
