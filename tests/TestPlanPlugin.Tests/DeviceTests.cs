using System;
using System.IO;
using ADBHelper;
using TestPlanPlugin;
using Xunit;

namespace TestPlanPluginTests
{
    public class DeviceTests
    {
        readonly string scratch = Path.Combine(Path.GetTempPath(), "npt-devices-" + Guid.NewGuid().ToString("N"));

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
            File.SetLastWriteTime(Path.Combine(scratch, "share", installer), DateTime.Now.AddMinutes(1));
            DLLUpdateChecker.DLL_PATH = scratch;
            DLLUpdateChecker.DLL_LIST["SubSysNPT_NET.dll"] = Path.Combine(scratch, "share");

            string path, found;
            Assert.Equal(newer, DLLUpdateChecker.RunDLLUpdate("SubSysNPT_NET.dll", out path, out found));
            Assert.Equal(version, found);
            Assert.Equal(newer ? Path.Combine(scratch, "share", installer) : "", path);
        }

        [Fact]
        public void ADB_ListsThePhoneAndPushesListsAndDeletesAFile()
        {
            // The adb stand-in serves each folder under ADB_STANDIN_ROOT as one phone.
            string repository = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."));
            Environment.SetEnvironmentVariable("PATH", Path.Combine(repository, "stubs", "adb") + Path.PathSeparator + Environment.GetEnvironmentVariable("PATH"));
            Environment.SetEnvironmentVariable("ADB_STANDIN_ROOT", scratch);
            Directory.CreateDirectory(Path.Combine(scratch, "NPT0001", "system"));
            File.WriteAllText(Path.Combine(scratch, "NPT0001", "system", "build.prop"), "ro.product.model=SDM855\n");
            string testCases = Path.Combine(scratch, "NPT0001", "sdcard", "NPT", "testcases");
            string file = Path.Combine(scratch, "Plan_OnDevice.xml");
            File.WriteAllText(file, "<source />");
            var adb = new ADBClass();

            Assert.True(adb.IsADBInstalled());
            Assert.Equal(new[] { "NPT0001" }, adb.GetDeviceList());
            Assert.Equal("SDM855", adb.GetProductModel("NPT0001").Trim());
            adb.pushFile("NPT0001", file, "//sdcard/NPT/testcases/Plan_OnDevice.xml");
            Directory.CreateDirectory(Path.Combine(testCases, "old"));
            Assert.Equal("<source />", File.ReadAllText(Path.Combine(testCases, "Plan_OnDevice.xml")));
            Assert.Equal(new[] { "Plan_OnDevice.xml" }, adb.GetFileList("NPT0001", "/sdcard/NPT/testcases/"));
            adb.deleteFile("NPT0001", "/sdcard/NPT/testcases/Plan_OnDevice.xml");
            Assert.Empty(adb.GetFileList("NPT0001", "/sdcard/NPT/testcases/"));
        }
    }
}
