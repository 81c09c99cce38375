namespace RENRITIA.Util
{
    using System;
    using System.DirectoryServices;
    using System.Reflection;
    using System.Xml;

    /// <summary>
    ///    Summary description for VdirUtil.
    /// </summary>
    public class VdirUtil
    {
        public static string GetAssemblyLocationDir()
        {
            // Get location of assembly
            string str = System.Reflection.Assembly.GetExecutingAssembly().Location;

            // Locate this program in the assembly directory
            int index = str.LastIndexOf(System.IO.Path.DirectorySeparatorChar);
            // Drops the file name, e.g. "C:\app\bin\tool.exe" becomes "C:\app\bin"; the cut is at the
            // platform's directory separator.
            str = str.Substring(0, index);
            return str;
        }

        public static string GetAspnetIsapiPath()
        {
            string str = System.Environment.SystemDirectory;
            int index = str.LastIndexOf("\\");            
            // Goes one level up from the system directory, e.g. "C:\WINDOWS\system32" becomes
            // "C:\WINDOWS", before appending the framework path.
            str = str.Substring(0, index);
            str = str + "\\Microsoft.NET\\Framework\\v1.0.3705\\aspnet_isapi.dll";
            return str;
        }


        public static void CreateOrDeleteApps(string curPath, string inputFile, bool create)
        {
            // inputFile is resolved relative to curPath, and each vdir path is resolved against
            // curPath as well.
            XmlTextReader reader = new XmlTextReader(curPath + "\\" + inputFile);
            reader.XmlResolver = null;
            reader.Read();

            reader.ReadStartElement("vdirs");
            // Whitespace and comments between entries are skipped; the loop stops at the end of
            // vdirs or at any other element; each entry needs name, parent and path children in
            // that order.
            while(reader.IsStartElement("vdir"))
            {
                reader.ReadStartElement("vdir");
                reader.ReadStartElement("name");	
                string name = reader.ReadString(); 
                reader.ReadEndElement();
                reader.ReadStartElement("parent");	
                string parent = reader.ReadString(); 
                reader.ReadEndElement();
                reader.ReadStartElement("path");	
                string path = reader.ReadString(); 
                reader.ReadEndElement();
                if(create)
                    CreateApplication(name, parent, curPath + "\\" + path);
                else
                // only vdirs directly under the root are deleted
                {
                    // Only entries with an empty parent are removed here, which also removes any
                    // nested vdirs beneath them in the metabase.
                    if(parent == "")
                        DeleteApplication(name);			
                }
                reader.ReadEndElement();    
            }
            reader.ReadEndElement();
            reader.Close();
        }

        public static void DeleteApplication(string appName)
        {
            try
            {
                String strIISPath = "IIS://localhost/W3SVC/1/Root";
                DirectoryEntry dirEntry = new DirectoryEntry(strIISPath);

                // Get the application's virtual directory
                DirectoryEntry dirVDir = dirEntry.Children.Find(appName, "IIsWebVirtualDir"); 
                              
                // Remove the vdir
                dirEntry.Children.Remove(dirVDir);

                // Commit changes to the IIS metabase
                dirEntry.CommitChanges();
                Console.WriteLine("Deleted application: {0}", appName);

            }
            catch (Exception ex)
            {
                Console.WriteLine (ex.Message);
            }
        }


        public static void CreateScriptMapEntry(string appName, string extension, string isapi, bool checkIfFileExists)
        {
            try
            {
                String strIISPath = "IIS://localhost/W3SVC/1/Root";
                DirectoryEntry dirEntry = new DirectoryEntry(strIISPath);

                // Get the application's virtual directory
                DirectoryEntry dirVDir = dirEntry.Children.Find(appName, "IIsWebVirtualDir"); 
                // A flag of 5 also sets the check-that-file-exists bit, while 1 alone only allows
                // script execution; the verb list is passed through as written.
                string scriptMap = string.Format("{0},{1},{2},GET, HEAD, POST", extension, isapi, checkIfFileExists ? 5 : 1);
                // Added after the existing mappings.
                dirVDir.Properties["ScriptMaps"].Add(scriptMap);
                dirVDir.CommitChanges();
                dirEntry.CommitChanges();


            }
            catch (Exception ex)
            {
                Console.WriteLine (ex.Message);
            }
        }


        public static void CreateApplication(string appName, string parentName, string appPath)
        {
            String strIISPath = "IIS://localhost/W3SVC/1/Root";	
            // An empty parent places the vdir directly under the site root; otherwise the parent
            // path is appended, e.g. "Root/shop".
            if(parentName != "")
                strIISPath = strIISPath + "/" + parentName;
            DirectoryEntry dirEntry = new DirectoryEntry(strIISPath);

            // Failures are only written to the console, so callers cannot tell whether the
            // application was created.
            try
            {
                // Create virtual directory
                DirectoryEntry dirVDir = dirEntry.Children.Add(appName,"IIsWebVirtualDir"); 

                // Create as an application in a separate memory space
                dirVDir.Invoke("AppCreate", true); 

                // Set properties
                dirVDir.Properties["AccessRead"][0] = true;
                dirVDir.Properties["AccessExecute"][0] = false;
                dirVDir.Properties["AccessScript"][0] = true;
                dirVDir.Properties["AppFriendlyName"][0] = appName;
                dirVDir.Properties["Path"][0] = appPath;			 

                // Save metabase changes
                dirVDir.CommitChanges();
                
                // Don't know why, but this is necessary to push the changes to the metabase
                dirEntry.CommitChanges();
                Console.WriteLine("Created application: {0} {1}", appName, parentName != "" ? "under " + parentName : "");

            }
            catch (Exception ex)
            {
                Console.WriteLine (ex.Message);
            }
        }          
    }
}
