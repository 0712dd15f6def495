using System;
using System.IO;
using System.Reflection;

namespace TestPlanPluginTests
{
    static class Host
    {
        /// <summary>
        /// The test runner's domain gives its base folder without the closing separator that the
        /// plug-in's host always gives, and 005 appends "..\databases\" straight to it.
        /// </summary>
        public static void SetBaseDirectory()
        {
            var setup = (AppDomainSetup)typeof(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic | BindingFlags.Instance)
                                                         .GetValue(AppDomain.CurrentDomain);
            setup.ApplicationBase = setup.ApplicationBase.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
        }
    }
}
