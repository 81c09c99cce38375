// Stand-in for the IIS metabase as VdirUtil reaches it through System.DirectoryServices and the
// IIS://localhost/ provider, which exist only on Windows with IIS; only the members VdirUtil calls.
// The metabase is an XML file: the path in the environment variable IIS_METABASE, else
// metabase.xml in the working directory. A new one holds the default site root W3SVC/1/Root. Each
// key is a <key name=".." class=".."> element, each property value a <property name=".."> in it.
// Where IIS refuses, a COMException says why.
namespace System.DirectoryServices
{
    using System.Collections.Generic;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Xml;

    public class DirectoryEntry
    {
        const string Provider = "IIS://localhost/";
        internal readonly string path;
        XmlElement key;

        public DirectoryEntry(string path)
        {
            this.path = path;
        }

        internal DirectoryEntry(string path, XmlElement key)
        {
            this.path = path;
            this.key = key;
        }

        static string FileName => Environment.GetEnvironmentVariable("IIS_METABASE") ?? "metabase.xml";

        // Bound on first use, as ADSI binds, so that the constructor never fails.
        internal XmlElement Key
        {
            get
            {
                if (key == null)
                {
                    var document = new XmlDocument();
                    if (File.Exists(FileName))
                        document.Load(FileName);
                    else
                        document.LoadXml("<metabase><key name='W3SVC'><key name='1'><key name='Root' class='IIsWebVirtualDir'/></key></key></metabase>");
                    var found = document.DocumentElement;
                    foreach (var name in path.Substring(Provider.Length).Split('/'))
                        found = found == null ? null : Child(found, name);
                    key = found ?? throw new COMException("The path " + path + " does not exist in the metabase.");
                }
                return key;
            }
        }

        public DirectoryEntries Children => new DirectoryEntries(this);

        public PropertyCollection Properties => new PropertyCollection(Key);

        public object Invoke(string methodName, params object[] args)
        {
            // Only AppCreate is handled here, and any other name throws; the real Invoke passes
            // the method name on to the ADSI object.
            if (methodName != "AppCreate")
                throw new COMException("Unknown method " + methodName + ".");
            Properties["AppRoot"][0] = "/LM/" + path.Substring(Provider.Length);
            Properties["AppIsolated"][0] = (bool)args[0] ? 0 : 1;
            return null;
        }

        public void CommitChanges()
        {
            Key.OwnerDocument.Save(FileName);
        }

        internal static XmlElement Child(XmlElement parent, string name)
        {
            foreach (XmlNode node in parent.ChildNodes)
                if (node.Name == "key" && ((XmlElement)node).GetAttribute("name") == name)
                    return (XmlElement)node;
            return null;
        }
    }

    public class DirectoryEntries
    {
        readonly DirectoryEntry parent;

        internal DirectoryEntries(DirectoryEntry parent)
        {
            this.parent = parent;
        }

        public DirectoryEntry Add(string name, string schemaClassName)
        {
            if (DirectoryEntry.Child(parent.Key, name) != null)
                throw new COMException("Cannot create " + name + ": it already exists.");
            var key = parent.Key.OwnerDocument.CreateElement("key");
            key.SetAttribute("name", name);
            key.SetAttribute("class", schemaClassName);
            parent.Key.AppendChild(key);
            return new DirectoryEntry(parent.path + "/" + name, key);
        }

        public DirectoryEntry Find(string name, string schemaClassName)
        {
            var key = DirectoryEntry.Child(parent.Key, name);
            if (key == null || key.GetAttribute("class") != schemaClassName)
                throw new COMException("No " + schemaClassName + " named " + name + " exists.");
            return new DirectoryEntry(parent.path + "/" + name, key);
        }

        public void Remove(DirectoryEntry entry)
        {
            // This only edits the in-memory document, which reaches the file at a later
            // CommitChanges, whereas the real Remove deletes the key from the directory at once.
            entry.Key.ParentNode.RemoveChild(entry.Key);
        }
    }

    public class PropertyCollection
    {
        readonly XmlElement key;

        internal PropertyCollection(XmlElement key)
        {
            this.key = key;
        }

        public PropertyValueCollection this[string propertyName] => new PropertyValueCollection(key, propertyName);
    }

    public class PropertyValueCollection
    {
        readonly XmlElement key;
        readonly string name;

        internal PropertyValueCollection(XmlElement key, string name)
        {
            this.key = key;
            this.name = name;
        }

        List<XmlElement> Values()
        {
            var values = new List<XmlElement>();
            foreach (XmlNode node in key.ChildNodes)
                if (node.Name == "property" && ((XmlElement)node).GetAttribute("name") == name)
                    values.Add((XmlElement)node);
            return values;
        }

        public object this[int index]
        {
            // Gives the stored text, so a flag reads as "True", where the real collection gives a
            // value of the property's type.
            get { return Values()[index].InnerText; }
            set
            {
                var values = Values();
                // Writing at index Count appends a value here; the real collection, a
                // CollectionBase, throws ArgumentOutOfRangeException for it.
                if (index == values.Count)
                {
                    values.Add(key.OwnerDocument.CreateElement("property"));
                    values[index].SetAttribute("name", name);
                    key.AppendChild(values[index]);
                }
                values[index].InnerText = value.ToString();
            }
        }

        public int Add(object value)
        {
            var index = Values().Count;
            this[index] = value;
            return index;
        }
    }
}
