/*
 * Runs CreateApps and RemoveApps as separate processes against a fresh metabase file, then loads
 * that file as XML to check the keys and property values they wrote. One test calls
 * VdirUtil.CreateScriptMapEntry directly in this process.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using RENRITIA.Util;
using Xunit;

// CreateApps and RemoveApps run on the shipped vdirs.xml beside them, against a metabase file of
// the test's own.
public class VdirTests : IDisposable
{
    /// <summary>
    /// xUnit builds a new instance for each test, so each test gets its own file, which Dispose
    /// deletes.
    /// </summary>
    readonly string metabase = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".xml");
    /// <summary>
    /// Trimmed so that appending "\\shop" to it gives a single separator.
    /// </summary>
    readonly string curPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/');

    string Run(string exe)
    {
        using (var program = new RunningProgram(exe, metabase))
            return program.WaitForExit();
    }

    XmlElement Key(string path)
    {
        var document = new XmlDocument();
        document.Load(metabase);
        // Turns a slash path into nested key steps: W3SVC/1/Root/shop becomes
        // /metabase/key[@name='W3SVC']/key[@name='1']/key[@name='Root']/key[@name='shop'].
        return (XmlElement)document.SelectSingleNode("/metabase/key[@name='" + path.Replace("/", "']/key[@name='") + "']");
    }

    static string[] Values(XmlElement key, string name) =>
        key.SelectNodes("property[@name='" + name + "']").Cast<XmlNode>().Select(value => value.InnerText).ToArray();

    [Fact]
    public void CreatesTheListedAppsAndRemovesTheRootOnes()
    {
        Assert.Contains("Created application: catalog under shop", Run("CreateApps.exe"));
        var shop = Key("W3SVC/1/Root/shop");
        Assert.Equal(new[] { curPath + "\\shop" }, Values(shop, "Path"));
        Assert.Equal(new[] { "True", "False", "True", "shop" },
            new[] { "AccessRead", "AccessExecute", "AccessScript", "AppFriendlyName" }.Select(name => Values(shop, name).Single()));
        Assert.Equal(new[] { "/LM/W3SVC/1/Root/shop" }, Values(shop, "AppRoot"));
        Assert.Equal(new[] { curPath + "\\shop\\catalog" }, Values(Key("W3SVC/1/Root/shop/catalog"), "Path"));

        Assert.Contains("Deleted application: shop", Run("RemoveApps.exe"));
        // Catalog's key sits inside shop's element, so removing shop also takes catalog, and Root
        // ends with no child keys.
        Assert.Empty(Key("W3SVC/1/Root").SelectNodes("key"));
    }

    [Fact]
    public void CreatePrintsTheRefusalForEachAppThatExistsAndGoesOn()
    {
        Run("CreateApps.exe");
        // The second run finds both keys present; the refusal is printed for shop and the run
        // still goes on to catalog.
        var output = Run("CreateApps.exe");
        Assert.Contains("Cannot create shop: it already exists.", output);
        Assert.Contains("Cannot create catalog: it already exists.", output);
    }

    [Fact]
    public void CreateScriptMapEntryAddsAfterTheExistingMappings()
    {
        Run("CreateApps.exe");
        // VdirUtil runs in this process, so the metabase path has to be in this process's
        // environment.
        Environment.SetEnvironmentVariable("IIS_METABASE", metabase);
        VdirUtil.CreateScriptMapEntry("shop", ".asmx", "isapi.dll", true);
        Assert.Equal(new[] { ".asmx,isapi.dll,5,GET, HEAD, POST" }, Values(Key("W3SVC/1/Root/shop"), "ScriptMaps"));
        // A second call adds a second ScriptMaps value after the first instead of overwriting it.
        VdirUtil.CreateScriptMapEntry("shop", ".aspx", "isapi.dll", false);
        Assert.Equal(new[] { ".asmx,isapi.dll,5,GET, HEAD, POST", ".aspx,isapi.dll,1,GET, HEAD, POST" },
            Values(Key("W3SVC/1/Root/shop"), "ScriptMaps"));
    }

    public void Dispose()
    {
        File.Delete(metabase);
    }
}
