// Stand-in for the test kernel's COM server (HIVECOMKERNELLib): the kernel that loads a test
// DLL for a tool. Here the DLL is loaded by the runtime's own DllImport, so loading means
// finding it beside the program.
using System;
using System.IO;

namespace HIVECOMKERNELLib
{
    public class HKernelClass
    {
        /// <summary>Returns 0 when the test DLL is found beside the program, 1 when not; info tells which.</summary>
        public int LoadTestDLL(string dllName, ref string info)
        {
            string path = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, dllName);
            bool found = File.Exists(path);
            info = (found ? "Loaded " : "Not found: ") + path;
            return found ? 0 : 1;
        }
    }
}
