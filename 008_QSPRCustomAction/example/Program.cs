// Does the installer's part for the custom action: /name=value arguments become the
// install context's parameters (Mono's InstallContext does not parse them); Install and Commit run on a state that is saved beside
// this program, a failed Install is rolled back with the state it left, and /u runs Uninstall with that saved state.
using System;
using System.Collections;
using System.Configuration.Install;
using System.IO;
using System.Linq;
using System.Runtime.Serialization.Formatters.Binary;

namespace QSPRCustomAction.Example
{
    static class Program
    {
        static int Main(string[] args)
        {
            string stateFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "QSPRCustomAction.InstallState");
            var installer = new CustomInstall { Context = new InstallContext() };
            foreach (string arg in args.Where(a => a.StartsWith("/") && a.Contains("=")))
                installer.Context.Parameters[arg.Substring(1, arg.IndexOf('=') - 1)] = arg.Substring(arg.IndexOf('=') + 1);
            var formatter = new BinaryFormatter();
            if (args.Contains("/u"))
            {
                using (var stream = File.OpenRead(stateFile))
                    installer.Uninstall((IDictionary)formatter.Deserialize(stream));
                Console.WriteLine("Uninstalled");
                return 0;
            }
            var state = new Hashtable();
            try
            {
                installer.Install(state);
            }
            catch (Exception e)
            {
                Console.WriteLine("Install failed: " + e.Message);
                installer.Rollback(state);
                Console.WriteLine("Rolled back");
                return 1;
            }
            installer.Commit(state);
            using (var stream = File.Create(stateFile))
                formatter.Serialize(stream, state);
            Console.WriteLine("Installed to '" + state["dst"] + "'");
            return 0;
        }
    }
}
