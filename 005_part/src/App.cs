/*
 * Console entry point that prints a notice, then passes a directory, "vdirs.xml" and false to
 * VdirUtil.CreateOrDeleteApps.
 */
using RENRITIA.Util;

class App
{
    static void Main(string[] args)
    {
        System.Console.WriteLine("Removing applications listed in file vdirs.xml");
        VdirUtil.CreateOrDeleteApps(
            VdirUtil.GetAssemblyLocationDir(),
            "vdirs.xml",
            false);
    }
}
