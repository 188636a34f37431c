/*
 * Keeps a static registry of plugin document handlers and maps extensions and category numbers to
 * fresh handler instances. loadDocuments builds the registry from a directory. If the directory
 * holds Documents.xml, pending *.install fragments are first merged into that file and then each
 * AssemblyName/TypeName pair in it is registered; without that file, every DLL in the directory is
 * scanned for ReportDeskBaseDocument subclasses. Each lookup creates a new handler through
 * Activator and falls back to the built-in folder or default document. A separate static table
 * maps image keys to image list indexes.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Xml;
using System.Reflection;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.Documents
{
    /// <summary>
    /// This class acts as a facade when obtaining registered document classes.
    /// It should not be instatiated directly, but used staticaly
    /// </summary>
    public sealed class ReportDeskDocuments
    {
        /// <summary>
        /// Maps an image key to an image list index; the first registration of a key wins, and
        /// unknown keys read as 0.
        /// </summary>
        private static Dictionary<String, int> _regImages = new Dictionary<string, int>();
        /// <summary>
        /// Null until loadDocuments runs; the lookups below dereference it, so loading has to
        /// happen first.
        /// </summary>
        private static RegisteredDocuments _regDocuments=null;

        /// <summary>
        /// Each accessor used here creates a new instance, so Dispose runs on freshly created
        /// handlers. Exceptions are swallowed per handler, including the one
        /// getRegisteredDocumentAt throws for a disabled handler, so one failure does not stop the
        /// rest.
        /// </summary>
        public static void Dispose()
        {
            // Alert all documents that they are being disposed
            for (int index = 0; index < InternalDocumentCount; index++)
                try { getInternalDocumentAt(index).Dispose(); }
                catch (Exception) { }
            for (int index = 0; index < RegisteredDocumentCount; index++)
                try { getRegisteredDocumentAt(index).Dispose(); }
                catch (Exception) { }
        }

        /// <summary>
        /// Replaces any earlier registry; load errors do not throw but come back in the returned
        /// result, which LoadingResult also exposes later.
        /// </summary>
        public static ReportDeskResult loadDocuments(string path)
        {
            _regDocuments = new RegisteredDocuments(path);
            return _regDocuments.LoadingResults;
        }

        /// <summary>
        /// Returns a new instance from the first enabled handler whose extensions match, in
        /// registration order; with no match it falls back to the default document.
        /// </summary>
        public static ReportDeskBaseDocument getDocument(String extension)
        {
            for (int i = 0; i < _regDocuments.Count; i++)
                if (_regDocuments[i].handlesThisExtension(extension))
                    return _regDocuments[i].create();

            return new ReportDeskDefaultDocument();
        }

        /// <summary>
        /// Uses the same matching as getDocument(string), but throws when nothing matches instead
        /// of falling back.
        /// </summary>
        public static ReportDeskBaseDocument GetRegisteredDocument(string extenision)
        {
            for (int i = 0; i < _regDocuments.Count; i++)
                if (_regDocuments[i].handlesThisExtension(extenision))
                    return _regDocuments[i].create();

            throw new Exception("Not Found");
        }

        /// <summary>
        /// Registered handlers are tried first, then the folder category, then the default
        /// document. For example, 100000 with no registered handler claiming it gives a
        /// ReportDeskFolder, and 12345 with none gives a ReportDeskDefaultDocument.
        /// </summary>
        public static ReportDeskBaseDocument getDocument(int category)
        {
            for (int i = 0; i < _regDocuments.Count; i++)
                if (_regDocuments[i].handlesThisCategory(category))
                    return _regDocuments[i].create();

            if (category == ReportDeskFolder.CATEGORY)
                return new ReportDeskFolder();

            return new ReportDeskDefaultDocument();
        }

        /// <summary>
        /// Fixed at 2, matching the two cases in getInternalDocumentAt.
        /// </summary>
        public static int InternalDocumentCount { get { return 2; } }
        public static int RegisteredDocumentCount 
        {
            get
            {
                if (_regDocuments == null)
                    return 0;
                return _regDocuments.Count;
            }
        }
        /// <summary>
        /// A disabled handler throws here instead of returning an instance;
        /// getDebugRegisteredDocumentAt skips that check.
        /// </summary>
        public static ReportDeskBaseDocument getRegisteredDocumentAt(int index)
        {
            if (!_regDocuments[index].Enabled)
                throw new Exception("Document Handler Has Been Disabled");
            else
                return _regDocuments[index].create();
        }

        public static ReportDeskBaseDocument getDebugRegisteredDocumentAt(int index)
        {
            return _regDocuments[index].create();
        }

        public static bool IsDocumentHandlerEnabled(int index)
        {
            return _regDocuments[index].Enabled;
        }

        /// <summary>
        /// Disabling also takes the handler out of extension and category matching, because both
        /// checks test Enabled first. The flag is held in memory only, and the next loadDocuments
        /// builds entries that start enabled again.
        /// </summary>
        public static void SetDocumentHandlerEnabled(int index, bool isEnabled)
        {
            _regDocuments[index].Enabled = isEnabled; 
        }

        /// <summary>
        /// Index 0 is the folder and index 1 is the default document; any other index throws.
        /// </summary>
        public static ReportDeskBaseDocument getInternalDocumentAt(int index)
        {
            switch (index)
            {
                case 0: return new ReportDeskFolder();
                case 1: return new ReportDeskDefaultDocument();
                default: throw new Exception("Invalid Document Handler");
            }
        }

        public static ReportDeskResult LoadingResult
        {
            get { return _regDocuments.LoadingResults; }
        }

        public static void clearImages()
        {
            _regImages.Clear();
        }
        /// <summary>
        /// A key that is already present keeps its first index, and later registrations of it are
        /// ignored.
        /// </summary>
        public static void registerImage(string key, int index)
        {
            if (!_regImages.ContainsKey(key))
                _regImages.Add(key, index);
        }
        public static bool containsImage(string key)
        {
            return _regImages.ContainsKey(key);
        }
        /// <summary>
        /// Unknown keys give 0 rather than throwing, so they look the same as a key registered at
        /// index 0.
        /// </summary>
        public static int getRegisteredImage(string key)
        {
            if (!_regImages.ContainsKey(key))
                return 0;
            return _regImages[key];
        }

        /// <summary>
        /// This class simply makes up one of the document plugins
        /// </summary>
        private class RegisteredDocument
        {
            /// <summary>
            /// One plugin entry: the handler's category and extension list, read once from an
            /// instance at registration, plus the assembly path and type name used to create new
            /// instances.
            /// </summary>
            private int _category;
            private string _fileExtensions = "";
            private string _assemblyName = "";
            private string _typeName = "";
            /// <summary>
            /// Starts enabled; ReportDeskDocuments.SetDocumentHandlerEnabled toggles it.
            /// </summary>
            private bool _enabled = true;

            public RegisteredDocument(string fileExtensions, int category, string assemblyName, string typeName)
            {
                _fileExtensions = fileExtensions;
                _category = category;
                _assemblyName = assemblyName;
                _typeName = typeName;
            }

            public bool Enabled
            {
                get { return _enabled; }
                set { _enabled = value; }
            }

            /// <summary>
            /// A disabled entry never matches, whatever its category.
            /// </summary>
            public bool handlesThisCategory(int category)
            {
                if (!_enabled) return false;

                return (_category == category);
            }

            /// <summary>
            /// Matches case-insensitive suffixes against each '|'-separated entry. For example,
            /// ".xls|.doc" against "Report.DOC" lowercases to "report.doc", which ends with ".doc",
            /// so it matches. An empty list matches nothing and ".*" matches everything.
            /// </summary>
            public bool handlesThisExtension(string extension)
            {
                if (!_enabled) return false;

                if (_fileExtensions.Length == 0) return false;
                if (_fileExtensions == ".*") return true;

                string[] extensions = _fileExtensions.ToLower().Split('|');
                for (int i = 0; i < extensions.Length; i++)

                    if (extension.ToLower().EndsWith(extensions[i]))
                        return true;

                return false;
            }

            /// <summary>
            /// Loads the type from the stored assembly path and runs its parameterless constructor
            /// on every call, so each caller gets its own instance; the as-cast gives null if the
            /// type is not a ReportDeskBaseDocument.
            /// </summary>
            public ReportDeskBaseDocument create()
            {
                System.Runtime.Remoting.ObjectHandle o=System.Activator.CreateInstanceFrom(_assemblyName, _typeName);
                return o.Unwrap() as ReportDeskBaseDocument;
            }

            /// <summary>
            /// Returns a multi-line summary of the assembly path, type name and category, with the
            /// parts separated by CRLF.
            /// </summary>
            public override string ToString()
            {
                return "Ass:" + _assemblyName + "\r\nType:" + _typeName + "\r\nCat:" + _category.ToString();
            }
        }

        /// <summary>
        /// This class simply makes up the collesction of plugins handling ReportDesk documents
        /// </summary>
        private class RegisteredDocuments
        {
            /// <summary>
            /// The plugin list in load order, which is also the lookup order, plus the outcome of
            /// the load that filled it.
            /// </summary>
            private List<RegisteredDocument> _registedDocuments = new List<RegisteredDocument>();
            private ReportDeskResult _loadResult = new ReportDeskResult();

            /// <summary>
            /// The constructor performs the whole load, and any exception becomes a failed result
            /// instead of escaping. A trailing backslash is added when missing, so "C:\Desk"
            /// becomes "C:\Desk\" before file names are appended to it.
            /// </summary>
            public RegisteredDocuments(string path)
            {
                try
                {
                    _loadResult = loadInRegisterProducts(path.EndsWith("\\") ? path : path + "\\");
                }
                catch (Exception x)
                {
                    _loadResult = new ReportDeskResult(x.Message, x.StackTrace);
                }
            }

            /// <summary>
            /// When Documents.xml is present, the XML alone decides what is registered and no DLL
            /// scan happens; without it, every DLL in the directory is scanned. Errors from
            /// installing and from each entry are gathered into one message, so one bad entry does
            /// not stop the others.
            /// </summary>
            private ReportDeskResult loadInRegisterProducts(string path)
            {
                try
                {
                    if (File.Exists(path + "Documents.xml"))
                    {
                        bool errors=false;
                        string errorMsg = "";
                        ReportDeskResult result = null;
                        string curNode = "";
                        string curAssemblyName = "";
                        string curTypeName = "";

                        // First update documents.xml with any installable plugin
                        result = checkForInstallablePlugins(path);
                        if (!result.Success)
                        {
                            errorMsg += result.ErrorMessage + "\r\n";
                            errors = true;
                        }

                        // Then go about normal operations
                        XmlTextReader reader = new XmlTextReader(path + "Documents.xml");
                        // Clearing the resolver stops the reader from fetching external DTDs or
                        // entities while parsing.
                        reader.XmlResolver = null;
                        // The reader only remembers the last element name it saw. Text under
                        // AssemblyName is stored, and text under TypeName registers it together
                        // with the most recent assembly name. So within each entry AssemblyName
                        // has to come before TypeName, and an entry without its own AssemblyName
                        // reuses the previous one. For example,
                        // <Document><AssemblyName>Charts.dll</AssemblyName><TypeName>Charts.ChartDoc</TypeName></Document>
                        // registers Charts.ChartDoc from Charts.dll in this directory.
                        while (reader.Read())
                        {
                            System.Xml.XmlNodeType nType = reader.NodeType;

                            switch (nType)
                            {
                                case XmlNodeType.Element:
                                    curNode = reader.Name;
                                    break;
                                case XmlNodeType.Text:
                                    switch (curNode)
                                    {
                                        case "AssemblyName":
                                            curAssemblyName = reader.Value;
                                            break;
                                        case "TypeName":
                                            curTypeName = reader.Value;

                                            result=add(curAssemblyName, curTypeName, path);
                                            if (!result.Success)
                                            {
                                                errorMsg += result.ErrorMessage + "\r\n";
                                                errors = true;
                                            }
                                            break;
                                    }
                                    break;
                                case XmlNodeType.EndElement:
                                    // Depth 0 marks the root's closing tag, so the reader is
                                    // closed and the gathered result is returned there; the code
                                    // after the loop gives the same result if reading ends some
                                    // other way.
                                    if (reader.Depth == 0)
                                    { 
                                        reader.Close();

                                        if (errors)
                                            return new ReportDeskResult(errorMsg);
                                        else
                                            return new ReportDeskResult();
                                    }
                                    break;
                            }
                        }

                        if (errors)
                            return new ReportDeskResult(errorMsg);
                        else
                            return new ReportDeskResult();
                    }
                    else
                        return dynamicallyLoadPlugins(path);
                }
                catch (Exception x)
                {
                    return new ReportDeskResult(x.Message, x.StackTrace);
                }
            }

            /// <summary>
            /// Each *.install file whose whole text is one &lt;Document&gt;...&lt;/Document&gt;
            /// fragment is spliced into Documents.xml just before the first &lt;/Documents&gt; tag;
            /// the file is then rewritten and the fragment deleted. The text accumulates in docs,
            /// so each write includes every fragment merged so far. A malformed fragment is left on
            /// disk and reported. If Documents.xml has no &lt;/Documents&gt;, IndexOf returns -1,
            /// Substring throws, and that install file is reported as an error.
            /// </summary>
            private ReportDeskResult checkForInstallablePlugins(string path)
            {
                bool errors = false;
                string errorMsg = "";
                try
                {
                    string[] filesToInstall = Directory.GetFiles(path, "*.install");
                    if (filesToInstall.Length > 0)
                    {
                        string docs = Encoding.UTF8.GetString(ReportDeskCommon.GetBinaryData(path + "Documents.xml"));
                        for (int i = 0; i < filesToInstall.Length; i++)
                        {
                            try
                            {
                                string fileText = Encoding.UTF8.GetString(ReportDeskCommon.GetBinaryData(filesToInstall[i]));
                                if(fileText.StartsWith("<Document>") && fileText.EndsWith("</Document>"))
                                {
                                    // For example, docs
                                    // "<Documents><Document>A</Document></Documents>" with the
                                    // fragment "<Document>B</Document>" becomes
                                    // "<Documents><Document>A</Document><Document>B</Document></Documents>".
                                    docs = docs.Substring(0, docs.IndexOf("</Documents>")) + fileText + docs.Substring(docs.IndexOf("</Documents>"));
                                    try
                                    {
                                        ReportDeskCommon.WriteDataToFile(Encoding.UTF8.GetBytes(docs), path + "Documents.xml");
                                        // The install file is deleted only after the write
                                        // succeeds, so a failed write leaves it in place for the
                                        // next load.
                                        File.Delete(filesToInstall[i]);
                                    }
                                    catch (Exception x)
                                    { 
                                        errors = true;
                                        errorMsg += "Failed to write Updated Documents.xml File - " + x.Message + "\r\n"; 
                                    }
                                }
                                else 
                                {
                                    errors = true;
                                    errorMsg += "File '" + filesToInstall[i] + "' was not correctly formatted.\r\n";
                                }
                            }
                            catch (Exception x)
                            { 
                                errors = true;
                                errorMsg += "Error loading file '" + filesToInstall[i] + "' - " + x.Message + "\r\n"; 
                            }
                        }
                        if (errors)
                            return new ReportDeskResult(errorMsg);
                    }
                    return new ReportDeskResult();
                }
                catch (Exception x)
                {
                    return new ReportDeskResult(x);
                }
            }

            /// <summary>
            /// Runs when no Documents.xml exists. Each DLL is loaded from its bytes to list its
            /// types. Each ReportDeskBaseDocument subclass is then instantiated from the file path
            /// to read its category, and is registered only if no entry claims that category yet.
            /// So the first type found per category wins, in the order Directory.GetFiles returns
            /// the files.
            /// </summary>
            private ReportDeskResult dynamicallyLoadPlugins(string path)
            {
                try
                {
                    string errorMsg = "";
                    bool errors = false;
                    ReportDeskResult result = null;
                    string[] files = Directory.GetFiles(path, "*.dll");
                    for (int i = 0; i < files.Length; i++)
                    {
                        // If there are errors within a file, don't stop scouring all the other files
                        // for docuemnts with compatabile types.
                        try
                        {
                            // Files that fail to load or to list their types are skipped silently;
                            // only failures creating or registering a matched type are reported.
                            Assembly asm = Assembly.Load(ReportDeskCommon.GetBinaryData(files[i]));
                            Type[] types = asm.GetTypes();
                            for (int j = 0; j < types.Length; j++)
                            {
                                if (types[j].IsSubclassOf(typeof(ReportDeskBaseDocument)))
                                {
                                    try
                                    {
                                        object o = System.Activator.CreateInstanceFrom(files[i], types[j].FullName).Unwrap();
                                        ReportDeskBaseDocument doc = (ReportDeskBaseDocument)o;

                                        int category = doc.Category;
                                        string extensions = doc.FileExtensions;
                                        if (!handles(category))
                                        {
                                            result = (add(files[i], types[j].FullName, path));
                                            if (!result.Success)
                                            {
                                                errors = true;
                                                errorMsg += result.ErrorMessage + "\r\n";
                                            }
                                        }
                                    }
                                    catch (Exception x)
                                    {
                                        errors = true;
                                        errorMsg += x.Message + "\r\n";
                                    }
                                }
                            }
                        }
                        catch (Exception) 
                        { 
                            // Either not a .NET assembly, or just one that doesn't
                            // matter.
                        }
                    }
                    if (errors)
                        return new ReportDeskResult(errorMsg);
                    else
                        return new ReportDeskResult();
                }
                catch (Exception x)
                {
                    return new ReportDeskResult(x);
                }
            }

            /// <summary>
            /// Validates the entry before registering it: the names must be non-empty, the assembly
            /// must end in .dll and exist, the type must instantiate as a ReportDeskBaseDocument,
            /// and its category must lie within ReportDeskNode.CategoryMin to CategoryMax. Each
            /// failure returns a result naming the problem instead of throwing.
            /// </summary>
            public ReportDeskResult add(string assemblyName, string typeName, string pathToDocumentFile)
            {
                // Check certain parameters
                try
                {
                    string extensions="";
                    int category=0;
                    if (assemblyName.Equals(""))
                        return new ReportDeskResult("Assembly Name Cannot Be Empty");
                    if (typeName.Equals(""))
                        return new ReportDeskResult("Type Name Cannot Be Empty");
                    if (!assemblyName.ToLower().EndsWith(".dll"))
                        return new ReportDeskResult("Assembly Name MUST be a dll");

                    // Get the assembly name, if there is no directory path included, then like for external dlls, make
                    // it match the documents.xml path

                    string newAssemblyName = "";
                    // A bare file name is resolved against the directory of Documents.xml, so
                    // "Charts.dll" with "C:\Desk\" becomes "C:\Desk\Charts.dll"; a name that
                    // includes a directory is used as given.
                    if (Path.GetDirectoryName(assemblyName) == "")
                    {
                        newAssemblyName = pathToDocumentFile + assemblyName;
                    }
                    else
                    {
                        newAssemblyName = assemblyName;
                    }
                    if (!File.Exists(newAssemblyName))
                        return new ReportDeskResult("Cannot Find Assembly '" + assemblyName + "' To Be Registered");


                    object o;
                    ReportDeskBaseDocument doc;
                    try
                    {
                        // This instance exists only to read Category and FileExtensions; later
                        // lookups create their own instances.
                        o = System.Activator.CreateInstanceFrom(newAssemblyName, typeName).Unwrap();
                        doc = (ReportDeskBaseDocument)o;
                        category = doc.Category;
                        extensions = doc.FileExtensions;
                    }
                    catch (Exception x) { return new ReportDeskResult("Could Not Get A Valid ReportDeskBaseDocument Class Out Of Assembly - " + x.Message, x.StackTrace); }

                    // Duplicate categories or extensions are not rejected here, and lookups then
                    // pick whichever entry was added first.
                    if (category < ReportDeskNode.CategoryMin || category > ReportDeskNode.CategoryMax)
                        return new ReportDeskResult("Category MUST Be Between " + ReportDeskNode.CategoryMin + " And " + ReportDeskNode.CategoryMax);

                    // Register it
                    _registedDocuments.Add(new RegisteredDocument(extensions, category, newAssemblyName, typeName));
                    return new ReportDeskResult();
                }
                catch (Exception x)
                {
                    return new ReportDeskResult(x.Message, x.StackTrace);
                }
            }

            public ReportDeskResult LoadingResults
            {
                get { return _loadResult; }
            }
            /// <summary>
            /// An out-of-range index returns null instead of throwing.
            /// </summary>
            public RegisteredDocument this[int index]
            {
                get
                {
                    if (index < 0 || index >= _registedDocuments.Count) 
                        return null;
                    return _registedDocuments[index];
                }
            }

            /// <summary>
            /// True when any enabled entry has this category; disabled entries do not count.
            /// </summary>
            public bool handles(int category)
            {
                try
                {
                    for (int i = 0; i < _registedDocuments.Count; i++)
                    {
                        if (this[i].handlesThisCategory(category))
                            return true;
                    }

                    return false;
                }
                catch (Exception) { return false; }
            }

            public int Count { get { return _registedDocuments.Count; } }
        }
    }
}
