using System;
using System.IO;
using System.Reflection;

// Shared by the test projects whose code adds "..\Databases\" straight to its base folder.
static class Host
{
    /// <summary>
    /// The test runner's domain gives its base folder without the closing separator that a
    /// program's own domain always gives (Mono keeps the setup as given); this adds it.
    /// </summary>
    public static void SetBaseDirectory()
    {
        var setup = (AppDomainSetup)typeof(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic | BindingFlags.Instance)
                                                     .GetValue(AppDomain.CurrentDomain);
        setup.ApplicationBase = setup.ApplicationBase.TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
    }
}
