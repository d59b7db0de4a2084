// Stand-in for the CAD system's interop assembly (SolidWorks.Interop.sldworks): a plain in-memory
// model of documents, configurations, custom properties and features, holding only the members
// this project calls, so that its code runs and its results can be seen. Not the CAD system.
using SolidWorks.Interop.swconst;

namespace SolidWorks.Interop.sldworks
{
    /// <summary>The application: the open documents and the active one.</summary>
    public class SldWorks
    {
        public List<ModelDoc2> Documents { get; } = new List<ModelDoc2>();
        public object ActiveDoc { get; set; }
        public Dictionary<string, object> AddIns { get; } = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
        public Dictionary<int, int> UserPreferenceIntegerValues { get; } = new Dictionary<int, int>();

        public string RevisionNumber() => "33.1.0";

        public void GetBuildNumbers2(out string baseVersion, out string currentVersion, out string hotFixes)
        {
            baseVersion = "33.0.0"; currentVersion = RevisionNumber(); hotFixes = string.Empty;
        }

        public int GetCurrentLicenseType() => 0;

        public int Get3DExperienceState() => 0;

        public object GetAddInObject(string clsid) => AddIns.TryGetValue(clsid.Trim('{', '}'), out var addin) ? addin : null;

        public int GetUserPreferenceIntegerValue(int preference) => UserPreferenceIntegerValues.TryGetValue(preference, out var value) ? value : 0;

        /// <summary>Adds a document to the session and makes it active.</summary>
        public ModelDoc2 AddDocument(ModelDoc2 doc)
        {
            if (!Documents.Contains(doc)) Documents.Add(doc);
            ActiveDoc = doc;
            return doc;
        }
    }

    /// <summary>A document: path, title, type, configurations, custom properties and features.</summary>
    public class ModelDoc2
    {
        private readonly swDocumentTypes_e _type;

        public ModelDoc2(swDocumentTypes_e type, string pathName)
        {
            _type = type;
            PathName = pathName;
            ConfigurationManager = new ConfigurationManager(this);
            Extension = new ModelDocExtension(this);
            ConfigurationManager.AddConfiguration("Default");
        }

        public string PathName { get; set; }
        public ConfigurationManager ConfigurationManager { get; }
        public ModelDocExtension Extension { get; }
        public List<Feature> Features { get; } = new List<Feature>();

        public string GetPathName() => PathName;

        public string GetTitle() => Path.GetFileName(PathName);

        public new int GetType() => (int)_type;

        public object FirstFeature() => Features.FirstOrDefault();

        public bool ShowConfiguration2(string name)
        {
            var configuration = ConfigurationManager.Configurations.FirstOrDefault(c => c.Name == name);
            if (configuration == null) return false;
            ConfigurationManager.ActiveConfiguration = configuration;
            return true;
        }

        public Feature AddFeature(Feature feature)
        {
            if (Features.Count > 0) Features[Features.Count - 1].Next = feature;
            Features.Add(feature);
            return feature;
        }
    }

    public class PartDoc : ModelDoc2
    {
        public PartDoc(string pathName) : base(swDocumentTypes_e.swDocPART, pathName) { }
    }

    public class AssemblyDoc : ModelDoc2
    {
        public AssemblyDoc(string pathName) : base(swDocumentTypes_e.swDocASSEMBLY, pathName) { }
    }

    public class DrawingDoc : ModelDoc2
    {
        public DrawingDoc(string pathName) : base(swDocumentTypes_e.swDocDRAWING, pathName) { }
        public List<Sheet> Sheets { get; } = new List<Sheet>();
    }

    public class ModelDocExtension
    {
        private readonly CustomPropertyManager _documentProperties = new CustomPropertyManager();
        public ModelDocExtension(ModelDoc2 doc) { }

        /// <summary>Document properties for "", the named configuration's otherwise.</summary>
        public CustomPropertyManager get_CustomPropertyManager(string configName) => CustomPropertyManager(configName);

        public CustomPropertyManager CustomPropertyManager(string configName) => _documentProperties;
    }

    public class ConfigurationManager
    {
        private readonly ModelDoc2 _doc;
        public ConfigurationManager(ModelDoc2 doc) { _doc = doc; }
        public List<Configuration> Configurations { get; } = new List<Configuration>();
        public Configuration ActiveConfiguration { get; set; }

        public Configuration AddConfiguration(string name)
        {
            var configuration = new Configuration { Name = name };
            Configurations.Add(configuration);
            ActiveConfiguration ??= configuration;
            return configuration;
        }
    }

    public class Configuration
    {
        public string Name { get; set; }
        public CustomPropertyManager CustomPropertyManager { get; } = new CustomPropertyManager();
    }

    /// <summary>Named text properties; a value is returned as written (no expressions).</summary>
    public class CustomPropertyManager
    {
        private readonly Dictionary<string, string> _values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public int Count => _values.Count;

        public object GetNames() => _values.Count == 0 ? null : _values.Keys.ToArray();

        public int Get6(string name, bool useCached, out string valOut, out string resolvedValOut, out bool wasResolved, out bool linkToProperty)
        {
            linkToProperty = false;
            wasResolved = _values.TryGetValue(name, out var value);
            valOut = resolvedValOut = value ?? string.Empty;
            return (int)(wasResolved ? swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue : swCustomInfoGetResult_e.swCustomInfoGetResult_NotPresent);
        }

        public int Add3(string name, int type, string value, int overwrite)
        {
            if (_values.ContainsKey(name) && overwrite == 0) return 1;
            _values[name] = value;
            return 0;
        }

        public int Set2(string name, string value)
        {
            if (!_values.ContainsKey(name)) return 1;
            _values[name] = value;
            return 0;
        }

        public int Delete2(string name) => _values.Remove(name) ? 0 : 1;
    }

    public class Feature
    {
        public string Name { get; set; }
        public string TypeName { get; set; }
        public int Visible { get; set; } = (int)swVisibilityState_e.swVisibilityStateShown;
        public bool ExcludeFromCutList { get; set; }
        public object SpecificFeature { get; set; }
        public CustomPropertyManager CustomPropertyManager { get; } = new CustomPropertyManager();
        internal Feature Next { get; set; }

        public string GetTypeName2() => TypeName;
        public object GetNextFeature() => Next;
        public object GetSpecificFeature2() => SpecificFeature;
    }

    public class BodyFolder
    {
        public List<object> Bodies { get; } = new List<object>();
        public int GetBodyCount() => Bodies.Count;
    }

    public class Sheet
    {
        public string Name { get; set; }
        public string CustomPropertyView { get; set; } = string.Empty;
        public List<View> Views { get; } = new List<View>();
        public string GetName() => Name;
        public object GetViews() => Views.Count == 0 ? null : Views.Cast<object>().ToArray();
    }

    public class View
    {
        public string Name { get; set; }
        public ModelDoc2 ReferencedDocument { get; set; }
        public string ReferencedConfiguration { get; set; }
        public string GetName2() => Name;
    }
}
