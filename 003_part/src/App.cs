/*
 * Prints a notice, then hands vdirs.xml and the assembly's directory to
 * VdirUtil.CreateOrDeleteApps with true.
 */
using RENRITIA.Util;
using System;

class App {
    static void Main(string[] args) {
        Console.WriteLine("Creating applications listed in file vdirs.xml");
        VdirUtil.CreateOrDeleteApps(VdirUtil.GetAssemblyLocationDir(), "vdirs.xml", true);
    }
}
